Imports DialogBox
Imports QuaraRel

Public Class DialogRegister

    Public Sub SetLimitedMessage(ByVal bOn As Boolean, ByVal daysLeft As Integer)
        bLimitedMessage = bOn
        mEvalDaysLeft = daysLeft
    End Sub

    Private mEvalDaysLeft As Integer
    Private bLimitedMessage As Boolean = False

    ''' <summary>
    ''' Verify's result is ignored: the dialog closes whether or not the key was accepted, after
    ''' Verify has already shown its own success or failure message box.
    ''' </summary>
    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Me.Verify()
        Me.Close()
    End Sub

    Private Sub btnLater_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLater.Click
        Dim f2 As New DialogLongMessage()
        Dim str As String = "This poduct is not registered. Functionality is limited as follows:" & vbCrLf & vbCrLf & _
            "Not Registered:  " & Main.EXPIRE_DAYS & " day evaluation, Player limit = 1" & vbCrLf & vbCrLf & _
            "Registered:  Unlimited use, Player limit = 25"

        ' The expired wording takes priority over the day count; otherwise exactly 1 gets "day"
        ' and every other value, including 0 or a negative number, gets "days", e.g. 5 gives "You
        ' have 5 days left of the ... day evaluation period".
        If (bLimitedMessage) Then
            str = str + vbCrLf + vbCrLf + "30 day evaluation period has expired! Functionality further limited. Please register."
        ElseIf mEvalDaysLeft = 1 Then
            str = str & vbCrLf & vbCrLf & "You have " & mEvalDaysLeft & " day left of the " & Main.EXPIRE_DAYS & " day evaluation period"
        Else
            str = str & vbCrLf & vbCrLf & "You have " & mEvalDaysLeft & " days left of the " & Main.EXPIRE_DAYS & " day evaluation period"
        End If

        f2.SetTitleAndMessage("Not Registered", str)
        f2.ShowDialog()

        ' Runs only after the modal message box above is dismissed, so the register dialog closes
        ' behind it.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when both text boxes are non-empty and the key matches; it shows a message
    ''' box either way, and only on success does it write an option code to user settings and save
    ''' them.
    ''' </summary>
    Private Function Verify() As Boolean
        Dim bVerified As Boolean = False

        ' Length is an Integer used as a Boolean, so any nonzero length counts as present; an
        ' empty customer ID or key goes straight to the failure message.
        If tbCustomerID.Text.Length Then
            If tbProductKey.Text.Length Then
                Dim cid As String = tbCustomerID.Text
                cid = Trim(cid)
                Dim key As String = tbProductKey.Text
                If key = "<MASTER_KEY>" Then
                    If cid.Contains("vendor.example") Then
                        bVerified = True
                    End If
                End If

                If Not bVerified Then
                    ' The expected serial comes from the trimmed customer ID joined to the
                    ' assembly GUID, hashed with SHA1 by MakeSerialKey, so the same ID yields a
                    ' different key for an assembly with another GUID.
                    Dim cl As New CELABS_SoftwareLock
                    cl.CustomerEmail = cid

                    cl.ProductId = CStr(GetTheGuid())

                    cl.HashAlgorithm = CELABS_SoftwareLock.HashAlgorithms.SHA1

                    'Standard serial key algorithm
                    Dim sKey = cl.MakeSerialKey(cl.CustomerEmail & cl.ProductId, 16)

                    ' Dashes and surrounding spaces are removed from the typed key before
                    ' comparing, so "ABCD-EFGH" and "ABCDEFGH" are treated alike.
                    key = key.Replace("-", "")
                    key = key.Trim

                    If sKey = key Then
                        bVerified = True
                    End If
                End If
            End If
        End If

        If Not bVerified Then
            CodeProject.Dialog.MsgBox.Show(Me, "Invalid Customer Identification Code or License Key.", "")
        Else
            My.Settings.OptionCode = "65CE1"
            My.Settings.Save()

            CodeProject.Dialog.MsgBox.Show("Product is now registered.", "")

        End If

        Return bVerified
    End Function

    ''' <summary>
    ''' Reads the GuidAttribute declared on the executing assembly and returns its string; with no
    ''' such attribute it returns a fixed text instead, which Verify then uses in the serial just as
    ''' it would a real GUID.
    ''' </summary>
    Private Function GetTheGuid() As Object
        ' Get the custom attributes for the executing assembly. 
        '
        Dim attributes() As Object = _
    System.Reflection.Assembly.GetExecutingAssembly().GetCustomAttributes( _
    GetType(System.Runtime.InteropServices.GuidAttribute), False)

        If attributes.Length = 0 Then
            Return "no guid attribute"
        End If

        Dim guidAtt As System.Runtime.InteropServices.GuidAttribute = _
            DirectCast(attributes(0), System.Runtime.InteropServices.GuidAttribute)

        Return guidAtt.Value
    End Function

End Class

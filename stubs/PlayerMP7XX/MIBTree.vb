' Stands in for the player SDK: reads the MIB files shipped beside the program and turns object names into numeric OIDs.
''' <summary>
''' The object names of the MIB files read so far, each with its numeric OID and SYNTAX. A name path such as
''' enterprises.ce.tsiHD.system.tnetVersion.0 resolves name by name; numbers in the path are kept as they are.
''' </summary>
Public Class MIBTree
    Private ReadOnly mOids As New Dictionary(Of String, String)
    Private ReadOnly mNames As New Dictionary(Of String, String)
    Private ReadOnly mSyntax As New Dictionary(Of String, String)
    Private ReadOnly mAccess As New Dictionary(Of String, String)
    ' definitions whose parent is not known yet: name, parent, number, syntax, access
    Private ReadOnly mPending As New List(Of String())

    Private Shared ReadOnly DefinitionPattern As New Regex( _
        "\b(?<name>[a-z][\w-]*)\s+(?:OBJECT-TYPE|OBJECT\s+IDENTIFIER)\b(?<body>(?:(?!::=).)*)::=\s*\{\s*(?<parent>[a-z][\w-]*)\s+(?<num>\d+)\s*\}", _
        RegexOptions.Singleline)
    Private Shared ReadOnly SyntaxPattern As New Regex("SYNTAX\s+(?<syntax>SEQUENCE\s+OF\s+\w+|OCTET\s+STRING|OBJECT\s+IDENTIFIER|\w+)")
    Private Shared ReadOnly AccessPattern As New Regex("(?:MAX-)?ACCESS\s+(?<access>[\w-]+)")

    Public Sub New()
        ' the SMI nodes the MIB files import
        mOids("iso") = "1"
        mOids("org") = "1.3"
        mOids("dod") = "1.3.6"
        mOids("internet") = "1.3.6.1"
        mOids("private") = "1.3.6.1.4"
        mOids("enterprises") = "1.3.6.1.4.1"
    End Sub

    ''' <summary>
    ''' Reads every file of the folder; a folder that is not there adds nothing. Both \ and / separate folders.
    ''' </summary>
    Public Sub LoadFolder(ByVal folder As String)
        folder = folder.Replace("\"c, Path.DirectorySeparatorChar).Replace("/"c, Path.DirectorySeparatorChar)
        If Not Directory.Exists(folder) Then Return
        Dim files As String() = Directory.GetFiles(folder)
        Array.Sort(files)
        For Each f As String In files
            LoadText(File.ReadAllText(f))
        Next
    End Sub

    Public Sub LoadText(ByVal text As String)
        text = Regex.Replace(text, "--[^\r\n]*", "")
        SyncLock mOids
            For Each m As Match In DefinitionPattern.Matches(text)
                Dim syntax As Match = SyntaxPattern.Match(m.Groups("body").Value)
                Dim access As Match = AccessPattern.Match(m.Groups("body").Value)
                mPending.Add(New String() {m.Groups("name").Value, m.Groups("parent").Value, m.Groups("num").Value, _
                    If(syntax.Success, Regex.Replace(syntax.Groups("syntax").Value, "\s+", " "), ""), _
                    If(access.Success, access.Groups("access").Value, "")})
            Next
            Dim placed As Boolean = True
            While placed
                placed = False
                For Each d As String() In mPending.ToArray()
                    If mOids.ContainsKey(d(1)) Then
                        Dim oid As String = mOids(d(1)) & "." & d(2)
                        mOids(d(0)) = oid
                        mNames(oid) = d(0)
                        If d(3).Length > 0 Then mSyntax(oid) = d(3)
                        If d(4).Length > 0 Then mAccess(oid) = d(4)
                        mPending.Remove(d)
                        placed = True
                    End If
                Next
            End While
        End SyncLock
    End Sub

    ''' <summary>
    ''' The numeric OID of a name path, or Nothing when a name is unknown or not a child of the name before it.
    ''' </summary>
    Public Function Resolve(ByVal namePath As String) As String
        Dim oid As String = ""
        SyncLock mOids
            For Each part As String In namePath.Trim().TrimStart("."c).Split("."c)
                Dim n As Long
                If Long.TryParse(part, n) AndAlso n >= 0 Then
                    oid = If(oid.Length = 0, n.ToString(), oid & "." & n.ToString())
                ElseIf mOids.ContainsKey(part) AndAlso (oid.Length = 0 OrElse mOids(part).StartsWith(oid & ".")) Then
                    oid = mOids(part)
                Else
                    Return Nothing
                End If
            Next
        End SyncLock
        Return If(oid.Length = 0, Nothing, oid)
    End Function

    ''' <summary>
    ''' The name of the object at a numeric OID, or "" for none.
    ''' </summary>
    Public Function ObjectName(ByVal oid As String) As String
        SyncLock mOids
            Return If(mNames.ContainsKey(oid), mNames(oid), "")
        End SyncLock
    End Function

    ''' <summary>
    ''' The SYNTAX of the object at a numeric OID (e.g. INTEGER, OCTET STRING, IpAddress), or "" for none.
    ''' </summary>
    Public Function Syntax(ByVal oid As String) As String
        SyncLock mOids
            Return If(mSyntax.ContainsKey(oid), mSyntax(oid), "")
        End SyncLock
    End Function

    ''' <summary>
    ''' The ACCESS of the object at a numeric OID (e.g. read-only, read-write), or "" for none.
    ''' </summary>
    Public Function Access(ByVal oid As String) As String
        SyncLock mOids
            Return If(mAccess.ContainsKey(oid), mAccess(oid), "")
        End SyncLock
    End Function

    ''' <summary>
    ''' The numeric OIDs of all objects that have a SYNTAX.
    ''' </summary>
    Public Function ObjectOids() As List(Of String)
        SyncLock mOids
            Return New List(Of String)(mSyntax.Keys)
        End SyncLock
    End Function
End Class

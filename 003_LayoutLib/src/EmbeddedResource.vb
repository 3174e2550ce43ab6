' Reads resources embedded in the executing assembly's manifest and returns them as text, a
' bitmap, a raw stream or a byte array. Each method walks GetManifestResourceNames in order and
' works on a name it accepts. GetFile needs an exact match with the assembly name, a dot and the
' file name. The other three accept any name that contains the given text. Errors are not thrown:
' the exception message goes into the optional ByRef ErrInfo argument, and the method returns a
' fallback value.
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Reflection
Imports System.IO

Public Class EmbeddedResource
    ''' <summary>
    ''' Gets a file stored in the assembly as TextData
    ''' </summary>
    ''' <param name="FileName">[string] filename of the embedded resource, file is accessed via filename only!</param>
    Public Shared Function GetFile(ByVal FileName As String, Optional ByRef ErrInfo As String = "") As String
        Dim assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim res As String
        Dim AssemblyName As String = assembly.GetName().Name
        ' With assembly name "LayoutLib" and FileName "page.htm", the name searched for is
        ' "LayoutLib.page.htm".
        Dim ResourceName As String = String.Format("{0}.{1}", AssemblyName, FileName)
        For Each resource As String In assembly.GetManifestResourceNames()
            ' String.Compare with no options is case-sensitive, so a name with different casing is
            ' not found and the method falls through to return an empty string.
            If String.Compare(resource, ResourceName) = 0 Then
                Try
                    Dim reader As New System.IO.StreamReader(assembly.GetManifestResourceStream(resource))
                    res = reader.ReadToEnd()
                    reader.Close()
                    Return res
                Catch ex As Exception
                    ErrInfo = ex.Message
                    ' An empty string is returned both here and when no name matches, so callers
                    ' can tell the two cases apart only by ErrInfo.
                    Return ""
                End Try
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Gets a bitmap stored in the assembly.  File is accessed via filename only!</summary>
    Public Shared Function GetImage(ByVal FileName As String, Optional ByRef ErrInfo As String = "") As System.Drawing.Bitmap
        Dim bm As Bitmap
        Dim assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ResourceName As String
        For Each resource As String In assembly.GetManifestResourceNames()
            ' This is a substring match, and the first manifest name containing FileName anywhere
            ' wins, so "logo.png" also matches "biglogo.png" if that comes first.
            If resource.IndexOf(FileName) > -1 Then
                ResourceName = resource
                Try

                    bm = Bitmap.FromStream(assembly.GetManifestResourceStream(ResourceName))
                    Return bm
                Catch ex As Exception
                    ErrInfo = ex.Message
                    ' On failure, and when nothing matches, a 1x1 bitmap is returned, so callers
                    ' get a Bitmap object rather than Nothing.
                    Return New Bitmap(1, 1)
                End Try
            End If
        Next
        Return New Bitmap(1, 1)
    End Function
    Public Shared Function GetStream(ByVal ResourceName As String, Optional ByRef ErrInfo As String = "") As System.IO.UnmanagedMemoryStream
        Dim assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim _ResourceName As String
        For Each resource As String In assembly.GetManifestResourceNames()
            ' The same substring rule as GetImage applies, and the stream is returned open for the
            ' caller to read and close.
            If resource.IndexOf(ResourceName) > -1 Then
                _ResourceName = resource
                Try
                    Dim strm As System.IO.UnmanagedMemoryStream = assembly.GetManifestResourceStream(_ResourceName)
                    Return strm
                Catch ex As Exception
                    ' After an exception the loop goes on to the next matching name instead of
                    ' returning; if no name succeeds, the result is Nothing.
                    ErrInfo = ex.Message
                End Try
            End If
        Next
        Return Nothing
    End Function
    Public Shared Function GetByteArray(ByVal ResourceName As String, Optional ByRef ErrInfo As String = "") As Byte()
        Dim assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim _ResourceName As String
        Dim strm As System.IO.Stream = Nothing
        For Each resource As String In assembly.GetManifestResourceNames()
            If resource.IndexOf(ResourceName) > -1 Then
                _ResourceName = resource
                Try
                    strm = assembly.GetManifestResourceStream(_ResourceName)
                    ' The array is sized from the stream length, so a 10-byte resource gives
                    ' indices 0 to 9, and one Read call fills it.
                    Dim ByteArray(CInt(strm.Length - 1)) As Byte
                    strm.Read(ByteArray, 0, ByteArray.Length)
                    Return ByteArray
                Catch ex As Exception
                    ErrInfo = ex.Message
                Finally
                    ' This runs on success and on failure alike; strm is Nothing if the lookup
                    ' itself failed, which this check covers.
                    If Not IsNothing(strm) Then
                        strm.Close()
                    End If
                End Try
            End If
        Next
        Return Nothing
    End Function

End Class

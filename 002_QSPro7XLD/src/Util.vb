Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Imports System.Windows.Forms.Application
Imports System.Net.Sockets
Imports System.Net
''' <summary>
''' Shared helpers for paths, folder copy, move and delete, local addresses, image scaling and
''' filter escaping.
''' </summary>
Public Class Util
    Private Shared cachedUserDataPath As String
    Public Shared Function GetUserDataPath() As String
        If (Not (cachedUserDataPath) Is Nothing) Then
            Return cachedUserDataPath
        End If
        cachedUserDataPath = Path.Combine(UserAppDataPath, "CamViewer")
        Dim pathPieces As String() = cachedUserDataPath.Split(Path.DirectorySeparatorChar)
        Dim separatorStr As String = Path.DirectorySeparatorChar.ToString
        If (pathPieces.Length > 3) Then
            cachedUserDataPath = String.Join(separatorStr, pathPieces, 0, (pathPieces.Length - 2))
        End If
        Return cachedUserDataPath
    End Function

    ''' <summary>
    ''' Returns "" when the current directory cannot be read, otherwise a root such as "C:\".
    ''' </summary>
    Public Shared Function GetRootDirectory() As String
        Dim rtnVal As String = ""
        Try
            rtnVal = Directory.GetDirectoryRoot(Directory.GetCurrentDirectory)
        Catch ex As Exception
        End Try
        Return rtnVal
    End Function

    ''' <summary>
    ''' Only the immediate parent of DestPath must exist; DestPath itself is created. With Overwrite
    ''' False, existing destination files are kept and the rest still copy.
    ''' </summary>
    Public Shared Sub CopyDirectory(ByVal SourcePath As String, ByVal DestPath As String, ByVal Overwrite As Boolean)

        Dim SourceDir As New DirectoryInfo(SourcePath)
        Dim DestDir As New DirectoryInfo(DestPath)

        ' the source directory must exist, otherwise throw an exception
        If Not SourceDir.Exists Then
            Throw New DirectoryNotFoundException("Source directory does not exist: " & SourceDir.FullName)
        End If

        ' if destination SubDir's parent SubDir does not exist throw an exception
        If Not DestDir.Parent.Exists Then
            Throw New DirectoryNotFoundException("Destination directory does not exist: " & DestDir.Parent.FullName)
        End If

        If Not DestDir.Exists Then
            DestDir.Create()
        End If

        ' copy all the files into the new DestDir 
        For Each fi As FileInfo In SourceDir.GetFiles()
            If Overwrite Then
                fi.CopyTo(Path.Combine(DestDir.FullName, fi.Name), True)
            Else
                ' if Overwrite = false, copy the file only if it does not exist
                ' this is done to avoid an IOException if a file already exists

                ' this way the other files can be copied without exception
                If Not File.Exists(Path.Combine(DestDir.FullName, fi.Name)) Then
                    fi.CopyTo(Path.Combine(DestDir.FullName, fi.Name), False)
                End If
            End If
        Next

        ' copy all the sub-SubDirs by recursively calling this same routine
        For Each SubDir As DirectoryInfo In SourceDir.GetDirectories()
            ' The parent check always passes here, because this call's DestDir now exists.
            CopyDirectory(SubDir.FullName, Path.Combine(DestDir.FullName, SubDir.Name), Overwrite)
        Next
    End Sub

    ''' <summary>
    ''' skipList must not be Nothing and is matched against whole file names with =.
    ''' </summary>
    Public Shared Sub CopyDirectorySpecial(ByVal SourcePath As String, ByVal DestPath As String, ByVal Overwrite As Boolean, skipList As List(Of String))

        Dim SourceDir As New DirectoryInfo(SourcePath)
        Dim DestDir As New DirectoryInfo(DestPath)

        ' the source directory must exist, otherwise throw an exception
        If Not SourceDir.Exists Then
            Throw New DirectoryNotFoundException("Source directory does not exist: " & SourceDir.FullName)
        End If

        ' if destination SubDir's parent SubDir does not exist throw an exception
        If Not DestDir.Parent.Exists Then
            Throw New DirectoryNotFoundException("Destination directory does not exist: " & DestDir.Parent.FullName)
        End If

        If Not DestDir.Exists Then
            DestDir.Create()
        End If

        ' copy all the files into the new DestDir 
        For Each fi As FileInfo In SourceDir.GetFiles()
            Dim skipFile As Boolean = False
            For Each skipstr As String In skipList
                If fi.Name = skipstr Then
                    skipFile = True
                    Exit For
                End If
            Next
            If Not skipFile Then
                If Overwrite Then
                    fi.CopyTo(Path.Combine(DestDir.FullName, fi.Name), True)
                Else
                    ' if Overwrite = false, copy the file only if it does not exist
                    ' this is done to avoid an IOException if a file already exists

                    ' this way the other files can be copied without exception
                    If Not File.Exists(Path.Combine(DestDir.FullName, fi.Name)) Then
                        fi.CopyTo(Path.Combine(DestDir.FullName, fi.Name), False)
                    End If
                End If
            End If
        Next

        ' copy all the sub-SubDirs by recursively calling this same routine
        For Each SubDir As DirectoryInfo In SourceDir.GetDirectories()
            ' Subfolders go through CopyDirectory, so skipList applies only to files at the top
            ' level.
            CopyDirectory(SubDir.FullName, Path.Combine(DestDir.FullName, SubDir.Name), Overwrite)
        Next
    End Sub

    ''' <summary>
    ''' Returns IPv4 addresses only, or an empty array. The enum names are compared because
    ''' AddressFamily and ProtocolFamily both name this value InterNetwork.
    ''' </summary>
    Public Shared Function GetLocalIPs() As IPAddress()


        Dim host As IPHostEntry

        host = Dns.GetHostEntry(Dns.GetHostName())
        Dim ip As IPAddress
        Dim ipList As New List(Of IPAddress)

        For Each ip In host.AddressList

            If ip.AddressFamily.ToString() = ProtocolFamily.InterNetwork.ToString Then
                ipList.Add(ip)
            End If
        Next

        Return ipList.ToArray

    End Function

    Public Shared Function GetHostName() As String
        Return Dns.GetHostName
    End Function

    Public Shared Sub DirTest()

    End Sub

    Public Shared Function GetCommonAppDataPath() As String

        Return Application.CommonAppDataPath.ToString

    End Function

    ''' <summary>
    ''' Removes from DestPath the files whose names also exist in SourcePath; SourcePath is not
    ''' changed. A missing destination parent returns silently, and every failed delete is ignored.
    ''' </summary>
    Public Shared Sub SmartDirectoryDelete(ByVal SourcePath As String, ByVal DestPath As String, skipList As List(Of String))

        Dim SourceDir As New DirectoryInfo(SourcePath)
        Dim DestDir As New DirectoryInfo(DestPath)

        ' the source directory must exist, otherwise throw an exception
        If Not SourceDir.Exists Then
            Throw New DirectoryNotFoundException("Source directory does not exist: " & SourceDir.FullName)
        End If

        If Not DestDir.Parent.Exists Then
            Return
        End If

        For Each fi As FileInfo In SourceDir.GetFiles()
            Dim skipFile As Boolean = False
            For Each skipstr As String In skipList
                If fi.Name = skipstr Then
                    skipFile = True
                    Exit For
                End If
            Next
            If Not skipFile Then
                Try
                    If File.Exists(Path.Combine(DestDir.FullName, fi.Name)) Then
                        File.Delete(Path.Combine(DestDir.FullName, fi.Name))
                    End If
                Catch ex As Exception

                End Try
            End If
        Next

        For Each SubDir As DirectoryInfo In SourceDir.GetDirectories()
            Dim targetpath As String = Path.Combine(DestDir.FullName, SubDir.Name)
            ' skipList applies only to the top level.
            SmartDirectoryDelete(SubDir.FullName, targetpath, New List(Of String))
            Try
                ' This non-recursive delete fails, silently, unless the folder is now empty, so
                ' folders holding other files survive.
                System.IO.Directory.Delete(targetpath)
            Catch ex As Exception

            End Try

        Next
    End Sub

    ''' <summary>
    ''' wildcard is a pattern such as "*.tmp"; subfolders are not searched. A missing folder and
    ''' failed deletes are ignored.
    ''' </summary>
    Public Shared Sub DirectoryDelete(ByVal DestPath As String, wildcard As String)

        Dim files As String()

        Try
            files = Directory.GetFiles(DestPath, wildcard)
        Catch ex As Exception
            Exit Sub
        End Try


        For Each fi As String In files
            Try
                File.Delete(fi)
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Returns True also when the folder does not exist, and False for "" or Nothing or a failed
    ''' delete.
    ''' </summary>
    Public Shared Function DeleteDirAndSubDirs(Path As String) As Boolean

        Dim bRtnValue As Boolean = True

        If Path = "" Then
            Return False
        End If

        Dim sDir As String = Path
        Try
            If System.IO.Directory.Exists(sDir) Then
                System.IO.Directory.Delete(sDir, True)
            End If

        Catch ex As Exception
            bRtnValue = False
        End Try
        Return bRtnValue
    End Function

    ''' <summary>
    ''' Files are moved one at a time and the emptied source folders stay in place. A name clash at
    ''' the destination throws with the move half done.
    ''' </summary>
    Public Shared Sub MoveDirectory(ByVal SourcePath As String, ByVal DestPath As String)

        Dim SourceDir As New DirectoryInfo(SourcePath)
        Dim DestDir As New DirectoryInfo(DestPath)

        ' the source directory must exist, otherwise throw an exception
        If Not SourceDir.Exists Then
            Throw New DirectoryNotFoundException("Source directory does not exist: " & SourceDir.FullName)
        End If

        ' if destination SubDir's parent SubDir does not exist throw an exception
        If Not DestDir.Parent.Exists Then
            Throw New DirectoryNotFoundException("Destination directory does not exist: " & DestDir.Parent.FullName)
        End If

        If Not DestDir.Exists Then
            DestDir.Create()
        End If

        For Each fi As FileInfo In SourceDir.GetFiles
            fi.MoveTo(Path.Combine(DestDir.FullName, fi.Name))

        Next
        For Each SubDir As DirectoryInfo In SourceDir.GetDirectories()
            MoveDirectory(SubDir.FullName, Path.Combine(DestDir.FullName, SubDir.Name))
        Next

    End Sub

    Public Shared Function MakeTempDirectory(dirname As String, Optional deleteExistingFiles As Boolean = False) As String

        Dim rtn As Boolean = True
        '  Make our temporary directory
        Dim sDir As String = dirname
        ' GetTempPath ends with a separator, so plain concatenation gives a valid path.
        Dim sPath As String = System.IO.Path.GetTempPath & sDir
        If Not System.IO.Directory.Exists(sPath) Then
            Try
                System.IO.Directory.CreateDirectory(sPath)
            Catch ex As Exception
                rtn = False
            End Try
        Else
            If deleteExistingFiles Then
                DeleteDirAndSubDirs(sPath)
                Try
                    System.IO.Directory.CreateDirectory(sPath)
                Catch ex As Exception
                    rtn = False
                End Try
            End If
        End If
        If rtn Then
            Return sPath
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' A factor of 0.5 on 640x480 gives 320x240. A factor that rounds a side to 0 makes the Bitmap
    ''' constructor throw. The caller owns both bitmaps.
    ''' </summary>
    Public Shared Function ScaleImage(scale_factor As Single, bm_source As Bitmap) As Bitmap
        ' Make the result bitmap.
        Dim bm_dest As New Bitmap( _
            CInt(bm_source.Width * scale_factor), _
            CInt(bm_source.Height * scale_factor))

        ' Make the result bitmap's Graphics object.
        Dim gr_dest As Graphics = Graphics.FromImage(bm_dest)

        ' Draw the source image onto the destination bitmap.
        gr_dest.DrawImage(bm_source, 0, 0, _
            bm_dest.Width + 1, _
            bm_dest.Height + 1)
        gr_dest.Dispose()
        Return bm_dest
    End Function

    ''' <summary>
    ''' Stricter than Windows: &amp; ' ; and , are rejected too. An empty name returns True.
    ''' </summary>
    Public Shared Function IsFileNameValid(Name As String)

        ' Use an array of invalid char's for file names.
        Dim InvalidChars As Char() = {"&"c, "'"c, ";"c, ","c, "\"c, "/"c, ":"c, "*"c, "?"c, ControlChars.Quote, "<"c, ">"c}

        ' Only return true if path does not contain any char in InvalidChars array.
        Return (Name.IndexOfAny(InvalidChars) < 0)

    End Function

    ''' <summary>
    ''' Brackets are parked in placeholders first so the brackets added by later replacements are
    ''' not escaped again. Example: "a'b%" becomes "a''b[%]". Only a "*" preceded by a zero-width
    ''' space is bracketed; a bare "*" is left as is.
    ''' </summary>
    Public Shared Function EscapeFilterValue(filterValue As String, Optional valueIsForLIKEcomparison As Boolean = True) As String
        'used for ado recordset find filters
        Dim leftTempBracket As String = "~~LeftBracket~~"
        Dim rightTempBracket As String = "~~RightBracket~~"

        filterValue = filterValue.Replace("[", leftTempBracket).Replace("]", rightTempBracket) _
                                 .Replace(ChrW(&H200B) & "*", "[*" & ChrW(&H200B) & "]").Replace("%", "[%]").Replace("'", "''")

        If valueIsForLIKEcomparison Then
            ' For LIKE the caller's brackets pass through and keep their pattern meaning.
            filterValue = filterValue.Replace(leftTempBracket, "[").Replace(rightTempBracket, "]")
        Else
            ' For plain comparison each bracket is escaped as [[] or []].
            filterValue = filterValue.Replace(leftTempBracket, "[[]").Replace(rightTempBracket, "[]]")
        End If

        Return filterValue

    End Function

End Class

' Static helpers for splitting paths, checking files and folders, and two small string tasks.
' Every member catches all exceptions itself and turns a failure into a fixed fallback: False, an
' empty string, an argument left unchanged, or a boInvalidChars flag set to True. Callers
' therefore never see an exception and must read return values to learn whether anything went
' wrong. The path functions wrap System.IO.Path, and the existence checks and folder operations
' wrap File and Directory. No member keeps state, so they can be called in any order.
Imports System.IO


Public Class clsContactUtility
    ''' <summary>
    ''' Replaces every "$" in M, in place through ByRef, with S; when M is Nothing the exception is
    ''' swallowed and M stays Nothing.
    ''' </summary>
    Public Shared Sub ReplaceDollar(ByRef M As String, ByVal S As String)
        Try
            M = M.Replace("$", S)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Pads with zeros on the left until the text reaches Length, e.g. (7, 3) gives "007"; a number
    ''' already that long or longer, such as (1234, 3), comes back as "1234" without truncation, and
    ''' a Length of zero or less adds nothing.
    ''' </summary>
    Public Shared Function GetNumberAsStringWithLeadingZeros(ByVal Number As Integer, ByVal Length As Integer) As String
        Dim strNumber As String = ""
        Try
            strNumber = Number.ToString

            Do While strNumber.Length < Length
                strNumber = "0" & strNumber
            Loop
        Catch ex As Exception
        End Try

        Return (strNumber)
    End Function
    ''' <summary>
    ''' Returns False both for a missing folder and when the path can't be turned into a
    ''' DirectoryInfo at all, so False doesn't tell the two apart.
    ''' </summary>
    Public Shared Function ExistFolder(ByVal strFolder As String) As Boolean
        Try
            Dim di As New IO.DirectoryInfo(strFolder)
            If di.Exists Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' For "C:\a\b.vcf" this returns "C:\a", and the two file-name functions below return "b.vcf"
    ''' and "b". In all three, boInvalidChars is reset on entry and set only when System.IO.Path
    ''' throws, in which case the result is an empty string.
    ''' </summary>
    Public Shared Function GetFolderNameFromPath(ByVal strPath As String, ByRef boInvalidChars As Boolean) As String
        Dim strRet As String = ""
        boInvalidChars = False
        Try
            strRet = System.IO.Path.GetDirectoryName(strPath)
        Catch ex As Exception
            boInvalidChars = True
        End Try

        Return strRet
    End Function

    Public Shared Function GetFileNameFromPath(ByVal strPath As String, ByRef boInvalidChars As Boolean) As String
        Dim strRet As String = ""
        boInvalidChars = False
        Try
            strRet = System.IO.Path.GetFileName(strPath)
        Catch ex As Exception
            boInvalidChars = True
        End Try

        Return strRet

    End Function

    Public Shared Function GetFileNameWithoutExtensionFromPath(ByVal strPath As String, ByRef boInvalidChars As Boolean) As String
        Dim strRet As String = ""
        boInvalidChars = False
        Try
            strRet = System.IO.Path.GetFileNameWithoutExtension(strPath)
        Catch ex As Exception
            boInvalidChars = True
        End Try

        Return strRet

    End Function


    Public Shared Function HasFileExtensionFromPath(ByVal strPath As String) As Boolean
        Dim boHasExtension As Boolean = False
        Try
            boHasExtension = System.IO.Path.HasExtension(strPath)
        Catch ex As Exception
        End Try
        Return boHasExtension

    End Function

    ''' <summary>
    ''' The extension includes its leading dot, e.g. ".vcf", so it compares directly with the
    ''' C_FILENAME_TYP_ constants; a path with no extension gives an empty string.
    ''' </summary>
    Public Shared Function GetFileExtensionFromPath(ByVal strPath As String) As String
        Dim strRet As String = ""
        Try
            strRet = System.IO.Path.GetExtension(strPath)
        Catch ex As Exception
        End Try
        Return strRet
    End Function

    Public Shared Function ExistFile(ByVal strFile As String) As Boolean
        Try

            If File.Exists(strFile) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reports whether at least one file in the folder matches a wildcard such as
    ''' C_VCARD_SEARCHPATTERN_FILE_EXT; subfolders aren't searched, and a missing or unreadable
    ''' folder gives False.
    ''' </summary>
    Public Shared Function ExistFilePattern(ByVal strPathName As String, ByVal strFileNamePattern As String) As Boolean
        Try
            Dim files() As String = IO.Directory.GetFiles(strPathName, strFileNamePattern)
            If files.Length > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' False means either that the folder holds a file or subfolder, or that listing it failed,
    ''' e.g. because it doesn't exist; only a readable folder with no entries gives True.
    ''' </summary>
    Public Shared Function DirectoryIsEmpty(ByVal path As String) As Boolean

        Try
            If IO.Directory.GetFiles(path).Length > 0 Then
                Return False
            End If
            If IO.Directory.GetDirectories(path).Length > 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Deletes the folder recursively with all its content, then recreates it empty. If the delete
    ''' throws, control jumps to the Catch, so the folder is not recreated, and the caller gets no
    ''' signal either way.
    ''' </summary>
    Public Shared Sub DeleteAndCreateDirectory(ByVal path As String)

        Try
            If IO.Directory.Exists(path) = True Then
                IO.Directory.Delete(path, True)
            End If
            IO.Directory.CreateDirectory(path)
        Catch ex As Exception
        End Try
        Return
    End Sub

    ''' <summary>
    ''' Directory.CreateDirectory also creates any missing parent folders and does nothing when the
    ''' folder already exists; any other failure is swallowed.
    ''' </summary>
    Public Shared Sub CreateDirectory(ByVal path As String)

        Try
            IO.Directory.CreateDirectory(path)
        Catch ex As Exception
        End Try
        Return
    End Sub
End Class

Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO
Public Class ClsUnZip
    Public Shared unzip As New ClsUnZip
    ''' <summary>
    ''' Extracts every entry beneath ExtractDir and creates folders as needed.
    ''' </summary>
    Public Sub ExtractArchive(ByVal zipFilename As String, ByVal ExtractDir As String)

        Dim s As ZipInputStream = New ZipInputStream(New FileStream(zipFilename, FileMode.Open, FileAccess.Read))
        Dim theEntry As ZipEntry = Nothing
        Dim stream As FileStream = Nothing
        ' Both streams are closed on every path, an error in reading or writing included.
        Try
            theEntry = s.GetNextEntry()
            Directory.CreateDirectory(ExtractDir)
            ' The trailing separator keeps a sibling such as C:\out2 from counting as inside C:\out.
            Dim baseDir As String = Path.GetFullPath(ExtractDir)
            If Not baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then baseDir &= Path.DirectorySeparatorChar

            While theEntry IsNot Nothing
                If Not IsWithinDirectory(baseDir, Path.GetFullPath(ExtractDir & "\" + theEntry.Name)) Then
                    ' Entries that resolve outside ExtractDir are not written.
                ElseIf theEntry.IsDirectory Then
                    Directory.CreateDirectory(ExtractDir & "\" + theEntry.Name)
                Else

                    If Not Directory.Exists(ExtractDir & "\" + Path.GetDirectoryName(theEntry.Name)) Then
                        Directory.CreateDirectory(ExtractDir & "\" + Path.GetDirectoryName(theEntry.Name))
                    End If
                    ' Create empties an existing file, so none of its old bytes are left after the new data.
                    stream = New FileStream(ExtractDir & "\" + theEntry.Name, FileMode.Create, FileAccess.Write)
                    ' data(4096) holds 4097 bytes; each read fills at most 4096.
                    Dim data(4096) As Byte
                    Dim bytesRead As Integer


                    bytesRead = s.Read(data, 0, 4096)
                    While bytesRead > 0
                        stream.Write(data, 0, bytesRead)
                        bytesRead = s.Read(data, 0, 4096)
                    End While

                    stream.Close()
                End If
                ' An error reading the next entry goes to the caller, so a damaged archive is not taken as whole.
                theEntry = s.GetNextEntry()
            End While
        Finally
            If Not s Is Nothing Then s.Close()
            If Not stream Is Nothing Then stream.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Compares case-insensitively. The added separator lets the base folder itself count as
    ''' inside.
    ''' </summary>
    Private Shared Function IsWithinDirectory(ByVal baseDir As String, ByVal targetPath As String) As Boolean
        If Not targetPath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then targetPath &= Path.DirectorySeparatorChar
        Return targetPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase)
    End Function
End Class

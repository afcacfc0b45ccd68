' A small stand-in for ComponentAce's commercial ZipForge zip component, written for this
' project. It has only the members frmExport uses and hands the zip writing on to SharpZipLib.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Namespace ComponentAce.Compression.ZipForge
    Public Class ZipForge
        Public Property FileName As String
        Public Property BaseDir As String
        Private zip As ZipOutputStream

        ''' <summary>
        ''' Opens FileName with the given mode; FileMode.Create makes a new, empty archive.
        ''' </summary>
        Public Sub OpenArchive(ByVal mode As FileMode)
            zip = New ZipOutputStream(New FileStream(FileName, mode))
        End Sub

        ''' <summary>
        ''' Adds the given folder with all its files, subfolders included. Entry names are taken
        ''' relative to BaseDir and use forward slashes.
        ''' </summary>
        Public Sub AddFiles(ByVal folder As String)
            If Not Directory.Exists(folder) Then
                Throw New ComponentAce.Compression.Archiver.ArchiverException("Folder not found: " + folder, 2)
            End If
            Dim baseName As String = BaseDir.Replace("\", "/").TrimEnd("/"c) + "/"
            For Each file As String In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
                Dim name As String = file.Replace("\", "/")
                If name.StartsWith(baseName) Then name = name.Substring(baseName.Length)
                Dim entry As New ZipEntry(name)
                entry.DateTime = System.IO.File.GetLastWriteTime(file)
                zip.PutNextEntry(entry)
                Using input As FileStream = System.IO.File.OpenRead(file)
                    input.CopyTo(zip)
                End Using
                zip.CloseEntry()
            Next
        End Sub

        ''' <summary>
        ''' Writes the end of the archive and closes its file.
        ''' </summary>
        Public Sub CloseArchive()
            zip.Finish()
            zip.Close()
            zip = Nothing
        End Sub
    End Class
End Namespace

Namespace ComponentAce.Compression.Archiver
    Public Class ArchiverException
        Inherits Exception
        Public ReadOnly Property ErrorCode As Integer

        Public Sub New(ByVal message As String, ByVal errorCode As Integer)
            MyBase.New(message)
            Me.ErrorCode = errorCode
        End Sub
    End Class
End Namespace

' A plain stand-in for Windows Explorer, a host program, for running the program where Explorer
' is missing. It only lists the folder it is asked to open.
Imports System.IO

Module Explorer
    ''' <summary>
    ''' Prints the folder's path and its entries; exit code 1 when the folder is missing.
    ''' </summary>
    Function Main(ByVal args As String()) As Integer
        Dim folder As String = String.Join(" ", args)
        If Not Directory.Exists(folder) Then
            Console.WriteLine("Folder not found: " + folder)
            Return 1
        End If
        Console.WriteLine(folder)
        For Each entry As String In Directory.GetFileSystemEntries(folder)
            Console.WriteLine(Path.GetFileName(entry))
        Next
        Return 0
    End Function
End Module

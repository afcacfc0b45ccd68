Module mdConfig
    Public tmpChkFrm As String = ""
    Public tmpFilenameSend As String = ""
    Public tmpFileStatus As String = ""
    Public tmpFilename_send As String = ""
    Public tmpDate_send As String = ""
    Public tmpHcode_Send As String = ""
End Module

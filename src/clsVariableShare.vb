''' <summary>
''' Holds process-wide state as Shared fields that any form can read and write without an instance.
''' This covers the user session values, the configuration and data file paths, record keys such as
''' claim number, HN and AN, and the cost, length-of-stay and save-mode values. String fields start
''' as empty strings rather than Nothing, so they can be compared or joined before they are
''' assigned.
''' </summary>
Public Class ClsVariableShare
    ''' <summary>
    ''' Both paths are built from Application.StartupPath when the class is first used, so they
    ''' follow the folder of the running executable.
    ''' </summary>
    Public Shared XmlConfigDbPath As String = Application.StartupPath & "\Config\ConfigDB.xml"
    Public Shared WinApp_SelectedRow As Integer
    Public Shared WinApp_UserName As String = ""
    Public Shared WinApp_DBPath As String = Application.StartupPath & "\Datas\eClaim2008.mdb"
    Public Shared WinApp_Auth As String = ""
    Public Shared WinApp_Isnormal As String = ""
    Public Shared WinApp_Userid As String = ""
    Public Shared WinApp_Ontimes As String = ""
    Public Shared WinApp_StatusType As String = ""
    Public Shared WinApp_UserW As String = ""
    Public Shared WinApp_PassW As String = ""
    Public Shared WinApp_Search As Boolean = False

    '-------------------------------------------------------------------
    '---------------Master Data OP PP Variable Share------------------
    '-------------------------------------------------------------------
    Public Shared WinApp_ClaimNo As String = ""
    Public Shared WinApp_ParentClaimNo As String = ""
    Public Shared WinApp_Pid As String = ""
    Public Shared WinApp_HCode As String = ""
    Public Shared WinApp_HN As String = ""
    Public Shared WinApp_AN As String = ""
    Public Shared WinApp_DATEADM As String = ""
    Public Shared WinApp_TIMEADM As String = ""
    Public Shared WinApp_PersonType As String = ""

    Public Shared WinApp_12FID As String = ""
    Public Shared WinApp_18FID As String = ""

    Public Shared WinApp_18HN As String = ""
    Public Shared WinApp_18PID As String = ""
    Public Shared WinApp_18FDateADM As String = ""
    Public Shared WinApp_18FSEQ As String = ""

    Public Shared WinApp_Cost_Sev19 As String = ""
    Public Shared WinApp_Cost_Sev19U As String = ""
    Public Shared WinApp_Cost_Sev02 As String = ""
    Public Shared WinApp_Cost_Sev02U As String = ""
    Public Shared WinApp_Los As String = ""
    Public Shared WinApp_ModeSave As String = ""
    ''' <summary>
    ''' Starts as "1", the code clsDataAccess uses for Access.
    ''' </summary>
    Public Shared WinApp_DBType As String = "1"
    ''' <summary>
    ''' Stays Nothing until a caller assigns it.
    ''' </summary>
    Public Shared WinApp_DSForQuickNav As DataSet


End Class

' Main window of the program: on load it reads database connection settings from an XML config
' file into the shared data-access globals, tests the connection, and then loads the configured
' hcode and hospital name into the status bar. If the connection fails, the previous globals are
' restored and the database-setting dialog opens. Each menu handler opens a new modal dialog. The
' check menus first write a mode string into mdConfig.tmpChkFrm, which is the shared state frmChk
' receives.
Imports System.Xml

Public Class frmMain
    ''' <summary>
    ''' tmpHcode is filled from the first ConfigHcode row at load. tmpHname is filled only by
    ''' SearchHcode and stays as it was when no hospital row matches.
    ''' </summary>
    Dim tmpHcode As String = ""
    Dim tmpHname As String = ""

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "โปรแกรมตรวจสอบข้อมูล OP/PP Individual Data เบื้องต้น : OP-PP NHSO 2554 (Verson Beta 1.0.7 -25112554)"

        Dim strDBIPServer As String = ""
        Dim strDBUserName As String = ""
        Dim strDBPort As String = ""
        Dim strDBPwd As String = ""

        ' The current globals and DB type are saved here so they can be put back if the connection
        ' test below fails.
        Dim strOldDBIPServer As String = clsDataAccess.G_DBIPServer
        Dim strOldDBUserName As String = clsDataAccess.G_DBUserName
        Dim strOldDBPwd As String = clsDataAccess.G_DBPassword
        Dim strOldDBPort As String = clsDataAccess.G_DBPortServer
        Dim strOldTypeDBValue As String = clsDataAccess.Lc_DataAcc.TypeDBValue

        ' The globals are overwritten with the local variables' initial values. If reading the
        ' config throws, those same values are written again after the Try.
        clsDataAccess.G_DBIPServer = strDBIPServer
        clsDataAccess.G_DBPortServer = strDBPort
        clsDataAccess.G_DBUserName = strDBUserName
        clsDataAccess.G_DBPassword = strDBPwd

        Try
            Dim XmlDocLoad As New XmlDocument
            XmlDocLoad.Load(ClsVariableShare.XmlConfigDbPath)
            'โหนด Configurations
            Dim ConfigurationsList As XmlNodeList = XmlDocLoad.SelectNodes("/Configuration/Configurations/DBMS")

            ' The DBMS element is read by child position: 1 is the DB type, 2 the server, 3 the
            ' user, 4 the password and 5 the port. Child 0 is never read, so the XML children must
            ' keep this order. A missing node or child raises an exception that the Catch below
            ' handles.
            Dim tmpTypeDBValue As String = ConfigurationsList(0).ChildNodes(1).InnerText
            strDBIPServer = ConfigurationsList(0).ChildNodes(2).InnerText
            strDBUserName = ConfigurationsList(0).ChildNodes(3).InnerText
            strDBPwd = ConfigurationsList(0).ChildNodes(4).InnerText
            strDBPort = ConfigurationsList(0).ChildNodes(5).InnerText
            ' The DB type is applied only after all five reads succeed. The other four values
            ' reach the globals after the Try either way.
            clsDataAccess.Lc_DataAcc.TypeDBValue = tmpTypeDBValue

        Catch ex As Exception
            ' Only the message is shown and loading continues with whatever locals were read
            ' before the failure.
            MessageBox.Show(ex.Message)
        End Try

        ' The values are applied whether or not the config read succeeded, so the connection test
        ' below uses them.
        clsDataAccess.G_DBIPServer = strDBIPServer
        clsDataAccess.G_DBPortServer = strDBPort
        clsDataAccess.G_DBUserName = strDBUserName
        clsDataAccess.G_DBPassword = strDBPwd


        'ทดสอบการเชื่อต่อ mysql
        If clsDataAccess.Lc_DataAcc.getDB_Conn = False Then
            ' On failure, the DB type and all four globals go back to the values saved before
            ' loading, so the settings dialog works from those.
            MessageBox.Show("ไม่สามารถทำการเชื่อมต่อ database ได้", "OP-PP NHSO 2554", MessageBoxButtons.OK, MessageBoxIcon.Error)

            clsDataAccess.Lc_DataAcc.TypeDBValue = strOldTypeDBValue
            clsDataAccess.G_DBIPServer = strOldDBIPServer
            clsDataAccess.G_DBPortServer = strOldDBPort
            clsDataAccess.G_DBUserName = strOldDBUserName
            clsDataAccess.G_DBPassword = strOldDBPwd

            'Load ส่วนของการตั้งค่าเชื่อมต่อเครือข่าย

            Dim cls_frmDBSetting As New frmDBSetting
            ' When the dialog closes, loading ends without an hcode being read or shown in the
            ' status bar.
            cls_frmDBSetting.ShowDialog()
        Else
            ' The connection test already succeeded. getDB_Conn is called once more inside the Try
            ' before the hcode is queried.
            ToolStripStatusLabel1.Text = "เชื่อมต่อฐานข้อมูล MySQL ได้  "
            Try
                'ทำการเชื่อมต่อฐานได้ตามปกติ
                clsDataAccess.Lc_DataAcc.getDB_Conn()

                Dim dt As DataSet = ClsBusiness.Lc_Business.ConfigHcode()
                If dt.Tables(0).Rows.Count > 0 Then
                    ' Only the first row's hcode is used. It is also published to
                    ' mdConfig.tmpHcode_Send for use outside this form.
                    tmpHcode = dt.Tables(0).Rows(0)("hcode").ToString()
                    mdConfig.tmpHcode_Send = tmpHcode
                    ' SearchHcode must run before the status text is built, because it is what
                    ' fills tmpHname.
                    SearchHcode(tmpHcode)

                    ToolStripStatusLabel2.Text = " หน่วยบริการ : " & dt.Tables(0).Rows(0)("hcode").ToString() & "  " & tmpHname

                Else
                    ' With no hcode configured, the hcode dialog is shown and then End stops the
                    ' whole process, so the program must be started again to pick up the new
                    ' setting.
                    Dim frmSetting_Hcode As New frmHcodeSetting
                    frmSetting_Hcode.ShowDialog()
                    End
                End If
            Catch ex As Exception
                ' The full exception text, including the stack trace, is shown rather than just
                ' the message.
                MessageBox.Show(ex.ToString(), "OP-PP NHSO 2554", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Looks up the hospital for a trimmed hcode and reads the trimmed "name" from the first row of
    ''' the "Table1" table. If that table has no rows, tmpHname is left unchanged.
    ''' </summary>
    Private Sub SearchHcode(ByVal strHcode As String)
        Dim mySet As DataSet = ClsBusiness.Lc_Business.FnTableHospital(strHcode.Trim())

        If mySet.Tables("Table1").Rows.Count = 0 Then
        Else
            tmpHname = mySet.Tables("Table1").Rows(0)("name").ToString().Trim()
        End If
    End Sub
    ''' <summary>
    ''' Like the menu handlers below, this creates a fresh dialog instance each time and blocks the
    ''' main window until it closes.
    ''' </summary>
    Private Sub SubMenuDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuDatabase.Click
        Dim frmSubMenuDatabase As New frmDBSetting
        frmSubMenuDatabase.ShowDialog()
    End Sub

    Private Sub SubMenuHcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuHcode.Click
        Dim frmHcode As New frmHcodeSetting
        frmHcode.ShowDialog()
    End Sub
    Private Sub SubMenuImportOP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuImportOP.Click
        Dim frmOP As New frmImportOP
        frmOP.ShowDialog()
    End Sub

    Private Sub SubMenuImportPP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuImportPP.Click
        Dim frmImportPP As New frmImportPP
        frmImportPP.ShowDialog()
    End Sub

    Private Sub SubMenuCheck18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuCheck18.Click
        ' tmpChkFrm must be set before frmChk is created; this handler uses "18", and the OP and
        ' PP handlers use "OP" and "PP".
        mdConfig.tmpChkFrm = "18"
        Dim frmCheck18 As New frmChk
        frmCheck18.ShowDialog()
    End Sub

    Private Sub SubMenuCheckOP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuCheckOP.Click
        mdConfig.tmpChkFrm = "OP"
        Dim frmCheckOP As New frmChk
        frmCheckOP.ShowDialog()
    End Sub

    Private Sub SubMenuCheckPP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuCheckPP.Click
        mdConfig.tmpChkFrm = "PP"
        Dim frmCheckPP As New frmChk
        frmCheckPP.ShowDialog()
    End Sub

    Private Sub SubMenuHospitals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuHospitals.Click
        Dim frmL As New frmL_Hospital
        frmL.ShowDialog()
    End Sub

    Private Sub SubMenuDiag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuDiag.Click
        Dim frmL As New frmL_Diag
        frmL.ShowDialog()
    End Sub

    Private Sub SubMenuProced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuProced.Click
        Dim frmL As New frmL_Proced
        frmL.ShowDialog()
    End Sub

    Private Sub SubMenuDrug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuDrug.Click
        Dim frmL As New frmL_Drug
        frmL.ShowDialog()
    End Sub

    Private Sub SubMenuErrorCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuErrorCode.Click
        Dim frmL As New frmL_ErrorCode
        frmL.ShowDialog()
    End Sub

    Private Sub SubMenuImport18Text_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuImport18Text.Click
        Dim frm18 As New frmImport18
        frm18.ShowDialog()
    End Sub

    Private Sub SubMenuImport18zip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuImport18zip.Click
        Dim frm18 As New frmImport18zip
        frm18.ShowDialog()
    End Sub

    Private Sub SubMenuExportOP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuExportOP.Click
        Dim frmEx As New frmExport
        frmEx.ShowDialog()
    End Sub

    Private Sub subMenuFileManger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles subMenuFileManger.Click
        Dim frmFm As New frmFileManage
        frmFm.ShowDialog()
    End Sub
    Private Sub SubMenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuExit.Click
        ' Closing the main form ends the program (ShutDownStyle AfterMainFormCloses).
        Me.Close()
    End Sub

    Private Sub SubMenuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubMenuAbout.Click
        ' The About box reuses the window title set at load.
        MessageBox.Show(Me.Text, "เกี่ยวกับโปรแกรม", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Class

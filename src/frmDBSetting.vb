Imports System.IO
Imports System.Xml

Public Class frmDBSetting

    Private Sub frmDBSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Read by position, as frmMain_Load does: 2 server, 3 user, 4 password, 5 port. A
            ' missing or unreadable file leaves the boxes empty.
            Dim XmlDocLoad As New XmlDocument
            XmlDocLoad.Load(ClsVariableShare.XmlConfigDbPath)
            Dim ConfigurationsList As XmlNodeList = XmlDocLoad.SelectNodes("/Configuration/Configurations/DBMS")

            txtServer.Text = ConfigurationsList(0).ChildNodes(2).InnerText
            txtUserName.Text = ConfigurationsList(0).ChildNodes(3).InnerText
            txtPassword.Text = ConfigurationsList(0).ChildNodes(4).InnerText
            txtPort.Text = ConfigurationsList(0).ChildNodes(5).InnerText
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tests the typed settings with getDB_Conn (which shows its own error) and, when it connects,
    ''' writes Config\ConfigDB.xml. Returns True when the file was written.
    ''' </summary>
    Public Function SaveSettings() As Boolean
        clsDataAccess.G_DBIPServer = txtServer.Text.Trim
        clsDataAccess.G_DBPortServer = txtPort.Text.Trim
        clsDataAccess.G_DBUserName = txtUserName.Text.Trim
        clsDataAccess.G_DBPassword = txtPassword.Text

        If clsDataAccess.Lc_DataAcc.getDB_Conn() = False Then
            Return False
        End If

        If Directory.Exists(Application.StartupPath & "\Config") = False Then
            Directory.CreateDirectory(Application.StartupPath & "\Config")
        End If

        ' The children keep the order frmMain_Load reads them by: Name, TypeDB (4 = MySql),
        ' Server, UserName, Password, Port.
        Dim XmlWrite As New XmlTextWriter(ClsVariableShare.XmlConfigDbPath, System.Text.Encoding.UTF8)
        Try
            XmlWrite.Formatting = Formatting.Indented
            XmlWrite.WriteStartDocument()
            XmlWrite.WriteStartElement("Configuration")
            XmlWrite.WriteStartElement("Configurations")
            XmlWrite.WriteStartElement("DBMS")
            XmlWrite.WriteElementString("Name", clsDataAccess.G_DBName)
            XmlWrite.WriteElementString("TypeDB", "4")
            XmlWrite.WriteElementString("Server", clsDataAccess.G_DBIPServer)
            XmlWrite.WriteElementString("UserName", clsDataAccess.G_DBUserName)
            XmlWrite.WriteElementString("Password", clsDataAccess.G_DBPassword)
            XmlWrite.WriteElementString("Port", clsDataAccess.G_DBPortServer)
            XmlWrite.WriteEndDocument()
        Finally
            XmlWrite.Close()
        End Try

        Return True
    End Function

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            If SaveSettings() = True Then
                MessageBox.Show("บันทึกเสร็จเรียบร้อยแล้ว โปรแกรมจะปิดเพื่อเข้าระบบใหม่ !!!", "ผลการทำงาน", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' frmMain does not read the settings again, so the program ends and is started anew.
                Me.Close()
                End
            End If
        Catch ex As Exception
            MessageBox.Show("มีข้อผิดพลาด ดังนี้ : " & ex.ToString, "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class

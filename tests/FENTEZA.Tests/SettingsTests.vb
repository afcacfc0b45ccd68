''' <summary>
''' The database settings form (frmDBSetting) and frmMain_Load's reading of what it writes.
''' </summary>
Public Class DBSettingTests
    Private ReadOnly configCopy As String

    ''' <summary>
    ''' ResetDatabase must run first: it points XmlConfigDbPath at a temp settings file that already
    ''' carries the test server's port, so the copy taken below starts from that. Reassigning the
    ''' path afterwards makes frmDBSetting and frmMain read and write only the copy.
    ''' </summary>
    Public Sub New()
        ResetDatabase()
        ' A copy of the shipped file, so the tests never rewrite it.
        configCopy = Path.Combine(Path.GetTempPath(), "fenteza-dbsetting-" & Guid.NewGuid().ToString("N") & ".xml")
        ' The Guid in the name makes every copy path new, so Copy never meets an existing file.
        File.Copy(ClsVariableShare.XmlConfigDbPath, configCopy)
        ClsVariableShare.XmlConfigDbPath = configCopy
    End Sub

    <Fact>
    Public Sub SavedSettingsAreWhatTheMainWindowReads()
        ' The copy points at a port nothing listens on, as when the settings form is needed.
        File.WriteAllText(configCopy, Text.RegularExpressions.Regex.Replace(File.ReadAllText(configCopy), "<Port>\d*</Port>", "<Port>1</Port>"))
        ' frmMain_Load needs this unit and its l_confighcode row to reach the status texts checked
        ' at the end.
        Exec("INSERT INTO l_hospitals (PCUCODE, NAME, PROVINCE_ID) VALUES ('04321', 'รพ.สต.ทดสอบ', '10')")
        Exec("INSERT INTO l_confighcode (hcode, province_id) VALUES ('04321', '1000')")
        Dim f As New frmDBSetting
        Dim saved As Boolean
        ' The asserts run inside Answering so any message box shown while the form loads or saves
        ' is collected. The first assert proves the form read the rewritten copy. The real port is
        ' then restored before saving.
        Dim shown = Answering(Sub()
                                  f.Show()
                                  Assert.Equal("1", f.txtPort.Text)
                                  f.txtPort.Text = DbPort
                                  ' SaveSettings is called directly, not through cmdSave, because
                                  ' the button's handler reaches End after a working connection,
                                  ' which would end the test run.
                                  saved = f.SaveSettings()
                              End Sub)
        f.Close()
        Assert.Empty(shown)
        Assert.True(saved)

        ' Blanking the five globals means the values asserted below can only come from
        ' frmMain_Load reading the file just saved, not from ResetDatabase's assignments.
        clsDataAccess.G_DBIPServer = "" : clsDataAccess.G_DBPortServer = "" : clsDataAccess.G_DBUserName = "" : clsDataAccess.G_DBPassword = "" : clsDataAccess.Lc_DataAcc.TypeDBValue = ""
        Dim m As New frmMain
        shown = Answering(Sub() m.Show())
        Assert.Empty(shown)
        ' The expected values are in the order of the array on the right: server, port, user,
        ' password, then TypeDBValue.
        Assert.Equal({"127.0.0.1", DbPort, "fenteza", "fenteza", "4"}, {clsDataAccess.G_DBIPServer, clsDataAccess.G_DBPortServer, clsDataAccess.G_DBUserName, clsDataAccess.G_DBPassword, clsDataAccess.Lc_DataAcc.TypeDBValue})
        Assert.Equal("เชื่อมต่อฐานข้อมูล MySQL ได้  ", m.ToolStripStatusLabel1.Text)
        Assert.Equal(" หน่วยบริการ : 04321  รพ.สต.ทดสอบ", m.ToolStripStatusLabel2.Text)
        m.Close()
        File.Delete(configCopy)
    End Sub

    <Fact>
    Public Sub FailedConnectionLeavesTheFileAlone()
        ' A byte-for-byte snapshot, so any rewrite of the file fails the test, even one with the
        ' same settings.
        Dim before As Byte() = File.ReadAllBytes(configCopy)
        Dim f As New frmDBSetting
        ' The Save button reaches End only after a working connection; this one fails.
        Dim shown = Answering(Sub()
                                  f.Show()
                                  ' Port 1 has nothing listening, so the connection fails and the
                                  ' handler never reaches End.
                                  f.txtPort.Text = "1"
                                  f.cmdSave.PerformClick()
                              End Sub)
        ' Exactly one message box, the failure report, is expected. Its text is not checked.
        Assert.Single(shown)
        Assert.Equal(before, File.ReadAllBytes(configCopy))
        f.Close()
        File.Delete(configCopy)
    End Sub
End Class

''' <summary>
''' The service unit form (frmHcodeSetting). Its Save reaches End once the row is stored, so only
''' a failed save is run here.
''' </summary>
Public Class HcodeSettingTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own fresh form, shown
    ''' lazily by Search.
    ''' </summary>
    Private ReadOnly f As New frmHcodeSetting

    Public Sub New()
        ResetDatabase()
        ' Province '10' resolves through l_province, which ResetDatabase leaves filled. '99' has
        ' no l_province row, so 05555 is reported as not found.
        Exec("INSERT INTO l_hospitals (PCUCODE, NAME, PROVINCE_ID) VALUES ('04321', 'รพ.สต.ทดสอบ', '10'), ('05555', 'ไม่มีจังหวัด', '99')")
    End Sub

    ''' <summary>
    ''' The form is shown only on the first call, so a later search runs against the boxes an
    ''' earlier one filled. Returns the message boxes the search raised.
    ''' </summary>
    Private Function Search(ByVal code As String) As List(Of String)
        Return Answering(Sub()
                             If Not f.Visible Then f.Show()
                             f.txtHcode.Text = code
                             f.cmdSearch.PerformClick()
                         End Sub)
    End Function

    <Fact>
    Public Sub CodeShowsUnitAndProvince()
        ' The spaces around the code still find the unit, and the box then holds "04321", so the
        ' search trims its input.
        Assert.Empty(Search(" 04321 "))
        Assert.Equal({"04321", "รพ.สต.ทดสอบ", "1000", "กรุงเทพมหานคร"}, {f.txtHcode.Text, f.txtHcodeName.Text, f.txtProvinceID.Text, f.txtProvinceName.Text})
        f.Close()
    End Sub

    <Fact>
    Public Sub WrongLengthOrUnknownCodeSaysSo()
        ' Four characters give the length message before any lookup.
        Assert.Equal({"ใส่รหัสหน่วยบริการ 5 หลัก "}, Search("0432"))
        Const notFound As String = "ไม่พบรหัสหน่วยบริการ กรุณาลองใหม่อีกครั้งหนึ่ง "
        ' An unknown code after a found one leaves none of the found unit's boxes filled.
        Search("04321")
        Assert.Equal({notFound}, Search("99999"))
        Assert.Equal({"", "", "", ""}, {f.txtHcode.Text, f.txtHcodeName.Text, f.txtProvinceID.Text, f.txtProvinceName.Text})
        ' A unit whose province is not in l_province is not found either, and every box empties.
        Assert.Equal({notFound}, Search("05555"))
        Assert.Equal({"", "", "", ""}, {f.txtHcode.Text, f.txtHcodeName.Text, f.txtProvinceID.Text, f.txtProvinceName.Text})
        f.Close()
    End Sub

    <Fact>
    Public Sub FailedSaveSaysSoAndKeepsTheStoredUnit()
        Exec("INSERT INTO l_confighcode (hcode, province_id) VALUES ('04321', '1000')")
        Search("04321")
        ' Pointing the program at port 1 makes the save's connection fail. The next test's
        ' ResetDatabase restores the port.
        clsDataAccess.G_DBPortServer = "1"
        Dim shown = Answering(Sub() f.cmdSave.PerformClick())
        ' Only the last box is checked, since others may be shown before it.
        Assert.Equal("ไม่สามารถบันทึกข้อมูล กรุณาลองใหม่ !!!", shown.Last())
        ' A single "04321" means the stored row was neither replaced nor joined by another.
        Assert.Equal("04321", Scalar("SELECT GROUP_CONCAT(hcode) FROM l_confighcode"))
        f.Close()
    End Sub
End Class

''' <summary>
''' The imported files form (frmFileManage): batches made as an import leaves them.
''' </summary>
Public Class FileManageTests
    ''' <summary>
    ''' Every batch gets one row in each of these ten tables, so Batches reports twelve fields in
    ''' all.
    ''' </summary>
    Private Shared ReadOnly MTables As String() = {"M_PERSON", "M_SERVICE", "M_DIAG", "M_PROCED", "M_DRUG", "M_EPI", "M_ANC", "M_FP", "M_MCH", "M_PP"}
    Private ReadOnly f As New frmFileManage

    Public Sub New()
        ResetDatabase()
        ' Batch 1 an OP package not yet checked, batch 2 a PP package checked (STATUS '1').
        Exec("INSERT INTO m_files_upload (ROWID, FILENAME, TYPE, TYPE_DESC, DATE_SEND) VALUES (1, 'FOP04321-1.zip', '2', 'OP Package', '11/25/2011 10:00:00'), (2, 'FPP04321-2.zip', '3', 'PP Package', '11/26/2011 10:00:00')")
        ' Only batch 2 is marked checked. Batch 1 keeps its column default, which the list shows
        ' as not checked.
        Exec("UPDATE m_files_upload SET STATUS = '1' WHERE ROWID = 2")
        For Each b As String In {"1", "2"}
            For Each t As String In MTables
                Exec("INSERT INTO " & t & " (ROWID, PCUCODE, FILENAME, STATUS) VALUES (1, '04321', @p0, '0')", b)
                ' Substring(2) drops the "M_" prefix, e.g. "M_PERSON" gives "PERSON". UPLOAD_ID
                ' ties the row to the batch's ROWID.
                Exec("INSERT INTO m_upload (FILENAME, AMOUNT, TYPE, TYPE_DESC, UPLOAD_ID, FILENAME_SEND, DATE_SEND) VALUES (@p0, 1, '2', 'OP Package', @p1, 'F.zip', '11/25/2011 10:00:00')", t.Substring(2), b)
            Next
        Next
        Assert.Empty(Answering(Sub() f.Show()))
    End Sub

    ''' <summary>
    ''' Joins twelve fields with ';': m_files_upload ROWIDs, then m_upload UPLOAD_IDs, then each M_
    ''' table's FILENAMEs. An empty table gives an empty field, so an empty database yields eleven
    ''' semicolons.
    ''' </summary>
    Private Function Batches() As String
        Dim all As New List(Of String) From {Scalar("SELECT GROUP_CONCAT(ROWID ORDER BY ROWID) FROM m_files_upload"), Scalar("SELECT GROUP_CONCAT(DISTINCT UPLOAD_ID ORDER BY UPLOAD_ID) FROM m_upload")}
        For Each t As String In MTables
            all.Add(Scalar("SELECT GROUP_CONCAT(DISTINCT FILENAME ORDER BY FILENAME) FROM " & t))
        Next
        Return String.Join(";", all)
    End Function

    <Fact>
    Public Sub ListsBatchesAndDeletesTheChosenOne()
        ' Batch 2 is listed above batch 1. Columns 0, 1, 2 and 4 hold the id, file name, type
        ' description and status text.
        Assert.Equal({"2 FPP04321-2.zip PP Package ตรวจสอบแล้ว", "1 FOP04321-1.zip OP Package ยังไม่ตรวจสอบ"},
                     f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join(" ", {0, 1, 2, 4}.Select(Function(c) i.SubItems(c).Text))))
        f.ListView1.Items(1).Selected = True
        ' Setting Selected does not run the form's click handler, so it is raised by hand.
        Raise(f.ListView1, "OnClick")
        Dim shown = Answering(Sub() f.cmdDel.PerformClick(), DialogResult.Yes)
        Assert.Equal({"ต้องการลบไฟล์ FOP04321-1.zip ใช่หรือไม่?", "ลบข้อมูลจากไฟล์ FOP04321-1.zip เรียบร้อยแล้ว"}, shown)
        ' Twelve "2"s: every table keeps batch 2's rows only.
        Assert.Equal(String.Join(";", Enumerable.Repeat("2", 12)), Batches())
        Assert.Equal({"2"}, f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        f.Close()
    End Sub

    <Fact>
    Public Sub NoChoiceWarnsAndDeleteAllEmptiesAll()
        Assert.Equal({"เลือกไฟล์ที่ต้องการลบก่อน"}, Answering(Sub() f.cmdDel.PerformClick(), DialogResult.Yes))
        Assert.Equal(String.Join(";", Enumerable.Repeat("1,2", 12)), Batches())
        ' Delete all shows three boxes, answered Yes. Their texts are not checked.
        Assert.Equal(3, Answering(Sub() f.cmdDelAll.PerformClick(), DialogResult.Yes).Count)
        Assert.Equal(New String(";"c, 11), Batches())
        Assert.Empty(f.ListView1.Items)
        f.Close()
    End Sub
End Class

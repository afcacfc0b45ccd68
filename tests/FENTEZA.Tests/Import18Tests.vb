Imports ExpTreeLib
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' The 18-file import from a text folder (frmImport18) and from a zip (frmImport18zip). Each field
''' of each file carries its own value, so reading every table back by column name also checks
''' that the tables' column order matches the file layouts the import loads by position.
''' </summary>
Public Class Import18Tests
    ''' <summary>The ten files' fields in file order (the table's columns between ROWID and FILENAME).</summary>
    Private Shared ReadOnly Layouts As New Dictionary(Of String, String) From {
        {"PERSON", "PCUCODE|CID|PID|HID|PRENAME|NAME|LNAME|HN|SEX|BIRTH|HOUSE|VILLAGE|TAMBON|AMPUR|CHANGWAT|MSTATUS|OCCUPA|RACE|NATION|RELIGION|EDUCATE|FSTATUS|FATHER|MOTHER|COUPLE|MOVEIN|DISCHAR|DDISCH|BGROUP|LABOR|VHID|TYPEAREA|D_UPDATE"},
        {"SERVICE", "PCUCODE|PID|SEQ|DATE_SERV|LOCATE|PTTYPE|INTIME|PRICE|INSTYPE|INSID|MAIN|PAY|REFERIN|REFINHOS|REFEROUT|REFOUHOS|D_UPDATE|CLINIC|SERVICE_TYPE|COST"},
        {"DIAG", "PCUCODE|PID|SEQ|DATE_SERV|DIAGTYPE|DIAGCODE|D_UPDATE|CLINIC"},
        {"PROCED", "PCUCODE|PID|SEQ|DATE_SERV|PROCED|SERVPRIC|D_UPDATE|CLINIC"},
        {"DRUG", "PCUCODE|PID|SEQ|DATE_SERV|DID|AMOUNT|DRUGPRIC|DRUGCOST|DNAME|DIDSTD|UNIT|UNIT_PACKING|D_UPDATE|CLINIC"},
        {"EPI", "PCUCODE|PID|SEQ|DATE_SERV|VCCTYPE|VCCPLACE|D_UPDATE"},
        {"ANC", "PCUCODE|PID|SEQ|DATE_SERV|APLACE|GRAVIDA|ANCNO|GA|ANCRES|D_UPDATE"},
        {"FP", "PCUCODE|PID|SEQ|DATE_SERV|FPTYPE|DID|AMOUNT|FPPLACE|D_UPDATE"},
        {"PP", "PCUCODE|PID|MPID|GRAVIDA|BDATE|BPLACE|BHOSP|BTYPE|BDOCTOR|BWEIGHT|ASPHYXIA|VITK|BCARE1|BCARE2|BCARE3|BCRES|D_UPDATE"},
        {"MCH", "PCUCODE|PID|GRAVIDA|LMP|EDC|VDRL_RS|HB_RS|HIV_RS|DATEHCT|HCT_RS|THALASS|DENTAL|TCARIES|TARTAR|GUMINF|BDATE|BRESULT|BPLACE|BHOSP|BTYPE|BDOCTOR|LBORN|SBORN|PPCARE1|PPCARE2|PPCARE3|PPRES|D_UPDATE"}}

    Public Sub New()
        ResetDatabase()
    End Sub

    ''' <summary>A field's value in the data line: its own name in lower case, but a real unit and clinic code and no PAY.</summary>
    Private Shared Function Value(ByVal field As String) As String
        Return If(field = "PCUCODE", "04321", If(field = "CLINIC", "01100", If(field = "PAY", "", field.ToLower())))
    End Function

    ''' <summary>Writes the ten files, each a header line and one data line ended by nl, into a new folder.</summary>
    Private Shared Function MakeFolder(Optional ByVal nl As String = vbLf) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "hB18-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each kv In Layouts
            File.WriteAllText(Path.Combine(dir, kv.Key & ".txt"), kv.Value & nl & String.Join("|", kv.Value.Split("|"c).Select(AddressOf Value)) & nl)
        Next
        Return dir
    End Function

    ''' <summary>Opens My Computer, then each folder down to the given one, in the tree, and selects it.</summary>
    Private Shared Sub SelectFolder(ByVal tree As ExpTree, ByVal folder As String)
        Dim tv As TreeView = tree.Controls.OfType(Of TreeView)().Single()
        Dim node As TreeNode = tv.Nodes(0)
        For Each name As String In {CShItem.strMyComputer, "/"}.Concat(folder.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries))
            node.Expand()
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
        Next
        tv.SelectedNode = node
    End Sub

    ''' <summary>
    ''' Batch 1 holds each file's data line (the header line dropped) with every field in its own
    ''' column, SERVICE's SUBCLINIC and import-time codes (the empty PAY under PAY's SE1121), and one m_upload row of count 1 a file,
    ''' as the form's list shows.
    ''' </summary>
    Private Shared Sub AssertBatch(ByVal lsvResult As ListView)
        For Each kv In Layouts
            Dim rows As DataTable = Query("SELECT * FROM M_" & kv.Key & " WHERE FILENAME = '1'")
            Assert.Equal(1, rows.Rows.Count)
            For Each field As String In kv.Value.Split("|"c)
                Assert.Equal(kv.Key & "." & field & "=" & Value(field), kv.Key & "." & field & "=" & rows.Rows(0)(field).ToString())
            Next
        Next
        Assert.Equal("011", Scalar("SELECT SUBCLINIC FROM M_SERVICE"))
        Assert.Equal("SE1105,SE1120,SE1121,SE1125,SE1127,SE1140", Scalar("SELECT CODE_ID FROM M_SERVICE"))
        Dim counts As String() = Query("SELECT CONCAT(FILENAME, '=', AMOUNT) FROM m_upload WHERE UPLOAD_ID = '1' AND TYPE = '1'").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray()
        Assert.Equal(Layouts.Keys.Select(Function(k) k & "=1").OrderBy(Function(s) s), counts.OrderBy(Function(s) s))
        Assert.Equal(counts.OrderBy(Function(s) s), lsvResult.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "=" & i.SubItems(1).Text).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub TextFolderImportsTheTenFilesAfterAskingForAMissingPerson()
        ' CRLF lines, as the unit's programs write them.
        Dim dir As String = MakeFolder(vbCrLf)
        Dim person As String = Path.Combine(dir, "PERSON.txt")
        File.Move(person, person & ".bak")
        Dim f As New frmImport18
        Dim shown = Answering(Sub()
                                  f.Show()
                                  SelectFolder(f.ExpTree1, dir)
                                  f.cmdImport.PerformClick()
                              End Sub)
        Assert.Equal({"ไฟล์ไม่ครบ ขาดไฟล์ PERSON"}, shown)
        Assert.Equal("0", Scalar("SELECT COUNT(*) FROM m_files_upload"))

        File.Move(person & ".bak", person)
        shown = Answering(Sub() f.cmdImport.PerformClick())
        Assert.Equal({"นำเข้าข้อมูลเสร็จเรียบร้อย"}, shown)
        Assert.Equal(dir, Scalar("SELECT FILENAME FROM m_files_upload WHERE ROWID = 1"))
        AssertBatch(f.lsvResult)
        Assert.True(f.Button1.Enabled)
        f.Close()
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' The list's icons are set on the thread that owns it (the check .NET makes under a debugger
    ''' is on), and a second folder then lists with its icons.
    ''' </summary>
    <Fact>
    Public Sub TextFolderListsEachFolderWithItsIcons()
        Dim dirs As String() = {MakeFolder(), MakeFolder()}
        Dim f As New frmImport18
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            f.Show()
            SelectFolder(f.ExpTree1, dirs(0))
            SelectFolder(f.ExpTree1, dirs(1))
            Application.DoEvents()
        Finally
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
        Assert.Equal(dirs(1), f.sbr1.Text)
        Assert.Equal(Enumerable.Repeat(1, 10), f.lv1.Items.Cast(Of ListViewItem)().Select(Function(i) i.ImageIndex))
        f.Close()
        Array.ForEach(dirs, Sub(d) Directory.Delete(d, True))
    End Sub

    <Theory>
    <InlineData("", vbLf)>
    <InlineData("F18/", vbCrLf)>
    Public Sub ZipImportsTheTenFilesAndOpensTheCheck(ByVal folderInZip As String, ByVal nl As String)
        Dim dir As String = MakeFolder(nl)
        Dim zip As String = dir & ".zip"
        Using z As ZipFile = ZipFile.Create(zip)
            z.BeginUpdate()
            For Each name In Layouts.Keys
                z.Add(Path.Combine(dir, name & ".txt"), folderInZip & name & ".txt")
            Next
            z.CommitUpdate()
        End Using
        Dim f As New frmImport18zip
        Dim shown = Answering(Sub()
                                  f.Show()
                                  f.cmdBrowse.PerformClick()
                                  f.cmdImport.PerformClick()
                              End Sub, onDialog:=PickFile(zip))
        Assert.Equal(Path.GetFileName(zip), f.txtFilename.Text)
        Assert.Equal({"นำเข้าข้อมูลเสร็จเรียบร้อย"}, shown)
        Assert.Equal(Path.GetFileName(zip), Scalar("SELECT FILENAME FROM m_files_upload WHERE ROWID = 1"))
        AssertBatch(f.lsvResult)

        Dim opened As Form = Nothing
        Answering(Sub() f.Button3.PerformClick(), onDialog:=Sub(d)
                                                               opened = d
                                                               d.Close()
                                                           End Sub)
        Assert.IsType(Of frmChk18)(opened)
        Assert.False(f.Visible)
        Directory.Delete(dir, True)
        File.Delete(zip)
        Directory.Delete(Path.Combine(Application.StartupPath, "Import"), True)
    End Sub

    ''' <summary>Imports the folder through frmImport18, or zipped through frmImport18zip; returns the messages shown.</summary>
    Private Shared Function Import(ByVal dir As String, ByVal zipped As Boolean) As List(Of String)
        If Not zipped Then
            Dim f As New frmImport18
            Return Answering(Sub()
                                 f.Show()
                                 SelectFolder(f.ExpTree1, dir)
                                 f.cmdImport.PerformClick()
                                 f.Close()
                             End Sub)
        End If
        WriteZip(dir & ".zip", Layouts.Keys.SelectMany(Function(k) {k & ".txt", File.ReadAllText(Path.Combine(dir, k & ".txt"))}).ToArray())
        Dim z As New frmImport18zip
        Return Answering(Sub()
                             z.Show()
                             z.cmdBrowse.PerformClick()
                             z.cmdImport.PerformClick()
                             z.Close()
                         End Sub, onDialog:=PickFile(dir & ".zip"))
    End Function

    ''' <summary>
    ''' A file that fails part way (MCH's short last line) leaves no part of the batch, so the
    ''' folder imports again once mended; SERVICE's two-character clinic code is its SUBCLINIC.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub FailedImportLeavesNothingAndTheRetryLoads(ByVal zipped As Boolean)
        Dim dir As String = MakeFolder()
        Dim service As String = Path.Combine(dir, "SERVICE.txt"), mch As String = Path.Combine(dir, "MCH.txt")
        File.WriteAllText(service, File.ReadAllText(service).Replace("|01100|", "|11|"))
        File.AppendAllText(mch, "04321|pid" & vbLf)
        Assert.StartsWith("เกิดข้อผิดพลาดในการนำเข้าข้อมูล", Import(dir, zipped).Last())
        Assert.All({"m_files_upload", "m_upload"}.Concat(Layouts.Keys.Select(Function(k) "M_" & k)), Sub(t) Assert.Equal(t & " 0", t & " " & Scalar("SELECT COUNT(*) FROM " & t)))

        File.WriteAllText(mch, File.ReadAllText(mch).Replace("04321|pid" & vbLf, ""))
        Assert.Equal({"นำเข้าข้อมูลเสร็จเรียบร้อย"}, Import(dir, zipped))
        Assert.Equal("11", Scalar("SELECT SUBCLINIC FROM M_SERVICE"))
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>A listed file gone before it is read (a link left to a removed file) fails the import, which says so.</summary>
    <Fact>
    Public Sub TextFolderImportReportsAFileGoneBeforeItIsRead()
        Dim dir As String = MakeFolder()
        File.Delete(Path.Combine(dir, "MCH.txt"))
        Process.Start("ln", "-s gone.txt " & Path.Combine(dir, "MCH.txt")).WaitForExit()
        Assert.StartsWith("เกิดข้อผิดพลาดในการนำเข้าข้อมูล", Import(dir, False).Single())
        Assert.Equal("0", Scalar("SELECT COUNT(*) FROM m_files_upload"))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub ZipImportAsksForAFileName()
        Dim f As New frmImport18zip
        Dim shown = Answering(Sub()
                                  f.Show()
                                  f.cmdImport.PerformClick()
                              End Sub)
        Assert.Equal({"โปรดระบุไฟล์ที่ต้องการนำเข้าก่อน!!!"}, shown)
        f.Close()
    End Sub
End Class

Imports ICSharpCode.SharpZipLib.Zip

Public Class ExportTests
    ' The export writes under Application.StartupPath\Export: in the test process the runner's folder.
    Private ReadOnly exportDir As String = Path.Combine(Application.StartupPath, "Export")

    Public Sub New()
        ResetDatabase()
    End Sub

    ''' <summary>
    ''' Joins each item's text and first subitem as NAME=count in list order, for example "PERSON=2
    ''' SERVICE=1", so one string comparison covers the whole list.
    ''' </summary>
    Private Shared Function Counts(ByVal lv As ListView) As String
        Return String.Join(" ", lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "=" & i.SubItems(1).Text))
    End Function

    ''' <summary>
    ''' Reads every entry into its lines, keyed by entry name including any folder prefix. Blank
    ''' lines are dropped and both CRLF and LF split, so the checks hold for either line ending.
    ''' </summary>
    Private Shared Function Entries(ByVal zipFile As String) As Dictionary(Of String, String())
        Dim d As New Dictionary(Of String, String())
        Using z As New ZipFile(zipFile)
            For Each e As ZipEntry In z
                Using r As New StreamReader(z.GetInputStream(e))
                    d(e.Name) = r.ReadToEnd().Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                End Using
            Next
        End Using
        Return d
    End Function

    <Fact>
    Public Sub ExportZipsPassedRecordsMarksThemSentAndClearsCounts()
        ' STATUS '2' rows are the ones exported. PID 7 ties this person to the service, diagnosis
        ' and PP rows below.
        Exec("INSERT INTO m_person (ROWID, PCUCODE, CID, PID, NAME, LNAME, SEX, BIRTH, FILENAME, STATUS) VALUES (1, '04321', '1100100000001', '7', 'A', 'B', '1', '19800101', 'F1', '2')")
        ' A repeated person with a quote in PID, used by no file, goes through the duplicate pass.
        Exec("INSERT INTO m_person (ROWID, PCUCODE, CID, PID, NAME, LNAME, SEX, BIRTH, FILENAME, STATUS) VALUES (2, '04321', '1100100000002', '8''', 'C', 'D', '1', '19800101', 'F1', '2'), (3, '04321', '1100100000002', '8''', 'C', 'D', '1', '19800101', 'F1', '2')")
        Exec("INSERT INTO m_service (ROWID, PCUCODE, PID, SEQ, DATE_SERV, CLINIC, FILENAME, STATUS) VALUES (1, '04321', '7', '100', '20110115', '00100', 'F1', '2')")
        ' The second diagnosis has STATUS '1', so it stays out of DIAG.txt and keeps its status.
        Exec("INSERT INTO m_diag (ROWID, PCUCODE, PID, SEQ, DATE_SERV, DIAGTYPE, DIAGCODE, CLINIC, FILENAME, STATUS) VALUES (1, '04321', '7', '100', '20110115', '1', 'J00', '00100', 'F1', '2'), (2, '04321', '7', '100', '20110115', '4', 'X99', '00100', 'F1', '1')")
        ' The PP row alone feeds the second zip, FPP, which also carries PID 7's PERSON.txt.
        Exec("INSERT INTO m_pp (ROWID, PCUCODE, PID, MPID, GRAVIDA, BDATE, FILENAME, STATUS) VALUES (1, '04321', '7', '5', '1', '20110101', 'F2', '2')")
        ' Folders already under Export are remembered so that the one the export adds can be found
        ' and removed.
        Dim before As String() = If(Directory.Exists(exportDir), Directory.GetDirectories(exportDir), New String() {})
        ' frmMain's Load puts the configured unit (l_confighcode) here; its Load reads Config\ConfigDB.xml.
        mdConfig.tmpHcode_Send = "04321"
        Dim f As New frmExport
        Try
            Answering(Sub() f.Show())
            ' Showing the form fills both count lists. The three person rows show as PERSON=2, and
            ' the STATUS '1' diagnosis is not counted.
            Assert.Equal("PERSON=2 SERVICE=1 DIAG=1 PROCED=0 DRUG=0", Counts(f.lstOp1))
            Assert.Equal("EPI=0 ANC=0 FP=0 MCH=0 PP=1", Counts(f.lsvPP))

            Assert.Empty(Answering(Sub() f.cmdExportOP.PerformClick()))

            ' Single fails unless the export added exactly one folder. Its name is the stamp
            ' repeated in both zip names and their entry folders.
            Dim made As String = Directory.GetDirectories(exportDir).Except(before).Single()
            Dim stamp As String = Path.GetFileName(made)
            Assert.Equal({"FOP_04321_" & stamp & ".zip", "FPP_04321_" & stamp & ".zip"}, Directory.GetFileSystemEntries(made).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n))
            Dim op = Entries(Path.Combine(made, "FOP_04321_" & stamp & ".zip"))
            Dim pre As String = "FOP_04321_" & stamp & "/"
            Assert.Equal({pre & "DIAG.txt", pre & "PERSON.txt", pre & "SERVICE.txt"}, op.Keys.OrderBy(Function(n) n))
            ' PERSON's 33 fields take 32 separators: nine between the ten filled fields plus 23
            ' for the empty rest. Only PID 7 is written; the duplicate rows are not.
            Assert.Equal({"PCUCODE|CID|PID|HID|PRENAME|NAME|LNAME|HN|SEX|BIRTH|HOUSE|VILLAGE|TAMBON|AMPUR|CHANGWAT|MSTATUS|OCCUPA|RACE|NATION|RELIGION|EDUCATE|FSTATUS|FATHER|MOTHER|COUPLE|MOVEIN|DISCHAR|DDISCH|BGROUP|LABOR|VHID|TYPEAREA|D_UPDATE", "04321|1100100000001|7|||A|B||1|19800101" & New String("|"c, 23)}, op(pre & "PERSON.txt"))
            ' Of SERVICE's 20 fields, only the first four and CLINIC (the 18th) are set: 3 + 14 +
            ' 2 = 19 separators.
            Assert.Equal({"PCUCODE|PID|SEQ|DATE_SERV|LOCATE|PTTYPE|INTIME|PRICE|INSTYPE|INSID|MAIN|PAY|REFERIN|REFINHOS|REFEROUT|REFOUHOS|D_UPDATE|CLINIC|SERVICE_TYPE|COST", "04321|7|100|20110115" & New String("|"c, 14) & "00100||"}, op(pre & "SERVICE.txt"))
            Assert.Equal({"PCUCODE|PID|SEQ|DATE_SERV|DIAGTYPE|DIAGCODE|D_UPDATE|CLINIC", "04321|7|100|20110115|1|J00||00100"}, op(pre & "DIAG.txt"))
            Dim pp = Entries(Path.Combine(made, "FPP_04321_" & stamp & ".zip"))
            Dim pppre As String = "FPP_04321_" & stamp & "/"
            Assert.Equal({pppre & "PERSON.txt", pppre & "PP.txt"}, pp.Keys.OrderBy(Function(n) n))
            ' PP's 17 fields take 16 separators: four within the five set values and twelve
            ' trailing.
            Assert.Equal("04321|7|5|1|20110101" & New String("|"c, 12), pp(pppre & "PP.txt")(1))
            Assert.Equal(op(pre & "PERSON.txt"), pp(pppre & "PERSON.txt"))

            ' Read in ROWID order, all three persons, the service, the first diagnosis and the PP
            ' row become '3', while the STATUS '1' diagnosis stays '1'.
            Assert.Equal("3,3,3 3 3,1 3", Scalar("SELECT CONCAT_WS(' ', (SELECT GROUP_CONCAT(STATUS ORDER BY ROWID) FROM m_person), (SELECT STATUS FROM m_service), (SELECT GROUP_CONCAT(STATUS ORDER BY ROWID) FROM m_diag), (SELECT STATUS FROM m_pp))"))
            Assert.Equal("PERSON=0 SERVICE=0 DIAG=0 PROCED=0 DRUG=0", Counts(f.lstOp1))
            Assert.Equal("EPI=0 ANC=0 FP=0 MCH=0 PP=0", Counts(f.lsvPP))
        Finally
            f.Close()
            ' Cleanup runs in Finally, so a failed assertion still closes the form and removes the
            ' folder it made.
            DeleteNewFolders(before)
        End Try
    End Sub

    Private Sub DeleteNewFolders(ByVal before As String())
        For Each d As String In If(Directory.Exists(exportDir), Directory.GetDirectories(exportDir).Except(before), New String() {})
            Directory.Delete(d, True)
        Next
        ' When no folder was there before, including when Export did not exist, the Export folder
        ' itself is removed too.
        If before.Length = 0 AndAlso Directory.Exists(exportDir) Then Directory.Delete(exportDir, True)
    End Sub

    ' A query that fails in the duplicate pass (ROWID) or in writing PERSON.txt (VHID) is shown,
    ' and the export stops: nothing is zipped or marked sent.
    <Theory>
    <InlineData("ROWID")>
    <InlineData("VHID")>
    Public Sub ExportStopsAndTellsWhenAQueryFails(ByVal column As String)
        Exec("INSERT INTO m_person (ROWID, PCUCODE, CID, PID, NAME, LNAME, SEX, BIRTH, FILENAME, STATUS) VALUES (1, '04321', '1100100000001', '7', 'A', 'B', '1', '19800101', 'F1', '2')")
        Exec("INSERT INTO m_service (ROWID, PCUCODE, PID, SEQ, DATE_SERV, CLINIC, FILENAME, STATUS) VALUES (1, '04321', '7', '100', '20110115', '00100', 'F1', '2')")
        Dim before As String() = If(Directory.Exists(exportDir), Directory.GetDirectories(exportDir), New String() {})
        mdConfig.tmpHcode_Send = "04321"
        Dim f As New frmExport
        ' The rename comes after the form is built but before it is shown. The Finally renames it
        ' back so later tests see the usual table.
        Exec("ALTER TABLE m_person RENAME COLUMN " & column & " TO " & column & "_X")
        Try
            Answering(Sub() f.Show())
            Dim titles As New List(Of String)
            Answering(Sub() f.cmdExportOP.PerformClick(), titles:=titles)
            ' The titles list gathers each shown message's title; exactly one, Error002, must
            ' appear.
            Assert.Equal({"Error002"}, titles)
            ' The export still makes its stamped folder, so Single holds, but that folder must
            ' hold no zip.
            Assert.Empty(Directory.GetFiles(Directory.GetDirectories(exportDir).Except(before).Single(), "*.zip"))
            ' Both rows keep STATUS '2', so nothing was marked sent.
            Assert.Equal("2 2", Scalar("SELECT CONCAT_WS(' ', (SELECT STATUS FROM m_person), (SELECT STATUS FROM m_service))"))
        Finally
            Exec("ALTER TABLE m_person RENAME COLUMN " & column & "_X TO " & column)
            f.Close()
            DeleteNewFolders(before)
        End Try
    End Sub

    <Fact>
    Public Sub BrowsingARowWithAnEmptyFieldResetsTheCursor()
        ' MSTATUS is left NULL: the fill stops on it with a message.
        Exec("INSERT INTO m_person (ROWID, PCUCODE, CID, PID, NAME, LNAME, SEX, BIRTH, FILENAME, STATUS) VALUES (1, '04321', '1100100000001', '7', 'A', 'B', '1', '19800101', 'F1', '2')")
        Dim f As New frmExport
        Answering(Sub() f.Show())
        f.lstOp1.Items(0).Selected = True
        ' Exactly one message must appear when the clicked row is filled in.
        Assert.Single(Answering(Sub() Raise(f.lstOp1, "OnClick")))
        ' Cursor.Current is read after that message, so a wait cursor set for the fill must not
        ' outlast it.
        Assert.Same(Cursors.Default, Cursor.Current)
        f.Close()
    End Sub

    <Fact>
    Public Sub ExportWithNothingWaitingWarnsAndWritesNothing()
        ' The only row has STATUS '1', so nothing is waiting.
        Exec("INSERT INTO m_service (ROWID, PCUCODE, PID, SEQ, DATE_SERV, CLINIC, FILENAME, STATUS) VALUES (1, '04321', '7', '100', '20110115', '00100', 'F1', '1')")
        Dim existed As Boolean = Directory.Exists(exportDir)
        Dim f As New frmExport
        Answering(Sub() f.Show())
        Assert.Equal({"ไม่มีข้อมูลที่จะจัดส่ง สปสช."}, Answering(Sub() f.cmdExportOP.PerformClick()))
        ' Export must not be created if it was absent, nor removed if it was there.
        Assert.Equal(existed, Directory.Exists(exportDir))
        Assert.Equal("1", Scalar("SELECT STATUS FROM m_service"))
        f.Close()
    End Sub
End Class

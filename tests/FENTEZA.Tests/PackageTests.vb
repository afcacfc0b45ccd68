''' <summary>
''' OP and PP packages: import (frmImportOP, frmImportPP) and check (frmChk -> frmChkOP, frmChkPP).
''' The text files fill the M_ tables by column position, so each line below is written in the
''' column order of its table.
''' </summary>
Public Class PackageTests
    Private Const Done As String = "นำเข้าข้อมูลเสร็จเรียบร้อย"
    Private Const BadName As String = "รูปแบบไฟล์ไม่ถูกต้อง กรุณาตรวจสอบไฟล์ที่นำเข้า!!!"

    Public Sub New()
        ResetDatabase()
        Exec("INSERT INTO l_hospitals (PCUCODE, NAME) VALUES ('04321', 'รพ.สต.ทดสอบ')")
    End Sub

    <Fact>
    Public Sub ImportOPLoadsTheFilesUnderANewBatch()
        Exec("INSERT INTO m_files_upload (ROWID, FILENAME, TYPE, STATUS) VALUES (41, 'FOP-old', '2', '1')")
        Dim zip As String = Package("FOP", "PERSON", Person("P1", "1", "2") & vbLf & Person("P2", "2", "3"),
                                    "SERVICE", Service("P1", "S1", "20110115"), "DIAG", Diag("P1", "S1", "20110115"),
                                    "PROCED", "04321|P1|S1|20110115|8938|0.00|20110115|10100",
                                    "DRUG", "04321|P1|S1|20110115|D1|1|10.00|5.00|Para|100000000000000000000001|TAB|1|20110115|10100")
        Dim f As New frmImportOP
        Assert.Equal({Done}, Import(f, f.cmdBrowse, f.cmdImport, zip))
        Assert.Equal(Path.GetFileName(zip) & " 2", Scalar("SELECT CONCAT(FILENAME, ' ', TYPE) FROM m_files_upload WHERE ROWID = 42"))
        ' SEX 3 is the only fault: PE1107 on P2, every other row passes its import checks.
        Assert.Equal({"P1 0 ", "P2 1 PE1107"}, Rows("SELECT PID, STATUS, CODE_ID FROM m_person WHERE FILENAME = '42' ORDER BY PID"))
        Assert.Equal({"SERVICE 0 101", "DIAG 0 J00", "PROCED 0 8938", "DRUG 0 100000000000000000000001"},
                     Rows("SELECT 'SERVICE', STATUS, SUBCLINIC FROM m_service WHERE FILENAME = '42' UNION ALL SELECT 'DIAG', STATUS, DIAGCODE FROM m_diag WHERE FILENAME = '42' " &
                          "UNION ALL SELECT 'PROCED', STATUS, PROCED FROM m_proced WHERE FILENAME = '42' UNION ALL SELECT 'DRUG', STATUS, DIDSTD FROM m_drug WHERE FILENAME = '42'"))
        Assert.Equal({"DIAG 1", "DRUG 1", "PERSON 2", "PROCED 1", "SERVICE 1"}, Listed(f.lsvResult).OrderBy(Function(s) s))
        Assert.Equal("3", Scalar("SELECT COUNT(*) FROM m_upload WHERE TYPE = 'B' AND UPLOAD_ID = '42'"))
        Assert.True(f.Button3.Enabled)
        f.Close()
    End Sub

    ''' <summary>
    ''' A SERVICE row with a two-character clinic code and no PAY loads, flagged with the clinic's
    ''' and PAY's codes; CRLF lines (as the unit's programs write them) leave no CR in a last field.
    ''' </summary>
    <Fact>
    Public Sub ImportOPLoadsCrlfLinesAShortClinicAndAnEmptyPay()
        Dim f As New frmImportOP
        Assert.Equal({Done}, Import(f, f.cmdBrowse, f.cmdImport, Package("FOP", "PERSON", Person("P1", "1", "2") & vbCr,
                     "SERVICE", Service("P1", "S1", "20110115").Replace("|04321|0.00|", "|04321||").Replace("|10100|", "|11|") & vbCr, "DIAG", Diag("P1", "S1", "20110115") & vbCr)))
        Assert.Equal({"20110115 11 SE1106,SE1121 0.00"}, Rows("SELECT p.D_UPDATE, s.SUBCLINIC, s.CODE_ID, s.COST FROM m_person p, m_service s"))
        f.Close()
    End Sub

    <Fact>
    Public Sub ImportPPLoadsTheFilesUnderANewBatch()
        ' CRLF lines, as the unit's programs write them.
        Dim zip As String = Package("FPP", "PERSON", Person("P1", "1", "2") & vbCr,
                                    "EPI", "04321|P1|S1|20110115|010|04321|20110115" & vbCr,
                                    "ANC", "04321|P1|S1|20110115|04321|1|1|20|3|20110115" & vbCr,
                                    "FP", "04321|P1|S1|20110115|1|D1|1|04321|20110115" & vbCr,
                                    "MCH", "04321|P1|1|20100501|20110205|1|1|1|20100601|35|1|1|0|0|0|20110201|1|1|04321|1|1|1|0|20110205|||1|20110215" & vbCr,
                                    "PP", PP("P1", "20110205") & vbCr)
        Dim f As New frmImportPP
        Assert.Equal({Done}, Import(f, f.cmdBrowse, f.cmdImport, zip))
        Assert.Equal(Path.GetFileName(zip) & " 3", Scalar("SELECT CONCAT(FILENAME, ' ', TYPE) FROM m_files_upload WHERE ROWID = 1"))
        ' ANCRES 3 is the only fault.
        Assert.Equal({"PERSON 0 ", "EPI 0 010", "ANC 1 AN3142", "FP 0 04321", "MCH 0 20110205", "PP 0 3000"},
                     Rows("SELECT 'PERSON', STATUS, CODE_ID FROM m_person WHERE FILENAME = '1' UNION ALL SELECT 'EPI', STATUS, VCCTYPE FROM m_epi WHERE FILENAME = '1' " &
                          "UNION ALL SELECT 'ANC', STATUS, CODE_ID FROM m_anc WHERE FILENAME = '1' UNION ALL SELECT 'FP', STATUS, FPPLACE FROM m_fp WHERE FILENAME = '1' " &
                          "UNION ALL SELECT 'MCH', STATUS, PPCARE1 FROM m_mch WHERE FILENAME = '1' UNION ALL SELECT 'PP', STATUS, BWEIGHT FROM m_pp WHERE FILENAME = '1'"))
        Assert.Equal({"20110115", "20110215"}, Rows("SELECT DISTINCT D_UPDATE FROM (SELECT D_UPDATE FROM m_person UNION ALL SELECT D_UPDATE FROM m_epi UNION ALL SELECT D_UPDATE FROM m_anc " &
                                                    "UNION ALL SELECT D_UPDATE FROM m_fp UNION ALL SELECT D_UPDATE FROM m_mch UNION ALL SELECT D_UPDATE FROM m_pp) t ORDER BY 1"))
        Assert.Equal({"ANC 1", "EPI 1", "FP 1", "MCH 1", "PERSON 1", "PP 1"}, Listed(f.lsvResult).OrderBy(Function(s) s))
        Assert.True(f.Button3.Enabled)
        f.Close()
    End Sub

    ''' <summary>A file that fails part way (a short line after PERSON is saved) leaves no part of its batch.</summary>
    <Fact>
    Public Sub ImportLeavesNothingOfAFailedPackage()
        Dim op As New frmImportOP, pp As New frmImportPP
        Assert.StartsWith("เกิดข้อผิดพลาดในการนำเข้าข้อมูล", Import(op, op.cmdBrowse, op.cmdImport, Package("FOP", "PERSON", Person("P1", "1", "2"),
                          "SERVICE", Service("P1", "S1", "20110115"), "DIAG", "04321|P1")).Last())
        Assert.StartsWith("เกิดข้อผิดพลาดในการนำเข้าข้อมูล", Import(pp, pp.cmdBrowse, pp.cmdImport, Package("FPP", "PERSON", Person("P1", "1", "2"), "EPI", "04321|P1")).Last())
        Assert.Equal({"0 0 0 0"}, Rows("SELECT (SELECT COUNT(*) FROM m_files_upload), (SELECT COUNT(*) FROM m_upload), (SELECT COUNT(*) FROM m_person), (SELECT COUNT(*) FROM m_service)"))
        op.Close()
        pp.Close()
    End Sub

    <Fact>
    Public Sub ImportRefusesAPackageOfTheWrongName()
        Dim op As New frmImportOP, pp As New frmImportPP
        Assert.Equal({BadName}, Import(op, op.cmdBrowse, op.cmdImport, Package("FPP", "PERSON", Person("P1", "1", "2"))))
        Assert.Equal({BadName}, Import(pp, pp.cmdBrowse, pp.cmdImport, Package("FOP", "PERSON", Person("P1", "1", "2"))))
        Assert.Equal("0", Scalar("SELECT COUNT(*) FROM m_files_upload"))
        op.Close()
        pp.Close()
    End Sub

    <Fact>
    Public Sub ImportRefusesAnIncompleteOrRepeatedPackage()
        Dim f As New frmImportOP
        Assert.Equal({"ไฟล์ไม่ครบ ขาดไฟล์ SERVICE"}, Import(f, f.cmdBrowse, f.cmdImport, Package("FOP", "PERSON", Person("P1", "1", "2"), "DIAG", Diag("P1", "S1", "20110115"))))
        Assert.Equal("0", Scalar("SELECT COUNT(*) FROM m_files_upload"))
        ' An earlier batch not yet checked (STATUS 0) blocks any new import.
        Exec("INSERT INTO m_files_upload (ROWID, FILENAME, TYPE, STATUS) VALUES (1, 'FOP-old', '2', '0')")
        Assert.Equal({"ไม่สามารถนำเข้าได้เนื่องจากมีการนำเข้าไฟล์นี้แล้วหรือยังมีไฟล์ที่ยังไม่ตรวจสอบ!!!"}, Answering(Sub() f.cmdImport.PerformClick()))
        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM m_files_upload"))
        f.Close()
    End Sub

    <Fact>
    Public Sub CheckOPMarksTheBatchAndExplainsEachRecord()
        Exec("INSERT INTO l_clinic (CLINIC_CODE) VALUES ('101')")
        Exec("INSERT INTO l_icd10 (CODE, CHK_ICD, AGEDUSE) VALUES ('J00', 'N', 'N')")
        Exec("INSERT INTO l_error_code (CODE_ID, `EXPLAIN`, REMARK) VALUES ('OP9205', 'วันที่ให้บริการไม่อยู่ในปีงบประมาณ', 'แก้ไขวันที่')")
        Dim f As New frmImportOP
        Assert.Equal({Done}, Import(f, f.cmdBrowse, f.cmdImport, Package("FOP", "PERSON", Person("P1", "1", "2") & vbLf & Person("P2", "2", "2"),
                     "SERVICE", Service("P1", "S1", "20110115") & vbLf & Service("P2", "S2", "20090115"),
                     "DIAG", Diag("P1", "S1", "20110115") & vbLf & Diag("P2", "S2", "20090115"))))
        f.Close()
        ' S2 lies outside the date window (OP9205); its DIAG row then loses its service (DX9200).
        Assert.Equal({"PERSON 2 0 100.00", "SERVICE 2 1 50.00", "DIAG 2 1 50.00",
                      "P2 OP9205", "OP9205 วันที่ให้บริการไม่อยู่ในปีงบประมาณ แก้ไขวันที่", "P1 ", "1"}, CheckFirstBatch("OP", "SERVICE"))
        Assert.Equal({"1", "S1 2", "S2 1"}, Rows("SELECT STATUS FROM m_files_upload").Concat(Rows("SELECT SEQ, STATUS FROM m_service ORDER BY SEQ")))
    End Sub

    <Fact>
    Public Sub CheckPPMarksTheBatchAndExplainsEachRecord()
        Exec("INSERT INTO l_error_code (CODE_ID, `EXPLAIN`, REMARK) VALUES ('PP9205', 'วันที่ดูแลหลังคลอดไม่อยู่ในปีงบประมาณ', 'แก้ไขวันที่')")
        Dim f As New frmImportPP
        Assert.Equal({Done}, Import(f, f.cmdBrowse, f.cmdImport, Package("FPP", "PERSON", Person("P1", "1", "2") & vbLf & Person("P2", "2", "2"),
                     "PP", PP("P1", "20110205") & vbLf & PP("P2", "20090205"))))
        f.Close()
        Assert.Equal({"PERSON 2 0 100.00", "PP 2 1 50.00",
                      "P2 PP9205", "PP9205 วันที่ดูแลหลังคลอดไม่อยู่ในปีงบประมาณ แก้ไขวันที่", "P1 ", "1"}, CheckFirstBatch("PP", "PP"))
        Assert.Equal({"1", "P1 2", "P2 1"}, Rows("SELECT STATUS FROM m_files_upload").Concat(Rows("SELECT PID, STATUS FROM m_pp ORDER BY PID")))
    End Sub

    <Fact>
    Public Sub CheckOPMarksDuplicatesWithinAndAcrossBatches()
        Exec("INSERT INTO l_clinic (CLINIC_CODE) VALUES ('101')")
        Exec("INSERT INTO l_icd10 (CODE, CHK_ICD, AGEDUSE) VALUES ('J00', 'N', 'N')")
        ' An earlier, checked batch already holds the service S'2.
        Exec("INSERT INTO m_files_upload (ROWID, FILENAME, TYPE, STATUS) VALUES (41, 'FOP-old', '2', '1')")
        Exec("INSERT INTO m_service (ROWID, PCUCODE, PID, SEQ, DATE_SERV, CLINIC, FILENAME, STATUS) VALUES (0, '04321', 'P1', 'S''2', '20110115', '10100', '41', '2')")
        Dim f As New frmImportOP
        Assert.Equal({Done}, Import(f, f.cmdBrowse, f.cmdImport, Package("FOP", "PERSON", Person("P1", "1", "2"),
                     "SERVICE", Service("P1", "S'1", "20110115") & vbLf & Service("P1", "S'1", "20110115") & vbLf & Service("P1", "S'2", "20110115"),
                     "DIAG", Diag("P1", "S'1", "20110115") & vbLf & Diag("P1", "S'2", "20110115"))))
        f.Close()
        ' The second S'1 repeats the first in this batch, S'2 repeats the earlier batch's: each later row alone is marked.
        Assert.Equal({"PERSON 1 0 100.00", "SERVICE 3 2 33.33", "DIAG 2 0 100.00", "P1 OP9299", "P1 OP9299", "P1 ", "1"}, CheckFirstBatch("OP", "SERVICE"))
        Assert.Equal({"0 S'2 2", "1 S'1 2", "2 S'1 1", "3 S'2 1"}, Rows("SELECT ROWID, SEQ, STATUS FROM m_service ORDER BY ROWID"))
    End Sub

    <Fact>
    Public Sub CheckPPMarksDuplicatesWithinAndAcrossBatches()
        ' An earlier, checked batch already holds P3's record.
        Exec("INSERT INTO m_files_upload (ROWID, FILENAME, TYPE, STATUS) VALUES (1, 'FPP-old', '3', '1')")
        Exec("INSERT INTO m_pp (ROWID, PCUCODE, PID, GRAVIDA, FILENAME, STATUS) VALUES (5, '04321', 'P3', '1', '1', '2')")
        Dim f As New frmImportPP
        Assert.Equal({Done}, Import(f, f.cmdBrowse, f.cmdImport, Package("FPP", "PERSON", Person("P1", "1", "2") & vbLf & Person("P3", "3", "2"),
                     "PP", PP("P1", "20110205") & vbLf & PP("P1", "20110205") & vbLf & PP("P3", "20110205"))))
        f.Close()
        ' Rows 6 and 7 repeat P1 in this batch, row 8 repeats the earlier batch's row 5: each later row alone is marked.
        Assert.Equal({"PERSON 2 0 100.00", "PP 3 2 33.33"}, CheckFirstBatch("PP", "PP").Take(2))
        Assert.Equal({"5 2", "6 2", "7 1", "8 1"}, Rows("SELECT ROWID, STATUS FROM m_pp ORDER BY ROWID"))
    End Sub

    ' --- data: one line a record, in the column order of the M_ table ---

    Private Function Person(ByVal pid As String, ByVal n As String, ByVal sex As String) As String
        Return "04321|110000000000" & n & "|" & pid & "|1|003|Name" & n & "|Last|HN" & n & "|" & sex &
               "|19800101|1|01|01|01|10|2|001|099|099|01|1|1|||||9||1|||1|20110115"
    End Function

    Private Function Service(ByVal pid As String, ByVal seq As String, ByVal dateServ As String) As String
        Return "04321|" & pid & "|" & seq & "|" & dateServ & "|1|1|1|100.00|1|x|04321|0.00|0||0||20110115|10100|1|0.00"
    End Function

    Private Function Diag(ByVal pid As String, ByVal seq As String, ByVal dateServ As String) As String
        Return "04321|" & pid & "|" & seq & "|" & dateServ & "|1|J00|20110115|10100"
    End Function

    Private Function PP(ByVal pid As String, ByVal bcare1 As String) As String
        Return "04321|" & pid & "|M1|1|20110201|1|04321|1|1|3000|0|1|" & bcare1 & "|||1|20110215"
    End Function

    ''' <summary>
    ''' Opens the first batch listed in frmChk for this kind ("OP"/"PP"), runs its check, lists
    ''' ListView1 (file, count, failed, pass rate), then for the failing and the passing filter the
    ''' file's records and the first record's explanations; ends with the batch's STATUS in
    ''' frmChk after the check form closes. Message boxes shown are listed first.
    ''' </summary>
    Private Function CheckFirstBatch(ByVal kind As String, ByVal file As String) As List(Of String)
        mdConfig.tmpChkFrm = kind
        Dim r As New List(Of String)
        Dim f As New frmChk
        Answering(Sub() f.Show())
        f.ListView1.Items(0).Selected = True
        r.AddRange(Answering(Sub() Raise(f.ListView1, "OnClick"), onDialog:=
            Sub(d)
                Try
                    Dim ctl = Function(name As String) d.Controls.Find(name, True)(0)
                    r.AddRange(Answering(Sub() DirectCast(ctl("cmdCheck"), Button).PerformClick()))
                    r.AddRange(Listed(DirectCast(ctl("ListView1"), ListView), 4))
                    For Each index As Integer In {0, 1}
                        r.AddRange(Browse(DirectCast(ctl("ListView1"), ListView), DirectCast(ctl("cboSelect"), ComboBox), file, index,
                                          DirectCast(ctl("ListView2"), ListView), DirectCast(ctl("ListView3"), ListView)))
                    Next
                Catch ex As Exception
                    r.Add(ex.ToString())
                End Try
                d.Close()
            End Sub))
        r.Add(f.ListView1.Items(0).SubItems(1).Text)
        f.Close()
        Return r
    End Function

    ''' <summary>
    ''' Writes prefix + 21 characters + ".zip" (28 characters) holding one folder named by its
    ''' first 24 characters, with the given (name, text) pairs as NAME.txt files.
    ''' </summary>
    Private Function Package(ByVal prefix As String, ByVal ParamArray nameText() As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "fenteza-pkg-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim folder As String = prefix & "043212011011500000" & "001"
        Dim zip As String = Path.Combine(dir, folder & ".zip")
        WriteZip(zip, nameText.Select(Function(t, i) If(i Mod 2 = 0, folder & "/" & t & ".txt", t & vbLf)).ToArray())
        Return zip
    End Function

    ''' <summary>
    ''' Chooses the zip in the form's file dialog as a user does, then clicks import; returns the
    ''' message boxes shown.
    ''' </summary>
    Private Function Import(ByVal f As Form, ByVal browseButton As Button, ByVal importButton As Button, ByVal zip As String) As List(Of String)
        Answering(Sub() f.Show())
        Answering(Sub() browseButton.PerformClick(), onDialog:=PickFile(zip))
        Return Answering(Sub() importButton.PerformClick())
    End Function

    ''' <summary>
    ''' Picks a filter and clicks a file in ListView1, then clicks the first record listed; returns
    ''' each record's PID and code column, then the explanations shown.
    ''' </summary>
    Private Function Browse(ByVal files As ListView, ByVal filter As ComboBox, ByVal file As String, ByVal index As Integer, ByVal records As ListView, ByVal codes As ListView) As List(Of String)
        filter.SelectedIndex = index
        files.SelectedItems.Clear()
        files.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = file).Selected = True
        Raise(files, "OnClick")
        Dim r As List(Of String) = records.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(4).Text & " " & i.SubItems(2).Text).ToList()
        If records.Items.Count > 0 Then
            records.Items(0).Selected = True
            Raise(records, "OnClick")
        End If
        r.AddRange(Listed(codes, 3))
        Return r
    End Function

    Private Function Listed(ByVal lv As ListView, Optional ByVal cols As Integer = 2) As List(Of String)
        Return lv.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Take(cols).Select(Function(s) s.Text))).ToList()
    End Function

    Private Function Rows(ByVal sql As String) As List(Of String)
        Return Query(sql).Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) v.ToString()))).ToList()
    End Function
End Class

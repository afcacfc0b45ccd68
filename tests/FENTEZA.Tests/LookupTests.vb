''' <summary>
''' Drives the five lookup forms, each built from its name, through importing its reference file
''' from a zip into its table, then listing and searching it. It also covers the ways an import is
''' refused: a cancelled dialog, a picked file that is not a zip, a zip lacking the expected entry,
''' and a cut-short archive. Each test starts from a reset database, counts rows with Scalar and
''' checks the messages Answering returns. Unzipping writes under an Import folder, so the tests
''' note whether that folder existed and clean up to match.
''' </summary>
Public Class LookupTests
    ' The forms unzip into Application.StartupPath\Import: in the test process the runner's folder.
    Private ReadOnly importDir As String = Path.Combine(Application.StartupPath, "Import")

    Public Sub New()
        ResetDatabase()
    End Sub

    ''' <summary>
    ''' Joins the item texts with spaces, for example "J00" when a search leaves one row.
    ''' </summary>
    Private Shared Function Texts(ByVal lv As ListView) As String
        Return String.Join(" ", lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
    End Function

    ' Each form imports its file from a zip (dropping the header line where it deletes one, passing
    ' over a truncated last line, storing no carriage return), lists the table and searches it, and
    ' imports it again from a folder that holds a folder of its own.
    <Theory>
    <InlineData("frmL_Hospital", "l_hospitals", "HOSPITALS.txt", "PCUCODE|NAME|PROVINCE_ID|AMPUR_ID|TAMBON_ID|HOSP_TYPE" & vbCrLf & "04321|A|10|01|01|8" & vbCrLf & "04322|B|10|01|02|8" & vbCrLf, "B", "04322")>
    <InlineData("frmL_Diag", "l_icd10", "ICD10_OP.txt", "CODE|DESC_R|WHO|10TM|10TMD|SEX|AGEMIN|AGEMAX|AGEDMIN|NOTE|SCORE_0|SCORE_1" & vbCrLf & "J00|Cold|Y|Y|N|0|0|200|0||1|1" & vbCrLf & "A09|Diarrhoea|Y|Y|N|0|0|200|0||1|1" & vbCrLf, "cold", "J00")>
    <InlineData("frmL_Proced", "l_icd9", "ICD9_OP.txt", "NO|CODE|DESC_R|ICD10_ORI|OTHAI|ODATE" & vbCrLf & "1|9059|Suture|Y|N|20100101" & vbCrLf & "2|8703|Xray|Y|N|20100101" & vbCrLf, "8703", "8703")>
    <InlineData("frmL_Drug", "l_drugs", "DRUGS.txt", "STD_CODE|TRADENAME|DRUGNAME|STRENGTH|UNIT|DGDSFNM|COMP" & vbCrLf & "101|Para|Paracetamol|500 mg|tab|TABLET|GPO" & vbCrLf & "102|Amox|Amoxicillin|250 mg|cap|CAPSULE|GPO" & vbCrLf, "Amox", "102")>
    <InlineData("frmL_ErrorCode", "l_error_code", "ErrorCode.txt", "E01|No PID|Fill PID" & vbCrLf & "E02|No SEQ|Fill SEQ" & vbCrLf, "E02", "E02")>
    Public Sub ImportListAndSearch(ByVal form As String, ByVal table As String, ByVal entry As String, ByVal lines As String, ByVal search As String, ByVal found As String)
        Dim tmp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(tmp)
        Dim zipFile As String = Path.Combine(tmp, "lookup.zip")
        ' Each data set holds two full rows and, except ErrorCode, a header line, so the expected
        ' count of 2 also proves the appended "X|Y" line was not loaded.
        WriteZip(zipFile, entry, lines & "X|Y")
        Dim existed As Boolean = Directory.Exists(importDir)
        ' The form is looked up by name in the FENTEZA namespace, so one theory covers all five
        ' forms. ctl then finds a control by name at any depth and fails unless exactly one
        ' matches.
        Dim f As Form = CType(Activator.CreateInstance(GetType(frmMain).Assembly.GetType("FENTEZA." & form)), Form)
        Dim ctl = Function(name As String) f.Controls.Find(name, True).Single()
        Try
            Answering(Sub() f.Show())
            Assert.Equal({"นำเข้าข้อมูลเสร็จเรียบร้อย จำนวน 2 รายการ"}, Answering(Sub() CType(ctl("cmdInput"), Button).PerformClick(), DialogResult.OK, PickFile(zipFile)))
            Assert.Equal("2", Scalar("SELECT COUNT(*) FROM " & table))
            ' The source lines end in CRLF, so a leftover carriage return would show up in the
            ' joined values of any column.
            Assert.DoesNotContain(vbCr, String.Join("|", Query("SELECT * FROM " & table).Rows.Cast(Of DataRow)().SelectMany(Function(r) r.ItemArray)))
            Assert.Equal(2, CType(ctl("ListView1"), ListView).Items.Count)
            Assert.Equal("จำนวนข้อมูล 2 รายการ", ctl("lblAmount").Text)
            ctl("txtSearch").Text = search
            ' Searching shows no message, and the list narrows to the matching row: "cold" finds
            ' J00, whose DESC_R is "Cold".
            Assert.Empty(Answering(Sub() CType(ctl("cmdSearch"), Button).PerformClick()))
            Assert.Equal(found, Texts(CType(ctl("ListView1"), ListView)))
            ' The second zip nests the entry under A/ beside a deeper A/B folder and has no
            ' cut-short line, and the import still counts 2.
            WriteZip(zipFile, "A/" & entry, lines, "A/B/readme.txt", "")
            Assert.Equal({"นำเข้าข้อมูลเสร็จเรียบร้อย จำนวน 2 รายการ"}, Answering(Sub() CType(ctl("cmdInput"), Button).PerformClick(), DialogResult.OK, PickFile(zipFile)))
        Finally
            f.Close()
            Directory.Delete(tmp, True)
            ' If Import already existed, only the unzipped A folder and entry are removed;
            ' otherwise the whole Import folder is deleted.
            If existed AndAlso Directory.Exists(Path.Combine(importDir, "A")) Then Directory.Delete(Path.Combine(importDir, "A"), True)
            If existed Then File.Delete(Path.Combine(importDir, entry)) Else Directory.Delete(importDir, True)
        End Try
    End Sub

    ' Cancelling the file dialog leaves the table as it was.
    <Theory>
    <InlineData("frmL_Hospital", "l_hospitals")>
    <InlineData("frmL_Diag", "l_icd10")>
    <InlineData("frmL_Proced", "l_icd9")>
    <InlineData("frmL_Drug", "l_drugs")>
    <InlineData("frmL_ErrorCode", "l_error_code")>
    Public Sub CancelledPickImportsNothing(ByVal form As String, ByVal table As String)
        ' One row already in the table is the baseline: a count of 1 afterwards shows nothing was
        ' cleared or added.
        Exec("INSERT INTO " & table & " (FILENAME) VALUES ('')")
        Dim f As Form = CType(Activator.CreateInstance(GetType(frmMain).Assembly.GetType("FENTEZA." & form)), Form)
        Answering(Sub() f.Show())
        ' The dialog is answered by clicking its Cancel button, and no message may follow.
        Assert.Empty(Answering(Sub() CType(f.Controls.Find("cmdInput", True).Single(), Button).PerformClick(), DialogResult.OK, Sub(d) d.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Cancel").PerformClick()))
        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM " & table))
        f.Close()
    End Sub

    ' The dialog lists zip files at first; a picked file that is no zip is reported and leaves the
    ' table as it was.
    <Theory>
    <InlineData("frmL_Hospital", "l_hospitals")>
    <InlineData("frmL_Diag", "l_icd10")>
    <InlineData("frmL_Proced", "l_icd9")>
    <InlineData("frmL_Drug", "l_drugs")>
    <InlineData("frmL_ErrorCode", "l_error_code")>
    Public Sub PickedTextFileIsReported(ByVal form As String, ByVal table As String)
        Dim tmp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(tmp)
        ' The folder holds both a text file and a zip, so the dialog's first listing shows whether
        ' it filters to zips.
        File.WriteAllText(Path.Combine(tmp, "a.txt"), "E01|No PID|Fill PID")
        WriteZip(Path.Combine(tmp, "b.zip"), "a.txt", "")
        Exec("INSERT INTO " & table & " (FILENAME) VALUES ('')")
        Dim existed As Boolean = Directory.Exists(importDir)
        Dim listed As String = Nothing
        Dim f As Form = CType(Activator.CreateInstance(GetType(frmMain).Assembly.GetType("FENTEZA." & form)), Form)
        Answering(Sub() f.Show())
        Dim shown = Answering(Sub() CType(f.Controls.Find("cmdInput", True).Single(), Button).PerformClick(), DialogResult.OK,
                              Sub(d)
                                  ' The dialog is given the folder and messages are pumped so its
                                  ' list fills. The listing is read, and then the text file is
                                  ' picked.
                                  PickFile(tmp)(d)
                                  Application.DoEvents()
                                  listed = Texts(d.Controls.OfType(Of ListView)().Single())
                                  PickFile(Path.Combine(tmp, "a.txt"))(d)
                              End Sub)
        f.Close()
        Directory.Delete(tmp, True)
        If Not existed Then Directory.Delete(importDir, True)
        ' Only b.zip is listed, although a.txt sits beside it.
        Assert.Equal("b.zip", listed)
        Assert.Single(shown)
        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM " & table))
    End Sub

    <Fact>
    Public Sub ZipWithoutTheFileSaysWhichIsMissing()
        Dim zipFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".zip")
        ' The zip holds only OTHER.txt, so frmL_Drug finds no DRUGS entry.
        WriteZip(zipFile, "OTHER.txt", "")
        Dim existed As Boolean = Directory.Exists(importDir)
        Dim f As New frmL_Drug
        Answering(Sub() f.Show())
        Dim shown = Answering(Sub() f.cmdInput.PerformClick(), DialogResult.OK, PickFile(zipFile))
        f.Close()
        File.Delete(zipFile)
        ' The unzipped OTHER.txt is removed, or the whole Import folder if this test created it.
        If existed Then File.Delete(Path.Combine(importDir, "OTHER.txt")) Else Directory.Delete(importDir, True)
        Assert.Equal({"ไฟล์ไม่ครบ ขาดไฟล์ DRUGS"}, shown)
    End Sub

    ' Unzipping: the last of two same-named entries is what lands, and an archive cut short in
    ' its second entry stops the import with a message instead of passing as whole.
    <Fact>
    Public Sub UnzipWritesWholeEntriesOnly()
        Dim zipFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".zip")
        Const head As String = "STD_CODE|TRADENAME|DRUGNAME|STRENGTH|UNIT|DGDSFNM|COMP" & vbLf & "101|Para|Paracetamol|500 mg|tab|TABLET|GPO" & vbLf & "102|Amox|Amoxicillin|250 mg|cap|CAPSULE|GPO" & vbLf
        ' Both entries are named DRUGS.txt; the first has three data rows and the second two, so a
        ' count of 2 means the later entry overwrote the earlier one.
        WriteZip(zipFile, "DRUGS.txt", head & "103|Ibu|Ibuprofen|400 mg|tab|TABLET|GPO" & vbLf, "DRUGS.txt", head)
        Dim existed As Boolean = Directory.Exists(importDir)
        Dim f As New frmL_Drug
        Answering(Sub() f.Show())
        Assert.Equal({"นำเข้าข้อมูลเสร็จเรียบร้อย จำนวน 2 รายการ"}, Answering(Sub() f.cmdInput.PerformClick(), DialogResult.OK, PickFile(zipFile)))

        WriteZip(zipFile, "DRUGS.txt", head, "README.txt", "drug list")
        Dim b() As Byte = File.ReadAllBytes(zipFile)
        ' Scanning from index 1 skips the first entry's header and finds the zip local-header
        ' signature that starts README.txt's entry.
        Dim second As Integer = Enumerable.Range(1, b.Length - 4).First(Function(i) b(i) = &H50 AndAlso b(i + 1) = &H4B AndAlso b(i + 2) = 3 AndAlso b(i + 3) = 4)
        ' Ten bytes past that signature are kept, so the archive ends inside the second entry's
        ' header.
        File.WriteAllBytes(zipFile, b.Take(second + 10).ToArray())
        ' Emptying the table means any row found afterwards could only have come from the
        ' cut-short zip.
        Exec("TRUNCATE l_drugs")
        ' Exactly one message is shown, and it lacks the text the whole import above returned.
        Assert.DoesNotContain("นำเข้าข้อมูลเสร็จเรียบร้อย", Answering(Sub() f.cmdInput.PerformClick(), DialogResult.OK, PickFile(zipFile)).Single())
        ' DRUGS.txt itself is whole, yet none of its rows is loaded.
        Assert.Equal("0", Scalar("SELECT COUNT(*) FROM l_drugs"))
        f.Close()
        File.Delete(zipFile)
        If Not existed Then Directory.Delete(importDir, True)
    End Sub
End Class

''' <summary>
''' Windows form that runs a fixed chain of validation checks over the tables M_PERSON, M_EPI,
''' M_ANC, M_FP, M_PP and M_MCH for the upload named by tmpFilenameSend, then lets the user browse
''' the results. cmdCheck_Click takes every table through the same run: update_CODE_ID2, a list of
''' checks each given its own error code, duplicate passes through DupAction, DupAction2 or
''' DupActionPerson, update_CODE_ID, a count handed to updateCheck, and a redraw of ListView1
''' through DisplayData. ListView1 holds one summary row per file. Clicking a row sets the shared
''' fields tmpFile, tmpTable and tmpDataType, and DisplayData2 then fills ListView2 with that
''' table's rows. Selecting a row in ListView2 splits its hidden CODE_ID text on commas, and
''' LoadValidateResult with DisplayData3 lists each code's explanation in ListView3.
''' </summary>
Public Class frmChkPP
    ''' <summary>
    ''' Takes the AMOUNT value read back after each table's checks in cmdCheck_Click; it is
    ''' overwritten for every table and is only passed on to updateCheck as text.
    ''' </summary>
    Dim tmpAmount As Integer
    ''' <summary>
    ''' File label taken from the first column of the clicked ListView1 row. DisplayData2 compares
    ''' it with PERSON, EPI, ANC, FP, MCH and PP to decide which columns to copy, so ListView1_Click
    ''' must set it before DisplayData2 runs; any other value adds no columns and no rows.
    ''' </summary>
    Dim tmpFile As String = ""
    ''' <summary>
    ''' Table name built as "M_" plus tmpFile; for example, PERSON gives M_PERSON. It is handed to
    ''' SelectData or SelectData2.
    ''' </summary>
    Dim tmpTable As String = ""
    ''' <summary>
    ''' SQL text fragment chosen from cboSelect's index when a ListView1 row is clicked, and passed
    ''' unchanged to the select call.
    ''' </summary>
    Dim tmpDataType As String = ""

    Private Sub frmChkPP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The progress bar stays hidden until a check run starts; cmdCheck_Click shows it at the
        ' start and hides it again at the end.
        ToolStripProgressBar1.Visible = False

        ' Summary headers are file, count, failing records and percent passed. Their order matches
        ' the item text and the three subitems that DisplayData adds for each row.
        With ListView1
            .Columns.Add("แฟ้ม", 60, HorizontalAlignment.Center)
            .Columns.Add("จำนวน", 65, HorizontalAlignment.Center)
            .Columns.Add("ข้อมูลที่ไม่ผ่าน", 85, HorizontalAlignment.Center)
            .Columns.Add("ผ่านร้อยละ", 80, HorizontalAlignment.Center)
        End With
        ListView1.View = View.Details
        ListView1.GridLines = True

        ' Code, explanation and correction headers, in the same order as the CODE_ID, EXPLAIN and
        ' REMARK values that DisplayData3 writes.
        With ListView3
            .Columns.Add("CODE", 60, HorizontalAlignment.Center)
            .Columns.Add("คำอธิบาย", 360, HorizontalAlignment.Left)
            .Columns.Add("การแก้ไข", 300, HorizontalAlignment.Left)
        End With
        ListView3.View = View.Details
        ListView3.GridLines = True

        Dim ds As DataSet
        'connect database
        clsDataAccess.Lc_DataAcc.getDB_Conn()

        'call business method;
        ds = Lc_Business.SelectM_UPLOAD("3", tmpFilenameSend)
        ' Shows the upload summary from SelectM_UPLOAD with "3" and the current upload name;
        ' cmdCheck_Click repeats the same call pair after each table so the list tracks the run.
        DisplayData(ds)

        ' Starting at index 0 means the first ListView1 click uses the '1' fragment in
        ' ListView1_Click.
        cboSelect.SelectedIndex = 0

        ' When tmpFileStatus is "1" the check button is disabled, so no run can start from this
        ' form; any other value, including an empty one, enables it.
        If tmpFileStatus = "1" Then
            cmdCheck.Enabled = False
        Else
            cmdCheck.Enabled = True
        End If

        ' Appends the upload's file name and import date (with Thai labels) to the existing
        ' caption.
        Me.Text = Me.Text & " ชื่อไฟล์ : " & tmpFilename_send & " นำเข้าเมื่อ : " & tmpDate_send

    End Sub

    ''' <summary>
    ''' Rebuilds ListView1 from the first table of ds. The list is cleared first, so the repeated
    ''' calls from cmdCheck_Click replace the rows rather than add to them.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)

        Dim ar As DataRow
        Dim ListItem As ListViewItem
        Dim Amount As Integer
        Dim ErrorCount As Integer
        Dim i As Integer

        Try
            Me.ListView1.Items.Clear()

            For i = 0 To ds.Tables(0).Rows.Count - 1
                ar = ds.Tables(0).Rows(i)
                ' AMOUNT is converted to Integer here and is later used as the divisor for the
                ' pass percentage.
                Amount = ar("AMOUNT")

                ListItem = Me.ListView1.Items.Add(ar("FILENAME"))

                ' The count is shown with thousands separators; for example, 12345 becomes
                ' "12,345".
                ListItem.SubItems.Add(CInt(ar("AMOUNT")).ToString("#,##0"))

                ' A blank ERROR value means the file has not been scored, so both the failing and
                ' percent columns show "-".
                If ar("ERROR").ToString.Length = 0 Then
                    ListItem.SubItems.Add("-")
                    ListItem.SubItems.Add("-")
                Else
                    ListItem.SubItems.Add(CInt(ar("ERROR")).ToString("#,##0"))
                    If CInt(ar("ERROR")) > 0 Then
                        ErrorCount = (CInt(ar("ERROR")))
                        ' The pass percentage is 100 minus the error share. Example: AMOUNT 200
                        ' and ERROR 5 give 5*100 = 500, then 500/200 = 2.5 (VB "/" yields Double),
                        ' so 100 - 2.5 = 97.5, shown as "97.50".
                        ListItem.SubItems.Add((100 - ((ErrorCount * 100) / Amount)).ToString("##0.00"))
                    ElseIf CInt(ar("ERROR")) = 0 Then
                        ListItem.SubItems.Add("100.00")
                    Else
                        ListItem.SubItems.Add("-")
                    End If
                End If


                ' Rows at even indexes (0, 2, 4 …) are tinted MintCream to give alternating
                ' shading.
                If ListItem.Index Mod 2 = 0 Then
                    ListItem.BackColor = System.Drawing.Color.MintCream
                End If
            Next

        Catch ex As Exception
            ' Any exception, such as a DBNull in AMOUNT failing CInt, is shown with the title
            ' Error002. The rows added before it stay in the list and the rest are skipped.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Runs every check for the current upload in a fixed file order: PERSON, EPI, ANC, FP, PP,
    ''' then MCH. The whole run happens inside this click handler on the UI thread. There is no Try
    ''' block, so an exception from any call not wrapped in the Dup helpers leaves the handler
    ''' part-way, with the wait cursor and progress bar still set.
    ''' </summary>
    Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheck.Click
        Dim timeStart As DateTime
        Dim timeDiff As TimeSpan
        Dim ds As DataSet

        Cursor.Current = Cursors.WaitCursor
        ' Start time for the elapsed time shown in the status bar at the end.
        timeStart = System.DateTime.Now()

        '********************************************************************************************
        ' 0. ตรวจสอบประเภทของรายการ (Person /EPI/ANC/FP/MCH/PP)
        '********************************************************************************************
        ' 0.1 ตรวจสอบ PERSON
        sbr1.Text = "ประมวลผลแฟ้ม PERSON"
        ToolStripProgressBar1.Visible = True
        ' Because the handler never yields to the message loop, the explicit Refresh is what makes
        ' the new label text and progress bar appear mid-run.
        StatusStrip1.Refresh()

        ' For every table, update_CODE_ID2 is called before its checks and update_CODE_ID after
        ' them. New checks for a table belong between these two calls.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_PERSON", tmpFilenameSend)

        ' Progress values are set by hand before each step rather than computed from a step count.
        ToolStripProgressBar1.Value = 20
        ' Duplicate pass for PERSON, keyed first on CID and then on PID, each with its own error
        ' code. The code strings here, and in every call below, start with a comma.
        DupActionPerson("M_PERSON", "CID", ",PE9202")
        ToolStripProgressBar1.Value = 40
        DupActionPerson("M_PERSON", "PID", ",PE9203")
        ToolStripProgressBar1.Value = 60
        ' Five calls, one per service table, each pairing M_PERSON with that table for the current
        ' upload.
        clsBusinessEntity.Lc_BusinessEntity.checkPersonRelate("M_PERSON", "M_EPI", tmpFilenameSend)
        ToolStripProgressBar1.Value = 45
        clsBusinessEntity.Lc_BusinessEntity.checkPersonRelate("M_PERSON", "M_ANC", tmpFilenameSend)
        ToolStripProgressBar1.Value = 55
        clsBusinessEntity.Lc_BusinessEntity.checkPersonRelate("M_PERSON", "M_FP", tmpFilenameSend)
        ToolStripProgressBar1.Value = 64
        clsBusinessEntity.Lc_BusinessEntity.checkPersonRelate("M_PERSON", "M_MCH", tmpFilenameSend)
        ToolStripProgressBar1.Value = 73
        clsBusinessEntity.Lc_BusinessEntity.checkPersonRelate("M_PERSON", "M_PP", tmpFilenameSend)
        ToolStripProgressBar1.Value = 82
        ' checkNotNull is given the PERSON_USE column with code ,PE9200.
        clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PERSON", ",PE9200", "PERSON_USE", tmpFilenameSend)

        ToolStripProgressBar1.Value = 80
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PERSON", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        ' อัพเดต ข้อมูลตรวจสอบรวม
        clsDataAccess.Lc_DataAcc.getDB_Conn()
        ' Reads the count for M_PERSON; only the first row's AMOUNT is used.
        ds = Lc_Business.countM_UPLOAD2("M_PERSON", tmpFilenameSend)

        ' If the count query returns no rows, Rows(0) throws here and the run stops, because this
        ' handler has no error handling.
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        ' Records the count against the short file label PERSON, with the same "3" that
        ' SelectM_UPLOAD is called with.
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("PERSON", CStr(tmpAmount), "3", tmpFilenameSend)

        'แสดงรายการผลลัพธ์
        ds = Lc_Business.SelectM_UPLOAD("3", tmpFilenameSend)
        ' Redrawing after each table lets the user watch the summary fill in file by file.
        DisplayData(ds)
        ListView1.Refresh()
        '*********************************************************************************************************
        ' 0.2 ตรวจสอบ EPI
        sbr1.Text = "ประมวลผลแฟ้ม EPI"
        ' The progress bar restarts at 0 for each file.
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_EPI", tmpFilenameSend)

        ToolStripProgressBar1.Value = 14
        ' Each service table is checked against M_PERSON under its own code (EP9200, AN9200,
        ' FP9200, PP9200, MC9200).
        clsBusinessEntity.Lc_BusinessEntity.checkRelatePerson("M_EPI", "M_PERSON", ",EP9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 29
        ' Arguments are: table, error code, the column in the checked table, the matching column
        ' in the lookup table, and the lookup table, here L_HOSPITALS.
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_EPI", ",EP9201", "PCUCODE", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
       
        ToolStripProgressBar1.Value = 43
        ' checkYear is given DATE_SERV as the column to test.
        clsBusinessEntity.Lc_BusinessEntity.checkYear("M_EPI", ",EP9205", "DATE_SERV", tmpFilenameSend)
        ToolStripProgressBar1.Value = 57
        ' VCCTYPE in M_EPI is matched against VCC_CODE in l_VACCINE.
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_EPI", ",EP9230", "VCCTYPE", "VCC_CODE", "l_VACCINE", tmpFilenameSend)

        ToolStripProgressBar1.Value = 71
        ' DupAction and DupAction2 get the same key list and the same code. The key list must name
        ' the same columns that the "EPI" branch in each helper uses to rebuild its WHERE text.
        DupAction("M_EPI", "PCUCODE,PID,DATE_SERV,VCCTYPE", ",EP9299", "EPI")   ' ตรวจเช็คการซ้ำ  
        DupAction2("M_EPI", "PCUCODE,PID,DATE_SERV,VCCTYPE", ",EP9299", "EPI")

        ToolStripProgressBar1.Value = 100

        ' For EPI, ANC and FP, update_CODE_ID runs after the duplicate passes.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_EPI", tmpFilenameSend)

        ToolStripProgressBar1.Value = 100

        ds = Lc_Business.countM_UPLOAD2("M_EPI", tmpFilenameSend)

        ' Same count-and-record step as for PERSON, now for M_EPI.
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("EPI", CStr(tmpAmount), "3", tmpFilenameSend)

        'แสดงรายการผลลัพธ์
        ds = Lc_Business.SelectM_UPLOAD("3", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()
        '********************************************************************************************************
        ' 0.3 ตรวจสอบ ANC
        sbr1.Text = "ประมวลผลแฟ้ม ANC"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_ANC", tmpFilenameSend)

        ToolStripProgressBar1.Value = 11
        clsBusinessEntity.Lc_BusinessEntity.checkRelatePerson("M_ANC", "M_PERSON", ",AN9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 22
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_ANC", ",AN9201", "PCUCODE", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        ToolStripProgressBar1.Value = 33
        clsBusinessEntity.Lc_BusinessEntity.checkYear("M_ANC", ",AN9205", "DATE_SERV", tmpFilenameSend)
        ToolStripProgressBar1.Value = 44
        ' The third argument is SQL text that starts with a quoted value. ANC passes only '1',
        ' while FP below adds further conditions after the value.
        clsBusinessEntity.Lc_BusinessEntity.checkSEX("M_ANC", "M_PERSON", "'1'", ",AN9207", tmpFilenameSend)
        ToolStripProgressBar1.Value = 56
        ' Passes "9" and "60" as bounds and an empty extra condition; FP uses the same shape but
        ' with a condition.
        clsBusinessEntity.Lc_BusinessEntity.checkAge("M_ANC", "M_PERSON", "9", "60", "", ",AN9240", tmpFilenameSend)
        ToolStripProgressBar1.Value = 67
        ' checkGA takes only the table, code and upload name.
        clsBusinessEntity.Lc_BusinessEntity.checkGA("M_ANC", ",AN9241", tmpFilenameSend)
        ToolStripProgressBar1.Value = 78
        ' ANC gets only the DupAction pass; there is no DupAction2 call for this table.
        DupAction("M_ANC", "PCUCODE,PID,DATE_SERV", ",AN9299", "ANC")   ' ตรวจเช็คการซ้ำ  
        ToolStripProgressBar1.Value = 89

        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_ANC", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        ds = Lc_Business.countM_UPLOAD2("M_ANC", tmpFilenameSend)

        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        ' Same count-and-record step, for ANC.
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("ANC", CStr(tmpAmount), "3", tmpFilenameSend)

        'แสดงรายการผลลัพธ์
        ds = Lc_Business.SelectM_UPLOAD("3", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()
        '********************************************************************************************************
        ' 0.4 ตรวจสอบ FP
        sbr1.Text = "ประมวลผลแฟ้ม FP"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_FP", tmpFilenameSend)

        ToolStripProgressBar1.Value = 11
        clsBusinessEntity.Lc_BusinessEntity.checkRelatePerson("M_FP", "M_PERSON", ",FP9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 22
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_FP", ",FP9201", "PCUCODE", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        ToolStripProgressBar1.Value = 33
        clsBusinessEntity.Lc_BusinessEntity.checkYear("M_FP", ",FP9205", "DATE_SERV", tmpFilenameSend)
        ToolStripProgressBar1.Value = 44
        ' Two checkSEX calls for FP, each adding an FPTYPE condition after the value: '1' with
        ' types 1, 2, 3, 4 and 7 is flagged as FP9207, and '2' with type 6 is flagged as FP9208.
        clsBusinessEntity.Lc_BusinessEntity.checkSEX("M_FP", "M_PERSON", "'1' AND A.FPTYPE IN('1','2','3','4','7')", ",FP9207", tmpFilenameSend)
        ToolStripProgressBar1.Value = 56
        clsBusinessEntity.Lc_BusinessEntity.checkSEX("M_FP", "M_PERSON", "'2' AND A.FPTYPE = '6' ", ",FP9208", tmpFilenameSend)
        ToolStripProgressBar1.Value = 67
        ' The extra condition starts with a space and AND because it is appended to other text; it
        ' limits the check to rows where B.SEX is '2'.
        clsBusinessEntity.Lc_BusinessEntity.checkAge("M_FP", "M_PERSON", "9", "60", " AND B.SEX = '2'", ",FP9240", tmpFilenameSend)
        ToolStripProgressBar1.Value = 78
        ' FP duplicates are keyed on PCUCODE, PID, DATE_SERV and FPTYPE, which matches the "FP"
        ' branches in both Dup helpers.
        DupAction("M_FP", "PCUCODE,PID,DATE_SERV,FPTYPE", ",FP9299", "FP")   ' ตรวจเช็คการซ้ำ  
        DupAction2("M_FP", "PCUCODE,PID,DATE_SERV,FPTYPE", ",FP9299", "FP")
        ToolStripProgressBar1.Value = 89

        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_FP", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        ds = Lc_Business.countM_UPLOAD2("M_FP", tmpFilenameSend)

        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        ' Same count-and-record step, for FP.
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("FP", CStr(tmpAmount), "3", tmpFilenameSend)

        'แสดงรายการผลลัพธ์
        ds = Lc_Business.SelectM_UPLOAD("3", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()

        '********************************************************************************************************
        ' 0.4 ตรวจสอบ PP
        sbr1.Text = "ประมวลผลแฟ้ม PP"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_PP", tmpFilenameSend)

        ToolStripProgressBar1.Value = 8
        clsBusinessEntity.Lc_BusinessEntity.checkRelatePerson("M_PP", "M_PERSON", ",PP9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 15
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_PP", ",PP9201", "PCUCODE", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        ToolStripProgressBar1.Value = 23
        ' checkOTHER takes a raw SQL condition. The BWEIGHT < 500 condition and the checkDIGIT2
        ' call on BWEIGHT with "4" share the code PP9240.
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9240", "BWEIGHT < 500", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.checkDIGIT2("M_PP", ",PP9240", "BWEIGHT", "4", tmpFilenameSend)
        ToolStripProgressBar1.Value = 31
        ' BCARE1 must be filled; the ordering and range checks below depend on it.
        clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP9241", "BCARE1", tmpFilenameSend)
        ToolStripProgressBar1.Value = 38
        ' IFNULL, TRIM and LENGTH treat NULL and all-space values alike as blank. The row is
        ' flagged when BCARE2 is filled but not greater than BCARE1. Example: BCARE1 '5' and
        ' BCARE2 '3' give '5' >= '3', so it is flagged.
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9242", " (LENGTH(TRIM(IFNULL(BCARE2,''))) <> 0 ) AND (BCARE1 >= BCARE2)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 46
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9242", " (LENGTH(TRIM(IFNULL(BCARE3,''))) <> 0 ) AND (BCARE1 >= BCARE3)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 54
        ' Checks BCARE2 against BCARE3, but only when both are filled.
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9242", " (LENGTH(TRIM(IFNULL(BCARE2,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE3,''))) <> 0 ) AND (BCARE2 >= BCARE3)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 62
        ' Flags a gap: BCARE1 and BCARE3 are filled while BCARE2 is blank.
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9242", " (LENGTH(TRIM(IFNULL(BCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE3,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE2,''))) = 0) ", tmpFilenameSend)
        ToolStripProgressBar1.Value = 69
        ' The three PP9205 conditions exclude each other by which BCARE fields are filled, so the
        ' last filled value in the chain gets the range test on its first six characters. Example:
        ' BCARE1 and BCARE2 filled and BCARE3 blank matches only the second condition, which tests
        ' SUBSTRING(BCARE2,1,6). A row with BCARE1 blank matches none of them.
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9205", " (LENGTH(TRIM(IFNULL(BCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE2,''))) = 0  AND LENGTH(TRIM(IFNULL(BCARE3,''))) = 0) AND (SUBSTRING(BCARE1,1,6)< 201010 OR SUBSTRING(BCARE1,1,6) > 201109)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 77
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9205", " (LENGTH(TRIM(IFNULL(BCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE2,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE3,''))) = 0) AND (SUBSTRING(BCARE2,1,6)< 201010 OR SUBSTRING(BCARE2,1,6) > 201109)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 85
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9205", " (LENGTH(TRIM(IFNULL(BCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE2,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE3,''))) <> 0) AND (SUBSTRING(BCARE3,1,6)< 201010 OR SUBSTRING(BCARE3,1,6) > 201109)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 92
        ' For PP, update_CODE_ID runs before the duplicate passes rather than after them as for
        ' EPI, ANC and FP.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PP", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        ' PP duplicates are keyed on PCUCODE, PID and GRAVIDA, matching the "PP" branches in both
        ' helpers.
        DupAction("M_PP", "PCUCODE,PID,GRAVIDA", ",PP9299", "PP")   ' ตรวจเช็คการซ้ำ  
        DupAction2("M_PP", "PCUCODE,PID,GRAVIDA", ",PP9299", "PP")

        ds = Lc_Business.countM_UPLOAD2("M_PP", tmpFilenameSend)

        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        ' Same count-and-record step, for PP.
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("PP", CStr(tmpAmount), "3", tmpFilenameSend)

        'แสดงรายการผลลัพธ์
        ds = Lc_Business.SelectM_UPLOAD("3", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()

        '********************************************************************************************************
        ' 0.4 ตรวจสอบ MCH
        sbr1.Text = "ประมวลผลแฟ้ม MCH"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        ' MCH repeats the PP sequence, with PPCARE1 to PPCARE3 in place of the BCARE columns and
        ' MC codes in place of the PP codes.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_MCH", tmpFilenameSend)

        ToolStripProgressBar1.Value = 7
        clsBusinessEntity.Lc_BusinessEntity.checkRelatePerson("M_MCH", "M_PERSON", ",MC9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 14
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_MCH", ",MC9201", "PCUCODE", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        ToolStripProgressBar1.Value = 21
        clsBusinessEntity.Lc_BusinessEntity.checkSEX("M_MCH", "M_PERSON", "'1'", ",MC9207", tmpFilenameSend)
        ToolStripProgressBar1.Value = 29
        ' checkAgeMCH takes the same argument shape as checkAge: table, person table, two bounds,
        ' extra condition, code and upload name.
        clsBusinessEntity.Lc_BusinessEntity.checkAgeMCH("M_MCH", "M_PERSON", "9", "60", "", ",MC9240", tmpFilenameSend)
        ToolStripProgressBar1.Value = 36
        clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC9241", "PPCARE1", tmpFilenameSend)
        ToolStripProgressBar1.Value = 43
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_MCH", ",MC9242", " (LENGTH(TRIM(IFNULL(PPCARE2,''))) <> 0 ) AND (PPCARE1 >= PPCARE2)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 50
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_MCH", ",MC9242", " (LENGTH(TRIM(IFNULL(PPCARE3,''))) <> 0 ) AND (PPCARE1 >= PPCARE3)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 57
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_MCH", ",MC9242", " (LENGTH(TRIM(IFNULL(PPCARE2,''))) <> 0  AND LENGTH(TRIM(IFNULL(PPCARE3,''))) <> 0 ) AND (PPCARE2 >= PPCARE3)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 64
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_MCH", ",MC9242", " (LENGTH(TRIM(IFNULL(PPCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(PPCARE3,''))) <> 0  AND LENGTH(TRIM(IFNULL(PPCARE2,''))) = 0) ", tmpFilenameSend)
        ToolStripProgressBar1.Value = 71
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_MCH", ",MC9205", " (LENGTH(TRIM(IFNULL(PPCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(PPCARE2,''))) = 0  AND LENGTH(TRIM(IFNULL(PPCARE3,''))) = 0) AND (SUBSTRING(PPCARE1,1,6)< 201010 OR SUBSTRING(PPCARE1,1,6) > 201109)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 79
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_MCH", ",MC9205", " (LENGTH(TRIM(IFNULL(PPCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(PPCARE2,''))) <> 0  AND LENGTH(TRIM(IFNULL(PPCARE3,''))) = 0) AND (SUBSTRING(PPCARE2,1,6)< 201010 OR SUBSTRING(PPCARE2,1,6) > 201109)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 86
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_MCH", ",MC9205", " (LENGTH(TRIM(IFNULL(PPCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(PPCARE2,''))) <> 0  AND LENGTH(TRIM(IFNULL(PPCARE3,''))) <> 0) AND (SUBSTRING(PPCARE3,1,6)< 201010 OR SUBSTRING(PPCARE3,1,6) > 201109)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 93
        ' As for PP, update_CODE_ID comes before the MCH duplicate passes.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_MCH", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        DupAction("M_MCH", "PCUCODE,PID,GRAVIDA", ",MC9299", "MCH")   ' ตรวจเช็คการซ้ำ  
        DupAction2("M_MCH", "PCUCODE,PID,GRAVIDA", ",MC9299", "MCH")

        ds = Lc_Business.countM_UPLOAD2("M_MCH", tmpFilenameSend)

        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        ' Same count-and-record step, for MCH.
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("MCH", CStr(tmpAmount), "3", tmpFilenameSend)

        'แสดงรายการผลลัพธ์
        ds = Lc_Business.SelectM_UPLOAD("3", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()
        ' update_status_af runs once per table, only after all six files have been checked.
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_PERSON", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_EPI", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_ANC", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_FP", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_MCH", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_PP", tmpFilenameSend)

        ' Last come the updates to M_UPLOAD and M_FILES_UPLOAD for this upload. They still run
        ' after a duplicate pass has shown an error, because the Dup helpers catch their own
        ' exceptions.
        Lc_Business.UpdateM_UPLOAD("M_UPLOAD", tmpFilenameSend)
        Lc_Business.UpdateM_UPLOAD2("M_FILES_UPLOAD", tmpFilenameSend)

        ' Elapsed time is a TimeSpan; its default ToString gives a form like "00:01:05.2500000".
        timeDiff = System.DateTime.Now() - timeStart
        ToolStripProgressBar1.Visible = False
        sbr1.Text = "เสร็จสิ้นการประมวลผล  ใช้เวลา   " + timeDiff.ToString
        StatusStrip1.Refresh()

        ' The cursor is only restored when the run finishes normally.
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Prepares a value to sit between single quotes in the WHERE text built by the Dup helpers.
    ''' Nothing becomes an empty string. Each backslash is doubled, then each single quote; for
    ''' example, a'b\c becomes a''b\\c.
    ''' </summary>
    Private Function EscapeSqlValue(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Marks rows reported by checkDup for the current upload. For each returned row it rebuilds a
    ''' WHERE text from that row's key values and passes it to updateDup2 along with the row's ROWID
    ''' and the error code. strFile chooses the key columns and must be EPI, ANC, FP, PP or MCH; any
    ''' other value leaves every row untouched.
    ''' </summary>
    Private Sub DupAction(ByVal strTable As String, ByVal strField As String, ByVal strErrorCode As String, ByVal strFile As String)
        Dim ds2 As DataSet
        Try

            Dim strCaseWhere As String
            Dim strRowID As String

            clsDataAccess.Lc_DataAcc.getDB_Conn()

            'Call business method คืนค่าข้อมูลซ้ำ;
            ds2 = Lc_Business.checkDup(strTable, strField, tmpFilenameSend)


            ' An empty result means no duplicates, so nothing is updated.
            If ds2.Tables(0).Rows.Count > 0 Then

                For i As Integer = 0 To (ds2.Tables(0).Rows.Count - 1)

                    'Check ค่าข้อมูลซ้ำ
                    If strFile = "EPI" Then
                        ' Example: PCUCODE 01, PID 5, DATE_SERV d and VCCTYPE X give "PCUCODE =
                        ' '01' AND PID = '5' AND DATE_SERV = 'd' AND VCCTYPE = 'X'", with each
                        ' value passed through EscapeSqlValue.
                        strCaseWhere = "PCUCODE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PCUCODE").ToString) _
                            & "' AND PID = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PID").ToString) _
                            & "' AND DATE_SERV = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("DATE_SERV").ToString) _
                            & "' AND VCCTYPE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("VCCTYPE").ToString) _
                            & "'"

                        ' The checkDup result must include a ROWID column next to the key columns;
                        ' a missing column throws and ends the pass.
                        strRowID = ds2.Tables(0).Rows(i).Item("ROWID").ToString

                        'Call business method บันทึกข้อมูลลง Database;
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strCaseWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "ANC" Then
                        ' ANC uses three keys, with no type column.
                        strCaseWhere = "PCUCODE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PCUCODE").ToString) _
                            & "' AND PID = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PID").ToString) _
                            & "' AND DATE_SERV = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("DATE_SERV").ToString) _
                            & "'"

                        strRowID = ds2.Tables(0).Rows(i).Item("ROWID").ToString

                        'Call business method บันทึกข้อมูลลง Database;
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strCaseWhere, strRowID, strErrorCode, tmpFilenameSend)


                    ElseIf strFile = "FP" Then
                        strCaseWhere = "PCUCODE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PCUCODE").ToString) _
                            & "' AND PID = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PID").ToString) _
                            & "' AND DATE_SERV = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("DATE_SERV").ToString) _
                            & "' AND FPTYPE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("FPTYPE").ToString) _
                            & "'"

                        strRowID = ds2.Tables(0).Rows(i).Item("ROWID").ToString

                        'Call business method บันทึกข้อมูลลง Database;
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strCaseWhere, strRowID, strErrorCode, tmpFilenameSend)


                    ElseIf strFile = "PP" Then
                        ' PP and MCH use GRAVIDA instead of DATE_SERV and a type column.
                        strCaseWhere = "PCUCODE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PCUCODE").ToString) _
                            & "' AND PID = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PID").ToString) _
                            & "' AND GRAVIDA = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("GRAVIDA").ToString) _
                            & "'"

                        strRowID = ds2.Tables(0).Rows(i).Item("ROWID").ToString

                        'Call business method บันทึกข้อมูลลง Database;
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strCaseWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "MCH" Then
                        strCaseWhere = "PCUCODE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PCUCODE").ToString) _
                            & "' AND PID = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PID").ToString) _
                            & "' AND GRAVIDA = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("GRAVIDA").ToString) _
                            & "'"

                        strRowID = ds2.Tables(0).Rows(i).Item("ROWID").ToString

                        'Call business method บันทึกข้อมูลลง Database;
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strCaseWhere, strRowID, strErrorCode, tmpFilenameSend)

                    End If

                Next

            End If

        Catch ex As Exception
            ' The first failing row stops the remaining rows of this pass. The message uses the
            ' title Error002, and cmdCheck_Click then carries on with its next step.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Same row-by-row rebuild as DupAction, with two differences: the duplicate rows come from
    ''' checkDup2, which is not given the upload name, and each row is passed to updateDup_2 instead
    ''' of updateDup2. The branch keys per strFile are identical to DupAction's.
    ''' </summary>
    Private Sub DupAction2(ByVal strTable As String, ByVal strField As String, ByVal strErrorCode As String, ByVal strFile As String)
        ' หาค่าซ้ำจากไฟล์ที่ตรวจสอบอยู่
        Dim ds2 As DataSet
        Try

            Dim strCaseWhere As String
            Dim strRowID As String

            clsDataAccess.Lc_DataAcc.getDB_Conn()

            'Call business method คืนค่าข้อมูลซ้ำ;
            ds2 = Lc_Business.checkDup2(strTable, strField)


            ' An empty result means nothing to update.
            If ds2.Tables(0).Rows.Count > 0 Then

                For i As Integer = 0 To (ds2.Tables(0).Rows.Count - 1)

                    'Check ค่าข้อมูลซ้ำ
                    If strFile = "EPI" Then
                        ' The WHERE text is built the same way as in DupAction, from this row's
                        ' key values.
                        strCaseWhere = "PCUCODE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PCUCODE").ToString) _
                            & "' AND PID = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PID").ToString) _
                            & "' AND DATE_SERV = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("DATE_SERV").ToString) _
                            & "' AND VCCTYPE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("VCCTYPE").ToString) _
                            & "'"

                        strRowID = ds2.Tables(0).Rows(i).Item("ROWID").ToString

                        'Call business method บันทึกข้อมูลลง Database;
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strCaseWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "ANC" Then
                        strCaseWhere = "PCUCODE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PCUCODE").ToString) _
                            & "' AND PID = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PID").ToString) _
                            & "' AND DATE_SERV = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("DATE_SERV").ToString) _
                            & "'"

                        strRowID = ds2.Tables(0).Rows(i).Item("ROWID").ToString

                        'Call business method บันทึกข้อมูลลง Database;
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strCaseWhere, strRowID, strErrorCode, tmpFilenameSend)


                    ElseIf strFile = "FP" Then
                        strCaseWhere = "PCUCODE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PCUCODE").ToString) _
                            & "' AND PID = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PID").ToString) _
                            & "' AND DATE_SERV = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("DATE_SERV").ToString) _
                            & "' AND FPTYPE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("FPTYPE").ToString) _
                            & "'"

                        strRowID = ds2.Tables(0).Rows(i).Item("ROWID").ToString

                        'Call business method บันทึกข้อมูลลง Database;
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strCaseWhere, strRowID, strErrorCode, tmpFilenameSend)


                    ElseIf strFile = "PP" Then
                        strCaseWhere = "PCUCODE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PCUCODE").ToString) _
                            & "' AND PID = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PID").ToString) _
                            & "' AND GRAVIDA = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("GRAVIDA").ToString) _
                            & "'"

                        strRowID = ds2.Tables(0).Rows(i).Item("ROWID").ToString

                        'Call business method บันทึกข้อมูลลง Database;
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strCaseWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "MCH" Then
                        strCaseWhere = "PCUCODE = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PCUCODE").ToString) _
                            & "' AND PID = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("PID").ToString) _
                            & "' AND GRAVIDA = '" & EscapeSqlValue(ds2.Tables(0).Rows(i).Item("GRAVIDA").ToString) _
                            & "'"

                        strRowID = ds2.Tables(0).Rows(i).Item("ROWID").ToString

                        'Call business method บันทึกข้อมูลลง Database;
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strCaseWhere, strRowID, strErrorCode, tmpFilenameSend)

                    End If

                Next

            End If

        Catch ex As Exception
            ' Errors are handled as in DupAction: shown, and the rest of the pass is skipped.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' strFieldValue holds the duplicated key value itself, not a WHERE text. updateDup
    ''' receives the field name and that value separately.
    ''' </summary>
    Private Sub DupActionPerson(ByVal strTable As String, ByVal strField As String, ByVal strErrorCode As String)
        ' Used only for PERSON. The rows from checkDup must contain a column named exactly
        ' strField (CID or PID), since each value is read by that name.
        Dim ds2 As DataSet
        Try

            Dim strFieldValue As String

            clsDataAccess.Lc_DataAcc.getDB_Conn()

            'Call business method คืนค่าข้อมูลซ้ำ;
            ds2 = Lc_Business.checkDup(strTable, strField, tmpFilenameSend)


            ' No duplicate values means no updateDup calls.
            If ds2.Tables(0).Rows.Count > 0 Then

                For i As Integer = 0 To (ds2.Tables(0).Rows.Count - 1)

                    'Check ค่าข้อมูลซ้ำ
                    strFieldValue = ds2.Tables(0).Rows(i).Item(strField).ToString

                    'Call business method บันทึกข้อมูลลง Database;
                    clsBusinessEntity.Lc_BusinessEntity.updateDup(strTable, strField, strFieldValue, strErrorCode, tmpFilenameSend)

                Next

            End If

        Catch ex As Exception
            ' A failure stops the pass, and cmdCheck_Click goes on to the next check.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Loads the clicked file's rows into ListView2. If several items are selected, the last one
    ''' wins; with none selected, tmpFile keeps its earlier value, so the previous file is loaded
    ''' again.
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Click
        Dim ds As DataSet
        Dim LVItem As ListViewItem

        For i As Integer = 0 To ListView1.SelectedItems.Count - 1
            LVItem = ListView1.SelectedItems.Item(i)
            tmpFile = LVItem.SubItems(0).Text
        Next
        
        ' The fragments are "'1'" for index 0, "'2' OR A.STATUS = '3'" for index 1, and "'1' OR
        ' A.STATUS = '2' OR A.STATUS = '3'" for index 2. Any other index keeps the earlier
        ' fragment.
        If cboSelect.SelectedIndex = 0 Then
            tmpDataType = "'1'"
        ElseIf cboSelect.SelectedIndex = 1 Then
            tmpDataType = "'2' OR A.STATUS = '3'"
        ElseIf cboSelect.SelectedIndex = 2 Then
            tmpDataType = "'1' OR A.STATUS = '2' OR A.STATUS = '3'"
        End If

        ' Clear removes both items and columns; the extra Columns.Clear leaves the header empty
        ' before the file-specific layout is added.
        ListView2.Clear()
        ListView2.Columns.Clear()

        If tmpFile = "PERSON" Then
            With ListView2
                ' ROWID, STATUS and CODE_ID have width 0, so they are hidden but still present.
                ' ListView2_Click reads CODE_ID as SubItems(2), and every layout here must keep
                ' the same order that DisplayData2 uses.
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEX", 60, HorizontalAlignment.Center)
                .Columns.Add("BIRTH", 100, HorizontalAlignment.Center)
                .Columns.Add("MSTATUS", 60, HorizontalAlignment.Center)
                .Columns.Add("OCCUPA", 60, HorizontalAlignment.Center)
                .Columns.Add("NATION", 60, HorizontalAlignment.Center)
                .Columns.Add("TYPEAREA", 60, HorizontalAlignment.Center)
                ' ERROR_CODE is the visible copy of CODE_ID, added last by DisplayData2.
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "EPI" Then
            With ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("VCCTYPE", 60, HorizontalAlignment.Center)
                .Columns.Add("VCCPLACE", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "ANC" Then
            With ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("GA", 60, HorizontalAlignment.Center)
                .Columns.Add("APLACE", 60, HorizontalAlignment.Center)
                .Columns.Add("ANCRES", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "FP" Then
            With ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("FPTYPE", 60, HorizontalAlignment.Center)
                .Columns.Add("FPPLACE", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "MCH" Then
            With ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                ' MCH has the widest layout; its column order must match the run of SubItems.Add
                ' calls in the MCH branch of DisplayData2.
                .Columns.Add("GRAVIDA", 120, HorizontalAlignment.Center)
                .Columns.Add("LMP", 100, HorizontalAlignment.Center)
                .Columns.Add("EDC", 100, HorizontalAlignment.Center)
                .Columns.Add("VDRL_RS", 60, HorizontalAlignment.Center)
                .Columns.Add("HB_RS", 60, HorizontalAlignment.Center)
                .Columns.Add("THALASS", 60, HorizontalAlignment.Center)
                .Columns.Add("DENTAL", 60, HorizontalAlignment.Center)
                .Columns.Add("TCARIES", 60, HorizontalAlignment.Center)
                .Columns.Add("TARTAR", 60, HorizontalAlignment.Center)
                .Columns.Add("GUMINF", 60, HorizontalAlignment.Center)
                .Columns.Add("BDATE", 100, HorizontalAlignment.Center)
                .Columns.Add("BPLACE", 60, HorizontalAlignment.Center)
                .Columns.Add("BTYPE", 60, HorizontalAlignment.Center)
                .Columns.Add("BDOCTOR", 60, HorizontalAlignment.Center)
                .Columns.Add("PPCARE1", 100, HorizontalAlignment.Center)
                .Columns.Add("PPCARE2", 100, HorizontalAlignment.Center)
                .Columns.Add("PPCARE3", 100, HorizontalAlignment.Center)
                .Columns.Add("PPRES", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "PP" Then
            With ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("GRAVIDA", 120, HorizontalAlignment.Center)
                .Columns.Add("BDATE", 100, HorizontalAlignment.Center)
                .Columns.Add("BPLACE", 60, HorizontalAlignment.Center)
                .Columns.Add("BTYPE", 60, HorizontalAlignment.Center)
                .Columns.Add("BDOCTOR", 60, HorizontalAlignment.Center)
                .Columns.Add("BWEIGHT", 60, HorizontalAlignment.Center)
                .Columns.Add("BCARE1", 100, HorizontalAlignment.Center)
                .Columns.Add("BCARE2", 100, HorizontalAlignment.Center)
                .Columns.Add("BCARE3", 100, HorizontalAlignment.Center)
                .Columns.Add("BCRES", 100, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        End If

        ' The label shows the Thai word for file followed by the chosen name.
        lblTable.Text = "แฟ้ม " & tmpFile

        ' For example, tmpFile EPI gives M_EPI.
        tmpTable = "M_" + tmpFile

        'connect database
        clsDataAccess.Lc_DataAcc.getDB_Conn()
        'call business method ข้อมูลที่ผ่าน
        If tmpFile = "PERSON" Then
            ' PERSON is read alone with SelectData. Every other file goes through SelectData2 with
            ' M_PERSON as well, and DisplayData2 reads HN, CID, NAME and LNAME from those results.
            ds = Lc_Business.SelectData(tmpTable, tmpDataType, tmpFilenameSend)
        Else
            ds = Lc_Business.SelectData2(tmpTable, "M_PERSON", tmpDataType, tmpFilenameSend)
        End If

        DisplayData2(ds)
        ' The count label uses the number of rows returned, not the number DisplayData2 actually
        ' managed to add.
        lblAmount.Text = "จำนวนข้อมูล " & ds.Tables(0).Rows.Count.ToString("#,##0") & " รายการ"

        ListView2.View = View.Details
        ListView2.GridLines = True


    End Sub

    ''' <summary>
    ''' Fills ListView2 with one item per row of ds, laid out according to tmpFile. Every branch
    ''' starts with ROWID, STATUS and CODE_ID, so they line up with the three hidden columns.
    ''' </summary>
    Private Sub DisplayData2(ByVal ds As DataSet)

        Dim ar As DataRow
        ' ListItem starts as a detached item, so it is never Nothing at the colouring step even
        ' when tmpFile matches no branch; in that case the row is simply not added.
        Dim ListItem As New ListViewItem
        Dim i As Integer

        Cursor.Current = Cursors.WaitCursor
        Try
            Me.ListView2.Items.Clear()
            ' BeginUpdate stops redrawing while rows are added; EndUpdate is called on both the
            ' success path and the error path.
            Me.ListView2.BeginUpdate()

            For i = 0 To ds.Tables(0).Rows.Count - 1
                ar = ds.Tables(0).Rows(i)

                If tmpFile = "PERSON" Then
                    ListItem = Me.ListView2.Items.Add(ar("ROWID"))
                    ListItem.SubItems.Add(ar("STATUS"))
                    ' A null CODE_ID becomes a blank string, which keeps column index 2 aligned
                    ' for ListView2_Click.
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ' In the PERSON branch, PCUCODE through TYPEAREA are added without DBNull
                    ' checks, unlike the other branches.
                    ListItem.SubItems.Add(ar("PCUCODE"))
                    ListItem.SubItems.Add(ar("PID"))
                    ListItem.SubItems.Add(ar("HN"))
                    ListItem.SubItems.Add(ar("CID"))
                    ' The display name is NAME, two spaces, then LNAME.
                    ListItem.SubItems.Add(ar("NAME") & "  " & ar("LNAME"))
                    ListItem.SubItems.Add(ar("SEX"))
                    ListItem.SubItems.Add(ar("BIRTH"))
                    ListItem.SubItems.Add(ar("MSTATUS"))
                    ListItem.SubItems.Add(ar("OCCUPA"))
                    ListItem.SubItems.Add(ar("NATION"))
                    ListItem.SubItems.Add(ar("TYPEAREA"))
                    ' The trailing ERROR_CODE cell is added only when CODE_ID is not null;
                    ' otherwise that visible column is left empty.
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    End If

                ElseIf tmpFile = "EPI" Then
                    ListItem = Me.ListView2.Items.Add(ar("ROWID"))
                    ListItem.SubItems.Add(ar("STATUS"))
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ListItem.SubItems.Add(ar("PCUCODE"))
                    ListItem.SubItems.Add(ar("PID"))

                    ' For the other files the HN, CID and name columns come from the M_PERSON side
                    ' and may be null, so each one falls back to a blank.
                    If Not IsDBNull(ar("HN")) Then
                        ListItem.SubItems.Add(ar("HN"))
                    Else
                        ListItem.SubItems.Add("")
                    End If

                    If Not IsDBNull(ar("CID")) Then
                        ListItem.SubItems.Add(ar("CID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ' With And both sides are evaluated; a null in either NAME or LNAME leaves the
                    ' name blank.
                    If Not IsDBNull(ar("NAME")) And Not IsDBNull(ar("LNAME")) Then
                        ListItem.SubItems.Add(ar("NAME") & "  " & ar("LNAME"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ListItem.SubItems.Add(ar("SEQ"))
                    ListItem.SubItems.Add(ar("DATE_SERV"))
                    ListItem.SubItems.Add(ar("VCCTYPE"))
                    ListItem.SubItems.Add(ar("VCCPLACE"))
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    End If

                ElseIf tmpFile = "ANC" Then
                    ListItem = Me.ListView2.Items.Add(ar("ROWID"))
                    ListItem.SubItems.Add(ar("STATUS"))
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ListItem.SubItems.Add(ar("PCUCODE"))
                    ListItem.SubItems.Add(ar("PID"))
                    If Not IsDBNull(ar("HN")) Then
                        ListItem.SubItems.Add(ar("HN"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(ar("CID")) Then
                        ListItem.SubItems.Add(ar("CID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(ar("NAME")) And Not IsDBNull(ar("LNAME")) Then
                        ListItem.SubItems.Add(ar("NAME") & "  " & ar("LNAME"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ListItem.SubItems.Add(ar("SEQ"))
                    ListItem.SubItems.Add(ar("DATE_SERV"))
                    ListItem.SubItems.Add(ar("GA"))
                    ListItem.SubItems.Add(ar("APLACE"))
                    ListItem.SubItems.Add(ar("ANCRES"))
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    End If

                ElseIf tmpFile = "FP" Then
                    ListItem = Me.ListView2.Items.Add(ar("ROWID"))
                    ListItem.SubItems.Add(ar("STATUS"))
                 
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ListItem.SubItems.Add(ar("PCUCODE"))
                    ListItem.SubItems.Add(ar("PID"))
                    If Not IsDBNull(ar("HN")) Then
                        ListItem.SubItems.Add(ar("HN"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(ar("CID")) Then
                        ListItem.SubItems.Add(ar("CID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(ar("NAME")) And Not IsDBNull(ar("LNAME")) Then
                        ListItem.SubItems.Add(ar("NAME") & "  " & ar("LNAME"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ListItem.SubItems.Add(ar("SEQ"))
                    ListItem.SubItems.Add(ar("DATE_SERV"))
                    ListItem.SubItems.Add(ar("FPTYPE"))
                    ListItem.SubItems.Add(ar("FPPLACE"))
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    End If

                ElseIf tmpFile = "MCH" Then
                    ListItem = Me.ListView2.Items.Add(ar("ROWID"))
                    ListItem.SubItems.Add(ar("STATUS"))
   
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ListItem.SubItems.Add(ar("PCUCODE"))
                    ListItem.SubItems.Add(ar("PID"))
                    If Not IsDBNull(ar("HN")) Then
                        ListItem.SubItems.Add(ar("HN"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(ar("CID")) Then
                        ListItem.SubItems.Add(ar("CID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(ar("NAME")) And Not IsDBNull(ar("LNAME")) Then
                        ListItem.SubItems.Add(ar("NAME") & "  " & ar("LNAME"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ListItem.SubItems.Add(ar("GRAVIDA"))
                    ListItem.SubItems.Add(ar("LMP"))
                    ListItem.SubItems.Add(ar("EDC"))
                    ListItem.SubItems.Add(ar("VDRL_RS"))
                    ListItem.SubItems.Add(ar("HB_RS"))
                    ListItem.SubItems.Add(ar("THALASS"))
                    ListItem.SubItems.Add(ar("DENTAL"))
                    ListItem.SubItems.Add(ar("TCARIES"))
                    ListItem.SubItems.Add(ar("TARTAR"))
                    ListItem.SubItems.Add(ar("GUMINF"))
                    ListItem.SubItems.Add(ar("BDATE"))
                    ListItem.SubItems.Add(ar("BPLACE"))
                    ListItem.SubItems.Add(ar("BTYPE"))
                    ListItem.SubItems.Add(ar("BDOCTOR"))
                    ListItem.SubItems.Add(ar("PPCARE1"))
                    ListItem.SubItems.Add(ar("PPCARE2"))
                    ListItem.SubItems.Add(ar("PPCARE3"))
                    ListItem.SubItems.Add(ar("PPRES"))
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    End If

                ElseIf tmpFile = "PP" Then
                    ListItem = Me.ListView2.Items.Add(ar("ROWID"))
                    ListItem.SubItems.Add(ar("STATUS"))
                
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ListItem.SubItems.Add(ar("PCUCODE"))
                    ListItem.SubItems.Add(ar("PID"))
                    If Not IsDBNull(ar("HN")) Then
                        ListItem.SubItems.Add(ar("HN"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(ar("CID")) Then
                        ListItem.SubItems.Add(ar("CID"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(ar("NAME")) And Not IsDBNull(ar("LNAME")) Then
                        ListItem.SubItems.Add(ar("NAME") & "  " & ar("LNAME"))
                    Else
                        ListItem.SubItems.Add("")
                    End If
                    ListItem.SubItems.Add(ar("GRAVIDA"))
                    ListItem.SubItems.Add(ar("BDATE"))
                    ListItem.SubItems.Add(ar("BPLACE"))
                    ListItem.SubItems.Add(ar("BTYPE"))
                    ListItem.SubItems.Add(ar("BDOCTOR"))
                    ListItem.SubItems.Add(ar("BWEIGHT"))
                    ListItem.SubItems.Add(ar("BCARE1"))
                    ListItem.SubItems.Add(ar("BCARE2"))
                    ListItem.SubItems.Add(ar("BCARE3"))
                    ListItem.SubItems.Add(ar("BCRES"))
                    If Not IsDBNull(ar("CODE_ID")) Then
                        ListItem.SubItems.Add(ar("CODE_ID"))
                    End If

                End If

                ' When the All view (index 2) is chosen, STATUS "1" rows end up MistyRose, which
                ' overrides the MintCream set just before. All other rows get plain alternating
                ' MintCream on even indexes. Example: in view 2, a status-1 row at index 4 ends
                ' MistyRose.
                If ar("STATUS") = "1" And cboSelect.SelectedIndex = 2 Then
                    If ListItem.Index Mod 2 = 0 Then
                        ListItem.BackColor = System.Drawing.Color.MintCream
                    End If
                    ListItem.BackColor = System.Drawing.Color.MistyRose

                Else
                    If ListItem.Index Mod 2 = 0 Then
                        ListItem.BackColor = System.Drawing.Color.MintCream
                    End If
                End If
            Next
            Me.ListView2.EndUpdate()

        Catch ex As Exception
            ' On error, redrawing resumes with the rows added so far and the message is shown.
            Me.ListView2.EndUpdate()
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Exit Sub inside Catch still runs Finally, so the cursor is reset.
            Exit Sub
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Closes the form without any further database work.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads the hidden CODE_ID (SubItems(2)) of the last selected ListView2 row and lists its
    ''' codes in ListView3. With no selection, the value stays empty and ListView3 simply ends up
    ''' cleared.
    ''' </summary>
    Private Sub ListView2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.Click
        Dim tmpValidate As String = ""

        ListView3.Items.Clear()

        Dim LVItem2 As ListViewItem

        For i As Integer = 0 To ListView2.SelectedItems.Count - 1
            LVItem2 = ListView2.SelectedItems.Item(i)
            ' Index 2 matches the width-0 CODE_ID column added by ListView1_Click.
            tmpValidate = LVItem2.SubItems(2).Text
        Next

        Call LoadValidateResult(tmpValidate)


    End Sub
    ''' <summary>
    ''' Splits strVal on commas and looks up each piece with SelectErrorCODE. Each result is
    ''' appended to ListView3 through DisplayData3. For a value like ",PE9202,PE9203", the pieces
    ''' are "", "PE9202" and "PE9203", so three lookups run, including one for the empty piece.
    ''' </summary>
    Private Sub LoadValidateResult(ByVal strVal As String)

        Dim Codes() As String
        ' The Catch is empty, so any failure silently ends the loop and keeps only the rows shown
        ' so far.
        Try
            Dim ds As DataSet
            'Clear ListView3
            ListView3.Items.Clear()

            ' An empty value leaves ListView3 empty after the Clear above.
            If strVal = "" Then
                Exit Sub
            Else
                Codes = strVal.Split(",")
            End If

            For Each strValue As String In Codes
                ' getDB_Conn is called again before each lookup.
                clsDataAccess.Lc_DataAcc.getDB_Conn()
                ds = Lc_Business.SelectErrorCODE(strValue)

                DisplayData3(ds)
            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Appends one ListView3 item per row of ds without clearing; clearing is left to
    ''' LoadValidateResult, which calls this once per code.
    ''' </summary>
    Private Sub DisplayData3(ByVal ds As DataSet)

        Dim ar As DataRow
        Dim ListItem As ListViewItem
        Dim i As Integer

        Cursor.Current = Cursors.WaitCursor
        Try

            Me.ListView3.BeginUpdate()

            For i = 0 To ds.Tables(0).Rows.Count - 1
                ar = ds.Tables(0).Rows(i)

                ' CODE_ID, EXPLAIN and REMARK must be present in the SelectErrorCODE result; a
                ' missing or null column goes to the Catch below.
                ListItem = Me.ListView3.Items.Add(ar("CODE_ID"))
                ListItem.SubItems.Add(ar("EXPLAIN"))
                ListItem.SubItems.Add(ar("REMARK"))

                ' Index keeps counting across calls, so the shading alternates over the whole list
                ' rather than restarting for each code.
                If ListItem.Index Mod 2 = 0 Then
                    ListItem.BackColor = System.Drawing.Color.MintCream
                End If
            Next
            Me.ListView3.EndUpdate()

        Catch ex As Exception
            ' On error, redrawing resumes and the message is shown; Finally restores the cursor.
            Me.ListView3.EndUpdate()
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Performs the same lookup as ListView2_Click. A click that changes the selection raises both
    ''' events, so the list may be rebuilt twice.
    ''' </summary>
    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        Dim tmpValidate As String = ""

        ListView3.Items.Clear()

        Dim LVItem2 As ListViewItem

        For i As Integer = 0 To ListView2.SelectedItems.Count - 1
            LVItem2 = ListView2.SelectedItems.Item(i)
            tmpValidate = LVItem2.SubItems(2).Text
        Next

        Call LoadValidateResult(tmpValidate)

    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Passes ListView2 to ExportListViewToCsv, so the export covers whichever file and status
        ' filter were last loaded.
        ExportListViewToCsv(Me.ListView2)
    End Sub
End Class

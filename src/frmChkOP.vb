''' <summary>
''' Runs a fixed sequence of validation passes over the PERSON, SERVICE, DIAG, PROCED and DRUG
''' tables for the upload named by tmpFilenameSend, then shows per-file results and lets the user
''' drill down into rows and their error codes. On load it fills ListView1 from the "2" summary set
''' and ListView4 from the "B" set. cmdCheck_Click runs the checks phase by phase, writes fresh
''' totals through updateCheck and redraws those grids as it goes. Clicking a file in ListView1
''' stores it in tmpFile and a STATUS filter in tmpDataType, rebuilds ListView2's columns, and then
''' DisplayData2 reads tmpFile to pick the matching row layout. Selecting a ListView2 row splits its
''' hidden CODE_ID text on commas and lists each code's explanation in ListView3, and Button3
''' exports ListView2 to CSV.
''' </summary>
Public Class frmChkOP
    ''' <summary>
    ''' Holds the latest count from countM_UPLOAD2 or countAddOn during cmdCheck_Click until it is
    ''' handed to updateCheck. DisplayData declares a local of the same name, so the grid code never
    ''' reads this field.
    ''' </summary>
    Dim tmpAmount As Integer
    ''' <summary>
    ''' File name chosen in ListView1 (PERSON, SERVICE, DIAG, PROCED or DRUG). ListView1_Click sets
    ''' it and DisplayData2 reads it to choose a layout, so it must be set before DisplayData2 runs.
    ''' It starts empty and keeps its last value when a click selects nothing.
    ''' </summary>
    Dim tmpFile As String = ""
    ''' <summary>
    ''' Table name built as "M_" plus tmpFile (DIAG gives M_DIAG), passed to SelectData or
    ''' SelectData2.
    ''' </summary>
    Dim tmpTable As String = ""
    ''' <summary>
    ''' STATUS condition fragment chosen from cboSelect in ListView1_Click and passed to the select
    ''' calls there.
    ''' </summary>
    Dim tmpDataType As String = ""

#Region "main"
    ''' <summary>
    ''' Builds the column sets for the summary, error-code and add-on grids, then loads the current
    ''' upload's two summaries: the "2" set feeds ListView1 through DisplayData and the "B" set
    ''' feeds ListView4 through DisplayData4. The check button is enabled only when tmpFileStatus is
    ''' not "1".
    ''' </summary>
    Private Sub frmChkOP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The progress bar stays hidden until cmdCheck_Click starts a run, and that run hides it
        ' again at the end.
        Me.ToolStripProgressBar1.Visible = False

        With Me.ListView1
            .Columns.Add("แฟ้ม", 60, HorizontalAlignment.Center)
            .Columns.Add("จำนวน", 65, HorizontalAlignment.Center)
            .Columns.Add("ข้อมูลที่ไม่ผ่าน", 85, HorizontalAlignment.Center)
            .Columns.Add("ผ่านร้อยละ", 80, HorizontalAlignment.Center)
        End With
        ' Columns only appear in Details view, so each grid is switched to it after its columns
        ' are added.
        Me.ListView1.View = View.Details
        Me.ListView1.GridLines = True

        With Me.ListView3
            .Columns.Add("CODE", 60, HorizontalAlignment.Center)
            .Columns.Add("คำอธิบาย", 360, HorizontalAlignment.Left)
            .Columns.Add("การแก้ไข", 300, HorizontalAlignment.Left)
        End With
        Me.ListView3.View = View.Details
        Me.ListView3.GridLines = True

        With Me.ListView4
            .Columns.Add("รายการ Add On", 150, HorizontalAlignment.Left)
            .Columns.Add("Point", 140, HorizontalAlignment.Center)
        End With
        Me.ListView4.View = View.Details
        Me.ListView4.GridLines = True

        ' Connects before the two SelectM_UPLOAD reads; the same call comes before queries
        ' elsewhere in the form.
        Lc_DataAcc.getDB_Conn()
        Dim ds As DataSet

        ' The first argument selects the summary set. "2" is the per-file set that cmdCheck_Click
        ' also writes, through updateCheck with "2".
        ds = Lc_Business.SelectM_UPLOAD("2", tmpFilenameSend)
        ' ประมวผลและแสดงผล
        DisplayData(ds)

        ' The "B" set holds the add-on totals that cmdCheck_Click writes through updateCheck with
        ' "B".
        ds = Lc_Business.SelectM_UPLOAD("B", tmpFilenameSend)
        DisplayData4(ds)

        ' Index 0 makes ListView1_Click show only STATUS '1' rows until the user picks another
        ' option.
        Me.cboSelect.SelectedIndex = 0

        ' A tmpFileStatus of "1" blocks a new run from this form; any other value leaves the check
        ' button usable.
        If tmpFileStatus = "1" Then
            Me.cmdCheck.Enabled = False
        Else
            Me.cmdCheck.Enabled = True
        End If
        ' The title is extended with tmpFilename_send and tmpDate_send, while the queries use
        ' tmpFilenameSend.
        Me.Text = Me.Text + " ชื่อไฟล์ : " & tmpFilename_send & " นำเข้าเมื่อ : " & tmpDate_send
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds ListView1 with one row per file: name, row count, failed count and pass percentage.
    ''' The percentage is 100 minus failed over total as a percent, so AMOUNT 200 with ERROR 5 gives
    ''' 100 - 500/200 = 97.50. An empty ERROR shows "-" in both result columns, zero shows "100.00",
    ''' and a negative count shows "-" for the percentage. An exception raises a message box and
    ''' keeps the rows already added.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)
        Dim dr As DataRow
        Dim li As ListViewItem
        ' These locals shadow the form-level tmpAmount. VB's / operator returns a Double, so the
        ' percentage keeps its fraction before the "##0.00" format rounds it.
        Dim tmpAmount, tmpError, i As Integer
        Try
            Me.ListView1.Items.Clear()

            For i = 0 To ds.Tables(0).Rows.Count - 1
                dr = ds.Tables(0).Rows(i)     ' DataRow
                tmpAmount = dr.Item("AMOUNT")
                li = Me.ListView1.Items.Add(dr.Item("FILENAME"))
                li.SubItems.Add(CType(dr.Item("AMOUNT"), Integer).ToString("#,##0"))
                ' DBNull.ToString returns an empty string, so a null ERROR takes this branch
                ' instead of reaching the Integer casts below.
                If dr.Item("ERROR").ToString.Length = 0 Then
                    li.SubItems.Add("-")
                    li.SubItems.Add("-")
                Else
                    li.SubItems.Add(CType(dr.Item("ERROR"), Integer).ToString("#,##0"))
                    If CInt(dr.Item("ERROR")) > 0 Then
                        tmpError = dr.Item("ERROR")
                        li.SubItems.Add(((100 - ((tmpError * 100) / tmpAmount))).ToString("##0.00"))
                    ElseIf CInt(dr.Item("ERROR")) = 0 Then
                        li.SubItems.Add("100.00")
                    Else
                        li.SubItems.Add("-")
                    End If
                End If
                ' Rows with an even index (0, 2, 4 ...) are tinted to stripe the grid; each
                ' Display method uses the same rule.
                If li.Index Mod 2 = 0 Then
                    li.BackColor = Color.MintCream
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Runs the validation in phases (PERSON; SERVICE with DIAG; PROCED; DRUG; add-on flags; add-on
    ''' totals) and finishes by updating the upload records and statuses. Each table's checks sit
    ''' between update_CODE_ID2 and update_CODE_ID. After each phase the code calls countM_UPLOAD2,
    ''' updateCheck with "2" and SelectM_UPLOAD("2"), so ListView1 shows new counts while later
    ''' phases still run. None of these calls is inside a Try block, so an exception ends the run
    ''' there and the later steps, including hiding the progress bar, do not run.
    ''' </summary>
    Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheck.Click
        Dim ds As DataSet
        Dim mtime As TimeSpan
        Cursor.Current = Cursors.WaitCursor
        ' Start time for the elapsed-time text written to sbr1 at the end.
        Dim start As Date = Date.Now
        sbr1.Text = "ประมวลผลแฟ้ม PERSON"

        Me.ToolStripProgressBar1.Visible = True
        ' The handler keeps the UI thread busy, so the status strip is repainted explicitly;
        ' otherwise the new text and bar would not appear until the run ends.
        Me.StatusStrip1.Refresh()

        ' Each table's checks are bracketed by update_CODE_ID2 before them and update_CODE_ID
        ' after them; keep new checks for a table inside that bracket.
        Lc_BusinessEntity.update_CODE_ID2("M_PERSON", tmpFilenameSend)

        ' The PERSON steps move the bar in sixths of 100: 17, 33, 50, 67, 83, 100.
        Me.ToolStripProgressBar1.Value = 17
        ' Person duplicates are checked twice, first on CID and then on PID, each with its own
        ' code string.
        DupActionPerson("M_PERSON", "CID", ",PE9202")
        Me.ToolStripProgressBar1.Value = 33
        DupActionPerson("M_PERSON", "PID", ",PE9203")
        Me.ToolStripProgressBar1.Value = 50
        ' The PERSON phase names M_SERVICE here, before the SERVICE phase below has run its own
        ' checks.
        Lc_BusinessEntity.checkPersonRelate("M_PERSON", "M_SERVICE", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 67
        Lc_BusinessEntity.checkNotNull("M_PERSON", ",PE9200", "PERSON_USE", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 83
        Lc_BusinessEntity.update_CODE_ID("M_PERSON", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 100

        Lc_DataAcc.getDB_Conn()
        ' Only the first row's AMOUNT is read, so the count query must return at least one row.
        ds = Lc_Business.countM_UPLOAD2("M_PERSON", tmpFilenameSend)
        tmpAmount = CType(ds.Tables(0).Rows(0).Item("AMOUNT"), Int32).ToString("#,##0")
        ' The PERSON total is written under set "2", and SelectM_UPLOAD("2") reads it straight
        ' back to redraw ListView1.
        Lc_BusinessEntity.updateCheck("PERSON", tmpAmount, "2", tmpFilenameSend)
        ds = Lc_Business.SelectM_UPLOAD("2", tmpFilenameSend)
        DisplayData(ds)
        Me.ListView1.Refresh()

        sbr1.Text = "ประมวลผลแฟ้ม SERVICE,DIAG"
        Me.ToolStripProgressBar1.Value = 0
        Me.StatusStrip1.Refresh()
        Lc_BusinessEntity.update_CODE_ID2("M_DIAG", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 6
        Lc_BusinessEntity.checkRelateData("M_DIAG", ",DX9230", "DIAGCODE", "CODE", "L_ICD10", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 11

        ' Runs once per sex pairing: "1" with "F" under ,DX9232a and "2" with "M" under ,DX9232b.
        ' The two age checks that follow both use ,DX9232c.
        Lc_BusinessEntity.checkDiagSEX("M_DIAG", "M_PERSON", "1", "F", ",DX9232a", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 17
        Lc_BusinessEntity.checkDiagSEX("M_DIAG", "M_PERSON", "2", "M", ",DX9232b", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 22

        Lc_BusinessEntity.checkDiagAge("M_DIAG", "M_PERSON", ",DX9232c", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 28

        Lc_BusinessEntity.checkDiagAgeDay("M_DIAG", "M_PERSON", ",DX9232c", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 33
        ' The allowed DIAGTYPE values are passed as an SQL literal list of quoted items; to allow
        ' another type, add another quoted item.
        Lc_BusinessEntity.checkNotInValue("M_DIAG", ",DX9231", "DIAGTYPE", "'1','2','3','4','5'", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 39

        Me.ToolStripProgressBar1.Value = 44
        Lc_BusinessEntity.update_CODE_ID2("M_SERVICE", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 50
        Lc_BusinessEntity.checkRelatePerson("M_SERVICE", "M_PERSON", ",OP9200", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 56
        Lc_BusinessEntity.checkRelateData("M_SERVICE", ",OP9201", "PCUCODE", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 61
        Lc_BusinessEntity.checkYear("M_SERVICE", ",OP9205", "DATE_SERV", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 67
        Lc_BusinessEntity.checkRelateData("M_SERVICE", ",OP9206", "SUBCLINIC", "CLINIC_CODE", "L_CLINIC", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 72
        ' Service and diagnosis rows are checked in both directions with the same five-column
        ' condition: M_SERVICE against M_DIAG under ,OP9230, then M_DIAG against M_SERVICE under
        ' ,DX9200. The condition text uses the aliases A and B.
        Lc_BusinessEntity.checkServiceRelate("M_SERVICE", "M_DIAG", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.SEQ = B.SEQ AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC", ",OP9230", tmpFilenameSend)
        Lc_BusinessEntity.checkServiceRelate("M_DIAG", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.SEQ = B.SEQ AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC", ",DX9200", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 78
        ' The third argument joins a REFERIN = '1' filter to the REFINHOS column name; the next
        ' call does the same with REFEROUT and REFOUHOS.
        Lc_BusinessEntity.checkRelateDataForRefer("M_SERVICE", ",RF9225", "REFERIN = '1' AND REFINHOS", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 83
        Lc_BusinessEntity.checkRelateDataForRefer("M_SERVICE", ",RF9226", "REFEROUT = '1' AND REFOUHOS", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 89
        ' Each duplicate key list goes through DupAction and then DupAction2 with the same
        ' arguments. The column list must name the same columns as the placeholders those methods
        ' build for the file name in the last argument.
        DupAction("M_SERVICE", "PCUCODE,PID,SEQ,DATE_SERV,CLINIC", ",OP9299", "SERVICE")
        DupAction2("M_SERVICE", "PCUCODE,PID,SEQ,DATE_SERV,CLINIC", ",OP9299", "SERVICE")
        Me.ToolStripProgressBar1.Value = 94
        DupAction("M_DIAG", "PCUCODE,PID,SEQ,DATE_SERV,DIAGCODE,CLINIC", ",DX9299", "DIAG")
        DupAction2("M_DIAG", "PCUCODE,PID,SEQ,DATE_SERV,DIAGCODE,CLINIC", ",DX9299", "DIAG")
        Me.ToolStripProgressBar1.Value = 100
        ' update_CODE_ID for DIAG and SERVICE runs only after both tables' duplicate passes, which
        ' closes the bracket that update_CODE_ID2 opened earlier in this phase.
        Lc_BusinessEntity.update_CODE_ID("M_DIAG", tmpFilenameSend)
        Lc_BusinessEntity.update_CODE_ID("M_SERVICE", tmpFilenameSend)

        ' SERVICE and DIAG each get their own count and updateCheck before one shared redraw of
        ' ListView1.
        ds = Lc_Business.countM_UPLOAD2("M_SERVICE", tmpFilenameSend)
        tmpAmount = CType(ds.Tables(0).Rows(0).Item("AMOUNT"), Int32).ToString("#,##0")
        Lc_BusinessEntity.updateCheck("SERVICE", tmpAmount, "2", tmpFilenameSend)
        ds = Lc_Business.countM_UPLOAD2("M_DIAG", tmpFilenameSend)
        tmpAmount = CType(ds.Tables(0).Rows(0).Item("AMOUNT"), Int32).ToString("#,##0")
        Lc_BusinessEntity.updateCheck("DIAG", tmpAmount, "2", tmpFilenameSend)
        ds = Lc_Business.SelectM_UPLOAD("2", tmpFilenameSend)
        DisplayData(ds)
        Me.ListView1.Refresh()

        sbr1.Text = "ประมวลผลแฟ้ม PROCED"
        Me.ToolStripProgressBar1.Value = 0
        Me.StatusStrip1.Refresh()
        Lc_BusinessEntity.update_CODE_ID2("M_PROCED", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 20
        ' PROCED rows are matched to M_SERVICE with the same five-column condition used for DIAG,
        ' so this phase comes after the SERVICE checks above.
        Lc_BusinessEntity.checkServiceRelate("M_PROCED", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.SEQ = B.SEQ AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC", ",PX9200", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 40
        Lc_BusinessEntity.checkRelateData("M_PROCED", ",PX9230", "PROCED", "CODE", "L_ICD9", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 60
        DupAction("M_PROCED", "PCUCODE,PID,SEQ,DATE_SERV,PROCED,CLINIC", ",PX9299", "PROCED")
        DupAction2("M_PROCED", "PCUCODE,PID,SEQ,DATE_SERV,PROCED,CLINIC", ",PX9299", "PROCED")
        Me.ToolStripProgressBar1.Value = 80
        Lc_BusinessEntity.update_CODE_ID("M_PROCED", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 100

        ds = Lc_Business.countM_UPLOAD2("M_PROCED", tmpFilenameSend)
        tmpAmount = CType(ds.Tables(0).Rows(0).Item("AMOUNT"), Int32).ToString("#,##0")
        Lc_BusinessEntity.updateCheck("PROCED", tmpAmount, "2", tmpFilenameSend)
        ds = Lc_Business.SelectM_UPLOAD("2", tmpFilenameSend)
        DisplayData(ds)
        Me.ListView1.Refresh()


        sbr1.Text = "ประมวลผลแฟ้ม DRUG"
        Me.ToolStripProgressBar1.Value = 0
        Me.StatusStrip1.Refresh()
        Lc_BusinessEntity.update_CODE_ID2("M_DRUG", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 20
        Lc_BusinessEntity.checkServiceRelate("M_DRUG", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.SEQ = B.SEQ AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC", ",RX9200", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 40
        Lc_BusinessEntity.checkRelateData("M_DRUG", ",RX9230", "DIDSTD", "STD_CODE", "L_DRUGS", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 60
        DupAction("M_DRUG", "PCUCODE,PID,SEQ,DATE_SERV,DIDSTD,CLINIC", ",RX9299", "DRUG")
        DupAction2("M_DRUG", "PCUCODE,PID,SEQ,DATE_SERV,DIDSTD,CLINIC", ",RX9299", "DRUG")
        Me.ToolStripProgressBar1.Value = 80
        Lc_BusinessEntity.update_CODE_ID("M_DRUG", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 100

        ds = Lc_Business.countM_UPLOAD2("M_DRUG", tmpFilenameSend)
        tmpAmount = CType(ds.Tables(0).Rows(0).Item("AMOUNT"), Int32).ToString("#,##0")
        Lc_BusinessEntity.updateCheck("DRUG", tmpAmount, "2", tmpFilenameSend)

        ds = Lc_Business.SelectM_UPLOAD("2", tmpFilenameSend)
        DisplayData(ds)
        Me.ListView1.Refresh()

        sbr1.Text = "ประมวลผล OP"
        Me.ToolStripProgressBar1.Value = 0
        Me.StatusStrip1.Refresh()

        ' Add-on steps run after the DRUG and PROCED phases and name the DRUG_AF, PROCED_AF and
        ' REFER_AF columns of M_SERVICE. REFER_AF comes from checkAddon2 with M_SERVICE alone.
        ' DisplayData2 shows these three columns for SERVICE rows.
        Lc_BusinessEntity.checkAddon("M_SERVICE", "M_DRUG", "DRUG_AF", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 33
        Lc_BusinessEntity.checkAddon("M_SERVICE", "M_PROCED", "PROCED_AF", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 67
        Lc_BusinessEntity.checkAddon2("M_SERVICE", "REFER_AF", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 100

        sbr1.Text = "ประมวลผล OP Add On"
        Me.ToolStripProgressBar1.Value = 0
        Me.StatusStrip1.Refresh()
        ' Each add-on total comes from countAddOn on M_SERVICE and is written with updateCheck
        ' under set "B", the set DisplayData4 shows in ListView4. After each of PROCED, DRUG and
        ' REFER, ListView4 is reloaded.
        ds = Lc_Business.countAddOn("M_SERVICE", "PROCED_AF", tmpFilenameSend)
        tmpAmount = CType(ds.Tables(0).Rows(0).Item("AMOUNT"), Int32).ToString("#,##0")
        Lc_BusinessEntity.updateCheck("PROCED", tmpAmount, "B", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 33
        ds = Lc_Business.SelectM_UPLOAD("B", tmpFilenameSend)
        DisplayData4(ds)

        Me.ListView3.Refresh()
        ds = Lc_Business.countAddOn("M_SERVICE", "DRUG_AF", tmpFilenameSend)
        tmpAmount = CType(ds.Tables(0).Rows(0).Item("AMOUNT"), Int32).ToString("#,##0")
        Lc_BusinessEntity.updateCheck("DRUG", tmpAmount, "B", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 67
        ds = Lc_Business.SelectM_UPLOAD("B", tmpFilenameSend)
        DisplayData4(ds)

        Me.ListView3.Refresh()
        ds = Lc_Business.countAddOn("M_SERVICE", "REFER_AF", tmpFilenameSend)
        tmpAmount = CType(ds.Tables(0).Rows(0).Item("AMOUNT"), Int32).ToString("#,##0")
        Lc_BusinessEntity.updateCheck("REFER", tmpAmount, "B", tmpFilenameSend)
        Me.ToolStripProgressBar1.Value = 100
        ds = Lc_Business.SelectM_UPLOAD("B", tmpFilenameSend)
        DisplayData4(ds)
        Me.ListView3.Refresh()

        ' After all totals are written, the upload is updated in M_UPLOAD and M_FILES_UPLOAD, and
        ' then update_status_af runs for each of the five tables.
        Lc_Business.UpdateM_UPLOAD("M_UPLOAD", tmpFilenameSend)
        Lc_Business.UpdateM_UPLOAD2("M_FILES_UPLOAD", tmpFilenameSend)


        Lc_BusinessEntity.update_status_af("M_PERSON", tmpFilenameSend)
        Lc_BusinessEntity.update_status_af("M_SERVICE", tmpFilenameSend)
        Lc_BusinessEntity.update_status_af("M_DIAG", tmpFilenameSend)
        Lc_BusinessEntity.update_status_af("M_PROCED", tmpFilenameSend)
        Lc_BusinessEntity.update_status_af("M_DRUG", tmpFilenameSend)

        ' The elapsed time uses TimeSpan's default text, for example 00:01:05.1234567 for just
        ' over a minute.
        mtime = Date.Now - start
        Me.ToolStripProgressBar1.Visible = False
        sbr1.Text = "เสร็จสิ้นการประมวลผล  ใช้เวลา   " + mtime.ToString
        Me.StatusStrip1.Refresh()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Marks duplicates for SERVICE, DIAG, PROCED and DRUG. checkDup returns the duplicated rows
    ''' for this upload. For each row, updateDup2 gets a WHERE template with @ placeholders, the
    ''' row's ROWID, the error code string and parameters that DupParams builds from that row and
    ''' strField. The four branches differ only in the template, and each one names the same columns
    ''' the caller passes in strField (DIAG uses PCUCODE,PID,SEQ,DATE_SERV,DIAGCODE,CLINIC). Any
    ''' other strFile value leaves every row untouched, and an exception stops the loop with a
    ''' message box.
    ''' </summary>
    Private Sub DupAction(ByVal strTable As String, ByVal strField As String, ByVal strErrorCode As String, ByVal strFile As String)
        Dim ds As DataSet
        Dim strPrimaryKey As String
        Dim strRowID As String
        Dim i As Integer
        Try
            Lc_DataAcc.getDB_Conn()
            ds = Lc_Business.checkDup(strTable, strField, tmpFilenameSend)
            If ds.Tables(0).Rows.Count > 0 Then
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    If strFile = "DIAG" Then

                        ' Placeholders instead of concatenated values: the row's key values come
                        ' from DupParams, and ROWID is passed on its own.
                        strPrimaryKey = "PCUCODE = @PCUCODE AND PID = @PID" + _
                        " AND SEQ = @SEQ AND DATE_SERV = @DATE_SERV" + _
                        " AND DIAGCODE = @DIAGCODE AND CLINIC = @CLINIC"
                        strRowID = ds.Tables(0).Rows(i).Item("ROWID").ToString

                        Lc_BusinessEntity.updateDup2(strTable, strPrimaryKey, strRowID, strErrorCode, tmpFilenameSend, Lc_BusinessEntity.DupParams(ds.Tables(0).Rows(i), strField))

                    ElseIf strFile = "SERVICE" Then
                        strPrimaryKey = "PCUCODE = @PCUCODE AND PID = @PID" + _
                        " AND SEQ = @SEQ AND DATE_SERV = @DATE_SERV" + _
                        " AND CLINIC = @CLINIC"
                        strRowID = ds.Tables(0).Rows(i).Item("ROWID").ToString
                        Lc_BusinessEntity.updateDup2(strTable, strPrimaryKey, strRowID, strErrorCode, tmpFilenameSend, Lc_BusinessEntity.DupParams(ds.Tables(0).Rows(i), strField))

                    ElseIf strFile = "PROCED" Then
                        strPrimaryKey = "PCUCODE = @PCUCODE AND PID = @PID" + _
                        " AND SEQ = @SEQ AND DATE_SERV = @DATE_SERV" + _
                        " AND PROCED = @PROCED AND CLINIC = @CLINIC"
                        strRowID = ds.Tables(0).Rows(i).Item("ROWID").ToString
                        Lc_BusinessEntity.updateDup2(strTable, strPrimaryKey, strRowID, strErrorCode, tmpFilenameSend, Lc_BusinessEntity.DupParams(ds.Tables(0).Rows(i), strField))

                    ElseIf strFile = "DRUG" Then
                        strPrimaryKey = "PCUCODE = @PCUCODE AND PID = @PID" + _
                        " AND SEQ = @SEQ AND DATE_SERV = @DATE_SERV" + _
                        " AND DIDSTD = @DIDSTD AND CLINIC = @CLINIC"
                        strRowID = ds.Tables(0).Rows(i).Item("ROWID").ToString
                        Lc_BusinessEntity.updateDup2(strTable, strPrimaryKey, strRowID, strErrorCode, tmpFilenameSend, Lc_BusinessEntity.DupParams(ds.Tables(0).Rows(i), strField))
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same walk as DupAction, but the duplicates come from checkDup2, which receives only the
    ''' table and column list and no upload file name, and each row goes to updateDup_2.
    ''' cmdCheck_Click calls it right after DupAction with the same four arguments, so the two
    ''' methods' templates for each file must stay identical.
    ''' </summary>
    Private Sub DupAction2(ByVal strTable As String, ByVal strField As String, ByVal strErrorCode As String, ByVal strFile As String)
        Dim ds As DataSet
        Dim strPrimaryKey As String
        Dim strRowID As String
        Dim i As Integer
        Try
            Lc_DataAcc.getDB_Conn()
            ds = Lc_Business.checkDup2(strTable, strField)
            If ds.Tables(0).Rows.Count > 0 Then
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    If strFile = "DIAG" Then

                        strPrimaryKey = "PCUCODE = @PCUCODE AND PID = @PID" + _
                        " AND SEQ = @SEQ AND DATE_SERV = @DATE_SERV" + _
                        " AND DIAGCODE = @DIAGCODE AND CLINIC = @CLINIC"
                        strRowID = ds.Tables(0).Rows(i).Item("ROWID").ToString
                        Lc_BusinessEntity.updateDup_2(strTable, strPrimaryKey, strRowID, strErrorCode, tmpFilenameSend, Lc_BusinessEntity.DupParams(ds.Tables(0).Rows(i), strField))

                    ElseIf strFile = "SERVICE" Then
                        strPrimaryKey = "PCUCODE = @PCUCODE AND PID = @PID" + _
                        " AND SEQ = @SEQ AND DATE_SERV = @DATE_SERV" + _
                        " AND CLINIC = @CLINIC"
                        strRowID = ds.Tables(0).Rows(i).Item("ROWID").ToString
                        Lc_BusinessEntity.updateDup_2(strTable, strPrimaryKey, strRowID, strErrorCode, tmpFilenameSend, Lc_BusinessEntity.DupParams(ds.Tables(0).Rows(i), strField))

                    ElseIf strFile = "PROCED" Then
                        strPrimaryKey = "PCUCODE = @PCUCODE AND PID = @PID" + _
                        " AND SEQ = @SEQ AND DATE_SERV = @DATE_SERV" + _
                        " AND PROCED = @PROCED AND CLINIC = @CLINIC"
                        strRowID = ds.Tables(0).Rows(i).Item("ROWID").ToString
                        Lc_BusinessEntity.updateDup_2(strTable, strPrimaryKey, strRowID, strErrorCode, tmpFilenameSend, Lc_BusinessEntity.DupParams(ds.Tables(0).Rows(i), strField))

                    ElseIf strFile = "DRUG" Then
                        strPrimaryKey = "PCUCODE = @PCUCODE AND PID = @PID" + _
                        " AND SEQ = @SEQ AND DATE_SERV = @DATE_SERV" + _
                        " AND DIDSTD = @DIDSTD AND CLINIC = @CLINIC"
                        strRowID = ds.Tables(0).Rows(i).Item("ROWID").ToString
                        Lc_BusinessEntity.updateDup_2(strTable, strPrimaryKey, strRowID, strErrorCode, tmpFilenameSend, Lc_BusinessEntity.DupParams(ds.Tables(0).Rows(i), strField))
                    End If

                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Marks person duplicates keyed on one column. checkDup returns rows that carry a repeated
    ''' strField value, and updateDup gets that column name and value instead of a ROWID. If n rows
    ''' are returned, updateDup is called n times, even when several rows share a value.
    ''' </summary>
    Private Sub DupActionPerson(ByVal strTable As String, ByVal strField As String, ByVal strErrorCode As String)
        Dim ds As DataSet
        Dim strPrimaryKey As String
        Dim i As Integer
        Try
            Lc_DataAcc.getDB_Conn()
            ds = Lc_Business.checkDup(strTable, strField, tmpFilenameSend)
            If ds.Tables(0).Rows.Count > 0 Then
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    ' Here strPrimaryKey holds the duplicated CID or PID value itself, not a WHERE
                    ' template as in DupAction.
                    strPrimaryKey = ds.Tables(0).Rows(i).Item(strField).ToString
                    Lc_BusinessEntity.updateDup(strTable, strField, strPrimaryKey, strErrorCode, tmpFilenameSend)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the detail view for the file clicked in ListView1. It records the file, turns the
    ''' cboSelect choice into a STATUS filter and rebuilds ListView2's columns for that file. Then
    ''' it loads rows, through SelectData for PERSON and through SelectData2 with M_PERSON for the
    ''' other files, and shows the row count. The column order set here and the sub-item order in
    ''' DisplayData2 must be changed together.
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        Dim i As Integer
        Dim ds As DataSet
        Dim tmpRow As ListViewItem
        ' With several items selected the last one wins; with none, tmpFile keeps its earlier
        ' value.
        For i = 0 To ListView1.SelectedItems.Count - 1
            tmpRow = ListView1.SelectedItems.Item(i)
            tmpFile = tmpRow.SubItems(0).Text
        Next
        ' Each fragment is the tail of a STATUS comparison: index 0 gives '1', index 1 gives '2'
        ' OR A.STATUS = '3', and index 2 covers all three values. Any other index keeps the
        ' previous fragment.
        If cboSelect.SelectedIndex = 0 Then
            tmpDataType = "'1'"
        ElseIf cboSelect.SelectedIndex = 1 Then
            tmpDataType = "'2' OR A.STATUS = '3'"
        ElseIf cboSelect.SelectedIndex = 2 Then
            tmpDataType = "'1' OR A.STATUS = '2' OR A.STATUS = '3'"
        End If

        ' ListView.Clear removes columns as well as items, so every click builds the column set
        ' from scratch.
        Me.ListView2.Clear()
        ListView2.Columns.Clear()
        If tmpFile = "PERSON" Then
            With Me.ListView2
                ' ROWID, STATUS and CODE_ID have zero width, so they are hidden but still filled.
                ' ListView2_Click reads CODE_ID as sub-item 2, so it must stay the third column in
                ' every layout.
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 80, HorizontalAlignment.Center)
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
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "SERVICE" Then
            ' แสดงข้อมูลใน ListView
            With Me.ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 80, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("CLINIC", 60, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("PRICE", 60, HorizontalAlignment.Center)
                .Columns.Add("PAY", 60, HorizontalAlignment.Center)
                .Columns.Add("REFERIN", 60, HorizontalAlignment.Center)
                .Columns.Add("REFINHOS", 60, HorizontalAlignment.Center)
                .Columns.Add("REFEROUT", 60, HorizontalAlignment.Center)
                .Columns.Add("REFOUHOS", 60, HorizontalAlignment.Center)
                .Columns.Add("PROCED", 60, HorizontalAlignment.Center)
                .Columns.Add("DRUG", 60, HorizontalAlignment.Center)
                .Columns.Add("REFER", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "DIAG" Then
            ' แสดงข้อมูลใน ListView
            With Me.ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 80, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("CLINIC", 60, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("DIAGCODE", 60, HorizontalAlignment.Center)
                .Columns.Add("DIAGTYPE", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "PROCED" Then
            ' แสดงข้อมูลใน ListView
            With Me.ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 80, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("CLINIC", 60, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("PROCED", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "DRUG" Then
            ' แสดงข้อมูลใน ListView
            With Me.ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 80, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("CLINIC", 60, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("DIDSTD", 180, HorizontalAlignment.Center)
                .Columns.Add("AMOUNT", 60, HorizontalAlignment.Center)
                .Columns.Add("DRUGPRIC", 60, HorizontalAlignment.Center)
                .Columns.Add("DRUGCOST", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        End If
        Me.lblTable.Text = "แฟ้ม " & tmpFile
        ' The table name is M_ plus the file name, so PROCED gives M_PROCED. If tmpFile matches
        ' none of the five names, no columns are added and the name is still built from it.
        tmpTable = "M_" & tmpFile
        Lc_DataAcc.getDB_Conn()
        ' For the other files M_PERSON is passed as a second table, and DisplayData2 treats their
        ' HN, CID, NAME and LNAME values as possibly null.
        If tmpFile = "PERSON" Then
            ds = Lc_Business.SelectData(tmpTable, tmpDataType, tmpFilenameSend)
        Else
            ds = Lc_Business.SelectData2(tmpTable, "M_PERSON", tmpDataType, tmpFilenameSend)
        End If

        DisplayData2(ds)
        ' The count is of rows fetched, and it is shown even if DisplayData2 stopped early on an
        ' error.
        Me.lblAmount.Text = "จำนวนข้อมูล " & ds.Tables(0).Rows.Count.ToString("#,##0") & " รายการ"
        Me.ListView2.View = View.Details
        Me.ListView2.GridLines = True
    End Sub

#Region "Display ListView 2"
    ''' <summary>
    ''' Fills ListView2 with one item per row, using tmpFile to pick one of five layouts that match
    ''' the columns ListView1_Click built. Each item starts with ROWID, STATUS and CODE_ID, then the
    ''' file's own fields, and ends with CODE_ID again in the ERROR_CODE column when it is not null.
    ''' BeginUpdate holds repainting until Finally calls EndUpdate, which also runs after the Exit
    ''' Sub in Catch, so the list and cursor are restored.
    ''' </summary>
    Private Sub DisplayData2(ByVal ds As DataSet)
        Dim dr As DataRow
        Dim li As New ListViewItem
        Cursor.Current = Cursors.WaitCursor
        Try
            Me.ListView2.Items.Clear()
            Me.ListView2.BeginUpdate()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                dr = ds.Tables(0).Rows(i)     ' DataRow
                If tmpFile = "PERSON" Then

                    li = Me.ListView2.Items.Add(dr.Item("ROWID"))
                    li.SubItems.Add(dr.Item("STATUS"))
                    ' A null CODE_ID still gets an empty sub-item so the columns after it keep
                    ' their positions.
                    If Not IsDBNull(dr.Item("CODE_ID")) Then
                        li.SubItems.Add(dr.Item("CODE_ID"))
                    Else
                        li.SubItems.Add("")
                    End If

                    li.SubItems.Add(dr.Item("PCUCODE"))
                    li.SubItems.Add(dr.Item("PID"))
                    li.SubItems.Add(dr.Item("HN"))
                    li.SubItems.Add(dr.Item("CID"))
                    ' The name cell joins NAME and LNAME with two spaces.
                    li.SubItems.Add(dr.Item("NAME") & "  " & dr.Item("LNAME"))
                    li.SubItems.Add(dr.Item("SEX"))
                    li.SubItems.Add(dr.Item("BIRTH"))
                    li.SubItems.Add(dr.Item("MSTATUS"))
                    li.SubItems.Add(dr.Item("OCCUPA"))
                    li.SubItems.Add(dr.Item("NATION"))
                    li.SubItems.Add(dr.Item("TYPEAREA"))
                    ' The trailing ERROR_CODE cell is added only when CODE_ID is present;
                    ' otherwise the item has one fewer sub-item.
                    If Not IsDBNull(dr.Item("CODE_ID")) Then
                        li.SubItems.Add(dr.Item("CODE_ID"))
                    End If
                ElseIf tmpFile = "SERVICE" Then
                    li = Me.ListView2.Items.Add(dr.Item("ROWID"))
                    li.SubItems.Add(dr.Item("STATUS"))
                    If Not IsDBNull(dr.Item("CODE_ID")) Then
                        li.SubItems.Add(dr.Item("CODE_ID"))
                    Else
                        li.SubItems.Add("")
                    End If
                    li.SubItems.Add(dr.Item("PCUCODE"))
                    li.SubItems.Add(dr.Item("PID"))
                    If Not IsDBNull(dr.Item("HN")) Then
                        li.SubItems.Add(dr.Item("HN"))
                    Else
                        li.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr.Item("CID")) Then
                        li.SubItems.Add(dr.Item("CID"))
                    Else
                        li.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr.Item("NAME")) And Not IsDBNull(dr.Item("LNAME")) Then
                        li.SubItems.Add(dr.Item("NAME") & "  " & dr.Item("LNAME"))
                    Else
                        li.SubItems.Add("")
                    End If
                    li.SubItems.Add(dr.Item("SEQ"))
                    li.SubItems.Add(dr.Item("CLINIC"))
                    li.SubItems.Add(dr.Item("DATE_SERV"))
                    li.SubItems.Add(dr.Item("PRICE"))
                    li.SubItems.Add(dr.Item("PAY"))
                    li.SubItems.Add(dr.Item("REFERIN"))
                    li.SubItems.Add(dr.Item("REFINHOS"))
                    li.SubItems.Add(dr.Item("REFEROUT"))
                    li.SubItems.Add(dr.Item("REFOUHOS"))

                    ' A null add-on value shows as "-", so all three add-on cells are present
                    ' before ERROR_CODE.
                    If Not IsDBNull(dr.Item("PROCED_AF")) Then
                        li.SubItems.Add(dr.Item("PROCED_AF"))
                    Else
                        li.SubItems.Add("-")
                    End If
                    If Not IsDBNull(dr.Item("DRUG_AF")) Then
                        li.SubItems.Add(dr.Item("DRUG_AF"))
                    Else
                        li.SubItems.Add("-")
                    End If
                    If Not IsDBNull(dr.Item("REFER_AF")) Then
                        li.SubItems.Add(dr.Item("REFER_AF"))
                    Else
                        li.SubItems.Add("-")
                    End If

                    If Not IsDBNull(dr.Item("CODE_ID")) Then
                        li.SubItems.Add(dr.Item("CODE_ID"))
                    End If

                ElseIf tmpFile = "DIAG" Then
                    li = Me.ListView2.Items.Add(dr.Item("ROWID"))
                    li.SubItems.Add(dr.Item("STATUS"))
                    If Not IsDBNull(dr.Item("CODE_ID")) Then
                        li.SubItems.Add(dr.Item("CODE_ID"))
                    Else
                        li.SubItems.Add("")
                    End If
                    li.SubItems.Add(dr.Item("PCUCODE"))
                    li.SubItems.Add(dr.Item("PID"))
                    If Not IsDBNull(dr.Item("HN")) Then
                        li.SubItems.Add(dr.Item("HN"))
                    Else
                        li.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr.Item("CID")) Then
                        li.SubItems.Add(dr.Item("CID"))
                    Else
                        li.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr.Item("NAME")) And Not IsDBNull(dr.Item("LNAME")) Then
                        li.SubItems.Add(dr.Item("NAME") & "  " & dr.Item("LNAME"))
                    Else
                        li.SubItems.Add("")
                    End If
                    li.SubItems.Add(dr.Item("SEQ"))
                    li.SubItems.Add(dr.Item("CLINIC"))
                    li.SubItems.Add(dr.Item("DATE_SERV"))
                    li.SubItems.Add(dr.Item("DIAGCODE"))
                    li.SubItems.Add(dr.Item("DIAGTYPE"))
                    If Not IsDBNull(dr.Item("CODE_ID")) Then
                        li.SubItems.Add(dr.Item("CODE_ID"))
                    End If
                ElseIf tmpFile = "PROCED" Then
                    ' แสดง ListView 2
                    li = Me.ListView2.Items.Add(dr.Item("ROWID"))
                    li.SubItems.Add(dr.Item("STATUS"))
                    If Not IsDBNull(dr.Item("CODE_ID")) Then
                        li.SubItems.Add(dr.Item("CODE_ID"))
                    Else
                        li.SubItems.Add("")
                    End If
                    li.SubItems.Add(dr.Item("PCUCODE"))
                    li.SubItems.Add(dr.Item("PID"))
                    If Not IsDBNull(dr.Item("HN")) Then
                        li.SubItems.Add(dr.Item("HN"))
                    Else
                        li.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr.Item("CID")) Then
                        li.SubItems.Add(dr.Item("CID"))
                    Else
                        li.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr.Item("NAME")) And Not IsDBNull(dr.Item("LNAME")) Then
                        li.SubItems.Add(dr.Item("NAME") & "  " & dr.Item("LNAME"))
                    Else
                        li.SubItems.Add("")
                    End If
                    li.SubItems.Add(dr.Item("SEQ"))
                    li.SubItems.Add(dr.Item("CLINIC"))
                    li.SubItems.Add(dr.Item("DATE_SERV"))
                    li.SubItems.Add(dr.Item("PROCED"))
                    If Not IsDBNull(dr.Item("CODE_ID")) Then
                        li.SubItems.Add(dr.Item("CODE_ID"))
                    End If
                ElseIf tmpFile = "DRUG" Then
                    ' แสดง ListView 2
                    li = Me.ListView2.Items.Add(dr.Item("ROWID"))
                    li.SubItems.Add(dr.Item("STATUS"))
                    If Not IsDBNull(dr.Item("CODE_ID")) Then
                        li.SubItems.Add(dr.Item("CODE_ID"))
                    Else
                        li.SubItems.Add("")
                    End If
                    li.SubItems.Add(dr.Item("PCUCODE"))
                    li.SubItems.Add(dr.Item("PID"))
                    If Not IsDBNull(dr.Item("HN")) Then
                        li.SubItems.Add(dr.Item("HN"))
                    Else
                        li.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr.Item("CID")) Then
                        li.SubItems.Add(dr.Item("CID"))
                    Else
                        li.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr.Item("NAME")) And Not IsDBNull(dr.Item("LNAME")) Then
                        li.SubItems.Add(dr.Item("NAME") & "  " & dr.Item("LNAME"))
                    Else
                        li.SubItems.Add("")
                    End If
                    li.SubItems.Add(dr.Item("SEQ"))
                    li.SubItems.Add(dr.Item("CLINIC"))
                    li.SubItems.Add(dr.Item("DATE_SERV"))
                    li.SubItems.Add(dr.Item("DIDSTD"))
                    li.SubItems.Add(dr.Item("AMOUNT"))
                    li.SubItems.Add(dr.Item("DRUGPRIC"))
                    li.SubItems.Add(dr.Item("DRUGCOST"))
                    If Not IsDBNull(dr.Item("CODE_ID")) Then
                        li.SubItems.Add(dr.Item("CODE_ID"))
                    End If
                End If


                ' With cboSelect on index 2 (all statuses), a STATUS "1" row ends up MistyRose
                ' whatever its index; every other row gets the even-index MintCream striping.
                If dr.Item("STATUS") = "1" And cboSelect.SelectedIndex = 2 Then
                    If li.Index Mod 2 = 0 Then
                        li.BackColor = Color.MintCream
                    End If
                    li.BackColor = Color.MistyRose

                Else
                    If li.Index Mod 2 = 0 Then
                        li.BackColor = Color.MintCream
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            Me.ListView2.EndUpdate()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

#Region "listview 3 Error"
    ''' <summary>
    ''' Clears ListView3, then takes each comma-separated piece of a CODE_ID string, fetches that
    ''' code's rows and appends them through DisplayData3. DisplayData3 does not clear the list, so
    ''' the codes build up in order. An empty string leaves the list empty, an empty piece such as
    ''' the one before a leading comma is still looked up, and any exception is discarded without a
    ''' message.
    ''' </summary>
    Private Sub LoadValidateResult(ByVal strVal As String)
        Dim arrKeep() As String
        Dim strCode As String
        Dim ds As DataSet
        Try
            Me.ListView3.Items.Clear()
            If strVal = "" Then
                Exit Sub
            Else
                arrKeep = strVal.Split(",")
                For Each strCode In arrKeep
                    Lc_DataAcc.getDB_Conn()
                    ds = Lc_Business.SelectErrorCODE(strCode)
                    DisplayData3(ds)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub


#End Region
#Region "Display ListView 3"

    ''' <summary>
    ''' Appends one item per error-code row, showing its code, EXPLAIN and REMARK text. It never
    ''' clears ListView3, because LoadValidateResult calls it once per code after clearing. Striping
    ''' follows the item's index in the whole list, not its place within this set.
    ''' </summary>
    Private Sub DisplayData3(ByVal ds As DataSet)
        Dim dr As DataRow
        Dim li As ListViewItem

        Cursor.Current = Cursors.WaitCursor
        Try
            Me.ListView3.BeginUpdate()


            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                dr = ds.Tables(0).Rows(i)     ' DataRow
                li = Me.ListView3.Items.Add(dr.Item("CODE_ID"))
                li.SubItems.Add(dr.Item("EXPLAIN"))
                li.SubItems.Add(dr.Item("REMARK"))
                If li.Index Mod 2 = 0 Then
                    li.BackColor = Color.MintCream
                End If

            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            Me.ListView3.EndUpdate()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

#Region "listview 4 Error"
    ''' <summary>
    ''' Rebuilds ListView4 from the "B" summary set, one item per file: the file name plus its ERROR
    ''' count with thousands separators, or "-" when ERROR is null. It checks IsDBNull rather than
    ''' an empty string and shows no total or percentage.
    ''' </summary>
    Private Sub DisplayData4(ByVal ds As DataSet)
        Dim dr As DataRow
        Dim li As ListViewItem

        Cursor.Current = Cursors.WaitCursor
        Try
            Me.ListView4.Items.Clear()
            Me.ListView4.BeginUpdate()

            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                dr = ds.Tables(0).Rows(i)     ' DataRow
                li = Me.ListView4.Items.Add(dr.Item("FILENAME"))
                If Not IsDBNull(dr.Item("ERROR")) Then
                    li.SubItems.Add(CType(dr.Item("ERROR"), Integer).ToString("#,##0"))
                Else
                    li.SubItems.Add("-")
                End If
                If li.Index Mod 2 = 0 Then
                    li.BackColor = Color.MintCream
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            Me.ListView4.EndUpdate()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Shows the error codes of the selected ListView2 row by reading its hidden CODE_ID sub-item
    ''' (index 2). With several rows selected only the last row's codes appear, and with none
    ''' ListView3 is just cleared.
    ''' </summary>
    Private Sub ListView2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.Click
        Dim strVal As String = ""
        Dim i As Integer
        Me.ListView3.Items.Clear()
        For i = 0 To ListView2.SelectedItems.Count - 1
            Dim tmpRow As ListViewItem = Me.ListView2.SelectedItems.Item(i)
            strVal = tmpRow.SubItems(2).Text
        Next
        LoadValidateResult(strVal)
    End Sub

    ''' <summary>
    ''' Same steps as ListView2_Click. A click that changes the selection raises both handlers, and
    ''' each clears ListView3 before loading, so the codes are not listed twice. An emptied
    ''' selection also lands here and clears ListView3.
    ''' </summary>
    Private Sub ListView2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        Dim strVal As String = ""
        Dim i As Integer
        Me.ListView3.Items.Clear()
        For i = 0 To ListView2.SelectedItems.Count - 1
            Dim tmpRow As ListViewItem = Me.ListView2.SelectedItems.Item(i)
            strVal = tmpRow.SubItems(2).Text
        Next
        LoadValidateResult(strVal)
    End Sub

    ''' <summary>
    ''' Exports ListView2 as it currently stands, so the output follows the last file and STATUS
    ''' filter chosen through ListView1.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ExportListViewToCsv(Me.ListView2)
    End Sub
End Class

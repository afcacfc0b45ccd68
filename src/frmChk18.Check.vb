' Runs the whole validation pass over one uploaded submission, named by tmpFilenameSend, when the
' check button is clicked. Tables are processed in a fixed order: PERSON, then SERVICE with DIAG,
' PROCED, DRUG, the OP add-on flags, EPI, ANC, FP, PP and MCH. Each table's checks sit between an
' update_CODE_ID2 call at the start and an update_CODE_ID call at the end, and only after that is
' its row count recorded with updateCheck and the result grid redrawn. The whole run executes
' synchronously on the UI thread, so progress is shown by explicit Refresh calls. It then counts
' add-on records, updates the upload records and the per-table status, and reports the elapsed
' time.
Partial Public Class frmChk18
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the most recent row count and is overwritten by every stage. Each value is passed to
    ''' updateCheck as a string right after it is read, so no stage depends on an earlier stage's
    ''' value.
    ''' </summary>
    Dim tmpAmount As Integer

    Private Sub cmdCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheck.Click

        ' The handler runs on the UI thread, so the wait cursor stays until the last line resets
        ' it.
        Cursor.Current = Cursors.WaitCursor
        Dim ds As DataSet
        ' Captured before any database work so that the final message covers the whole run,
        ' including every grid refresh.
        Dim start_Time As DateTime = DateTime.Now
        Dim end_Time As DateTime
        Dim diff_Time As TimeSpan

        'PERSON
        sbr1.Text = "ประมวลผลแฟ้ม PERSON"
        ' The bar is hidden again only at the end. Each stage resets it to 0 and climbs to 100 in
        ' roughly equal steps; for example, the PERSON stage has 11 steps of about 9.
        ToolStripProgressBar1.Visible = True
        ' Forces a repaint now, because a busy UI thread would otherwise not process paint
        ' messages until the handler returns.
        StatusStrip1.Refresh()
        ' Opens the PERSON bracket. Every PERSON check below runs before the closing
        ' update_CODE_ID call.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_PERSON", tmpFilenameSend)
        ToolStripProgressBar1.Value = 9
        ' Duplicates are checked separately on CID and on PID, and each check gets its own code.
        ' Like every code here, the code is passed with a leading comma.
        DupActionPerson("M_PERSON", "CID", ",PE9202", tmpFilenameSend)
        ToolStripProgressBar1.Value = 18
        DupActionPerson("M_PERSON", "PID", ",PE9203", tmpFilenameSend)
        ToolStripProgressBar1.Value = 27
        ' Six checkPersonRelate calls run PERSON against each of the other person-keyed tables:
        ' SERVICE, EPI, ANC, FP, MCH and PP. This happens before any of those tables has been
        ' through its own stage.
        clsBusinessEntity.Lc_BusinessEntity.checkPersonRelate("M_PERSON", "M_SERVICE", tmpFilenameSend)
        ToolStripProgressBar1.Value = 36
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
        ' Flags rows whose PERSON_USE column is empty, under ,PE9200.
        clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PERSON", ",PE9200", "PERSON_USE", tmpFilenameSend)
        ToolStripProgressBar1.Value = 91
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PERSON", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100

        ' Called once, just before the first count query. No later stage calls it again.
        Lc_DataAcc.getDB_Conn()
        ds = Lc_Business.countM_UPLOAD2("M_PERSON", tmpFilenameSend)
        ' Reads the AMOUNT column of the first returned row. The count query must return at least
        ' one row, or Rows(0) throws and the remaining stages never run.
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        ' Category "1" marks a regular table count. The add-on counts near the end use "A"
        ' instead.
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("PERSON", CStr(tmpAmount), "1", tmpFilenameSend)

        ' The grid is reloaded from the stored category "1" results after every stage, so it grows
        ' by one table at a time during the run.
        ds = Lc_Business.SelectM_UPLOAD("1", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()

        'CHECK DIAG
        sbr1.Text = "ประมวลผลแฟ้ม SERVICE,DIAG"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()

        ' DIAG and SERVICE each open a bracket here, and both brackets close together after the
        ' duplicate checks.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_DIAG", tmpFilenameSend)
        ToolStripProgressBar1.Value = 6
        ' checkRelateData takes the table, the code, the column to test, and then the lookup
        ' column and lookup table. Here DIAGCODE is matched against L_ICD10.CODE.
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_DIAG", ",DX9230", "DIAGCODE", "CODE", "L_ICD10", tmpFilenameSend)
        ToolStripProgressBar1.Value = 11

        ' Two passes pair a sex value with a letter: "1" with F and "2" with M. Each pass has its
        ' own code suffix, a or b.
        clsBusinessEntity.Lc_BusinessEntity.checkDiagSEX("M_DIAG", "M_PERSON", "1", "F", ",DX9232a", tmpFilenameSend)
        ToolStripProgressBar1.Value = 17
        clsBusinessEntity.Lc_BusinessEntity.checkDiagSEX("M_DIAG", "M_PERSON", "2", "M", ",DX9232b", tmpFilenameSend)
        ToolStripProgressBar1.Value = 22
        ' The year-based and day-based age checks both report under ,DX9232c, so one code can come
        ' from either of them.
        clsBusinessEntity.Lc_BusinessEntity.checkDiagAge("M_DIAG", "M_PERSON", ",DX9232c", tmpFilenameSend)
        ToolStripProgressBar1.Value = 28
        clsBusinessEntity.Lc_BusinessEntity.checkDiagAgeDay("M_DIAG", "M_PERSON", ",DX9232c", tmpFilenameSend)
        ToolStripProgressBar1.Value = 33
        ' The allowed values are passed already quoted as SQL literals. A DIAGTYPE of '6', or an
        ' empty one, falls outside the list and is flagged under ,DX9231.
        clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_DIAG", ",DX9231", "DIAGTYPE", "'1','2','3','4','5'", tmpFilenameSend)
        ToolStripProgressBar1.Value = 39


        ToolStripProgressBar1.Value = 44
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_SERVICE", tmpFilenameSend)
        ToolStripProgressBar1.Value = 50
        ' Checks that each SERVICE row has a matching PERSON row. This is the opposite direction
        ' from checkPersonRelate above, which started from PERSON.
        clsBusinessEntity.Lc_BusinessEntity.checkRelatePerson("M_SERVICE", "M_PERSON", ",OP9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 56
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_SERVICE", ",OP9201", "PCUCODE", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        ToolStripProgressBar1.Value = 61
        ' checkYear tests the DATE_SERV column and reports under ,OP9205. The same check is
        ' repeated for EPI, ANC and FP.
        clsBusinessEntity.Lc_BusinessEntity.checkYear("M_SERVICE", ",OP9205", "DATE_SERV", tmpFilenameSend)
        ToolStripProgressBar1.Value = 67
        ' Matches SUBCLINIC against L_CLINIC.CLINIC_CODE.
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_SERVICE", ",OP9206", "SUBCLINIC", "CLINIC_CODE", "L_CLINIC", tmpFilenameSend)
        ToolStripProgressBar1.Value = 72

        ' SERVICE and DIAG are checked in both directions with the same five-column join, and each
        ' direction has its own code. SERVICE rows without a DIAG match get ,OP9230, and DIAG rows
        ' without a SERVICE match get ,DX9200.
        clsBusinessEntity.Lc_BusinessEntity.checkServiceRelate("M_SERVICE", "M_DIAG", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.SEQ = B.SEQ AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC", ",OP9230", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.checkServiceRelate("M_DIAG", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.SEQ = B.SEQ AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC", ",DX9200", tmpFilenameSend)

        ToolStripProgressBar1.Value = 78
        ' The column argument carries the REFERIN = '1' filter in front of REFINHOS, so this refer
        ' check covers only rows with REFERIN set to '1'. The next call does the same with
        ' REFEROUT and REFOUHOS.
        clsBusinessEntity.Lc_BusinessEntity.checkRelateDataForRefer("M_SERVICE", ",RF9225", "REFERIN = '1' AND REFINHOS", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)

        ToolStripProgressBar1.Value = 83
        clsBusinessEntity.Lc_BusinessEntity.checkRelateDataForRefer("M_SERVICE", ",RF9226", "REFEROUT = '1' AND REFOUHOS", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        ToolStripProgressBar1.Value = 89

        ' DupAction and DupAction2 always run as a pair with the same key list, code and label.
        ' The SERVICE key is PCUCODE, PID, SEQ, DATE_SERV and CLINIC.
        DupAction("M_SERVICE", "PCUCODE,PID,SEQ,DATE_SERV,CLINIC", ",OP9299", "SERVICE")
        DupAction2("M_SERVICE", "PCUCODE,PID,SEQ,DATE_SERV,CLINIC", ",OP9299", "SERVICE")
        ToolStripProgressBar1.Value = 94
        ' The DIAG key adds DIAGCODE to the SERVICE key, so one visit may repeat a row only when
        ' the DIAGCODE differs.
        DupAction("M_DIAG", "PCUCODE,PID,SEQ,DATE_SERV,DIAGCODE,CLINIC", ",DX9299", "DIAG")
        DupAction2("M_DIAG", "PCUCODE,PID,SEQ,DATE_SERV,DIAGCODE,CLINIC", ",DX9299", "DIAG")

        ToolStripProgressBar1.Value = 100
        ' Closes both brackets that were opened for DIAG and SERVICE. This has to happen before
        ' the two counts below are taken.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_DIAG", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_SERVICE", tmpFilenameSend)

        ' The SERVICE and DIAG counts are recorded one after the other, and both reuse tmpAmount.
        ds = Lc_Business.countM_UPLOAD2("M_SERVICE", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("SERVICE", CStr(tmpAmount), "1", tmpFilenameSend)
        ds = Lc_Business.countM_UPLOAD2("M_DIAG", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("DIAG", CStr(tmpAmount), "1", tmpFilenameSend)

        ds = Lc_Business.SelectM_UPLOAD("1", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()

        'PROCED
        sbr1.Text = "ประมวลผลแฟ้ม PROCED"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        ' PROCED is checked against SERVICE with the same five-column join, then against L_ICD9.
        ' Its duplicate key adds PROCED to the visit key.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_PROCED", tmpFilenameSend)
        ToolStripProgressBar1.Value = 20
        clsBusinessEntity.Lc_BusinessEntity.checkServiceRelate("M_PROCED", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.SEQ = B.SEQ AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC", ",PX9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 40
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_PROCED", ",PX9230", "PROCED", "CODE", "L_ICD9", tmpFilenameSend)
        ToolStripProgressBar1.Value = 60
        DupAction("M_PROCED", "PCUCODE,PID,SEQ,DATE_SERV,PROCED,CLINIC", ",PX9299", "PROCED")
        DupAction2("M_PROCED", "PCUCODE,PID,SEQ,DATE_SERV,PROCED,CLINIC", ",PX9299", "PROCED")
        ToolStripProgressBar1.Value = 80
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PROCED", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100

        ds = Lc_Business.countM_UPLOAD2("M_PROCED", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("PROCED", CStr(tmpAmount), "1", tmpFilenameSend)

        ds = Lc_Business.SelectM_UPLOAD("1", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()


        sbr1.Text = "ประมวลผลแฟ้ม DRUG"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        ' Same shape as PROCED: the join to SERVICE, then DIDSTD against L_DRUGS.STD_CODE, then
        ' duplicates keyed with DIDSTD.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_DRUG", tmpFilenameSend)
        ToolStripProgressBar1.Value = 20
        clsBusinessEntity.Lc_BusinessEntity.checkServiceRelate("M_DRUG", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.SEQ = B.SEQ AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC", ",RX9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 40
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_DRUG", ",RX9230", "DIDSTD", "STD_CODE", "L_DRUGS", tmpFilenameSend)
        ToolStripProgressBar1.Value = 60
        DupAction("M_DRUG", "PCUCODE,PID,SEQ,DATE_SERV,DIDSTD,CLINIC", ",RX9299", "DRUG")
        DupAction2("M_DRUG", "PCUCODE,PID,SEQ,DATE_SERV,DIDSTD,CLINIC", ",RX9299", "DRUG")
        ToolStripProgressBar1.Value = 80
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_DRUG", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        ds = Lc_Business.countM_UPLOAD2("M_DRUG", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("DRUG", CStr(tmpAmount), "1", tmpFilenameSend)
        ds = Lc_Business.SelectM_UPLOAD("1", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()

        'OP
        sbr1.Text = "ประมวลผล OP"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        ToolStripProgressBar1.Value = 25
        ' Runs only after DRUG and PROCED have closed their brackets. It sets the DRUG_AF,
        ' PROCED_AF and REFER_AF columns on SERVICE, and those columns are counted in the add-on
        ' section near the end.
        clsBusinessEntity.Lc_BusinessEntity.checkAddon("M_SERVICE", "M_DRUG", "DRUG_AF", tmpFilenameSend)
        ToolStripProgressBar1.Value = 50
        clsBusinessEntity.Lc_BusinessEntity.checkAddon("M_SERVICE", "M_PROCED", "PROCED_AF", tmpFilenameSend)
        ToolStripProgressBar1.Value = 75
        ' REFER_AF uses checkAddon2, which takes no second table because it reads only SERVICE.
        ' This stage records no count and does not redraw the grid.
        clsBusinessEntity.Lc_BusinessEntity.checkAddon2("M_SERVICE", "REFER_AF", tmpFilenameSend)

        ToolStripProgressBar1.Value = 100


        'EPI
        sbr1.Text = "ประมวลผลแฟ้ม EPI"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_EPI", tmpFilenameSend)
        ToolStripProgressBar1.Value = 14
        ' EPI follows the person-keyed pattern shared with ANC, FP, PP and MCH: link to PERSON,
        ' PCUCODE in L_HOSPITALS, then the table-specific checks.
        clsBusinessEntity.Lc_BusinessEntity.checkRelatePerson("M_EPI", "M_PERSON", ",EP9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 29
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_EPI", ",EP9201", "PCUCODE", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        ToolStripProgressBar1.Value = 43
        clsBusinessEntity.Lc_BusinessEntity.checkYear("M_EPI", ",EP9205", "DATE_SERV", tmpFilenameSend)
        ToolStripProgressBar1.Value = 57
        ' The lookup table name is written in lower case here, l_VACCINE, while every other lookup
        ' uses upper case.
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_EPI", ",EP9230", "VCCTYPE", "VCC_CODE", "l_VACCINE", tmpFilenameSend)
        ToolStripProgressBar1.Value = 71
        ' The EPI duplicate key has no SEQ or CLINIC, so one vaccine type per person per service
        ' date is the limit.
        DupAction("M_EPI", "PCUCODE,PID,DATE_SERV,VCCTYPE", ",EP9299", "EPI")
        DupAction2("M_EPI", "PCUCODE,PID,DATE_SERV,VCCTYPE", ",EP9299", "EPI")
        ToolStripProgressBar1.Value = 100

        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_EPI", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        ds = Lc_Business.countM_UPLOAD2("M_EPI", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("EPI", CStr(tmpAmount), "1", tmpFilenameSend)
        ds = Lc_Business.SelectM_UPLOAD("1", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()

        'ANC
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
        ' checkSEX receives the sex value as a quoted literal. FP below extends that same argument
        ' with extra conditions.
        clsBusinessEntity.Lc_BusinessEntity.checkSEX("M_ANC", "M_PERSON", "'1'", ",AN9207", tmpFilenameSend)
        ToolStripProgressBar1.Value = 56
        ' The numbers 9 and 60 are the bounds passed for the age check. The empty last argument
        ' means no extra condition is added.
        clsBusinessEntity.Lc_BusinessEntity.checkAge("M_ANC", "M_PERSON", "9", "60", "", ",AN9240", tmpFilenameSend)
        ToolStripProgressBar1.Value = 67
        clsBusinessEntity.Lc_BusinessEntity.checkGA("M_ANC", ",AN9241", tmpFilenameSend)
        ToolStripProgressBar1.Value = 78
        ' An ANC duplicate is a second row with the same PCUCODE, PID and DATE_SERV.
        DupAction("M_ANC", "PCUCODE,PID,DATE_SERV", ",AN9299", "ANC")
        DupAction2("M_ANC", "PCUCODE,PID,DATE_SERV", ",AN9299", "ANC")
        ToolStripProgressBar1.Value = 89
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_ANC", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        ds = Lc_Business.countM_UPLOAD2("M_ANC", tmpFilenameSend)

        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("ANC", CStr(tmpAmount), "1", tmpFilenameSend)
        ds = Lc_Business.SelectM_UPLOAD("1", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()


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
        ' The sex argument carries an extra condition on the A alias, so a sex of '1' is flagged
        ' only together with FPTYPE 1, 2, 3, 4 or 7. The next call pairs '2' with FPTYPE 6 under a
        ' separate code.
        clsBusinessEntity.Lc_BusinessEntity.checkSEX("M_FP", "M_PERSON", "'1' AND A.FPTYPE IN('1','2','3','4','7')", ",FP9207", tmpFilenameSend)
        ToolStripProgressBar1.Value = 56
        clsBusinessEntity.Lc_BusinessEntity.checkSEX("M_FP", "M_PERSON", "'2' AND A.FPTYPE = '6' ", ",FP9208", tmpFilenameSend)
        ToolStripProgressBar1.Value = 67
        ' The extra condition limits this age check to rows where the B alias has SEX '2'.
        clsBusinessEntity.Lc_BusinessEntity.checkAge("M_FP", "M_PERSON", "9", "60", " AND B.SEX = '2'", ",FP9240", tmpFilenameSend)
        ToolStripProgressBar1.Value = 78
        DupAction("M_FP", "PCUCODE,PID,DATE_SERV,FPTYPE", ",FP9299", "FP")
        DupAction2("M_FP", "PCUCODE,PID,DATE_SERV,FPTYPE", ",FP9299", "FP")
        ToolStripProgressBar1.Value = 89
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_FP", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        ds = Lc_Business.countM_UPLOAD2("M_FP", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("FP", CStr(tmpAmount), "1", tmpFilenameSend)
        ds = Lc_Business.SelectM_UPLOAD("1", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()

        'PP
        sbr1.Text = "ประมวลผลแฟ้ม PP"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_PP", tmpFilenameSend)
        ToolStripProgressBar1.Value = 8
        clsBusinessEntity.Lc_BusinessEntity.checkRelatePerson("M_PP", "M_PERSON", ",PP9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 15
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_PP", ",PP9201", "PCUCODE", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        ToolStripProgressBar1.Value = 23
        ' Two different tests share ,PP9240: a BWEIGHT below 500, and a BWEIGHT checked with
        ' checkDIGIT2 using 4.
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9240", "BWEIGHT < 500", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.checkDIGIT2("M_PP", ",PP9240", "BWEIGHT", "4", tmpFilenameSend)
        ToolStripProgressBar1.Value = 31

        clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP9241", "BCARE1", tmpFilenameSend)
        ToolStripProgressBar1.Value = 38
        ' A BCARE column counts as filled when its trimmed value is non-empty after IFNULL. For
        ' example, BCARE1 '20110110' with BCARE2 '20110105' meets BCARE1 >= BCARE2, so the row is
        ' flagged under ,PP9242.
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9242", " (LENGTH(TRIM(IFNULL(BCARE2,''))) <> 0 ) AND (BCARE1 >= BCARE2)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 46
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9242", " (LENGTH(TRIM(IFNULL(BCARE3,''))) <> 0 ) AND (BCARE1 >= BCARE3)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 54
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9242", " (LENGTH(TRIM(IFNULL(BCARE2,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE3,''))) <> 0 ) AND (BCARE2 >= BCARE3)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 62
        ' Flags a gap: BCARE1 and BCARE3 are filled while BCARE2 is empty.
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9242", " (LENGTH(TRIM(IFNULL(BCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE3,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE2,''))) = 0) ", tmpFilenameSend)
        ToolStripProgressBar1.Value = 69
        ' The three ,PP9205 checks each test the last filled column in the sequence BCARE1,
        ' BCARE2, BCARE3. For example, with only BCARE1 filled as '20111201', its first six
        ' characters give 201112, which is above 201109, so the row is flagged.
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9205", " (LENGTH(TRIM(IFNULL(BCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE2,''))) = 0  AND LENGTH(TRIM(IFNULL(BCARE3,''))) = 0) AND (SUBSTRING(BCARE1,1,6)< 201010 OR SUBSTRING(BCARE1,1,6) > 201109)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 77
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9205", " (LENGTH(TRIM(IFNULL(BCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE2,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE3,''))) = 0) AND (SUBSTRING(BCARE2,1,6)< 201010 OR SUBSTRING(BCARE2,1,6) > 201109)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 85
        clsBusinessEntity.Lc_BusinessEntity.checkOTHER("M_PP", ",PP9205", " (LENGTH(TRIM(IFNULL(BCARE1,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE2,''))) <> 0  AND LENGTH(TRIM(IFNULL(BCARE3,''))) <> 0) AND (SUBSTRING(BCARE3,1,6)< 201010 OR SUBSTRING(BCARE3,1,6) > 201109)", tmpFilenameSend)
        ToolStripProgressBar1.Value = 92
        ' Closes the PP bracket for the checks above, before the separate duplicate bracket that
        ' follows.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PP", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100

        ' PP and MCH duplicates are keyed by GRAVIDA rather than by a service date.
        ' They run after update_CODE_ID, so they take a bracket of their own.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_PP", tmpFilenameSend)
        ' The PP duplicate key is PCUCODE, PID and GRAVIDA, so each person can have one PP row per
        ' gravida.
        DupAction("M_PP", "PCUCODE,PID,GRAVIDA", ",PP9299", "PP")
        DupAction2("M_PP", "PCUCODE,PID,GRAVIDA", ",PP9299", "PP")
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PP", tmpFilenameSend)

        ' The PP count is taken only after the second bracket closes.
        ds = Lc_Business.countM_UPLOAD2("M_PP", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("PP", CStr(tmpAmount), "1", tmpFilenameSend)
        ds = Lc_Business.SelectM_UPLOAD("1", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()

        'MCH
        sbr1.Text = "ประมวลผลแฟ้ม MCH"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_MCH", tmpFilenameSend)
        ToolStripProgressBar1.Value = 7
        clsBusinessEntity.Lc_BusinessEntity.checkRelatePerson("M_MCH", "M_PERSON", ",MC9200", tmpFilenameSend)
        ToolStripProgressBar1.Value = 14
        clsBusinessEntity.Lc_BusinessEntity.checkRelateData("M_MCH", ",MC9201", "PCUCODE", "PCUCODE", "L_HOSPITALS", tmpFilenameSend)
        ToolStripProgressBar1.Value = 21
        ' MCH reuses ANC's sex value '1' and the 9 and 60 bounds, but calls checkAgeMCH instead of
        ' checkAge.
        clsBusinessEntity.Lc_BusinessEntity.checkSEX("M_MCH", "M_PERSON", "'1'", ",MC9207", tmpFilenameSend)
        ToolStripProgressBar1.Value = 29
        clsBusinessEntity.Lc_BusinessEntity.checkAgeMCH("M_MCH", "M_PERSON", "9", "60", "", ",MC9240", tmpFilenameSend)
        ToolStripProgressBar1.Value = 36
        clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC9241", "PPCARE1", tmpFilenameSend)
        ToolStripProgressBar1.Value = 43
        ' These repeat the PP ordering, gap and range checks on PPCARE1 to PPCARE3, under MCH
        ' codes.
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
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_MCH", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        ' MCH duplicates use the same separate bracket and GRAVIDA key as PP.
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID2("M_MCH", tmpFilenameSend)
        DupAction("M_MCH", "PCUCODE,PID,GRAVIDA", ",MC9299", "MCH")
        DupAction2("M_MCH", "PCUCODE,PID,GRAVIDA", ",MC9299", "MCH")
        clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_MCH", tmpFilenameSend)
        ds = Lc_Business.countM_UPLOAD2("M_MCH", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("MCH", CStr(tmpAmount), "1", tmpFilenameSend)
        ds = Lc_Business.SelectM_UPLOAD("1", tmpFilenameSend)
        DisplayData(ds)
        ListView1.Refresh()


        'checkAddOn
        sbr1.Text = "ประมวลผล OP Add On"
        ToolStripProgressBar1.Value = 0
        StatusStrip1.Refresh()
        ' Counts SERVICE rows by the PROCED_AF flag that checkAddon set, and records the result
        ' under category "A".
        ds = Lc_Business.countAddOn("M_SERVICE", "PROCED_AF", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("PROCED", CStr(tmpAmount), "A", tmpFilenameSend)
        ToolStripProgressBar1.Value = 33
        ' Add-on results are shown in ListView3 through DisplayData4, separate from the regular
        ' table grid.
        ds = Lc_Business.SelectM_UPLOAD("A", tmpFilenameSend)
        DisplayData4(ds)
        ListView3.Refresh()

        ds = Lc_Business.countAddOn("M_SERVICE", "DRUG_AF", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("DRUG", CStr(tmpAmount), "A", tmpFilenameSend)
        ToolStripProgressBar1.Value = 67
        ds = Lc_Business.SelectM_UPLOAD("A", tmpFilenameSend)
        DisplayData4(ds)
        ListView3.Refresh()


        ' REFER is the last of the three add-on counts, and the bar reaches 100 here.
        ds = Lc_Business.countAddOn("M_SERVICE", "REFER_AF", tmpFilenameSend)
        tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
        clsBusinessEntity.Lc_BusinessEntity.updateCheck("REFER", CStr(tmpAmount), "A", tmpFilenameSend)
        ToolStripProgressBar1.Value = 100
        ds = Lc_Business.SelectM_UPLOAD("A", tmpFilenameSend)
        DisplayData4(ds)
        ListView3.Refresh()

        ' Runs only after every table and add-on count is recorded, first for M_UPLOAD and then
        ' for M_FILES_UPLOAD.
        Lc_Business.UpdateM_UPLOAD("M_UPLOAD", tmpFilenameSend)
        Lc_Business.UpdateM_UPLOAD2("M_FILES_UPLOAD", tmpFilenameSend)

        ' update_status_af is called once for each of the ten tables, after all checks and counts
        ' have finished.
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_PERSON", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_SERVICE", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_DIAG", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_PROCED", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_DRUG", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_EPI", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_ANC", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_FP", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_MCH", tmpFilenameSend)
        clsBusinessEntity.Lc_BusinessEntity.update_status_af("M_PP", tmpFilenameSend)

        end_Time = DateTime.Now
        ' Subtracting the two DateTime values gives a TimeSpan. Its ToString output uses the
        ' hh:mm:ss form with fractional seconds, and that text is appended to the final status
        ' message.
        diff_Time = end_Time - start_Time

        ' The progress bar is hidden and the cursor restored only here, on the normal completion
        ' path.
        ToolStripProgressBar1.Visible = False
        sbr1.Text = "เสร็จสิ้นการประมวลผล  ใช้เวลา   " + diff_Time.ToString
        StatusStrip1.Refresh()
        Cursor.Current = Cursors.Default

    End Sub

End Class

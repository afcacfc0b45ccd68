' Drives the export screen's file preview and the export run. Clicking a file in lsvPP rebuilds
' lstOp2's columns for that file type and fills it from the matching M_ table joined to M_PERSON.
' The export button checks the per-file flags, makes a timestamped folder under Export beside the
' application and runs DupAction on M_PERSON. It then writes each text file, calls update2to3 on
' each table, redisplays the counts, zips the FOP and FPP folders, deletes the unzipped copies and
' opens the run folder in Explorer. Form-level fields such as tmpFile, tmpTable, tmpFolder, the
' path fields and the Check flags carry state between these steps.
Imports Config = FENTEZA.mdConfig
Imports ComponentAce.Compression.ZipForge
Imports System.IO

Partial Public Class frmExport
    Inherits System.Windows.Forms.Form

    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the rows of the clicked file type. The type is the first sub-item of the last selected
    ''' item, so with several selected only the last counts, and with none selected tmpFile keeps
    ''' its earlier value.
    ''' </summary>
    Private Sub lsvPP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lsvPP.Click
        Dim _ds As DataSet
        Dim i As Integer
        Dim itm As ListViewItem
        For i = 0 To lsvPP.SelectedItems.Count() - 1
            itm = lsvPP.SelectedItems.Item(i)
            tmpFile = itm.SubItems(0).Text
        Next
        ' Clear removes both items and columns, so each file type starts from an empty header; a
        ' value matched by none of the branches below leaves the list with no columns at all.
        lstOp2.Clear()
        lstOp2.Columns.Clear()

        ' In every branch the first three columns, ROWID, STATUS and CODE_ID, have width 0, so
        ' they are kept in each item but hidden. The shared PCUCODE to NAME columns come next,
        ' then the fields of that file.
        If tmpFile = "EPI" Then
            With lstOp2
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
            End With
        ElseIf tmpFile = "ANC" Then
            With lstOp2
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
            End With
        ElseIf tmpFile = "FP" Then
            With lstOp2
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
            End With
        ElseIf tmpFile = "MCH" Then
            ' MCH and PP have no SEQ or DATE_SERV column; GRAVIDA follows NAME instead.
            With lstOp2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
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
            End With
        ElseIf tmpFile = "PP" Then
            With lstOp2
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
                .Columns.Add("BCRES", 60, HorizontalAlignment.Center)
            End With
        End If
        lblTable.Text = "แฟ้ม " + tmpFile
        ' The table name is the file type with an M_ prefix, so "ANC" gives M_ANC. The query joins
        ' it to M_PERSON on PCUCODE, PID and FILENAME.
        tmpTable = "M_" + tmpFile

        clsDataAccess.Lc_DataAcc.getDB_Conn()
        _ds = ClsBusiness.Lc_Business.Select_EXPORT_OP(tmpTable, "M_PERSON", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.FILENAME = B.FILENAME ")
        DisplayRecords(_ds)
        ' The count uses the format #,##0, so 1234 rows show as 1,234.
        lblAmount.Text = "จำนวนข้อมูล " + _ds.Tables(0).Rows.Count.ToString("#,##0") + " รายการ"

        lstOp2.View = View.Details
        lstOp2.GridLines = True
    End Sub

    ''' <summary>
    ''' Runs the whole export. The flag check, DupAction and each Exp_ writer can end it early. The
    ''' order is fixed: folders, duplicate handling, files, update2to3, recount, zip, delete, open.
    ''' </summary>
    Private Sub cmdExportOP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExportOP.Click
        Cursor.Current = Cursors.WaitCursor
        ' Only these six flags are tested, so CheckProced or CheckDrug set on their own do not let
        ' the export go on.
        If CheckService = False And CheckEpi = False And CheckAnc = False And CheckFp = False And CheckPP = False And CheckMch = False Then
            MessageBox.Show("ไม่มีข้อมูลที่จะจัดส่ง สปสช.", "ผลการตรวจสอบ", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' A 14-digit stamp running from year to second names the run folder and ends both package
        ' names. Runs started within the same second reuse the same names.
        tmpFolder = Date.Now.ToString("yyyyMMddHHmmss")
        ' With a send code of 12345 the OP package is named FOP_12345_ followed by the stamp, and
        ' the PP package FPP_12345_ with the same stamp.
        FileName_OP = "FOP_" + Config.tmpHcode_Send + "_" + tmpFolder
        FileName_PP = "FPP_" + Config.tmpHcode_Send + "_" + tmpFolder
        If Not Directory.Exists(Application.StartupPath + "\" + "Export") Then
            Directory.CreateDirectory(Application.StartupPath + "\" + "Export")
        End If
        Directory.CreateDirectory(Application.StartupPath + "\" + "Export\" + tmpFolder)

        Directory.CreateDirectory(Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_OP)
        ' The PP folder exists only when a PP file type is flagged; the zip step later tests for
        ' this folder to decide whether to build the PP archive.
        If CheckEpi = True Or CheckAnc = True Or CheckFp = True Or CheckPP = True Or CheckMch = True Then
            Directory.CreateDirectory(Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_PP)
        End If

        ' DupAction runs after the folders are made, so when it returns False the empty folders
        ' stay behind.
        If Not DupAction() Then Exit Sub

        ' PERSON.txt is written into both packages: at PersonPath for OP and at PersonPpPath for
        ' PP.
        PersonPath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_OP + "\PERSON.txt"
        ServicePath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_OP + "\SERVICE.txt"
        DiagPath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_OP + "\DIAG.txt"
        ProcedPath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_OP + "\PROCED.txt"
        DrugPath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_OP + "\DRUG.txt"
        EpiPath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_PP + "\EPI.txt"
        AncPath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_PP + "\ANC.txt"
        FpPath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_PP + "\FP.txt"
        MchPath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_PP + "\MCH.txt"
        PpPath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_PP + "\PP.txt"
        PersonPpPath = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_PP + "\PERSON.txt"

        ' PERSON, SERVICE and DIAG are written on every run that passes the check above, whatever
        ' CheckService holds.
        ' A file whose writing failed has been reported; the export stops there, before anything
        ' is marked sent or zipped.
        If Not Exp_Person(PersonPath) Then Exit Sub
        If Not Exp_Service(ServicePath) Then Exit Sub

        If Not Exp_Diag(DiagPath) Then Exit Sub
        If CheckProced = True AndAlso Not Exp_Proced(ProcedPath) Then Exit Sub
        If CheckDrug = True AndAlso Not Exp_Drug(DrugPath) Then Exit Sub

        ' Each writer runs only when its flag is set; AndAlso skips the call when the flag is
        ' false.
        If CheckEpi = True AndAlso Not Exp_Epi(EpiPath) Then Exit Sub
        If CheckAnc = True AndAlso Not Exp_Anc(AncPath) Then Exit Sub
        If CheckFp = True AndAlso Not Exp_Fp(FpPath) Then Exit Sub
        If CheckMch = True AndAlso Not Exp_Mch(MchPath) Then Exit Sub
        If CheckPP = True AndAlso Not Exp_Pp(PpPath) Then Exit Sub
        ' The PP copy of PERSON is written last, after all PP files, and only when a PP folder was
        ' created.
        If (CheckEpi = True Or CheckAnc = True Or CheckFp = True Or CheckPP = True Or CheckMch = True) AndAlso Not Exp_Person_pp(PersonPpPath) Then Exit Sub
        ' Reached only when every requested file was written. update2to3 is called for all ten
        ' tables, including those whose flag was false.
        ClsBusinessEntity.Lc_BusinessEntity.update2to3("M_SERVICE")
        ClsBusinessEntity.Lc_BusinessEntity.update2to3("M_DIAG")
        ClsBusinessEntity.Lc_BusinessEntity.update2to3("M_PROCED")
        ClsBusinessEntity.Lc_BusinessEntity.update2to3("M_DRUG")

        ClsBusinessEntity.Lc_BusinessEntity.update2to3("M_EPI")
        ClsBusinessEntity.Lc_BusinessEntity.update2to3("M_ANC")
        ClsBusinessEntity.Lc_BusinessEntity.update2to3("M_FP")
        ClsBusinessEntity.Lc_BusinessEntity.update2to3("M_MCH")
        ClsBusinessEntity.Lc_BusinessEntity.update2to3("M_PP")

        ClsBusinessEntity.Lc_BusinessEntity.update2to3("M_PERSON")

        ' Both lists are emptied before the new counts are displayed.
        lstOp1.Items.Clear()
        lsvPP.Items.Clear()

        'สำหรับนับจำนวนเคส
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_OP1("M_PERSON", "M_SERVICE", _
                                                    "A.PCUCODE = B.PCUCODE AND A.PID = B.PID")
        ' Each count query returns its total in the AMOUNT column of the first row; tmpAmount is
        ' set from it just before the matching Display call.
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        DisplayData(ds, "PERSON")

        'สำหรับนับจำนวนเคส
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_SERVICE")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        DisplayData(ds, "SERVICE")

        ' DIAG, PROCED and DRUG are counted through a join to M_SERVICE on PCUCODE, SEQ, PID,
        ' DATE_SERV and CLINIC, while PERSON joins M_SERVICE on PCUCODE and PID only.
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_OP("M_DIAG", "M_SERVICE", _
                                                    "A.PCUCODE = B.PCUCODE AND A.SEQ = B.SEQ AND A.PID = B.PID AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        DisplayData(ds, "DIAG")

        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_OP("M_PROCED", "M_SERVICE", _
                                                    "A.PCUCODE = B.PCUCODE AND A.SEQ = B.SEQ AND A.PID = B.PID AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        DisplayData(ds, "PROCED")

        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_OP("M_DRUG", "M_SERVICE", _
                                                    "A.PCUCODE = B.PCUCODE AND A.SEQ = B.SEQ AND A.PID = B.PID AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        DisplayData(ds, "DRUG")

        ' PP file types are counted from their own table alone and shown through DisplayDataPP.
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_EPI")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        DisplayDataPP(ds, "EPI")

        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_ANC")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        DisplayDataPP(ds, "ANC")

        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_FP")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        DisplayDataPP(ds, "FP")

        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_MCH")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        DisplayDataPP(ds, "MCH")

        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_PP")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        DisplayDataPP(ds, "PP")

        ' One ZipForge instance builds both archives, opened and closed in turn.
        Dim Zip1 As ZipForge = New ZipForge
        Try
            Zip1.FileName = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_OP + ".zip"
            ' FileMode.Create makes a new archive file, replacing any file of the same name.
            Zip1.OpenArchive(System.IO.FileMode.Create)
            ' BaseDir is the timestamp folder, the parent of the folder being added.
            Zip1.BaseDir = Application.StartupPath + "\" + "Export\" + tmpFolder + "\"
            Zip1.AddFiles(Application.StartupPath + "\" + "Export" + "\" + tmpFolder + "\" + FileName_OP)
            Zip1.CloseArchive()

        Catch ex As ComponentAce.Compression.Archiver.ArchiverException
            ' The unzipped folders are kept: they are the only copy of the files.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        ' The PP archive is made only when its folder was created above.
        If Directory.Exists(Application.StartupPath + "\" + "Export" + "\" + tmpFolder + "\" + FileName_PP) Then
            Try
                Zip1.FileName = Application.StartupPath + "\" + "Export\" + tmpFolder + "\" + FileName_PP + ".zip"
                Zip1.OpenArchive(System.IO.FileMode.Create)
                Zip1.BaseDir = Application.StartupPath + "\" + "Export\" + tmpFolder + "\"
                Zip1.AddFiles(Application.StartupPath + "\" + "Export" + "\" + tmpFolder + "\" + FileName_PP)
                Zip1.CloseArchive()

            Catch ex As ComponentAce.Compression.Archiver.ArchiverException
                ' On failure both unzipped folders remain, and the OP zip already written stays as
                ' well.
                MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            ' The PP folder is deleted with its contents only after its zip is closed.
            Directory.Delete(Application.StartupPath + "\" + "Export" + "\" + tmpFolder + "\" + FileName_PP, True)
        End If
        ' Reached only when both zips were written. The timestamp folder then holds only the zip
        ' files.
        Directory.Delete(Application.StartupPath + "\" + "Export" + "\" + tmpFolder + "\" + FileName_OP, True)

        ' Explorer opens on the run folder. WaitForExit holds this handler until that process
        ' ends, and only then is the cursor reset.
        Dim Proc As Process
        Proc = New Process
        Proc.StartInfo.FileName = "explorer.exe"
        Proc.StartInfo.Arguments = IO.Path.Combine(Application.StartupPath, "Export", tmpFolder)
        Proc.Start()
        Proc.WaitForExit()
        Proc.Close()
        Proc.Dispose()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Handles the rows that checkDup3 returns for M_PERSON on PCUCODE and PID. Returns True when
    ''' there are none or every updateDup3 succeeds. Returns False, the default value, when an
    ''' update reports failure or an exception is raised; an exception's message is shown first.
    ''' </summary>
    Private Function DupAction() As Boolean
        Try

            Dim ds As DataSet
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            Dim filter As String
            Dim rowId As String
            Dim tmpI As Integer
            'เครื่่องมือส่งไป M ข้อมูลไม่ได้ลบหลัง M
            ds = ClsBusiness.Lc_Business.checkDup3("M_PERSON", "PCUCODE, PID")
            If ds.Tables(0).Rows.Count > 0 Then
                ' Every row is passed, with a filter on its own PCUCODE and PID plus its ROWID.
                For tmpI = 0 To ds.Tables(0).Rows.Count - 1
                    ' The filter uses @PCUCODE and @PID placeholders; DupParams is given the same
                    ' row and the column list PCUCODE,PID to match them.
                    filter = "PCUCODE = @PCUCODE AND PID = @PID"
                    rowId = ds.Tables(0).Rows(tmpI)("ROWID").ToString
                    ' Exit Function leaves DupAction unset, so the caller sees False and stops the
                    ' export.
                    If Not ClsBusinessEntity.Lc_BusinessEntity.updateDup3("M_PERSON", filter, rowId, ClsBusinessEntity.Lc_BusinessEntity.DupParams(ds.Tables(0).Rows(tmpI), "PCUCODE,PID")) Then Exit Function
                Next
            End If
            ' Set only after the loop finishes for all rows.
            DupAction = True
        Catch Exp As Exception
            MessageBox.Show(Exp.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class

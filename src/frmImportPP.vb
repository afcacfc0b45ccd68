' Imports a zipped package of pipe-delimited text files into database tables through a WinForms
' form. The user browses to the archive. cmdImport_Click checks its name and the upload log,
' extracts it into an Import folder under the startup path, finds the extracted folder and indexes
' its .txt files, then calls Import. Import runs ImportText and either shows the results or
' deletes the batch when an exception occurs. ImportText creates one batch id, writes an upload
' header, then loads PERSON and each optional file that is present, running per-column checks
' under that batch id. The batch id is form state shared by ImportText, Import and Button3. The
' full archive path is kept in the status bar text between browsing and extraction.
Imports System.IO
Imports System
Imports Microsoft.VisualBasic
Imports FENTEZA.ClsUnZip

Public Class frmImportPP
    '*** declare
    Dim tmpFilename As String = ""
    ''' <summary>
    ''' Batch id for the current import, computed in ImportText. Every loaded row, every upload
    ''' record, Delete_Batch on failure and the check form opened by Button3 use it, so it must be
    ''' set before any of them runs.
    ''' </summary>
    Dim tmpROWid As String = ""
    ''' <summary>
    ''' Base for the row numbers of the file being loaded, recomputed from that file's target table
    ''' before each file is parsed.
    ''' </summary>
    Dim tmpDataRowID As Integer = 0
    ''' <summary>
    ''' Directory whose .txt files are imported; it is set only as a side effect of
    ''' GetFilesRecursive.
    ''' </summary>
    Dim tmpSubDir As String = ""
    Dim tmpAmount As Integer
    ''' <summary>
    ''' Full paths of the .txt files; the 18-element initial array is replaced by the
    ''' Directory.GetFiles result in cmdImport_Click.
    ''' </summary>
    Dim chkFileList(17) As String
    ''' <summary>
    ''' Parallel to chkFileList: index i holds the upper-cased base name of chkFileList(i), so an
    ''' index found here by name gives the full path at the same index there.
    ''' </summary>
    Dim fileListUC() As String
    Dim fileList() As String
    Dim haveIPD As String = False
    Dim haveOPD As String = False
    Dim resultOPD As Integer = 0
    Dim fileName As String
    ''' <summary>
    ''' Raw text per file type, numbered 1 for PERSON, 6 EPI, 7 ANC, 8 FP, 9 PP and 10 MCH; the
    ''' other numbers are not assigned in this form.
    ''' </summary>
    Dim fileText1, fileText2, fileText3, fileText4, fileText5, fileText6, fileText7, fileText8, fileText9, fileText10 As String
    ''' <summary>
    ''' DataTables numbered the same way as the fileText fields, each filled from one file and then
    ''' saved.
    ''' </summary>
    Dim DTtxt1, DTtxt2, DTtxt3, DTtxt4, DTtxt5, DTtxt6, DTtxt7, DTtxt8, DTtxt9, DTtxt10 As DataTable
    ''' <summary>
    ''' Holds the first few fields of the line being parsed and is overwritten on every line.
    ''' </summary>
    Dim tmpError As String = ""
    Dim DTmdb As DataTable
    Dim DRtxt As DataRow() 
    Dim tableList() As String = New String(3) {"PER", "SER", "DIA", "PRO"}

#Region "Execute"
    ''' <summary>
    ''' Sets up the four result columns that DisplayData fills in the same order (file, amount,
    ''' type, import time), and disables Button3 until an import succeeds.
    ''' </summary>
    Private Sub frmImportPP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolStripProgressBar1.Visible = False

        With lsvResult
            .Columns.Add("แฟ้ม", 100, HorizontalAlignment.Center)
            .Columns.Add("จำนวน", 80, HorizontalAlignment.Center)
            .Columns.Add("ประเภทไฟล์", 100, HorizontalAlignment.Center)
            .Columns.Add("วันเวลาที่นำเข้า", 200, HorizontalAlignment.Center)
        End With
        lsvResult.View = View.Details
        lsvResult.GridLines = True
        Button3.Enabled = False
    End Sub

    ''' <summary>
    ''' Lets the user pick the archive. The bare name goes to txtFilename and tmpFilename for
    ''' validation and logging, while the full path is kept in sbr1.Text, where cmdImport_Click
    ''' reads it for extraction.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim fd As OpenFileDialog = New OpenFileDialog()

        fd.InitialDirectory = "c:\"
        fd.Filter = "zip files (*.zip)|*.*|zip files (*.zip)|*.zip"
        ' FilterIndex 1 selects the first entry, whose pattern is *.*, so every file is listed
        ' until the user switches to the second, *.zip, entry.
        fd.FilterIndex = 1
        fd.RestoreDirectory = True

        If fd.ShowDialog() = DialogResult.OK Then

            Dim fileReader As System.IO.FileInfo
            Dim strName As String = fd.FileName
            fileReader = New System.IO.FileInfo(strName)
            txtFilename.Text = fileReader.Name
            tmpFilename = fileReader.Name
            ' cmdImport_Click expects sbr1.Text to still hold this path; ImportText and Import
            ' later replace it with status messages, so a new browse sets it again.
            sbr1.Text = fd.FileName
        End If
    End Sub

    ''' <summary>
    ''' Validates the chosen name and refuses files that the upload log blocks. It then extracts the
    ''' archive into a freshly emptied Import folder and locates the extracted folder and its .txt
    ''' files. Import is called only when the folder name matches and PERSON is present.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Cursor.Current = Cursors.WaitCursor

        ' The name checks run in order: not empty, starting with FPP in any letter case, then
        ' exactly 28 characters long. A 28-character name beginning with fpp passes all three, and
        ' its first 24 characters are compared with the extracted folder name further down.
        If txtFilename.Text = "" Then
            MessageBox.Show("กรุณาเลือกไฟล์ที่ต้องการนำเข้าก่อน!!!", "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ElseIf txtFilename.Text.ToUpper.Substring(0, 3) <> "FPP" Then
            MessageBox.Show("รูปแบบไฟล์ไม่ถูกต้อง กรุณาตรวจสอบไฟล์ที่นำเข้า!!!", "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)

        ElseIf txtFilename.Text.Length <> 28 Then
            MessageBox.Show("รูปแบบไฟล์ไม่ถูกต้อง  กรุณาตรวจสอบไฟล์ที่นำเข้า!!!", "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            Dim empDs As DataSet
            ' Any row that CheckM_UPLOAD returns for this file name blocks the import before
            ' anything is extracted or written.
            empDs = ClsBusiness.Lc_Business.CheckM_UPLOAD(txtFilename.Text)
            If empDs.Tables(0).Rows.Count > 0 Then
                MessageBox.Show("ไม่สามารถนำเข้าได้เนื่องจากมีการนำเข้าไฟล์นี้แล้วหรือยังมีไฟล์ที่ยังไม่ตรวจสอบ!!!", "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Else

                If txtFilename.Text <> "" Then
                    If Directory.Exists(Application.StartupPath & "\Import") = False Then
                        Directory.CreateDirectory(Application.StartupPath & "\Import")
                        unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
                    Else
                        ' Deleting and recreating Import removes files left by an earlier package,
                        ' so the folder search and the .txt listing see only this archive's
                        ' contents.
                        Directory.Delete(Application.StartupPath & "\Import", True)
                        Directory.CreateDirectory(Application.StartupPath & "\Import")
                        ' The archive path comes from sbr1.Text, as set in cmdBrowse_Click.
                        unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
                    End If
                Else
                    MessageBox.Show("โปรดระบุไฟล์ที่ต้องการนำเข้าก่อน!!!", "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    cmdBrowse.Focus()
                End If

                Try
                    ' Called for its side effect on tmpSubDir; the returned list is not read. When
                    ' the archive extracts to one top-level folder with no nested folders,
                    ' tmpSubDir becomes that folder.
                    GetFilesRecursive(Application.StartupPath & "\Import")
                    ' Only .txt files directly inside tmpSubDir are listed, not those in deeper
                    ' folders.
                    chkFileList = Directory.GetFiles(tmpSubDir, "*.txt")
                    fileListUC = CType(chkFileList.Clone, String())
                    For i As Integer = 0 To fileListUC.Length - 1
                        ' For example, ...\Import\X\person.txt becomes PERSON. Because the
                        ' Array.IndexOf lookups below compare exactly, this makes them match
                        ' whatever the letter case of the file name.
                        fileListUC(i) = Path.GetFileNameWithoutExtension(chkFileList(i)).ToUpper
                    Next

                    ' The hidden txtFolderName holds the extracted folder's name relative to the Import
                    ' folder, for comparison with the package name.
                    txtFolderName.Text = tmpSubDir.Replace(Application.StartupPath & "\Import" & Path.DirectorySeparatorChar, "")

                    ' When the folder name equals the first 24 characters of the 28-character
                    ' archive name, the check passes. Any other folder name stops here, before a
                    ' batch id is created or anything is written.
                    If txtFilename.Text.Substring(0, 24) <> txtFolderName.Text Then
                        MessageBox.Show("รูปแบบไฟล์ไม่ถูกต้อง  กรุณาตรวจสอบไฟล์ที่นำเข้า!!!", "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If

                    ' PERSON is the only required file; EPI, ANC, FP, MCH and PP are loaded only
                    ' when present.
                    If Array.IndexOf(fileListUC, "PERSON") = -1 Then
                        MsgBox("ไฟล์ไม่ครบ ขาดไฟล์ PERSON")
                        Exit Sub
                    End If

                    Call Import()
                Catch ex As Exception
                    ' Errors from the folder search, the file listing or the checks above land
                    ' here; failures inside the load itself are handled in Import.
                    MessageBox.Show(ex.Message)
                End Try

                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the directory tree depth-first with an explicit stack, collecting every file path.
    ''' tmpSubDir is set to each subdirectory as it is pushed, so it ends as the last one pushed.
    ''' Example: Import holds folders listed as A then B, so tmpSubDir becomes A, then B; B is
    ''' popped next and, having no children, stays. A directory that cannot be read is skipped by
    ''' the empty Catch. With no subdirectory at all, tmpSubDir keeps its earlier value.
    ''' </summary>
    Private Function GetFilesRecursive(ByVal initial As String) As List(Of String)

        Dim result As New List(Of String)
        Dim stack As New Stack(Of String)
        stack.Push(initial)
        Do While (stack.Count > 0)
            Dim dir As String = stack.Pop
            Try
                result.AddRange(Directory.GetFiles(dir, "*.*"))
                Dim tmpDirectory() As String = Directory.GetDirectories(dir)
                Dim strDirectory As String
                For Each strDirectory In tmpDirectory
                    stack.Push(strDirectory)
                    tmpSubDir = strDirectory
                Next
            Catch ex As Exception
            End Try
        Loop
        Return result
    End Function

    ''' <summary>
    ''' Runs ImportText and reports the outcome. On success it refreshes the result list for the
    ''' batch and enables Button3. On any exception it shows the message and removes the batch by
    ''' tmpROWid. The Finally block sets the hand cursor on every path.
    ''' </summary>
    Private Sub Import()

        Try
            Me.Cursor = Cursors.WaitCursor

            ImportText()

            Me.Cursor = Cursors.Hand
            MessageBox.Show("นำเข้าข้อมูลเสร็จเรียบร้อย")

            ToolStripProgressBar1.Visible = False
            sbr1.Text = "นำเข้าข้อมูล PP Package เสร็จเรียบร้อยแล้ว  "
            StatusStrip1.Refresh()

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            Dim empDs As DataSet
            ' Reloads the upload records of kind "3" for this batch, the same query that
            ' ImportText runs after each file.
            empDs = ClsBusiness.Lc_Business.SelectM_UPLOAD("3", tmpROWid)
            DisplayData(empDs)
            ' Button3 is enabled only here, after ImportText has finished without an exception.
            Button3.Enabled = True
        Catch ex As Exception
            MessageBox.Show("เกิดข้อผิดพลาดในการนำเข้าข้อมูล" & vbNewLine + ex.Message)
            ' The failed batch's rows are removed, so none stay and it can be imported again.
            clsBusinessEntity.Lc_BusinessEntity.Delete_Batch(tmpROWid)
        Finally
            Me.Cursor = Cursors.Hand
        End Try
    End Sub

    ''' <summary>
    ''' Loads the files in a fixed order: PERSON, then EPI, ANC, FP, MCH and PP when present. Each
    ''' file follows the same steps: find the row-number base, fetch the target table and parse each
    ''' pipe-delimited line into a row. It then saves the table, marks the rows with the batch,
    ''' counts them and logs the count. Finally it runs the column checks and refreshes the list.
    ''' Any exception stops the remaining files and is passed up to Import.
    ''' </summary>
    Sub ImportText()

        ToolStripProgressBar1.Visible = True
        StatusStrip1.Refresh()

        Try 'read text for data
            ' PERSON's presence was checked in cmdImport_Click, so this lookup finds a valid
            ' index.
            Dim fPERSON As String = chkFileList(Array.IndexOf(fileListUC, "PERSON"))
            ' The file is read with Encoding.Default, the system's default code page, so the text
            ' files are expected in that encoding.
            fileText1 = My.Computer.FileSystem.ReadAllText(fPERSON, System.Text.Encoding.Default)

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            Dim empDs As DataSet
            empDs = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_FILES_UPLOAD")
            ' The batch id is the AMOUNT value from M_FILES_UPLOAD plus one, or "1" when AMOUNT is
            ' null. For example, AMOUNT 41 gives "42"; the number is stored as a string.
            If IsDBNull(empDs.Tables(0).Rows(0)("AMOUNT")) = False Then
                tmpROWid = (CInt(empDs.Tables(0).Rows(0)("AMOUNT")) + 1)
            Else
                tmpROWid = "1"
            End If

            ' The upload header is written before any file is loaded. If a later file fails,
            ' Import removes it with the rows already saved under it.
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_FILE_UPLOAD(tmpROWid, tmpFilename, _
            "3", "PP Package", Date.Now)

            '1) person
            sbr1.Text = "นำเข้าแฟ้ม PERSON"
            StatusStrip1.Refresh()
            empDs = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_PERSON")
            ' Row numbers start at AMOUNT plus one for M_PERSON, or at 0 when AMOUNT is null. For
            ' example, AMOUNT 100 gives line index 0 the row "101" and line index 3 the row "104".
            If IsDBNull(empDs.Tables(0).Rows(0)("AMOUNT")) = False Then
                tmpDataRowID = CInt(empDs.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            ' The fetched table's column order must match the value array passed to LoadDataRow
            ' below: row number first, then the file fields, then the batch id.
            DTtxt1 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_PERSON").Tables(0)

            ' Splitting on line feed leaves a CRLF line's carriage return at its end, so each
            ' file strips it from the line before splitting it into fields.
            Dim data1() As String = fileText1.Split(ControlChars.Lf)
            ' The maximum counts every piece of the split, including the lines that are skipped.
            ToolStripProgressBar1.Maximum = data1.Length
            For i As Integer = 0 To data1.Length - 1
                ' Lines without a pipe, such as the empty piece after a final line feed, are
                ' skipped. Their index i still advances, so the row numbers can have gaps.
                If data1(i).IndexOf("|") = -1 Then
                Else
                    ' A PERSON line needs at least 33 fields (indices 0 to 32). A shorter line
                    ' throws IndexOutOfRangeException, which ends the whole import and makes
                    ' Import remove the batch; extra fields are ignored.
                    Dim fields As String() = data1(i).Replace(vbCr, "").Split("|")
                    ' The row number is the line index plus the base, not a count of the lines
                    ' actually loaded.
                    Dim PERSONROWNO As String = CStr(i + tmpDataRowID)
                    Dim PCUCODE As String = fields(0)
                    Dim CID As String = fields(1)
                    Dim PID As String = fields(2)
                    Dim HID As String = fields(3)
                    Dim NAMEPAT As String = fields(4)
                    Dim NAMEPAT_ENG As String = fields(5)
                    Dim SURNAME As String = fields(6)
                    Dim SURNAME_ENG As String = fields(7)
                    Dim HOUSE_ID As String = fields(8)
                    Dim HOUSE_SOI As String = fields(9)
                    Dim HOUSE_MOO As String = fields(10)
                    Dim HOUSE As String = fields(11)
                    Dim VILLAGE As String = fields(12)
                    Dim TAMBON As String = fields(13)
                    Dim AMPUR As String = fields(14)
                    Dim CHANGWAT As String = fields(15)
                    Dim ABOCODE As String = fields(16)
                    Dim NAT As String = fields(17)
                    Dim SEX As String = fields(18)
                    Dim BIRTH As String = fields(19)
                    Dim MSTATUS As String = fields(20)
                    Dim OCCUPA As String = fields(21)
                    Dim OCCUPA_OLD As String = fields(22)
                    Dim RACE As String = fields(23)
                    Dim RELIGION As String = fields(24)
                    Dim EDUCATION As String = fields(25)
                    Dim FSTATUS As String = fields(26)
                    Dim FAMILY_DESC As String = fields(27)
                    Dim MOTHER As String = fields(28)
                    Dim FATHER As String = fields(29)
                    Dim COUPLE As String = fields(30)
                    Dim Vstatus As String = fields(31)
                    Dim TYPEAREA As String = fields(32)

                    tmpError = PCUCODE & "," & CID & "," & PID & "," & HID & "," & NAMEPAT & "..."

                    ' With LoadOption.Upsert, a row whose key matches one already in the table
                    ' updates that row; otherwise a new row is added. The batch id is appended as
                    ' the last value, so every row can be found and deleted by batch.
                    DTtxt1.LoadDataRow(New String() {PERSONROWNO, PCUCODE, CID, PID, HID, NAMEPAT, _
                    NAMEPAT_ENG, SURNAME, SURNAME_ENG, HOUSE_ID, HOUSE_SOI, HOUSE_MOO, _
                    HOUSE, VILLAGE, TAMBON, AMPUR, CHANGWAT, ABOCODE, NAT, SEX, BIRTH, MSTATUS, _
                    OCCUPA, OCCUPA_OLD, RACE, RELIGION, EDUCATION, FSTATUS, _
                    FAMILY_DESC, MOTHER, FATHER, COUPLE, Vstatus, TYPEAREA, tmpROWid}, LoadOption.Upsert)

                    ' PerformStep runs only for lines that were loaded, not for skipped ones.
                    ToolStripProgressBar1.PerformStep()
                End If
            Next
            ' Rows reach the database only here, after the whole file has been parsed, so a parse
            ' error stops this file before any of its rows are saved.
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt1)
            ' update_table receives the batch id after the save, so it acts on rows already
            ' stored.
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_PERSON", tmpROWid)

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ' The count is taken per batch from the table after saving, so it reflects the rows
            ' stored rather than the lines read.
            empDs = ClsBusiness.Lc_Business.countM_UPLOAD("M_PERSON", tmpROWid)
            tmpAmount = CInt(empDs.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")

            ' One upload record is written per file, named PERSON here. It carries the count, kind
            ' "3", the package label, the batch id and the archive name; DisplayData shows these
            ' records.
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PERSON", tmpAmount, _
            "3", "PP Package", tmpROWid, tmpFilename, Date.Now)

            ' The checks run after the rows are saved and counted, and before update_CODE_ID. Each
            ' receives the table, a code with a leading comma, the column name and the batch id.
            ' checkDIGIT also receives a digit count (5 for PCUCODE, 13 for CID), and
            ' checkNotInValue a list of allowed values written as quoted, comma-separated
            ' literals.
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_PERSON", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE3101", "PCUCODE", "5", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE3102", "CID", "13", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PERSON", ",PE3103", "PID", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE3107", "SEX", "'1','2'", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_PERSON", ",PE3109", "BIRTH", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE3140", "MSTATUS", "'9','1','2','3','4','5','6'", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE3111", "OCCUPA", "3", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE3112", "NATION", "3", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE3140", "TYPEAREA", "'0','1','2','3','4'", tmpROWid)
            ' update_CODE_ID runs last for each file, after all of that file's checks.
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PERSON", tmpROWid)
            empDs = ClsBusiness.Lc_Business.SelectM_UPLOAD("3", tmpROWid)
            DisplayData(empDs)
            lsvResult.Refresh()
            ' The progress bar is reset before the next file starts.
            ToolStripProgressBar1.Value = 0

            '2)EPI
            If Array.IndexOf(fileListUC, "EPI") <> -1 Then
                ToolStripProgressBar1.Value = 0

                sbr1.Text = "นำเข้าแฟ้ม EPI"
                StatusStrip1.Refresh()
                empDs = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_EPI")
                If IsDBNull(empDs.Tables(0).Rows(0)("AMOUNT")) = False Then
                    ' Same row-number rule as PERSON, taken from M_EPI: AMOUNT plus one, or 0 when
                    ' AMOUNT is null.
                    tmpDataRowID = CInt(empDs.Tables(0).Rows(0)("AMOUNT")) + 1
                Else
                    tmpDataRowID = 0
                End If

                Dim fEPI As String = chkFileList(Array.IndexOf(fileListUC, "EPI"))
                fileText6 = My.Computer.FileSystem.ReadAllText(fEPI, System.Text.Encoding.Default)

                DTtxt6 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_EPI").Tables(0)

                Dim Data6() As String = fileText6.Split(ControlChars.Lf)
                ToolStripProgressBar1.Maximum = Data6.Length
                For i As Integer = 0 To Data6.Length - 1
                    If Data6(i).IndexOf("|") = -1 Then
                    Else
                        ' An EPI line needs at least 7 fields (indices 0 to 6); a shorter line
                        ' aborts the whole import.
                        Dim fields As String() = Data6(i).Replace(vbCr, "").Split("|")
                        Dim EPIROWNO As String = CStr(i + tmpDataRowID)
                        Dim PCUCODE As String = fields(0)
                        Dim PID As String = fields(1)
                        Dim SEQ As String = fields(2)
                        Dim DATE_SERV As String = fields(3)
                        Dim VCCTYPE As String = fields(4)
                        Dim VCCPLACE As String = fields(5)
                        Dim DATA_SOURCE As String = fields(6)

                        tmpError = PCUCODE & "," & PID & "," & SEQ & "," & DATE_SERV & "," & VCCTYPE & "..."

                        ' Values in order: row number, the seven file fields, then the batch id,
                        ' matching M_EPI's column order.
                        DTtxt6.LoadDataRow(New String() {EPIROWNO, PCUCODE, PID, SEQ, DATE_SERV, VCCTYPE, _
                        VCCPLACE, DATA_SOURCE, tmpROWid}, _
                        LoadOption.Upsert)

                        ToolStripProgressBar1.PerformStep()
                    End If
                Next
                ClsBusiness.Lc_Business.AdapterUpdate(DTtxt6)
                clsBusinessEntity.Lc_BusinessEntity.update_table("M_EPI", tmpROWid)

                empDs = ClsBusiness.Lc_Business.countM_UPLOAD("M_EPI", tmpROWid)
                tmpAmount = CInt(empDs.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")

                clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("EPI", tmpAmount, _
                                "3", "PP Package", tmpROWid, tmpFilename, Date.Now)

                clsBusinessEntity.Lc_BusinessEntity.update_status("M_EPI", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_EPI", ",EP3101", "PCUCODE", "5", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3102", "PID", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3104", "SEQ", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate("M_EPI", ",EP3105", "DATE_SERV", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3130", "VCCTYPE", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3131", "VCCPLACE", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_EPI", tmpROWid)

                empDs = ClsBusiness.Lc_Business.SelectM_UPLOAD("3", tmpROWid)
                DisplayData(empDs)
                lsvResult.Refresh()
                DisplayData(empDs)
                lsvResult.Refresh()
            End If

            '3)ANC
            If Array.IndexOf(fileListUC, "ANC") <> -1 Then
                ToolStripProgressBar1.Value = 0
                Dim fANC As String = chkFileList(Array.IndexOf(fileListUC, "ANC"))
                fileText7 = My.Computer.FileSystem.ReadAllText(fANC, System.Text.Encoding.Default)
                sbr1.Text = "นำเข้าแฟ้ม ANC"
                StatusStrip1.Refresh()
                empDs = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_ANC")
                If IsDBNull(empDs.Tables(0).Rows(0)("AMOUNT")) = False Then
                    tmpDataRowID = CInt(empDs.Tables(0).Rows(0)("AMOUNT")) + 1
                Else
                    tmpDataRowID = 0
                End If

                DTtxt7 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_ANC").Tables(0)

                Dim Data7() As String = fileText7.Split(ControlChars.Lf)
                ToolStripProgressBar1.Maximum = Data7.Length
                For i As Integer = 0 To Data7.Length - 1
                    If Data7(i).IndexOf("|") = -1 Then
                    Else
                        ' An ANC line needs at least 10 fields (indices 0 to 9).
                        Dim fields As String() = Data7(i).Replace(vbCr, "").Split("|")
                        Dim ANCROWNO As String = CStr(i + tmpDataRowID)
                        Dim PCUCODE As String = fields(0)
                        Dim PID As String = fields(1)
                        Dim SEQ As String = fields(2)
                        Dim DATE_SERV As String = fields(3)
                        Dim APLACE As String = fields(4)
                        Dim GA As String = fields(5)
                        Dim ANCRES As String = fields(6)
                        Dim NOTE As String = fields(7)
                        Dim CLINIC As String = fields(8)
                        Dim DATA_SOURCE As String = fields(9)

                        tmpError = PCUCODE & "," & PID & "," & SEQ & "," & DATE_SERV & "," & APLACE & "..."

                        ' Values in order: row number, the ten ANC fields, then the batch id as
                        ' the last column.
                        DTtxt7.LoadDataRow(New String() {ANCROWNO, PCUCODE, PID, SEQ, DATE_SERV, _
                        APLACE, GA, ANCRES, NOTE, CLINIC, DATA_SOURCE, tmpROWid}, _
                        LoadOption.Upsert)

                        ToolStripProgressBar1.PerformStep()
                    End If
                Next
                ClsBusiness.Lc_Business.AdapterUpdate(DTtxt7)
                clsBusinessEntity.Lc_BusinessEntity.update_table("M_ANC", tmpROWid)

                empDs = ClsBusiness.Lc_Business.countM_UPLOAD("M_ANC", tmpROWid)
                tmpAmount = CInt(empDs.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")

                clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("ANC", tmpAmount, _
                                "3", "PP Package", tmpROWid, tmpFilename, Date.Now)

                clsBusinessEntity.Lc_BusinessEntity.update_status("M_ANC", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_ANC", ",AN3101", "PCUCODE", "5", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3103", "PID", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3104", "SEQ", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate("M_ANC", ",AN3105", "DATE_SERV", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3131", "APLACE", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3141", "GA", tmpROWid)
                ' ANCRES is checked against the allowed values '1' and '2'.
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_ANC", ",AN3142", "ANCRES", "'1','2'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_ANC", tmpROWid)

                empDs = ClsBusiness.Lc_Business.SelectM_UPLOAD("3", tmpROWid)
                DisplayData(empDs)
                lsvResult.Refresh()
            End If

            '4)FP
            If Array.IndexOf(fileListUC, "FP") <> -1 Then
                ToolStripProgressBar1.Value = 0
                Dim fFP As String = chkFileList(Array.IndexOf(fileListUC, "FP"))
                fileText8 = My.Computer.FileSystem.ReadAllText(fFP, System.Text.Encoding.Default)

                sbr1.Text = "นำเข้าแฟ้ม FP"
                StatusStrip1.Refresh()
                empDs = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_FP")
                If IsDBNull(empDs.Tables(0).Rows(0)("AMOUNT")) = False Then
                    tmpDataRowID = CInt(empDs.Tables(0).Rows(0)("AMOUNT")) + 1
                Else
                    tmpDataRowID = 0
                End If

                DTtxt8 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_FP").Tables(0)

                Dim Data8() As String = fileText8.Split(ControlChars.Lf)
                ToolStripProgressBar1.Maximum = Data8.Length
                For i As Integer = 0 To Data8.Length - 1
                    If Data8(i).IndexOf("|") = -1 Then
                    Else
                        ' An FP line needs at least 9 fields (indices 0 to 8).
                        Dim fields As String() = Data8(i).Replace(vbCr, "").Split("|")
                        Dim FPROWNO As String = CStr(i + tmpDataRowID)
                        Dim PCUCODE As String = fields(0)
                        Dim PID As String = fields(1)
                        Dim SEQ As String = fields(2)
                        Dim DATE_SERV As String = fields(3)
                        Dim FPTYPE As String = fields(4)
                        Dim FPPLACE As String = fields(5)
                        Dim NOTE As String = fields(6)
                        Dim CLINIC As String = fields(7)
                        Dim DATA_SOURCE As String = fields(8)

                        tmpError = PCUCODE & "," & PID & "," & SEQ & "," & DATE_SERV & "," & FPTYPE & "..."

                        DTtxt8.LoadDataRow(New String() {FPROWNO, PCUCODE, PID, SEQ, DATE_SERV, FPTYPE, _
                        FPPLACE, NOTE, CLINIC, DATA_SOURCE, tmpROWid}, _
                        LoadOption.Upsert)

                        ToolStripProgressBar1.PerformStep()

                    End If
                Next
                ClsBusiness.Lc_Business.AdapterUpdate(DTtxt8)
                clsBusinessEntity.Lc_BusinessEntity.update_table("M_FP", tmpROWid)

                empDs = ClsBusiness.Lc_Business.countM_UPLOAD("M_FP", tmpROWid)
                tmpAmount = CInt(empDs.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")

                clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("FP", tmpAmount, _
                                "3", "PP Package", tmpROWid, tmpFilename, Date.Now)

                clsBusinessEntity.Lc_BusinessEntity.update_status("M_FP", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_FP", ",FP3101", "PCUCODE", "5", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_FP", ",FP3103", "PID", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_FP", ",FP3104", "SEQ", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate("M_FP", ",FP3105", "DATE_SERV", tmpROWid)
                ' FPTYPE is checked against the allowed values '1' through '7'.
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_FP", ",FP3130", "FPTYPE", "'1','2','3','4','5','6','7'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_FP", ",FP3131", "FPPLACE", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_FP", tmpROWid)

                empDs = ClsBusiness.Lc_Business.SelectM_UPLOAD("3", tmpROWid)
                DisplayData(empDs)
                lsvResult.Refresh()
            End If

            '5)MCH
            If Array.IndexOf(fileListUC, "MCH") <> -1 Then
                ToolStripProgressBar1.Value = 0
                Dim fMCH As String = chkFileList(Array.IndexOf(fileListUC, "MCH"))
                fileText10 = My.Computer.FileSystem.ReadAllText(fMCH, System.Text.Encoding.Default)

                sbr1.Text = "นำเข้าแฟ้ม MCH"
                StatusStrip1.Refresh()
                empDs = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_MCH")
                If IsDBNull(empDs.Tables(0).Rows(0)("AMOUNT")) = False Then
                    tmpDataRowID = CInt(empDs.Tables(0).Rows(0)("AMOUNT")) + 1
                Else
                    tmpDataRowID = 0
                End If

                DTtxt10 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_MCH").Tables(0)

                Dim Data10() As String = fileText10.Split(ControlChars.Lf)
                ToolStripProgressBar1.Maximum = Data10.Length
                For i As Integer = 0 To Data10.Length - 1
                    If Data10(i).IndexOf("|") = -1 Then
                    Else
                        ' An MCH line needs at least 28 fields (indices 0 to 27).
                        Dim fields As String() = Data10(i).Replace(vbCr, "").Split("|")
                        Dim MCHROWNO As String = CStr(i + tmpDataRowID)
                        Dim PCUCODE As String = fields(0)
                        Dim PID As String = fields(1)
                        Dim SEQ As String = fields(2)
                        Dim DATE_SERV As String = fields(3)
                        Dim HN As String = fields(4)
                        Dim PAYMENT As String = fields(5)
                        Dim BDATE As String = fields(6)
                        Dim BPLACE As String = fields(7)
                        Dim BTYPE As String = fields(8)
                        Dim BDOCTOR As String = fields(9)
                        Dim PPCARE1 As String = fields(10)
                        Dim PPCARE2 As String = fields(11)
                        Dim PPCARE3 As String = fields(12)
                        Dim PPRES As String = fields(13)
                        Dim PPFEED As String = fields(14)
                        Dim PPDISEASE As String = fields(15)
                        Dim BLEVEL As String = fields(16)
                        Dim PPGA As String = fields(17)
                        Dim BW As String = fields(18)
                        Dim BTIME As String = fields(19)
                        Dim BHEIGHT As String = fields(20)
                        Dim HEADC As String = fields(21)
                        Dim WEIGHTPP As String = fields(22)
                        Dim MAMATYPE As String = fields(23)
                        Dim MJOB As String = fields(24)
                        Dim PPRES_SEC As String = fields(25)
                        Dim PPRES_REF_NO As String = fields(26)
                        Dim PPSERV_DATE As String = fields(27)

                        tmpError = PCUCODE & "," & PID & "," & SEQ & "," & DATE_SERV & "," & HN & "..."

                        ' Values in order: row number, the 28 MCH fields, then the batch id,
                        ' matching M_MCH's column order.
                        DTtxt10.LoadDataRow(New String() {MCHROWNO, PCUCODE, PID, SEQ, DATE_SERV, HN, _
                        PAYMENT, BDATE, BPLACE, BTYPE, BDOCTOR, PPCARE1, PPCARE2, PPCARE3, _
                        PPRES, PPFEED, PPDISEASE, BLEVEL, PPGA, BW, BTIME, BHEIGHT, HEADC, WEIGHTPP, _
                        MAMATYPE, MJOB, PPRES_SEC, PPRES_REF_NO, PPSERV_DATE, tmpROWid}, _
                        LoadOption.Upsert)

                        ToolStripProgressBar1.PerformStep()
                    End If

                Next
                ClsBusiness.Lc_Business.AdapterUpdate(DTtxt10)
                clsBusinessEntity.Lc_BusinessEntity.update_table("M_MCH", tmpROWid)

                empDs = ClsBusiness.Lc_Business.countM_UPLOAD("M_MCH", tmpROWid)
                tmpAmount = CInt(empDs.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")

                clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("MCH", tmpAmount, _
                                "3", "PP Package", tmpROWid, tmpFilename, Date.Now)

                clsBusinessEntity.Lc_BusinessEntity.update_status("M_MCH", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_MCH", ",MC3101", "PCUCODE", "5", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC3103", "PID", tmpROWid)

                ' GRAVIDA goes through three separate checks, all under the same code MC3143.
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC3143", "GRAVIDA", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkValue("M_MCH", ",MC3143", "GRAVIDA", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_MCH", ",MC3143", "GRAVIDA", tmpROWid)

                clsBusinessEntity.Lc_BusinessEntity.checkDate("M_MCH", ",MCP3144", "LMP", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate("M_MCH", ",MCP3145", "EDC", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3146", "VDRL_RS", "'1','2','8','9'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3147", "HB_RS", "'1','2','8','9'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3148", "THALASS", "'1','2','8','9'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3149", "DENTAL", "'0','1'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC3150", "TCARIES", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3151", "TARTAR", "'0','1','8'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3152", "GUMINF", "'0','1','8'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate("M_MCH", ",MCP3153", "BDATE", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3154", "BPLACE", "'1','2','3','4','5'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3155", "BTYPE", "'1','2','3','4','5'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3156", "BDOCTOR", "'1','2','3','4','5'", tmpROWid)
                ' PPCARE1 to PPCARE3 are checked with checkDate2, while BDATE above uses
                ' checkDate.
                clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_MCH", ",MC3157", "PPCARE1", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_MCH", ",MC3158", "PPCARE2", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_MCH", ",MC3159", "PPCARE3", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3160", "PPRES", "'1','2'", tmpROWid)

                clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_MCH", tmpROWid)

                empDs = ClsBusiness.Lc_Business.SelectM_UPLOAD("3", tmpROWid)
                DisplayData(empDs)
                lsvResult.Refresh()
            End If

            '6)PP
            If Array.IndexOf(fileListUC, "PP") <> -1 Then
                ToolStripProgressBar1.Value = 0
                Dim fPP As String = chkFileList(Array.IndexOf(fileListUC, "PP"))
                fileText9 = My.Computer.FileSystem.ReadAllText(fPP, System.Text.Encoding.Default)

                sbr1.Text = "นำเข้าแฟ้ม PP"
                StatusStrip1.Refresh()
                empDs = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_PP")
                If IsDBNull(empDs.Tables(0).Rows(0)("AMOUNT")) = False Then
                    tmpDataRowID = CInt(empDs.Tables(0).Rows(0)("AMOUNT")) + 1
                Else
                    tmpDataRowID = 0
                End If

                DTtxt9 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_PP").Tables(0)

                Dim Data9() As String = fileText9.Split(ControlChars.Lf)
                ToolStripProgressBar1.Maximum = Data9.Length
                For i As Integer = 0 To Data9.Length - 1
                    If Data9(i).IndexOf("|") = -1 Then
                    Else
                        ' A PP line needs at least 17 fields (indices 0 to 16).
                        Dim fields As String() = Data9(i).Replace(vbCr, "").Split("|")
                        Dim PPROWNO As String = CStr(i + tmpDataRowID)
                        Dim PCUCODE As String = fields(0)
                        Dim PID As String = fields(1)
                        Dim SEQ As String = fields(2)
                        Dim DATE_SERV As String = fields(3)
                        Dim BPLACE As String = fields(4)
                        Dim BTYPE As String = fields(5)
                        Dim BDOCTOR As String = fields(6)
                        Dim BCARE1 As String = fields(7)
                        Dim BCARE2 As String = fields(8)
                        Dim BCARE3 As String = fields(9)
                        Dim BWEIGHT As String = fields(10)
                        Dim BLEVEL As String = fields(11)
                        Dim GRAVIDA As String = fields(12)
                        Dim GA As String = fields(13)
                        Dim BCRES As String = fields(14)
                        Dim NOTE As String = fields(15)
                        Dim CLINIC As String = fields(16)

                        tmpError = PCUCODE & "," & PID & "," & SEQ & "," & DATE_SERV & "," & BPLACE & "..."

                        DTtxt9.LoadDataRow(New String() {PPROWNO, PCUCODE, PID, SEQ, DATE_SERV, BPLACE, _
                        BTYPE, BDOCTOR, BCARE1, BCARE2, BCARE3, BWEIGHT, BLEVEL, GRAVIDA, _
                        GA, BCRES, NOTE, CLINIC, tmpROWid}, _
                        LoadOption.Upsert)

                        ToolStripProgressBar1.PerformStep()

                    End If
                Next
                ClsBusiness.Lc_Business.AdapterUpdate(DTtxt9)
                clsBusinessEntity.Lc_BusinessEntity.update_table("M_PP", tmpROWid)

                empDs = ClsBusiness.Lc_Business.countM_UPLOAD("M_PP", tmpROWid)
                tmpAmount = CInt(empDs.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")

                clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PP", tmpAmount, _
                                "3", "PP Package", tmpROWid, tmpFilename, Date.Now)

                clsBusinessEntity.Lc_BusinessEntity.update_status("M_PP", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PP", ",PP3101", "PCUCODE", "5", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP3103", "PID", tmpROWid)

                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP3140", "BWEIGHT", tmpROWid)

                ' As in MCH, GRAVIDA gets three checks under one code, here PP3143.
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP3143", "GRAVIDA", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkValue("M_PP", ",PP3143", "GRAVIDA", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_PP", ",PP3143", "GRAVIDA", tmpROWid)

                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3144", "BPLACE", "'1','2','3','4','5'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3145", "BTYPE", "'1','2','3','4','5'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3146", "BDOCTOR", "'1','2','3','4','5'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_PP", ",PP3148", "BCARE1", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_PP", ",PP3149", "BCARE2", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_PP", ",PP3150", "BCARE3", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3151", "BCRES", "'1','2'", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PP", tmpROWid)

                empDs = ClsBusiness.Lc_Business.SelectM_UPLOAD("3", tmpROWid)
                DisplayData(empDs)
                lsvResult.Refresh()
            End If
        Catch ex As IO.FileNotFoundException
            ' A missing file is passed up unchanged, with no message here; Import then shows it
            ' and deletes the batch.
            Throw
        Catch ex As Exception
            ' Other errors are shown here and then again, with a prefix, by Import's handler,
            ' because they are rethrown.
            MessageBox.Show("(" & ex.Message & ")")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the list contents with one item per row of the first table: FILENAME, AMOUNT with
    ''' thousands separators (1234 becomes "1,234"), TYPE_DESC and DATE_SEND. These follow the
    ''' column order set up in Load. Items at even positions (0, 2, 4 and so on) get a MintCream
    ''' background. A missing column or a null AMOUNT throws and is shown under "Error002", and the
    ''' items added before it stay in the list.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)
        Dim row As DataRow
        Dim lvItem As ListViewItem

        Try
            lsvResult.Items.Clear()

            For iRow As Integer = 0 To ds.Tables(0).Rows.Count - 1
                row = ds.Tables(0).Rows(iRow)

                lvItem = lsvResult.Items.Add(row("FILENAME"))

                lvItem.SubItems.Add(CInt(row("AMOUNT")).ToString("#,##0"))
                lvItem.SubItems.Add(row("TYPE_DESC"))
                lvItem.SubItems.Add(row("DATE_SEND"))

                If (lvItem.Index Mod 2) = 0 Then
                    lvItem.BackColor = Color.MintCream
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Button"

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hands the batch id to frmChkPP through mdConfig.tmpFilenameSend and shows that form modally.
    ''' This form closes once the dialog returns.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mdConfig.tmpFilenameSend = tmpROWid
        Dim n_form2 As New frmChkPP
        n_form2.ShowDialog()

        Me.Close()
    End Sub

#End Region

End Class

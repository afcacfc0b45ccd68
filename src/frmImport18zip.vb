' Imports a zipped set of pipe-delimited text files into ten database tables as one numbered
' batch, then hands that batch to a checking form. cmdBrowse_Click records the archive path.
' cmdImport_Click refuses a file name that is already registered, extracts the archive into a
' fresh Import folder under the program directory, finds the .txt files (looking in a subfolder if
' needed) and confirms that PERSON, SERVICE and DIAG exist. Import runs ImportText, which
' registers a batch id and loads, counts and checks each section in a fixed order. On success
' Button3 opens frmChk18 with that id; on failure the batch is deleted.
Imports System.IO
Imports System.Data
Public Class frmImport18zip

    ''' <summary>
    ''' Holds only the name of the chosen archive, without its folder, and is set together with
    ''' txtFilename.Text. ImportText stores it with the batch record and with every per-section
    ''' upload entry it writes.
    ''' </summary>
    Private tmpFilename As String = ""
    ''' <summary>
    ''' Holds the batch id of the current import as text. ImportText sets it to one more than the
    ''' AMOUNT it counts in M_FILES_UPLOAD, or to "1" when that value is null. Every loaded row,
    ''' every upload entry, the rollback in Import and the hand-off to frmChk18 all use it.
    ''' </summary>
    Private tmpROWID As String = ""
    ''' <summary>
    ''' Set by GetFilesRecursive to a subdirectory of the Import folder. cmdImport_Click searches
    ''' only this one folder when PERSON is not at the top level.
    ''' </summary>
    Private tmpSubDir As String = ""
    ''' <summary>
    ''' Holds the saved row count of the section just loaded, as read back from the database for
    ''' this batch. ImportText passes it to InstTables_M_UPLOAD.
    ''' </summary>
    Private tmpAmount As Integer
    ''' <summary>
    ''' Base for the first column of each parsed row: one more than the AMOUNT counted for the
    ''' target table, or 0 when that count is null. Each section recomputes it before it parses its
    ''' file.
    ''' </summary>
    Private tmpDataRowID As Integer = 0
    ''' <summary>
    ''' Receives the full paths of the extracted .txt files. The initial 18 slots are replaced when
    ''' cmdImport_Click assigns the array returned by Directory.GetFiles.
    ''' </summary>
    Private chkFileList(17) As String
    ''' <summary>
    ''' Kept parallel to chkFileList: entry n holds the upper-cased name, without extension, of
    ''' chkFileList(n). A name found here by Array.IndexOf therefore gives the index of its full
    ''' path in chkFileList.
    ''' </summary>
    Private fileListUC() As String
    Private fileList() As String
    Private haveIPD As String = False
    Private haveOPD As String = False
    Private resultOPD As Integer = 0
    Private fileName As String
    ''' <summary>
    ''' Each fileTextN holds the whole text of one section file. ImportText reads all ten before it
    ''' makes any database call.
    ''' </summary>
    Private fileText1 As String
    Private fileText2 As String
    Private fileText3 As String
    Private fileText4 As String
    Private fileText5 As String
    Private fileText6 As String
    Private fileText7 As String
    Private fileText8 As String
    Private fileText9 As String
    Private fileText10 As String
    ''' <summary>
    ''' ImportText fills each DTtxtN from ImportDataTable_M_18 for its table, loads the parsed lines
    ''' into it and passes it to AdapterUpdate.
    ''' </summary>
    Private DTtxt1 As DataTable     'PERSON
    Private DTtxt1M As DataTable    'PERSON more patient 
    Private DTtxt2 As DataTable     'SERVICE
    Private DTtxt3 As DataTable     'DIAG
    Private DTtxt4 As DataTable     'PROCED 
    Private DTtxt5 As DataTable     'DRUG
    Private DTtxt6 As DataTable     'EPI
    Private DTtxt7 As DataTable     'ANC
    Private DTtxt8 As DataTable     'FPLAN
    Private DTtxt9 As DataTable     'POSTPARTUM
    Private DTtxt10 As DataTable    'MCH
    ''' <summary>
    ''' Holds a comma-joined preview of the first five fields of the line being loaded, followed by
    ''' "...". It is rewritten for every parsed line in every section.
    ''' </summary>
    Private tmpError As String = ""
    Private DTmdb As DataTable
    Private DRtxt() As DataRow
    ''' <summary>
    ''' Holds the first three characters of SERVICE field 18 (index 17), or an empty string when
    ''' that field is blank. It is stored as the extra last data column of each SERVICE row.
    ''' </summary>
    Private tmpDataClinic As String

    Private tableList() As String = New String() {"PER", "SER", "DIA", "PRO"}

    ''' <summary>
    ''' Sets up the four-column details view that DisplayData fills in this order: file name,
    ''' amount, file type and import date-time. It also keeps Button3 disabled until Import
    ''' completes without an exception.
    ''' </summary>
    Private Sub frmImport18zip_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolStripProgressBar1.Visible = False
        ' The test label is written during file discovery but stays hidden.
        test.Visible = False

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
    ''' Lets the user pick the archive. The full path goes into sbr1.Text, which cmdImport_Click
    ''' passes to ExtractArchive. Only the bare name goes to txtFilename and tmpFilename.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim u As OpenFileDialog = New OpenFileDialog()
        u.InitialDirectory = "c:\"
        ' Each filter is a label and pattern pair. Both pairs carry the same label, but the first
        ' pattern is *.* and the second is *.zip.
        u.Filter = "zip files (*.zip)|*.*|zip files (*.zip)|*.zip"
        ' FilterIndex 1 selects the first pair, so the dialog lists every file until the user
        ' switches to the .zip entry.
        u.FilterIndex = 1
        u.RestoreDirectory = True
        If u.ShowDialog = DialogResult.OK Then
            Dim strDir As String = u.FileName
            Dim objReadFile As FileInfo = New FileInfo(strDir)
            txtFilename.Text = objReadFile.Name
            tmpFilename = objReadFile.Name
            ' sbr1.Text is the only place the archive path is kept. ImportText and Import later
            ' overwrite it with status messages, so the archive must be chosen here again before
            ' another import.
            sbr1.Text = u.FileName
        End If
    End Sub

    ''' <summary>
    ''' Validates the archive, unpacks it and locates the section files, then calls Import. It stops
    ''' with a message when no file is chosen, when the name is already registered, or when PERSON,
    ''' SERVICE or DIAG is absent.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Dim cntTable As Integer = 0
        Dim cntTable1 As Integer = 0
        Cursor.Current = Cursors.WaitCursor

        If txtFilename.Text <> "" Then
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ' CheckM_UPLOAD is queried by the bare file name. Any row in its first table stops the
            ' import before anything is extracted, so an archive name already known there cannot
            ' start a second batch.
            Dim dsFileCheck As DataSet = clsBusiness.Lc_Business.CheckM_UPLOAD(txtFilename.Text)
            If dsFileCheck.Tables(0).Rows.Count > 0 Then
                MessageBox.Show("ไม่สามารถนำเข้าได้เนื่องจากมีการนำเข้าไฟล์นี้แล้วหรือยังมีไฟล์ที่ยังไม่ตรวจสอบ!!!", "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The Import folder is always emptied by deleting and recreating it before extraction.
            ' This keeps .txt files left from an earlier archive out of this run. Both branches
            ' then extract the archive at sbr1.Text into the same folder.
            If Not Directory.Exists(Application.StartupPath & "\Import") Then
                Directory.CreateDirectory(Application.StartupPath & "\Import")
                ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
            Else
                Directory.Delete(Application.StartupPath & "\Import", True)
                Directory.CreateDirectory(Application.StartupPath & "\Import")
                ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
            End If
        Else
            ' Reached when no archive name has been chosen. Focus moves to the browse button and
            ' nothing is extracted.
            MessageBox.Show("โปรดระบุไฟล์ที่ต้องการนำเข้าก่อน!!!", "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)
            cmdBrowse.Focus()
            Exit Sub
        End If

        'MODIFY 10.01to11
        Try
            ' Only the top level of the Import folder is listed first. For example, an archive
            ' that extracts straight to Import\PERSON.txt, Import\SERVICE.txt and so on is used
            ' from here.
            chkFileList = Directory.GetFiles(Application.StartupPath & "\Import", "*.txt")
            fileListUC = chkFileList.Clone
            For cntTable = 0 To fileListUC.Length - 1
                ' Upper-casing the name without its extension makes the later lookups
                ' case-insensitive: person.txt and PERSON.TXT both become PERSON.
                fileListUC(cntTable) = Path.GetFileNameWithoutExtension(chkFileList(cntTable)).ToUpper
            Next

            ' When PERSON is not at the top level, the files are looked for in a single subfolder.
            ' GetFilesRecursive sets tmpSubDir, and only that folder is listed. For example,
            ' Import\data\PERSON.txt gives tmpSubDir = Import\data.
            If Array.IndexOf(fileListUC, "PERSON") = -1 Then
                GetFilesRecursive(Application.StartupPath & "\Import")

                chkFileList = Directory.GetFiles(tmpSubDir, "*.txt")
                fileListUC = chkFileList.Clone
                For cntTable1 = 0 To fileListUC.Length - 1
                    fileListUC(cntTable1) = Path.GetFileNameWithoutExtension(chkFileList(cntTable1)).ToUpper
                    test.Text = fileListUC(cntTable1)
                Next

            End If

            ' Only PERSON, SERVICE and DIAG are checked here, each with its own message. The other
            ' seven files that ImportText reads are not checked at this point.
            If Array.IndexOf(fileListUC, "PERSON") = -1 Then
                MsgBox("ไฟล์ไม่ครบ ขาดไฟล์ PERSON")
                Exit Sub
            End If

            If Array.IndexOf(fileListUC, "SERVICE") = -1 Then
                MsgBox("ไฟล์ไม่ครบ ขาดไฟล์ SERVICE")
                Exit Sub
            End If

            If Array.IndexOf(fileListUC, "DIAG") = -1 Then
                MsgBox("ไฟล์ไม่ครบ ขาดไฟล์ DIAG")
                Exit Sub
            End If
            ' Import is reached only after extraction succeeded and the three required names were
            ' found in fileListUC.
            Import()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Walks the folder tree depth-first with an explicit stack and collects every file path into
    ''' the returned list. cmdImport_Click relies on the tmpSubDir this sets, not on the list.
    ''' tmpSubDir ends as the last name returned by any GetDirectories call during the walk. With a
    ''' single subfolder, that is simply that folder.
    ''' </summary>
    Private Function GetFilesRecursive(ByVal initial As String) As List(Of String)
        Dim result As New List(Of String)
        Dim stack As New Stack(Of String)
        stack.Push(initial)
        Do While (stack.Count > 0)
            Dim dir As String = stack.Pop
            Try
                ' A folder that cannot be read is skipped by the empty Catch, and the walk goes on
                ' with the directories still on the stack.
                result.AddRange(Directory.GetFiles(dir, "*.*"))
                Dim directoryName As String
                For Each directoryName In Directory.GetDirectories(dir)
                    stack.Push(directoryName)
                    tmpSubDir = directoryName
                    test.Text = directoryName
                Next
            Catch ex As Exception
            End Try
        Loop

        Return result
    End Function

    ''' <summary>
    ''' Runs ImportText for the whole batch. On success it shows the completion message, hides the
    ''' progress bar, reloads the results list for the batch and enables Button3 for the checking
    ''' step.
    ''' </summary>
    Private Sub Import()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' ImportText rethrows any exception, a FileNotFoundException included, so a failed run
            ' lands in the Catch below and Button3 stays disabled.
            ImportText()
            Me.Cursor = Cursors.Hand
            MessageBox.Show("นำเข้าข้อมูลเสร็จเรียบร้อย")
            ToolStripProgressBar1.Visible = False
            sbr1.Text = "นำเข้าข้อมูลเสร็จเรียบร้อยแล้ว โปรแกรมจะนำเข้าเฉพาะข้อมูลที่จะตรวจสอบเท่านั้น "
            StatusStrip1.Refresh()

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ' Reloads the upload entries for this batch, so the list shows the state after the
            ' final entries that ImportText writes.
            Dim ds As DataSet = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)

            Button3.Enabled = True

        Catch ex As Exception
            MessageBox.Show("เกิดข้อผิดพลาดในการนำเข้าข้อมูล" & vbCrLf & ex.Message)
            ' The failed batch's rows are removed, so none stay and it can be imported again.
            clsBusinessEntity.Lc_BusinessEntity.Delete_Batch(tmpROWID)
        Finally
            ' The cursor is set to Hand on both outcomes; the success path has already set it
            ' once.
            Me.Cursor = Cursors.Hand

        End Try

    End Sub


    ''' <summary>
    ''' Loads the ten section files as one batch. Each section runs the same steps: compute the
    ''' row-id base from the target table's count, get the table from ImportDataTable_M_18, turn
    ''' each line that has a pipe into one row, save with AdapterUpdate, call update_table, count
    ''' and record the saved rows, call update_status, run the column checks, call update_CODE_ID
    ''' and refresh the list. The order is fixed: PERSON, SERVICE, DIAG, PROCED, DRUG, EPI, ANC, FP,
    ''' PP, MCH.
    ''' </summary>
    Public Sub ImportText()
        ' The progress bar is shown here, and Import hides it again on success.
        ToolStripProgressBar1.Visible = True
        StatusStrip1.Refresh()
        Dim tmpSourceDrug As String
        Dim tmpSourceEpi As String
        Dim tmpSourceDiag As String
        Dim tmpSourceSer As String
        Dim tmpSourceProc As String
        Dim tmpSourceAnc As String
        Dim tmpSourceFp As String
        Dim tmpSourceMch As String
        Dim tmpSourcePp As String
        Dim tmpSourcePers As String
        Dim ds As DataSet

        Try
            ' Array.IndexOf returns -1 for an absent name, and chkFileList(-1) then throws
            ' IndexOutOfRangeException. All ten lookups and reads come before
            ' InstTables_M_FILE_UPLOAD, so a missing file stops this run before it writes
            ' anything.
            tmpSourcePers = chkFileList(Array.IndexOf(fileListUC, "PERSON"))
            tmpSourceSer = chkFileList(Array.IndexOf(fileListUC, "SERVICE"))
            tmpSourceDiag = chkFileList(Array.IndexOf(fileListUC, "DIAG"))
            tmpSourceProc = chkFileList(Array.IndexOf(fileListUC, "PROCED"))

            tmpSourceDrug = chkFileList(Array.IndexOf(fileListUC, "DRUG"))
            tmpSourceEpi = chkFileList(Array.IndexOf(fileListUC, "EPI"))
            tmpSourceAnc = chkFileList(Array.IndexOf(fileListUC, "ANC"))
            ' Names must match exactly after upper-casing, so this section needs a file named
            ' FP.txt and the next lookup needs PP.txt.
            tmpSourceFp = chkFileList(Array.IndexOf(fileListUC, "FP"))
            tmpSourceMch = chkFileList(Array.IndexOf(fileListUC, "MCH"))
            tmpSourcePp = chkFileList(Array.IndexOf(fileListUC, "PP"))
            ' fileTextN follows the section order and DTtxtN: fileText9 is PP and fileText10 is
            ' MCH. Encoding.Default is the machine's ANSI code page, so text decodes correctly
            ' only when the file was written in that code page.
            fileText1 = My.Computer.FileSystem.ReadAllText(tmpSourcePers, System.Text.Encoding.Default)
            fileText2 = My.Computer.FileSystem.ReadAllText(tmpSourceSer, System.Text.Encoding.Default)
            fileText3 = My.Computer.FileSystem.ReadAllText(tmpSourceDiag, System.Text.Encoding.Default)
            fileText4 = My.Computer.FileSystem.ReadAllText(tmpSourceProc, System.Text.Encoding.Default)
            fileText5 = My.Computer.FileSystem.ReadAllText(tmpSourceDrug, System.Text.Encoding.Default)
            fileText6 = My.Computer.FileSystem.ReadAllText(tmpSourceEpi, System.Text.Encoding.Default)
            fileText7 = My.Computer.FileSystem.ReadAllText(tmpSourceAnc, System.Text.Encoding.Default)
            fileText8 = My.Computer.FileSystem.ReadAllText(tmpSourceFp, System.Text.Encoding.Default)
            fileText9 = My.Computer.FileSystem.ReadAllText(tmpSourcePp, System.Text.Encoding.Default)
            fileText10 = My.Computer.FileSystem.ReadAllText(tmpSourceMch, System.Text.Encoding.Default)

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_FILES_UPLOAD")
            ' Example: an AMOUNT of 41 gives batch id "42", and a null AMOUNT gives "1". The
            ' integer sum is stored into the string field tmpROWID.
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpROWID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpROWID = "1"
            End If
            ' The batch record is written before any data. If a later section throws, Import
            ' removes this record and the sections already saved under the batch id.
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_FILE_UPLOAD(tmpROWID, tmpFilename, "1", "18 แฟ้ม", Date.Now)

            '---------------------------File PERSON-------------------------------
            sbr1.Text = "นำเข้าแฟ้ม PERSON"
            StatusStrip1.Refresh()

            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_PERSON")
            ' Example: an AMOUNT of 500 gives a base of 501, so line index 0 gets id "501" and
            ' line index 3 gets "504". A null AMOUNT gives a base of 0, so ids start at "0". Every
            ' other section computes its base the same way from its own table.
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt1 = clsBusiness.Lc_Business.ImportDataTable_M_18("M_PERSON").Tables(0)
            ' Lines are split on LF, so in a CRLF file each line keeps its CR at the end of
            ' whatever field closes the line. DIAG, PROCED and DRUG strip vbCr from their last
            ' field read; the other sections strip it from the line before splitting it.
            Dim strArr1() As String = fileText1.Split(Chr(10))
            ' Maximum counts every piece produced by the split, including the ones the loop skips.
            ' PerformStep is called only for loaded rows.
            ToolStripProgressBar1.Maximum = strArr1.Length
            For i As Integer = 0 To strArr1.Length - 1
                ' A piece with no pipe is skipped, which drops blank lines and the empty piece
                ' after a final line feed. The index i still advances, so a skipped line at index
                ' 2 leaves id base+2 unused in every section.
                If strArr1(i).IndexOf("|") = -1 Then
                Else
                    ' PERSON needs at least 33 fields. A line with fewer throws
                    ' IndexOutOfRangeException at the first missing index, and that ends the whole
                    ' import. Any field after the 33rd is ignored.
                    Dim strArr2() As String = strArr1(i).Replace(vbCr, "").Split("|")

                    ' The id column is the line position plus the base. For example, base 501 and
                    ' i = 7 give "507".
                    Dim P1_1 As String = (i + tmpDataRowID).ToString
                    Dim P1_2 As String = strArr2(0)
                    Dim P1_3 As String = strArr2(1)
                    Dim P1_4 As String = strArr2(2)
                    Dim P1_5 As String = strArr2(3)
                    Dim P1_6 As String = strArr2(4)
                    Dim P1_7 As String = strArr2(5)
                    Dim P1_8 As String = strArr2(6)
                    Dim P1_9 As String = strArr2(7)
                    Dim P1_10 As String = strArr2(8)
                    Dim P1_11 As String = strArr2(9)
                    Dim P1_12 As String = strArr2(10)
                    Dim P1_13 As String = strArr2(11)
                    Dim P1_14 As String = strArr2(12)
                    Dim P1_15 As String = strArr2(13)
                    Dim P1_16 As String = strArr2(14)
                    Dim P1_17 As String = strArr2(15)
                    Dim P1_18 As String = strArr2(16)
                    Dim P1_19 As String = strArr2(17)
                    Dim P1_20 As String = strArr2(18)
                    Dim P1_21 As String = strArr2(19)
                    Dim P1_22 As String = strArr2(20)
                    Dim P1_23 As String = strArr2(21)
                    Dim P1_24 As String = strArr2(22)
                    Dim P1_25 As String = strArr2(23)
                    Dim P1_26 As String = strArr2(24)
                    Dim P1_27 As String = strArr2(25)
                    Dim P1_28 As String = strArr2(26)
                    Dim P1_29 As String = strArr2(27)
                    Dim P1_30 As String = strArr2(28)
                    Dim P1_31 As String = strArr2(29)
                    Dim P1_32 As String = strArr2(30)
                    Dim P1_33 As String = strArr2(31)
                    Dim P1_34 As String = strArr2(32)

                    tmpError = P1_2 & "," & P1_3 & "," & P1_4 & "," & P1_5 & "," & P1_6 & "..."
                    ' The 35 values are the id, the 33 fields and the batch id, in that order, and
                    ' must match the column order of the M_PERSON table. With LoadOption.Upsert, a
                    ' row whose primary key matches is updated; otherwise the row is added in the
                    ' Added state, which lets AdapterUpdate write it.
                    DTtxt1.LoadDataRow(New String() {P1_1, P1_2, P1_3, P1_4, P1_5, P1_6, P1_7, P1_8, P1_9, P1_10, P1_11, P1_12, P1_13, P1_14, P1_15, P1_16, P1_17, P1_18, P1_19, P1_20, P1_21, P1_22, P1_23, P1_24, P1_25, P1_26, P1_27, P1_28, P1_29, P1_30, P1_31, P1_32, P1_33, P1_34, tmpROWID}, _
                                LoadOption.Upsert)

                    ToolStripProgressBar1.PerformStep()
                End If
            Next
            ' Rows are written only after the whole file is parsed. A bad PERSON line therefore
            ' stops the import before any PERSON row is saved, while the batch record already
            ' exists.
            clsBusiness.Lc_Business.AdapterUpdate(DTtxt1)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_PERSON", tmpROWID)

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ds = clsBusiness.Lc_Business.countM_UPLOAD("M_PERSON", tmpROWID)
            ' The amount recorded is the count read back from M_PERSON for this batch after
            ' update_table, not the number of lines parsed.
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PERSON", tmpAmount, "1", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)

            ' update_status runs before the checks and update_CODE_ID runs after them. The checks
            ' receive only a table name, a code with a leading comma, a column, sometimes a quoted
            ' value list or a number, and the batch id. They get no DataTable, so they act on the
            ' rows already stored under this batch.
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_PERSON", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1101", "PCUCODE", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1102", "CID", "13", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PERSON", ",PE1103", "PID", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE1107", "SEX", "'1','2'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_PERSON", ",PE1109", "BIRTH", tmpROWID) 'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE1140", "MSTATUS", "'9','1','2','3','4','5','6'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1111", "OCCUPA", "3", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1112", "NATION", "3", tmpROWID)  'Check    
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE1140", "TYPEAREA", "'0','1','2','3','4'", tmpROWID)  'Check   
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PERSON", tmpROWID)
            ' The list is reloaded after every section, so it grows by one entry as each section
            ' is recorded.
            ds = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)
            lsvResult.Refresh()
            ' The bar is cleared for the next section, and its Maximum is set again from that
            ' section's piece count.
            ToolStripProgressBar1.Value = 0
            '---------- SERVICE ------------   

            sbr1.Text = "นำเข้าแฟ้ม SERVICE"
            StatusStrip1.Refresh()

            ' SERVICE repeats the PERSON sequence against M_SERVICE, with its own id base taken
            ' from that table.
            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_SERVICE")
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If
            DTtxt2 = clsBusiness.Lc_Business.ImportDataTable_M_18("M_SERVICE").Tables(0)
            Dim strArr4() As String = fileText2.Split(Chr(10))
            ToolStripProgressBar1.Maximum = strArr4.Length
            For i As Integer = 0 To strArr4.Length - 1
                If strArr4(i).IndexOf("|") = -1 Then
                Else
                    ' SERVICE needs at least 20 fields (indices 0 to 19). Each row gets 23 values:
                    ' the id, the 20 fields, the derived clinic prefix and the batch id.
                    Dim strArr5() As String = strArr4(i).Replace(vbCr, "").Split("|")
                    Dim S2_1 As String = (i + tmpDataRowID).ToString
                    Dim S2_2 As String = strArr5(0)
                    Dim S2_3 As String = strArr5(1)
                    Dim S2_4 As String = strArr5(2)
                    Dim S2_5 As String = strArr5(3)
                    Dim S2_6 As String = strArr5(4)
                    Dim S2_7 As String = strArr5(5)
                    Dim S2_8 As String = strArr5(6)
                    Dim S2_9 As String = strArr5(7)
                    Dim S2_10 As String = strArr5(8)
                    Dim S2_11 As String = strArr5(9)
                    Dim S2_12 As String = strArr5(10)
                    Dim S2_13 As String = strArr5(11)
                    Dim S2_14 As String = strArr5(12)
                    Dim S2_15 As String = strArr5(13)
                    Dim S2_16 As String = strArr5(14)
                    Dim S2_17 As String = strArr5(15)
                    Dim S2_18 As String = strArr5(16)
                    Dim S2_19 As String = strArr5(17)
                    Dim S2_20 As String = strArr5(18)
                    Dim S2_21 As String = strArr5(19)
                    'MODIFY 10.01to11
                    If S2_19.Trim <> "" Then
                        tmpDataClinic = Mid(strArr5(17), 1, 3)
                    Else
                        tmpDataClinic = ""
                    End If
                    Dim S2_22 As String = tmpDataClinic
                    tmpError = S2_2 & "," & S2_3 & "," & S2_4 & "," & S2_5 & "," & S2_6 & "..."
                    DTtxt2.LoadDataRow(New String() {S2_1, S2_2, S2_3, S2_4, S2_5, S2_6, S2_7, S2_8, S2_9, S2_10, S2_11, S2_12, S2_13, S2_14, S2_15, S2_16, S2_17, S2_18, S2_19, S2_20, S2_21, S2_22, tmpROWID}, _
                    LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()
                End If
            Next

            ' SERVICE rows are saved only after the whole file parses, so a bad SERVICE line
            ' leaves the saved PERSON rows in place. Import's Catch then removes them with the
            ' batch.
            clsBusiness.Lc_Business.AdapterUpdate(DTtxt2)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_SERVICE", tmpROWID)

            ds = clsBusiness.Lc_Business.countM_UPLOAD("M_SERVICE", tmpROWID)
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("SERVICE", tmpAmount, "1", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_SERVICE", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_SERVICE", ",SE1101", "PCUCODE", "5", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1102", "PID", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1104", "SEQ", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_SERVICE", ",SE1105", "DATE_SERV", tmpROWID) 'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_SERVICE", ",SE1106", "CLINIC", "5", tmpROWID)  'Check
            ' PRICE is checked three ways under one code (money, money with a dot, and not null),
            ' and PAY repeats the same three under SE1121.
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_SERVICE", ",SE1120", "PRICE", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_SERVICE", ",SE1120", "PRICE", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1120", "PRICE", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_SERVICE", ",SE1121", "PAY", tmpROWID)   'Check
            clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_SERVICE", ",SE1121", "PAY", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1121", "PAY", tmpROWID)  'Check
            ' checkREFER1 pairs REFERIN with REFINHOS and REFEROUT with REFOUHOS, both with "5".
            ' The two checkNotInValue calls below also limit REFERIN and REFEROUT to '0' or '1'.
            clsBusinessEntity.Lc_BusinessEntity.checkREFER1("M_SERVICE", ",SE1126", "REFERIN", "REFINHOS", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkREFER1("M_SERVICE", ",SE1128", "REFEROUT", "REFOUHOS", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_SERVICE", ",SE1125", "REFERIN", "'0','1'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_SERVICE", ",SE1127", "REFEROUT", "'0','1'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_SERVICE", ",SE1140", "SERVICE_TYPE", "'1','2'", tmpROWID)  'Check

            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_SERVICE", tmpROWID)
            ds = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)
            lsvResult.Refresh()
            ToolStripProgressBar1.Value = 0

            '--------------------------- DIAG ------------------------------------
            sbr1.Text = "นำเข้าแฟ้ม DIAG"
            StatusStrip1.Refresh()

            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_DIAG")
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If
            DTtxt3 = clsBusiness.Lc_Business.ImportDataTable_M_18("M_DIAG").Tables(0)
            Dim strArr6() As String = fileText3.Split(Chr(10))
            ToolStripProgressBar1.Maximum = strArr6.Length
            For i As Integer = 0 To strArr6.Length - 1
                If strArr6(i).IndexOf("|") = -1 Then
                Else
                    ' DIAG needs at least 8 fields, and any field after index 7 is dropped. Each
                    ' row gets 10 values: the id, the 8 fields and the batch id.
                    Dim strArr7() As String = strArr6(i).Split("|")
                    Dim D3_1 As String = (i + tmpDataRowID).ToString
                    Dim D3_2 As String = strArr7(0)
                    Dim D3_3 As String = strArr7(1)
                    Dim D3_4 As String = strArr7(2)
                    Dim D3_5 As String = strArr7(3)
                    Dim D3_6 As String = strArr7(4)
                    Dim D3_7 As String = strArr7(5)
                    Dim D3_8 As String = strArr7(6)
                    Dim D3_9 As String = strArr7(7).Replace(vbCr, "")
                    tmpError = D3_2 & "," & D3_3 & "," & D3_4 & "," & D3_5 & "," & D3_6 & "..."
                    DTtxt3.LoadDataRow(New String() {D3_1, D3_2, D3_3, D3_4, D3_5, D3_6, D3_7, D3_8, D3_9, tmpROWID}, _
                                LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()
                End If
            Next

            clsBusiness.Lc_Business.AdapterUpdate(DTtxt3)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_DIAG", tmpROWID)

            ds = clsBusiness.Lc_Business.countM_UPLOAD("M_DIAG", tmpROWID)
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("DIAG", tmpAmount, "1", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_DIAG", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DIAG", ",DX1101", "PCUCODE", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DIAG", ",DX1102", "PID", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DIAG", ",DX1104", "SEQ", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_DIAG", ",DX1105", "DATE_SERV", tmpROWID) 'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DIAG", ",DX1106", "CLINIC", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DIAG", ",DX1130", "DIAGCODE", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_DIAG", ",DX1131", "DIAGTYPE", "'1','2','3','4','5'", tmpROWID)  'Check

            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_DIAG", tmpROWID)
            ds = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)
            lsvResult.Refresh()
            ToolStripProgressBar1.Value = 0


            '--------------------------- PROCED ------------------------------------
            sbr1.Text = "นำเข้าแฟ้ม PROCED"
            StatusStrip1.Refresh()

            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_PROCED")
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt4 = clsBusiness.Lc_Business.ImportDataTable_M_18("M_PROCED").Tables(0)
            Dim strArr8() As String = fileText4.Split(Chr(10))
            ToolStripProgressBar1.Maximum = strArr8.Length
            For i As Integer = 0 To strArr8.Length - 1
                If strArr8(i).IndexOf("|") = -1 Then
                Else
                    ' PROCED uses the same 8-field layout as DIAG, giving 10 values per row for
                    ' M_PROCED.
                    Dim strArr9() As String = strArr8(i).Split("|")
                    Dim X4_1 As String = (i + tmpDataRowID).ToString
                    Dim X4_2 As String = strArr9(0)
                    Dim X4_3 As String = strArr9(1)
                    Dim X4_4 As String = strArr9(2)
                    Dim X4_5 As String = strArr9(3)
                    Dim X4_6 As String = strArr9(4)
                    Dim X4_7 As String = strArr9(5)
                    Dim X4_8 As String = strArr9(6)

                    Dim X4_9 As String = strArr9(7).Replace(vbCr, "")
                    tmpError = X4_2 & "," & X4_3 & "," & X4_4 & "," & X4_5 & "," & X4_6 & "..."
                    DTtxt4.LoadDataRow(New String() {X4_1, X4_2, X4_3, X4_4, X4_5, X4_6, X4_7, X4_8, X4_9, tmpROWID}, _
                                LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()
                End If
            Next

            clsBusiness.Lc_Business.AdapterUpdate(DTtxt4)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_PROCED", tmpROWID)

            ds = clsBusiness.Lc_Business.countM_UPLOAD("M_PROCED", tmpROWID)
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PROCED", tmpAmount, "1", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_PROCED", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PROCED", ",PX1101", "PCUCODE", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PROCED", ",PX1102", "PID", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PROCED", ",PX1104", "SEQ", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_PROCED", ",PX1105", "DATE_SERV", tmpROWID) 'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PROCED", ",PX1106", "CLINIC", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PROCED", ",PX1130", "PROCED", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PROCED", tmpROWID)
            ds = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)
            lsvResult.Refresh()
            ToolStripProgressBar1.Value = 0

            '--------------------------- DRUG ------------------------------------
            sbr1.Text = "นำเข้าแฟ้ม DRUG"
            StatusStrip1.Refresh()

            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_DRUG")
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If
            DTtxt5 = clsBusiness.Lc_Business.ImportDataTable_M_18("M_DRUG").Tables(0)
            Dim strArr10() As String = fileText5.Split(Chr(10))
            ToolStripProgressBar1.Maximum = strArr10.Length
            For i As Integer = 0 To strArr10.Length - 1
                If strArr10(i).IndexOf("|") = -1 Then
                Else
                    ' DRUG needs at least 14 fields, and each row gets 16 values. tmpError is set
                    ' before the last field is read, so a line missing only its 14th field still
                    ' updates the preview before it throws.
                    Dim strArr11() As String = strArr10(i).Split("|")
                    Dim R1_1 As String = (i + tmpDataRowID).ToString
                    Dim R1_2 As String = strArr11(0)
                    Dim R1_3 As String = strArr11(1)
                    Dim R1_4 As String = strArr11(2)
                    Dim R1_5 As String = strArr11(3)
                    Dim R1_6 As String = strArr11(4)
                    Dim R1_7 As String = strArr11(5)
                    Dim R1_8 As String = strArr11(6)
                    Dim R1_9 As String = strArr11(7)
                    Dim R1_10 As String = strArr11(8)
                    Dim R1_11 As String = strArr11(9)
                    Dim R1_12 As String = strArr11(10)
                    Dim R1_13 As String = strArr11(11)
                    Dim R1_14 As String = strArr11(12)

                    tmpError = R1_2 & "," & R1_3 & "," & R1_4 & "," & R1_5 & "," & R1_6 & "..."
                    Dim R1_15 As String = strArr11(13).Replace(vbCr, "")
                    DTtxt5.LoadDataRow(New String() {R1_1, R1_2, R1_3, R1_4, R1_5, R1_6, R1_7, R1_8, R1_9, R1_10, R1_11, R1_12, R1_13, R1_14, R1_15, tmpROWID}, _
                                LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()
                End If
            Next

            clsBusiness.Lc_Business.AdapterUpdate(DTtxt5)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_DRUG", tmpROWID)

            ds = clsBusiness.Lc_Business.countM_UPLOAD("M_DRUG", tmpROWID)
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("DRUG", tmpAmount, "1", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_DRUG", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DRUG", ",RX1101", "PCUCODE", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DRUG", ",RX1102", "PID", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DRUG", ",RX1104", "SEQ", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_DRUG", ",RX1105", "DATE_SERV", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DRUG", ",RX1106", "CLINIC", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_DRUG", ",RX1120", "DRUGPRIC", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_DRUG", ",RX1120", "DRUGPRIC", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_DRUG", ",RX1121", "DRUGCOST", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_DRUG", ",RX1121", "DRUGCOST", tmpROWID)  'Check
            ' DIDSTD is the only column passed "24" to checkDIGIT; every other checkDIGIT call
            ' passes 3, 5 or 13.
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DRUG", ",RX1130", "DIDSTD", "24", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DRUG", ",RX1131", "AMOUNT", tmpROWID)  'Check 
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_DRUG", tmpROWID)
            ds = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)
            lsvResult.Refresh()
            ToolStripProgressBar1.Value = 0

            '--------------------------- EPI ------------------------------------
            sbr1.Text = "นำเข้าแฟ้ม EPI"
            StatusStrip1.Refresh()

            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_EPI")
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt6 = clsBusiness.Lc_Business.ImportDataTable_M_18("M_EPI").Tables(0)
            Dim strArr12() As String = fileText6.Split(Chr(10))
            ToolStripProgressBar1.Maximum = strArr12.Length
            For i As Integer = 0 To strArr12.Length - 1
                If strArr12(i).IndexOf("|") = -1 Then
                Else
                    ' EPI needs at least 7 fields, and each row gets 9 values: the id, 7 fields
                    ' and the batch id.
                    Dim strArr13() As String = strArr12(i).Replace(vbCr, "").Split("|")
                    Dim E5_1 As String = (i + tmpDataRowID).ToString
                    Dim E5_2 As String = strArr13(0)
                    Dim E5_3 As String = strArr13(1)
                    Dim E5_4 As String = strArr13(2)
                    Dim E5_5 As String = strArr13(3)
                    Dim E5_6 As String = strArr13(4)
                    Dim E5_7 As String = strArr13(5)
                    Dim E5_8 As String = strArr13(6)

                    tmpError = E5_2 & "," & E5_3 & "," & E5_4 & "," & E5_5 & "," & E5_6 & "..."
                    DTtxt6.LoadDataRow(New String() {E5_1, E5_2, E5_3, E5_4, E5_5, E5_6, E5_7, E5_8, tmpROWID}, _
                    LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()
                End If
            Next

            clsBusiness.Lc_Business.AdapterUpdate(DTtxt6)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_EPI", tmpROWID)

            ds = clsBusiness.Lc_Business.countM_UPLOAD("M_EPI", tmpROWID)
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("EPI", tmpAmount, "1", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)

            clsBusinessEntity.Lc_BusinessEntity.update_status("M_EPI", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_EPI", ",EP3101", "PCUCODE", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3102", "PID", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3104", "SEQ", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_EPI", ",EP3105", "DATE_SERV", tmpROWID) 'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3130", "VCCTYPE", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3131", "VCCPLACE", tmpROWID)  'Check

            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_EPI", tmpROWID)
            ds = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)
            lsvResult.Refresh()
            ToolStripProgressBar1.Value = 0

            '--------------------------- ANC ------------------------------------
            sbr1.Text = "นำเข้าแฟ้ม ANC"
            StatusStrip1.Refresh()

            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_ANC")
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt7 = clsBusiness.Lc_Business.ImportDataTable_M_18("M_ANC").Tables(0)
            Dim strArr14() As String = fileText7.Split(Chr(10))
            ToolStripProgressBar1.Maximum = strArr14.Length
            For i As Integer = 0 To strArr14.Length - 1
                If strArr14(i).IndexOf("|") = -1 Then
                Else
                    ' ANC needs at least 10 fields, and each row gets 12 values.
                    Dim strArr15() As String = strArr14(i).Replace(vbCr, "").Split("|")
                    Dim E6_1 As String = (i + tmpDataRowID).ToString
                    Dim E6_2 As String = strArr15(0)
                    Dim E6_3 As String = strArr15(1)
                    Dim E6_4 As String = strArr15(2)
                    Dim E6_5 As String = strArr15(3)
                    Dim E6_6 As String = strArr15(4)
                    Dim E6_7 As String = strArr15(5)
                    Dim E6_8 As String = strArr15(6)
                    Dim E6_9 As String = strArr15(7)
                    Dim E6_10 As String = strArr15(8)
                    Dim E6_11 As String = strArr15(9)
                    tmpError = E6_2 & "," & E6_3 & "," & E6_4 & "," & E6_5 & "," & E6_6 & "..."
                    DTtxt7.LoadDataRow(New String() {E6_1, E6_2, E6_3, E6_4, E6_5, E6_6, E6_7, E6_8, E6_9, E6_10, E6_11, tmpROWID}, _
                    LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()
                End If
            Next

            clsBusiness.Lc_Business.AdapterUpdate(DTtxt7)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_ANC", tmpROWID)

            ds = clsBusiness.Lc_Business.countM_UPLOAD("M_ANC", tmpROWID)
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("ANC", tmpAmount, "1", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)

            clsBusinessEntity.Lc_BusinessEntity.update_status("M_ANC", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_ANC", ",AN3101", "PCUCODE", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3103", "PID", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3104", "SEQ", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_ANC", ",AN3105", "DATE_SERV", tmpROWID) 'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3131", "APLACE", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3141", "GA", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_ANC", ",AN3142", "ANCRES", "'1','2'", tmpROWID)  'Check

            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_ANC", tmpROWID)
            ds = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)
            lsvResult.Refresh()
            ToolStripProgressBar1.Value = 0

            '--------------------------- FP ------------------------------------
            sbr1.Text = "นำเข้าแฟ้ม FP"
            StatusStrip1.Refresh()

            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_FP")
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt8 = clsBusiness.Lc_Business.ImportDataTable_M_18("M_FP").Tables(0)

            Dim strArr16() As String = fileText8.Split(Chr(10))
            ToolStripProgressBar1.Maximum = strArr16.Length
            For i As Integer = 0 To strArr16.Length - 1
                If strArr16(i).IndexOf("|") = -1 Then
                Else
                    ' FP needs at least 9 fields, and each row gets 11 values in M_FP.
                    Dim strArr17() As String = strArr16(i).Replace(vbCr, "").Split("|")
                    Dim E7_1 As String = (i + tmpDataRowID).ToString
                    Dim E7_2 As String = strArr17(0)
                    Dim E7_3 As String = strArr17(1)
                    Dim E7_4 As String = strArr17(2)
                    Dim E7_5 As String = strArr17(3)
                    Dim E7_6 As String = strArr17(4)
                    Dim E7_7 As String = strArr17(5)
                    Dim E7_8 As String = strArr17(6)
                    Dim E7_9 As String = strArr17(7)
                    Dim E7_10 As String = strArr17(8)
                    tmpError = E7_2 & "," & E7_3 & "," & E7_4 & "," & E7_5 & "," & E7_6 & "..."
                    DTtxt8.LoadDataRow(New String() {E7_1, E7_2, E7_3, E7_4, E7_5, E7_6, E7_7, E7_8, E7_9, E7_10, tmpROWID}, _
                    LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()
                End If
            Next

            clsBusiness.Lc_Business.AdapterUpdate(DTtxt8)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_FP", tmpROWID)

            ds = clsBusiness.Lc_Business.countM_UPLOAD("M_FP", tmpROWID)
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("FP", tmpAmount, "1", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_FP", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_FP", ",FP3101", "PCUCODE", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_FP", ",FP3103", "PID", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_FP", ",FP3104", "SEQ", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_FP", ",FP3105", "DATE_SERV", tmpROWID) 'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_FP", ",FP3130", "FPTYPE", "'1','2','3','4','5','6','7'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_FP", ",FP3131", "FPPLACE", tmpROWID)  'Check

            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_FP", tmpROWID)
            ds = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)
            lsvResult.Refresh()
            ToolStripProgressBar1.Value = 0

            '----------------------------POSTNATAL-------------------------------     
            sbr1.Text = "นำเข้าแฟ้ม PP"
            StatusStrip1.Refresh()

            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_PP")
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt9 = clsBusiness.Lc_Business.ImportDataTable_M_18("M_PP").Tables(0)
            Dim strArr18() As String = fileText9.Split(Chr(10))
            ToolStripProgressBar1.Maximum = strArr18.Length
            For i As Integer = 0 To strArr18.Length - 1
                If strArr18(i).IndexOf("|") = -1 Then
                Else
                    ' PP needs at least 17 fields, and each row gets 19 values. fileText9 holds
                    ' this file's text.
                    Dim strArr19() As String = strArr18(i).Replace(vbCr, "").Split("|")
                    Dim E8_1 As String = (i + tmpDataRowID).ToString
                    Dim E8_2 As String = strArr19(0)
                    Dim E8_3 As String = strArr19(1)
                    Dim E8_4 As String = strArr19(2)
                    Dim E8_5 As String = strArr19(3)
                    Dim E8_6 As String = strArr19(4)
                    Dim E8_7 As String = strArr19(5)
                    Dim E8_8 As String = strArr19(6)
                    Dim E8_9 As String = strArr19(7)
                    Dim E8_10 As String = strArr19(8)
                    Dim E8_11 As String = strArr19(9)
                    Dim E8_12 As String = strArr19(10)
                    Dim E8_13 As String = strArr19(11)
                    Dim E8_14 As String = strArr19(12)
                    Dim E8_15 As String = strArr19(13)
                    Dim E8_16 As String = strArr19(14)
                    Dim E8_17 As String = strArr19(15)
                    Dim E8_18 As String = strArr19(16)
                    tmpError = E8_2 & "," & E8_3 & "," & E8_4 & "," & E8_5 & "," & E8_6 & "..."
                    DTtxt9.LoadDataRow(New String() {E8_1, E8_2, E8_3, E8_4, E8_5, E8_6, E8_7, E8_8, E8_9, E8_10, E8_11, E8_12, E8_13, E8_14, E8_15, E8_16, E8_17, E8_18, tmpROWID}, _
                    LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()
                End If
            Next
            clsBusiness.Lc_Business.AdapterUpdate(DTtxt9)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_PP", tmpROWID)

            ds = clsBusiness.Lc_Business.countM_UPLOAD("M_PP", tmpROWID)
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PP", tmpAmount, "1", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_PP", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PP", ",PP3101", "PCUCODE", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP3103", "PID", tmpROWID)  'Check
            ' GRAVIDA is checked three times under the same code: not null, checkValue and
            ' checkMoney. MCH repeats these three below.
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP3140", "BWEIGHT", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP3143", "GRAVIDA", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkValue("M_PP", ",PP3143", "GRAVIDA", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_PP", ",PP3143", "GRAVIDA", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3144", "BPLACE", "'1','2','3','4','5'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3145", "BTYPE", "'1','2','3','4','5'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3146", "BDOCTOR", "'1','2','3','4','5'", tmpROWID)  'Check
            ' The three care-date columns use checkDate2, while the other date columns in this
            ' method use checkDate.
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_PP", ",PP3148", "BCARE1", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_PP", ",PP3149", "BCARE2", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_PP", ",PP3150", "BCARE3", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3151", "BCRES", "'1','2'", tmpROWID)  'Check

            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PP", tmpROWID)
            ds = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)
            lsvResult.Refresh()
            ToolStripProgressBar1.Value = 0

            '-------------------------- MCH --------------------------------------
            sbr1.Text = "นำเข้าแฟ้ม MCH"
            StatusStrip1.Refresh()

            ds = clsBusiness.Lc_Business.countM_FILE_UPLOAD("M_MCH")
            If Not IsDBNull(ds.Tables(0).Rows(0)("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0)("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt10 = clsBusiness.Lc_Business.ImportDataTable_M_18("M_MCH").Tables(0)
            Dim strArr20() As String = fileText10.Split(Chr(10))
            ToolStripProgressBar1.Maximum = strArr20.Length
            For i As Integer = 0 To strArr20.Length - 1
                If strArr20(i).IndexOf("|") = -1 Then
                Else
                    ' MCH needs at least 28 fields, and each row gets 30 values. It is the last
                    ' section parsed.
                    Dim strArr21() As String = strArr20(i).Replace(vbCr, "").Split("|")
                    Dim M1_1 As String = (i + tmpDataRowID).ToString
                    Dim M1_2 As String = strArr21(0)
                    Dim M1_3 As String = strArr21(1)
                    Dim M1_4 As String = strArr21(2)
                    Dim M1_5 As String = strArr21(3)
                    Dim M1_6 As String = strArr21(4)
                    Dim M1_7 As String = strArr21(5)
                    Dim M1_8 As String = strArr21(6)
                    Dim M1_9 As String = strArr21(7)
                    Dim M1_10 As String = strArr21(8)
                    Dim M1_11 As String = strArr21(9)
                    Dim M1_12 As String = strArr21(10)
                    Dim M1_13 As String = strArr21(11)
                    Dim M1_14 As String = strArr21(12)
                    Dim M1_15 As String = strArr21(13)
                    Dim M1_16 As String = strArr21(14)
                    Dim M1_17 As String = strArr21(15)
                    Dim M1_18 As String = strArr21(16)
                    Dim M1_19 As String = strArr21(17)
                    Dim M1_20 As String = strArr21(18)
                    Dim M1_21 As String = strArr21(19)
                    Dim M1_22 As String = strArr21(20)
                    Dim M1_23 As String = strArr21(21)
                    Dim M1_24 As String = strArr21(22)
                    Dim M1_25 As String = strArr21(23)
                    Dim M1_26 As String = strArr21(24)
                    Dim M1_27 As String = strArr21(25)
                    Dim M1_28 As String = strArr21(26)
                    Dim M1_29 As String = strArr21(27)

                    tmpError = M1_2 & "," & M1_3 & "," & M1_4 & "," & M1_5 & "," & M1_6 & "..."
                    DTtxt10.LoadDataRow(New String() {M1_1, M1_2, M1_3, M1_4, M1_5, M1_6, M1_7, M1_8, M1_9, M1_10, M1_11, M1_12, M1_13, M1_14, M1_15, M1_16, M1_17, M1_18, M1_19, M1_20, M1_21, M1_22, M1_23, M1_24, M1_25, M1_26, M1_27, M1_28, M1_29, tmpROWID}, _
                    LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()
                End If
            Next
            clsBusiness.Lc_Business.AdapterUpdate(DTtxt10)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_MCH", tmpROWID)

            ds = clsBusiness.Lc_Business.countM_UPLOAD("M_MCH", tmpROWID)
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("MCH", tmpAmount, "1", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_MCH", tmpROWID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_MCH", ",MC3101", "PCUCODE", "5", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC3103", "PID", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC3143", "GRAVIDA", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkValue("M_MCH", ",MC3143", "GRAVIDA", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_MCH", ",MC3143", "GRAVIDA", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_MCH", ",MCP3144", "LMP", tmpROWID) 'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_MCH", ",MCP3145", "EDC", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3146", "VDRL_RS", "'1','2','8','9'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3147", "HB_RS", "'1','2','8','9'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3148", "THALASS", "'1','2','8','9'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3149", "DENTAL", "'0','1'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC3150", "TCARIES", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3151", "TARTAR", "'0','1','8'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3152", "GUMINF", "'0','1','8'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_MCH", ",MCP3153", "BDATE", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3154", "BPLACE", "'1','2','3','4','5'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3155", "BTYPE", "'1','2','3','4','5'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3156", "BDOCTOR", "'1','2','3','4','5'", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_MCH", ",MC3157", "PPCARE1", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_MCH", ",MC3158", "PPCARE2", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_MCH", ",MC3159", "PPCARE3", tmpROWID)  'Check
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3160", "PPRES", "'1','2'", tmpROWID)  'Check

            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_MCH", tmpROWID)
            ds = clsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpROWID)
            DisplayData(ds)

            lsvResult.Refresh()
            '-------------------UPDATE M_UPLOAD ว่าไม่มีแฟ้ม 18 แฟ้มตัวไหนให้นับ--------------------
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PROCED", "0", "A", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("DRUG", "0", "A", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)
            'FOR REFER
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("REFER", "0", "A", "18 แฟ้ม", tmpROWID, tmpFilename, Date.Now)


        Catch ex As System.IO.FileNotFoundException
            Throw
        Catch ex As Exception
            MessageBox.Show("(" & ex.Message & ")")
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the list contents with one item per row of the dataset's first table. It takes
    ''' FILENAME, AMOUNT, TYPE_DESC and DATE_SEND, in the column order that the Load handler
    ''' creates.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)
        Dim p As DataRow
        Dim itm As ListViewItem
        Try
            lsvResult.Items.Clear()

            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                p = ds.Tables(0).Rows(i)
                itm = lsvResult.Items.Add(p("FILENAME"))

                ' AMOUNT is shown with a thousands separator, so 12345 becomes 12,345. A null
                ' AMOUNT makes CInt throw; the Catch reports it as Error002 and keeps the items
                ' already added.
                itm.SubItems.Add(CInt(p("AMOUNT")).ToString("#,##0"))
                itm.SubItems.Add(p("TYPE_DESC"))
                itm.SubItems.Add(p("DATE_SEND"))
                ' Items at even indexes (0, 2, 4 and so on) get a MintCream background, which
                ' bands alternate rows.
                If itm.Index Mod 2 = 0 Then
                    itm.BackColor = Color.MintCream
                End If

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub



    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Closes the form without importing; a batch already loaded stays in the database.
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Passes the batch id to frmChk18 through tmpFilenameSend before the dialog is shown. The
        ' dialog is modal, so this form closes only after frmChk18 returns. Load keeps this button
        ' disabled, and only a successful Import enables it.
        tmpFilenameSend = tmpROWID
        Dim f As New frmChk18
        f.ShowDialog()
        Me.Close()
    End Sub

End Class

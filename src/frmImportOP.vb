' Imports an OP Package archive. The archive's name must start with FOP, be 28 characters long and
' match the folder it unpacks to. The form unpacks it under the application's Import folder, finds
' the PERSON, SERVICE and DIAG text files, plus PROCED and DRUG when they are present, and loads
' their pipe-delimited lines into database tables. cmdImport_Click validates and unpacks the
' archive, GetFilesRecursive finds the data folder through the shared tmpSubDir field, and Import
' wraps ImportText, which processes the files in a fixed order. Every row of one run carries the
' batch key tmpROWid, which also tags the summary rows that DisplayData lists and is handed to
' frmChkOP by Button3_Click.
Imports System.IO
Public Class frmImportOP

    ''' <summary>
    ''' Name only, without the directory, of the archive picked in cmdBrowse_Click; ImportText
    ''' writes it into the M_FILE_UPLOAD row and into every M_UPLOAD row of the batch.
    ''' </summary>
    Dim tmpFilename As String = ""
    ''' <summary>
    ''' Batch key for one import, set at the start of ImportText. It is the last column of every
    ''' loaded row and is passed to every check call. Import uses it for the summary lookup and for
    ''' Delete_Batch, and Button3_Click hands it to frmChkOP.
    ''' </summary>
    Dim tmpROWid As String = ""
    ''' <summary>
    ''' First row number for the table currently being loaded; ImportText recomputes it from each
    ''' table's AMOUNT value before that table's loop.
    ''' </summary>
    Dim tmpDataRowID As Integer = 0
    ''' <summary>
    ''' Folder that holds the .txt data files; only GetFilesRecursive writes it, and cmdImport_Click
    ''' reads it right after that call.
    ''' </summary>
    Dim tmpSubDir As String = ""
    Dim tmpAmount As Integer
    ''' <summary>
    ''' chkFileList and fileListUC are parallel arrays: index i holds a file's full path in
    ''' chkFileList and its upper-case base name in fileListUC. Lookups search fileListUC and read
    ''' the path at the same index. Directory.GetFiles replaces this declared array with one of its
    ''' own size.
    ''' </summary>
    Dim chkFileList(17) As String
    Dim fileListUC() As String
    Dim fileList() As String
    Dim haveIPD As String = False
    Dim haveOPD As String = False
    Dim resultOPD As Integer = 0
    Dim fileName As String
    ''' <summary>
    ''' fileText1 to fileText5 receive the whole contents of PERSON, SERVICE, DIAG, PROCED and DRUG,
    ''' in that order.
    ''' </summary>
    Dim fileText1 As String
    Dim fileText2 As String
    Dim fileText3 As String
    Dim fileText4 As String
    Dim fileText5 As String
    Dim fileText6 As String
    Dim fileText7 As String
    Dim fileText8 As String
    Dim fileText9 As String
    Dim fileText10 As String

    ''' <summary>
    ''' DTtxt1 to DTtxt5 hold the M_PERSON, M_SERVICE, M_DIAG, M_PROCED and M_DRUG tables; each is
    ''' filled in memory and then written in one AdapterUpdate call.
    ''' </summary>
    Dim DTtxt1 As DataTable
    Dim DTtxt2 As DataTable
    Dim DTtxt3 As DataTable
    Dim DTtxt4 As DataTable
    Dim DTtxt5 As DataTable
    Dim DTtxt6 As DataTable
    Dim DTtxt7 As DataTable
    Dim DTtxt8 As DataTable
    Dim DTtxt9 As DataTable
    Dim DTtxt10 As DataTable
    ''' <summary>
    ''' Holds the value written to the ClinicShort column of the SERVICE row being built.
    ''' </summary>
    Dim tmpDataClinic As String
    ''' <summary>
    ''' First five fields of the line being loaded, followed by "..."; ImportText's general catch
    ''' adds it to the error message so the user can find the failing record.
    ''' </summary>
    Dim tmpError As String = ""

    Dim DTmdb As DataTable
    Dim DRtxt() As System.Data.DataRow

    Dim tableList() As String = {"PER", "SER", "DIA", "PRO"}

   
    ''' <summary>
    ''' Sets up lsvResult as a four-column grid and keeps Button3 disabled until Import finishes
    ''' successfully.
    ''' </summary>
    Private Sub frmImportOP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ToolStripProgressBar1.Visible = False  '*** เอาไว้ Reset แถบ Progressbar
        ' Column order must match what DisplayData adds per row: file name, then amount, type
        ' description and send date as sub-items.
        With Me.lsvResult
            .Columns.Add("แฟ้ม", 100, HorizontalAlignment.Center)
            .Columns.Add("จำนวน", 80, HorizontalAlignment.Center)
            .Columns.Add("ประเภทไฟล์", 100, HorizontalAlignment.Center)
            .Columns.Add("วันเวลาที่นำเข้า", 200, HorizontalAlignment.Center)
        End With
        Me.lsvResult.View = View.Details
        Me.lsvResult.GridLines = True
        Me.Button3.Enabled = False
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim od As OpenFileDialog
        od = New OpenFileDialog
        od.InitialDirectory = "c:\"
        od.Filter = "zip files (*.zip)|*.*|zip files (*.zip)|*.zip"
        od.FilterIndex = 0
        od.RestoreDirectory = True

        If od.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Dim fi As FileInfo
            Dim fileN As String = od.FileName
            fi = New FileInfo(fileN)

            ' The bare name goes to txtFilename and tmpFilename. The full path goes to sbr1.Text,
            ' which cmdImport_Click later passes to ExtractArchive as the archive to unpack.
            txtFilename.Text = fi.Name
            tmpFilename = fi.Name
            sbr1.Text = od.FileName
        End If
    End Sub

    ''' <summary>
    ''' Runs checks in order, and each failed check shows a message and stops: a file was chosen,
    ''' its name starts with FOP, it is 28 characters long, and CheckM_UPLOAD returns no row for it.
    ''' It then unpacks the archive, checks the folder name and the required files, and calls
    ''' Import.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Cursor.Current = Cursors.WaitCursor

        If txtFilename.Text = "" Then
            MessageBox.Show("กรุณาเลือกไฟล์ที่ต้องการนำเข้าก่อน!!!", "คำเตือน", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Exit Sub
        End If
        ' ToUpper makes the prefix test case-insensitive, so a name starting "fop" passes as well.
        If txtFilename.Text.ToUpper.Substring(0, 3) <> "FOP" Then
            MessageBox.Show("รูปแบบไฟล์ไม่ถูกต้อง กรุณาตรวจสอบไฟล์ที่นำเข้า!!!", "คำเตือน1", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Example: a 24-character folder name plus a four-character extension such as ".zip" gives
        ' 28; the check further down compares those first 24 characters with the unpacked folder's
        ' name.
        If txtFilename.Text.Length <> 28 Then
            MessageBox.Show("รูปแบบไฟล์ไม่ถูกต้อง  กรุณาตรวจสอบไฟล์ที่นำเข้า!!!", "คำเตือน2", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Called before the first query here; ImportText and Import call it again before their own
        ' query groups.
        clsDataAccess.Lc_DataAcc.getDB_Conn()
        Dim ds As DataSet = ClsBusiness.Lc_Business.CheckM_UPLOAD(txtFilename.Text)
        ' Any returned row blocks the import, so a file name already recorded in M_UPLOAD cannot
        ' be loaded again through this form.
        If ds.Tables(0).Rows.Count > 0 Then
            MessageBox.Show("ไม่สามารถนำเข้าได้เนื่องจากมีการนำเข้าไฟล์นี้แล้วหรือยังมีไฟล์ที่ยังไม่ตรวจสอบ!!!", "คำเตือน", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Exit Sub
        End If
        '//***** เริ่มแตกไฟล์ Zip

        If txtFilename.Text <> "" Then
            ' If the Import folder exists it is deleted with everything in it and recreated, so
            ' files left from an earlier archive cannot be found by GetFilesRecursive; both
            ' branches then extract into an empty folder.
            If System.IO.Directory.Exists(Application.StartupPath & "\Import") = False Then
                System.IO.Directory.CreateDirectory(Application.StartupPath & "\Import")
                unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
            Else
                System.IO.Directory.Delete(Application.StartupPath & "\Import", True)
                System.IO.Directory.CreateDirectory(Application.StartupPath & "\Import")
                unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
            End If
        Else
            MessageBox.Show("โปรดระบุไฟล์ที่ต้องการนำเข้าก่อน!!!", "คำเตือน", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Me.cmdBrowse.Focus()
        End If

        '//***** สิ้นสุด แตกไฟล์ Zip

        Try
            ' The call is made for the tmpSubDir value it sets; the returned file list is not
            ' kept.
            GetFilesRecursive(Application.StartupPath & "\Import")
            ' Only *.txt files directly inside tmpSubDir are considered. If the archive had no
            ' subfolder, tmpSubDir keeps its previous value, and on a first run the empty path
            ' makes GetFiles throw, which the catch below reports.
            chkFileList = Directory.GetFiles(tmpSubDir, "*.txt")
            ' Clone gives a separate array of the same length, so the loop can overwrite the names
            ' without touching the paths in chkFileList.
            fileListUC = chkFileList.Clone

            For i = 0 To fileListUC.Length - 1
                ' Example: "...\person.txt" becomes "PERSON". Array.IndexOf compares exactly, so a
                ' file named PERSON1.txt would not count as PERSON.
                fileListUC(i) = (IO.Path.GetFileNameWithoutExtension(chkFileList(i))).ToUpper 'Convert ชื่อไฟล์เป็นตัวใหญ่เพื่อจัดการง่าย
            Next

            ' Removes the "<startup>\Import\" prefix; for "<startup>\Import\ABC" the text box
            ' shows "ABC".
            txtFolderName.Text = tmpSubDir.Replace(Application.StartupPath & "\Import" & Path.DirectorySeparatorChar, "")

            ' Example: for a 28-character archive name, its first 24 characters must equal the
            ' folder name shown above, or the import stops.
            If txtFilename.Text.Substring(0, 24) <> txtFolderName.Text Then 'เนื่องจากชื่อไฟล์ที่ตอนอัพต้องเป็นชื่อเดียวกับ foldername
                MessageBox.Show("รูปแบบไฟล์ไม่ถูกต้อง  กรุณาตรวจสอบไฟล์ที่นำเข้า!!!", "คำเตือน3", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Exit Sub
            End If

          
            ' The three required files are checked before ImportText runs, so a missing one stops
            ' the import before anything is written to the database.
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
            Import()
        Catch ex As Exception
            ' Catches errors from the folder and file checks; ImportText errors are handled inside
            ' Import, and the unpacking steps sit outside this Try.
            MessageBox.Show(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first with an explicit stack instead of recursion, gathering every file
    ''' path. tmpSubDir is set to each folder as it is pushed, so it ends as the last subfolder
    ''' listed by the last directory visited that had any. Example: Import\A with no subfolders
    ''' gives Import\A; if A holds B, the result is Import\A\B.
    ''' </summary>
    Private Function GetFilesRecursive(ByVal initial As String) As List(Of String)
        Dim result As New List(Of String)
        Dim stack As New Stack(Of String)
        stack.Push(initial)

        Do While (stack.Count > 0)
            Dim dir As String = stack.Pop()
            ' A directory that cannot be listed is skipped, together with everything below it, and
            ' the walk continues with the rest of the stack.
            Try
                result.AddRange(Directory.GetFiles(dir, "*.*"))

                Dim ListFolder() As String = Directory.GetDirectories(dir)
                For Each folder As String In ListFolder
                    stack.Push(folder)
                    tmpSubDir = folder
                Next
            Catch ex As Exception
            End Try
        Loop
        Return result
    End Function

    ''' <summary>
    ''' On success it reports completion, resets the progress bar, reloads the summary rows of type
    ''' "2" for this batch and enables Button3. Any exception from ImportText is reported here
    ''' instead, and Button3 is not enabled on that path.
    ''' </summary>
    Private Sub Import()
        Try
            Me.Cursor = Cursors.WaitCursor
            ImportText()
            Me.Cursor = Cursors.Hand
            MessageBox.Show("นำเข้าข้อมูลเสร็จเรียบร้อย")
            ToolStripProgressBar1.Visible = False  '*** เอาไว้ Reset แถบ Progressbar
            sbr1.Text = "นำเข้าข้อมูล OP Package เสร็จเรียบร้อยแล้ว  "
            Me.StatusStrip1.Refresh()

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            Dim ds As DataSet = ClsBusiness.Lc_Business.SelectM_UPLOAD("2", tmpROWid)
            Call DisplayData(ds)
            Me.Button3.Enabled = True
        Catch ex As Exception
            MessageBox.Show("เกิดข้อผิดพลาดในการนำเข้าข้อมูล" & vbCrLf & ex.Message)
            ' The failed batch's rows are removed, so none stay and it can be imported again.
            clsBusinessEntity.Lc_BusinessEntity.Delete_Batch(tmpROWid)
        Finally
            ' Runs on both paths, so the cursor ends as Hand whether the import worked or failed.
            Me.Cursor = Cursors.Hand
        End Try
    End Sub
    ''' <summary>
    ''' Creates a batch key, then handles each file in the same pattern. Each file's lines become
    ''' rows in a DataTable, which is written with AdapterUpdate; update_table runs next, then a
    ''' per-batch count is recorded in M_UPLOAD. Then come update_status, the field checks and
    ''' update_CODE_ID, and finally the list is refreshed. PERSON, SERVICE and DIAG always run;
    ''' PROCED and DRUG run only when their files exist. Errors are rethrown so Import sees the
    ''' failure.
    ''' </summary>
    Public Sub ImportText()
        Me.ToolStripProgressBar1.Visible = True '*** เอาไว้ Reset แถบ Progressbar
        Me.StatusStrip1.Refresh()

        Dim fPERSON As String
        Dim fSERVICE As String
        Dim fDIAG As String

        Try

            ' The three indexes are found because cmdImport_Click already stopped when any of
            ' these files was missing.
            fPERSON = chkFileList(Array.IndexOf(fileListUC, "PERSON"))
            fSERVICE = chkFileList(Array.IndexOf(fileListUC, "SERVICE"))
            fDIAG = chkFileList(Array.IndexOf(fileListUC, "DIAG"))

            ' Encoding.Default decodes with the machine's default encoding, so non-ASCII text
            ' comes out right only if the files were written in that encoding.
            fileText1 = My.Computer.FileSystem.ReadAllText(fPERSON, System.Text.Encoding.Default)
            fileText2 = My.Computer.FileSystem.ReadAllText(fSERVICE, System.Text.Encoding.Default)
            fileText3 = My.Computer.FileSystem.ReadAllText(fDIAG, System.Text.Encoding.Default)
          
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            Dim ds As DataSet

            ' Batch key is one more than the AMOUNT value returned for M_FILES_UPLOAD, or "1" when
            ' it is null. Example: AMOUNT 41 gives tmpROWid "42".
            ds = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_FILES_UPLOAD")
            If Not IsDBNull(ds.Tables(0).Rows(0).Item("AMOUNT")) Then
                tmpROWid = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpROWid = "1"
            End If
            ' The batch is registered before any data rows are written, and every later row and
            ' summary entry reuses this tmpROWid.
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_FILE_UPLOAD(tmpROWid, tmpFilename, "2", "OP Package", Date.Now)

            sbr1.Text = "นำเข้าแฟ้ม PERSON"
            Me.StatusStrip1.Refresh()
            ds = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_PERSON")
            If Not IsDBNull(ds.Tables(0).Rows(0).Item("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If
            DTtxt1 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_PERSON").Tables(0)
            ' Lines are split on LF, so in CRLF files the last field keeps a trailing CR.
            ' PERSON and SERVICE strip it from the line, DIAG, PROCED and DRUG from their last field.
            Dim strs1() As String = fileText1.Split(vbLf)

            ' Maximum counts every line, including skipped ones, while PerformStep runs only for
            ' loaded lines.
            Me.ToolStripProgressBar1.Maximum = strs1.Length
            For i = 0 To strs1.Length - 1
                ' Lines without a pipe are skipped, such as the empty piece after a final LF. Row
                ' numbers still use i, so a skipped line in the middle leaves a gap in the
                ' numbering.
                If (strs1(i).IndexOf("|")) <> -1 Then

                    ' A PERSON line needs at least 33 fields (indexes 0 to 32); fewer throws,
                    ' which the catch at the end reports with tmpError, and extra fields are
                    ' ignored.
                    Dim strsFields1() As String = strs1(i).Replace(vbCr, "").Split("|")

                    Dim tmpRowNo As String = CStr(i + tmpDataRowID)
                    Dim tmpPCUCODE As String = strsFields1(0)
                    Dim tmpPID As String = strsFields1(1)
                    Dim tmpPrefix11 As String = strsFields1(2)
                    Dim tmpFirstname11 As String = strsFields1(3)
                    Dim tmpLastname11 As String = strsFields1(4)
                    Dim tmpHouseid11 As String = strsFields1(5)
                    Dim tmpVillageid11 As String = strsFields1(6)
                    Dim tmpTumbon11 As String = strsFields1(7)
                    Dim tmpAmpur11 As String = strsFields1(8)
                    Dim tmpChangewt11 As String = strsFields1(9)
                    Dim tmpCID As String = strsFields1(10)
                    Dim tmpPrefix As String = strsFields1(11)
                    Dim tmpFirstname As String = strsFields1(12)
                    Dim tmpLastname As String = strsFields1(13)
                    Dim tmpHouseid As String = strsFields1(14)
                    Dim tmpVillageid As String = strsFields1(15)
                    Dim tmpTumbon As String = strsFields1(16)
                    Dim tmpAmpur As String = strsFields1(17)
                    Dim tmpChangewt As String = strsFields1(18)
                    Dim tmpDead As String = strsFields1(19)
                    Dim tmpMove As String = strsFields1(20)
                    Dim tmpNewid As String = strsFields1(21)
                    Dim tmpBirth As String = strsFields1(22)
                    Dim tmpSex As String = strsFields1(23)
                    Dim tmpMstatus As String = strsFields1(24)
                    Dim tmpOccupa As String = strsFields1(25)
                    Dim tmpNation As String = strsFields1(26)
                    Dim tmpPerson_ID As String = strsFields1(27)
                    Dim tmpE_Mail As String = strsFields1(28)
                    Dim tmpTypearea As String = strsFields1(29)
                    Dim tmpCard_ID As String = strsFields1(30)
                    Dim tmpDeathDate As String = strsFields1(31)
                    Dim tmpDual_Card_ID As String = strsFields1(32)

                    tmpError = tmpPCUCODE & "," & tmpPID & "," & tmpPrefix11 & "," & tmpFirstname11 & "," & tmpLastname11 & "..."

                    ' Values follow the column order of the table from ImportDataTable_M_18: row
                    ' number, 33 fields, then the batch key, 35 in all. With LoadOption.Upsert a
                    ' row whose primary key matches an existing row updates it; otherwise the row
                    ' is added.
                    DTtxt1.LoadDataRow(New String() _
                    {tmpRowNo, tmpPCUCODE, tmpPID, tmpPrefix11, tmpFirstname11, tmpLastname11, tmpHouseid11, tmpVillageid11, _
                    tmpTumbon11, tmpAmpur11, tmpChangewt11, tmpCID, tmpPrefix, tmpFirstname, tmpLastname, _
                    tmpHouseid, tmpVillageid, tmpTumbon, tmpAmpur, tmpChangewt, _
                    tmpDead, tmpMove, tmpNewid, tmpBirth, tmpSex, tmpMstatus, tmpOccupa, _
                    tmpNation, tmpPerson_ID, tmpE_Mail, tmpTypearea, tmpCard_ID, tmpDeathDate, tmpDual_Card_ID, tmpROWid _
                    }, LoadOption.Upsert)

                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next i
            ' All rows of the file are written in this one call after the loop, so an exception
            ' inside the loop means this table's rows are never sent.
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt1)
            ' update_table runs before countM_UPLOAD, so the recorded count reflects the table
            ' after that step, limited to this batch.
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_PERSON", tmpROWid)

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ds = ClsBusiness.Lc_Business.countM_UPLOAD("M_PERSON", tmpROWid)
            ' The count is formatted with thousands separators, e.g. 1234 becomes "1,234", before
            ' it is stored and passed to InstTables_M_UPLOAD.
            tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            ' One M_UPLOAD row per file, with type "2", "OP Package" and this batch key;
            ' SelectM_UPLOAD("2", tmpROWid) reads these back for the list.
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PERSON", tmpAmount, "2", "OP Package", tmpROWid, tmpFilename, Date.Now)
            '//-- ตรวจสอบ M_PERSON
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_PERSON", tmpROWid)
            ' Each check gets the table, a rule code with a leading comma, the column, the batch
            ' key and, for checkDIGIT, a length such as 5 for PCUCODE or 13 for CID. The code
            ' PE1140 is passed for both the MSTATUS and TYPEAREA checks.
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1101", "PCUCODE", "5", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1102", "CID", "13", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PERSON", ",PE1103", "PID", tmpROWid)
            ' Allowed values are passed as a quoted, comma-separated list, here '1','2'.
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE1107", "SEX", "'1','2'", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_PERSON", ",PE1109", "BIRTH", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE1140", "MSTATUS", "'9','1','2','3','4','5','6'", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1111", "OCCUPA", "3", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1112", "NATION", "3", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE1140", "TYPEAREA", "'0','1','2','3','4'", tmpROWid)
            ' update_CODE_ID runs only after update_status and all checks for this table.
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PERSON", tmpROWid)

            ' The list is rebuilt after each file, so the user sees each new summary row as it is
            ' added.
            ds = ClsBusiness.Lc_Business.SelectM_UPLOAD("2", tmpROWid)
            Call DisplayData(ds)
            Me.lsvResult.Refresh()


            ' Resets the bar before the next file, which sets its own Maximum.
            Me.ToolStripProgressBar1.Value = 0

            sbr1.Text = "นำเข้าแฟ้ม SERVICE"
            Me.StatusStrip1.Refresh()
            ds = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_SERVICE")
            If Not IsDBNull(ds.Tables(0).Rows(0).Item("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If
            DTtxt2 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_SERVICE").Tables(0)
            Dim strs2() As String = fileText2.Split(vbLf)

            Me.ToolStripProgressBar1.Maximum = strs2.Length
            For i = 0 To strs2.Length - 1

                ' A SERVICE line needs at least 20 fields (indexes 0 to 19), and CRs are removed
                ' from the whole line before splitting.
                If (strs2(i).IndexOf("|")) <> -1 Then
                    Dim strsFields2() As String = strs2(i).Replace(vbCr, "").Split("|")

                    Dim tmpRowNo As String = CStr(i + tmpDataRowID)
                    Dim tmpPCUCODE As String = strsFields2(0)
                    Dim tmpPID As String = strsFields2(1)
                    Dim tmpDateserv As String = strsFields2(2)
                    Dim tmpTime_serv As String = strsFields2(3)
                    Dim tmpSEQ As String = strsFields2(4)
                    Dim tmpCLINIC As String = strsFields2(5)
                    Dim tmpDIAG As String = strsFields2(6)
                    Dim tmpCAUSEOUT As String = strsFields2(7)
                    Dim tmpITEMSRC As String = strsFields2(8)
                    Dim tmpPROVIDER As String = strsFields2(9)
                    Dim tmpM_SERVICE_ID As String = strsFields2(10)
                    Dim tmpREFERIN As String = strsFields2(11)
                    Dim tmpREFERINHOS As String = strsFields2(12)
                    Dim tmpCAUSEIN As String = strsFields2(13)
                    Dim tmpREFEROUT As String = strsFields2(14)
                    Dim tmpREFOUHOS As String = strsFields2(15)
                    Dim tmpCAUSEOUT1 As String = strsFields2(16)
                    Dim tmpPRICE As String = strsFields2(17)
                    Dim tmpPAY As String = strsFields2(18)
                    Dim tmpSERVICE_TYPE As String = strsFields2(19)
                    If tmpPRICE.Trim <> "" Then
                        ' ClinicShort takes the first three characters of field 17 (all of a
                        ' shorter value) and is empty when that field is blank.
                        tmpDataClinic = Mid(strsFields2(17), 1, 3)
                    Else
                        tmpDataClinic = ""
                    End If

                    Dim tmpClinicShort As String = tmpDataClinic

                    tmpError = tmpPCUCODE & "," & tmpPID & "," & tmpDateserv & "," & tmpTime_serv & "," & tmpSEQ & "..."

                    ' 23 values: row number, the 20 fields, ClinicShort and the batch key, in the
                    ' column order of M_SERVICE.
                    DTtxt2.LoadDataRow(New String() _
                    {tmpRowNo, tmpPCUCODE, tmpPID, tmpDateserv, tmpTime_serv, tmpSEQ, tmpCLINIC, tmpDIAG, _
                    tmpCAUSEOUT, tmpITEMSRC, tmpPROVIDER, tmpM_SERVICE_ID, tmpREFERIN, tmpREFERINHOS, tmpCAUSEIN, _
                    tmpREFEROUT, tmpREFOUHOS, tmpCAUSEOUT1, tmpPRICE, tmpPAY, tmpSERVICE_TYPE, tmpClinicShort, tmpROWid _
                     }, LoadOption.Upsert)

                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next i
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt2)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_SERVICE", tmpROWid)
            ds = ClsBusiness.Lc_Business.countM_UPLOAD("M_SERVICE", tmpROWid)
            tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("SERVICE", tmpAmount, "2", "OP Package", tmpROWid, tmpFilename, Date.Now)

            '//-- ตรวจสอบ M_SERVICE'
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_SERVICE", tmpROWid)
            ' PRICE gets three checks under SE1120 (checkMoney, checkNotNull, checkMoneyDot), and
            ' PAY gets the same three under SE1121.
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_SERVICE", ",SE1101", "PCUCODE", "5", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1102", "PID", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1104", "SEQ", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_SERVICE", ",SE1105", "DATE_SERV", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_SERVICE", ",SE1106", "CLINIC", "5", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_SERVICE", ",SE1120", "PRICE", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1120", "PRICE", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_SERVICE", ",SE1120", "PRICE", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_SERVICE", ",SE1121", "PAY", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_SERVICE", ",SE1121", "PAY", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1121", "PAY", tmpROWid)
            ' checkREFER1 pairs each referral flag column with its hospital column and a length of
            ' 5; the same flags are then limited to '0' or '1'.
            clsBusinessEntity.Lc_BusinessEntity.checkREFER1("M_SERVICE", ",SE1126", "REFERIN", "REFINHOS", "5", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkREFER1("M_SERVICE", ",SE1128", "REFEROUT", "REFOUHOS", "5", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_SERVICE", ",SE1125", "REFERIN", "'0','1'", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_SERVICE", ",SE1127", "REFEROUT", "'0','1'", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_SERVICE", ",SE1140", "SERVICE_TYPE", "'1','2'", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_SERVICE", tmpROWid)

            ds = ClsBusiness.Lc_Business.SelectM_UPLOAD("2", tmpROWid)
            Call DisplayData(ds)
            Me.lsvResult.Refresh()

            Me.ToolStripProgressBar1.Value = 0

            sbr1.Text = "นำเข้าแฟ้ม DIAG"
            Me.StatusStrip1.Refresh()

            ds = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_DIAG")
            If Not IsDBNull(ds.Tables(0).Rows(0).Item("AMOUNT")) Then
                tmpDataRowID = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt3 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_DIAG").Tables(0)
            Dim strs3() As String = fileText3.Split(vbLf)

            Me.ToolStripProgressBar1.Maximum = strs3.Length
            For i = 0 To strs3.Length - 1
                If (strs3(i).IndexOf("|")) <> -1 Then

                    ' A DIAG line needs at least 8 fields; only the CR on the last field is
                    ' removed.
                    Dim strsFields3() As String = strs3(i).Split("|")

                    Dim tmpRowNo As String = CStr(i + tmpDataRowID)

                    Dim tmpPCUCODE As String = strsFields3(0)
                    Dim tmpPID As String = strsFields3(1)
                    Dim tmpDateserv As String = strsFields3(2)
                    Dim tmpTime_serv As String = strsFields3(3)
                    Dim tmpSEQ As String = strsFields3(4)
                    Dim tmpCLINIC As String = strsFields3(5)
                    Dim tmpDIAG As String = strsFields3(6)
                    Dim tmpDIAGTYPE As String = strsFields3(7).Replace(vbCr, "")

                    tmpError = tmpPCUCODE & "," & tmpPID & "," & tmpDateserv & "," & tmpTime_serv & "," & tmpSEQ & "..."
                    ' 10 values: row number, 8 fields and the batch key.
                    DTtxt3.LoadDataRow(New String() _
                    {tmpRowNo, tmpPCUCODE, tmpPID, tmpDateserv, tmpTime_serv, tmpSEQ, tmpCLINIC, tmpDIAG, _
                    tmpDIAGTYPE, tmpROWid _
                     }, LoadOption.Upsert)

                    Me.ToolStripProgressBar1.PerformStep()

                End If
            Next i

            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt3)

            clsBusinessEntity.Lc_BusinessEntity.update_table("M_DIAG", tmpROWid)

            ds = ClsBusiness.Lc_Business.countM_UPLOAD("M_DIAG", tmpROWid)
            tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("DIAG", tmpAmount, "2", "OP Package", tmpROWid, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_DIAG", tmpROWid)
            ' The same per-file check sequence, with DX codes; DIAGTYPE is limited to '1' to '5'.
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DIAG", ",DX1101", "PCUCODE", "5", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DIAG", ",DX1102", "PID", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DIAG", ",DX1104", "SEQ", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_DIAG", ",DX1105", "DATE_SERV", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DIAG", ",DX1106", "CLINIC", "5", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DIAG", ",DX1130", "DIAGCODE", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_DIAG", ",DX1131", "DIAGTYPE", "'1','2','3','4','5'", tmpROWid)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_DIAG", tmpROWid)


            ds = ClsBusiness.Lc_Business.SelectM_UPLOAD("2", tmpROWid)
            Call DisplayData(ds)
            Me.lsvResult.Refresh()

            ' The Then branch is empty: without a PROCED file nothing is read, and no type "2"
            ' summary row is written for PROCED.
            If Array.IndexOf(fileListUC, "PROCED") = -1 Then
            Else
                Me.ToolStripProgressBar1.Value = 0

                sbr1.Text = "นำเข้าแฟ้ม PROCED"
                Me.StatusStrip1.Refresh()

                ds = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_PROCED")
                If Not IsDBNull(ds.Tables(0).Rows(0).Item("AMOUNT")) Then
                    tmpDataRowID = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")) + 1
                Else
                    tmpDataRowID = 0
                End If

                ' Read here rather than at the top because the file is optional.
                Dim fPROCED As String = chkFileList(Array.IndexOf(fileListUC, "PROCED"))
                fileText4 = My.Computer.FileSystem.ReadAllText(fPROCED, System.Text.Encoding.Default)

                DTtxt4 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_PROCED").Tables(0)
                Dim strs4() As String = fileText4.Split(vbLf)

                Me.ToolStripProgressBar1.Maximum = strs4.Length
                For i = 0 To strs4.Length - 1
                    If (strs4(i).IndexOf("|")) <> -1 Then

                        ' A PROCED line needs at least 8 fields.
                        Dim strsFields4() As String = strs4(i).Split("|")

                        Dim tmpRowNo As String = CStr(i + tmpDataRowID)
                        Dim tmpPCUCODE As String = strsFields4(0)
                        Dim tmpPID As String = strsFields4(1)
                        Dim tmpDateserv As String = strsFields4(2)
                        Dim tmpTime_serv As String = strsFields4(3)
                        Dim tmpSEQ As String = strsFields4(4)
                        Dim tmpCLINIC As String = strsFields4(5)
                        Dim tmpPROCED As String = strsFields4(6)
                        Dim tmpOPER_ID As String = strsFields4(7).Replace(vbCr, "")

                        tmpError = tmpPCUCODE & "," & tmpPID & "," & tmpDateserv & "," & tmpTime_serv & "," & tmpSEQ & "..."
                        DTtxt4.LoadDataRow(New String() _
                        {tmpRowNo, tmpPCUCODE, tmpPID, tmpDateserv, tmpTime_serv, tmpSEQ, tmpCLINIC, tmpPROCED, _
                         tmpOPER_ID, tmpROWid _
                         }, LoadOption.Upsert)

                        Me.ToolStripProgressBar1.PerformStep()
                    End If
                Next i

                ClsBusiness.Lc_Business.AdapterUpdate(DTtxt4)
                clsBusinessEntity.Lc_BusinessEntity.update_table("M_PROCED", tmpROWid)
                ds = ClsBusiness.Lc_Business.countM_UPLOAD("M_PROCED", tmpROWid)
                tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

                clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PROCED", tmpAmount, "2", "OP Package", tmpROWid, tmpFilename, Date.Now)

                '//-- ตรวจสอบ PROCED'
                clsBusinessEntity.Lc_BusinessEntity.update_status("M_PROCED", tmpROWid)
                ' The same sequence as the other files, with PX codes; PROCED must not be null.
                clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PROCED", ",PX1101", "PCUCODE", "5", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PROCED", ",PX1102", "PID", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PROCED", ",PX1104", "SEQ", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate("M_PROCED", ",PX1105", "DATE_SERV", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PROCED", ",PX1106", "CLINIC", "5", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PROCED", ",PX1130", "PROCED", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PROCED", tmpROWid)

                ds = ClsBusiness.Lc_Business.SelectM_UPLOAD("2", tmpROWid)
                Call DisplayData(ds)
                Me.lsvResult.Refresh()
            End If

            ' DRUG is optional like PROCED; without the file this whole block is skipped.
            If Array.IndexOf(fileListUC, "DRUG") = -1 Then
            Else
                Me.ToolStripProgressBar1.Value = 0
                Dim fDRUG As String = chkFileList(Array.IndexOf(fileListUC, "DRUG"))
                fileText5 = My.Computer.FileSystem.ReadAllText(fDRUG, System.Text.Encoding.Default)

                sbr1.Text = "นำเข้าแฟ้ม DRUG"
                Me.StatusStrip1.Refresh()
                ds = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_DRUG")
                If Not IsDBNull(ds.Tables(0).Rows(0).Item("AMOUNT")) Then
                    tmpDataRowID = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")) + 1
                Else
                    tmpDataRowID = 0
                End If
                DTtxt5 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_DRUG").Tables(0)
                Dim strs5() As String = fileText5.Split(vbLf)

                Me.ToolStripProgressBar1.Maximum = strs5.Length
                For i = 0 To strs5.Length - 1
                    If (strs5(i).IndexOf("|")) <> -1 Then

                        ' A DRUG line needs at least 14 fields (indexes 0 to 13).
                        Dim strsFields5() As String = strs5(i).Split("|")

                        Dim tmpRowNo As String = CStr(i + tmpDataRowID)
                        Dim tmpPCUCODE As String = strsFields5(0)
                        Dim tmpPID As String = strsFields5(1)
                        Dim tmpDateserv As String = strsFields5(2)
                        Dim tmpTime_serv As String = strsFields5(3)
                        Dim tmpSEQ As String = strsFields5(4)
                        Dim tmpCLINIC As String = strsFields5(5)
                        Dim tmpDIDSTD As String = strsFields5(6)
                        Dim tmpDrugAmount As String = strsFields5(7)
                        Dim tmpUNIT As String = strsFields5(8)
                        Dim tmpUNIT_PACK As String = strsFields5(9)
                        Dim tmpDRUGPRIC As String = strsFields5(10)
                        Dim tmpDRUGCOST As String = strsFields5(11)
                        Dim tmpPROVIDER As String = strsFields5(12)
                        Dim tmpM_DRUG_ID As String = strsFields5(13).Replace(vbCr, "")

                        tmpError = tmpPCUCODE & "," & tmpPID & "," & tmpDateserv & "," & tmpTime_serv & "," & tmpSEQ & "..."

                        ' 16 values: row number, the 14 fields and the batch key.
                        DTtxt5.LoadDataRow(New String() _
                        {tmpRowNo, tmpPCUCODE, tmpPID, tmpDateserv, tmpTime_serv, tmpSEQ, tmpCLINIC, tmpDIDSTD, _
                         tmpDrugAmount, tmpUNIT, tmpUNIT_PACK, tmpDRUGPRIC, tmpDRUGCOST, tmpPROVIDER, tmpM_DRUG_ID, tmpROWid _
                          }, LoadOption.Upsert)

                        Me.ToolStripProgressBar1.PerformStep()
                    End If
                Next i
                ClsBusiness.Lc_Business.AdapterUpdate(DTtxt5)
                clsBusinessEntity.Lc_BusinessEntity.update_table("M_DRUG", tmpROWid)
                ds = ClsBusiness.Lc_Business.countM_UPLOAD("M_DRUG", tmpROWid)
                tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
                clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("DRUG", tmpAmount, "2", "OP Package", tmpROWid, tmpFilename, Date.Now)

                clsBusinessEntity.Lc_BusinessEntity.update_status("M_DRUG", tmpROWid)
                ' DRUGPRIC and DRUGCOST each get checkMoney and checkMoneyDot, DIDSTD is checked
                ' against a length of 24, and AMOUNT must not be null.
                clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DRUG", ",RX1101", "PCUCODE", "5", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DRUG", ",RX1102", "PID", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DRUG", ",RX1104", "SEQ", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDate("M_DRUG", ",RX1105", "DATE_SERV", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DRUG", ",RX1106", "CLINIC", "5", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_DRUG", ",RX1120", "DRUGPRIC", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_DRUG", ",RX1121", "DRUGCOST", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_DRUG", ",RX1120", "DRUGPRIC", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_DRUG", ",RX1121", "DRUGCOST", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DRUG", ",RX1130", "DIDSTD", "24", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DRUG", ",RX1131", "AMOUNT", tmpROWid)
                clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_DRUG", tmpROWid)

                ds = ClsBusiness.Lc_Business.SelectM_UPLOAD("2", tmpROWid)
                Call DisplayData(ds)
                Me.lsvResult.Refresh()
            End If

            ' Three rows with type "B" and amount "0" for PROCED, DRUG and REFER are added on
            ' every run that gets this far, whether or not PROCED or DRUG were imported above with
            ' type "2".
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PROCED", "0", "B", "OP Package", tmpROWid, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("DRUG", "0", "B", "OP Package", tmpROWid, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("REFER", "0", "B", "OP Package", tmpROWid, tmpFilename, Date.Now)

        Catch ex As IO.FileNotFoundException
            ' A missing file is rethrown without a message here; Import's catch still shows it.
            ' Other errors show tmpError and are rethrown below.
            Throw
        Catch ex As Exception
            MessageBox.Show("(" & ex.Message & ") " & tmpError)
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Clears lsvResult and adds one item per row, reading the FILENAME, AMOUNT, TYPE_DESC and
    ''' DATE_SEND columns, so repeated calls replace the list rather than add to it.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)
        Dim oRow As DataRow
        Dim LItem As ListViewItem
        Try
            Me.lsvResult.Items.Clear()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                oRow = ds.Tables(0).Rows(i)
                LItem = Me.lsvResult.Items.Add(oRow!FILENAME)
                ' Example: an AMOUNT of 1234 shows as "1,234"; a value that CInt cannot convert
                ' stops the loop, and the catch below reports it, leaving the list partly filled.
                LItem.SubItems.Add(CInt(oRow!AMOUNT).ToString("#,##0"))
                LItem.SubItems.Add(oRow!TYPE_DESC)
                LItem.SubItems.Add(oRow!DATE_SEND)
                ' Items at index 0, 2, 4 and so on are tinted, which gives alternating row
                ' shading.
                If LItem.Index Mod 2 = 0 Then
                    LItem.BackColor = Color.MintCream
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts the batch key, not a file name, into mdConfig.tmpFilenameSend before frmChkOP opens
    ''' modally; this form closes once that dialog returns.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mdConfig.tmpFilenameSend = tmpROWid
        Dim frmChk As New frmChkOP
        frmChk.ShowDialog()
        Me.Close()
    End Sub

   
End Class

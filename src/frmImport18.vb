' Lets the user browse folders in an explorer tree and list view, then loads a folder of
' pipe-separated text files into database tables as one numbered batch. Selecting a tree node
' fills lv1 and writes the folder path into sbr1. cmdImport_Click later reads that same status
' text as the folder to import, so a node must be selected first. cmdImport_Click checks for an
' earlier upload and four required files. Import then wraps ImportText with the cursor, the
' messages and the cleanup, and ImportText loads ten files one after another under the shared
' batch id tmpRowID, refreshing lsvResult through DisplayData after each file. Icons for lv1 are
' set through a worker thread that is coordinated by the shared IconLoadDone event, and after a
' successful import Button1 passes the batch id on to frmChk18.
Imports System.Threading
Imports System.IO
Imports ExpTreeLib
Public Class frmImport18
    ''' <summary>
    ''' testTime is never assigned here, so it keeps the default DateTime value. AfterNodeSelect
    ''' compares each item's LastWriteTime against it and leaves the date column blank for any item
    ''' that reports that default.
    ''' </summary>
    Private testTime As DateTime
    Private LastSelectedCSI As CShItem
    ''' <summary>
    ''' Because it is Shared, one event serves every instance of this form. LoadLV1Images resets it
    ''' before each icon thread starts, and DoLoadLv sets it once the icon loop has been queued on
    ''' the UI thread. That lets AfterNodeSelect wait before it clears lv1.
    ''' </summary>
    Private Shared IconLoadDone As New ManualResetEvent(True)
    Private tmpFilename As String
    Private tmpUploadID As String
    ''' <summary>
    ''' Written only by GetFilesRecursive. It ends up holding the last subfolder that the walk
    ''' pushed, not the last one visited.
    ''' </summary>
    Private tmpSubDir As String
    ''' <summary>
    ''' Row count of the file just saved for the current batch. ImportText reads it back after each
    ''' AdapterUpdate and passes it to InstTables_M_UPLOAD; it is an Integer, so the "#,##0" text it
    ''' is given is converted back to a number.
    ''' </summary>
    Private tmpAmount As Integer
    ''' <summary>
    ''' Batch id shared by every row written in one import. ImportText sets it from the
    ''' M_FILES_UPLOAD AMOUNT value plus one, or "1" when that value is null. Import's catch passes
    ''' it to Delete_Batch, and Button1_Click hands it to frmChk18.
    ''' </summary>
    Private tmpRowID As String
    ''' <summary>
    ''' Base that ImportText adds to a line's index to form each row id. It is recomputed before
    ''' every table from that table's AMOUNT value.
    ''' </summary>
    Private tmpDataRowID As Integer
    ''' <summary>
    ''' chkFileList and fileListUC are parallel arrays: position A holds a full path in the first
    ''' and that file's upper-cased name without extension in the second. So an index found by name
    ''' in fileListUC picks the matching path out of chkFileList.
    ''' </summary>
    Private chkFileList() As String
    Private fileListUC() As String
    Private fileList() As String
    Private haveIPD As String
    Private haveOPD As String
    Private resultOPD As Integer
    Private fileName As String
    ''' <summary>
    ''' fileText1 to fileText10 hold the whole text of PERSON, SERVICE, DIAG, PROCED, DRUG, EPI,
    ''' ANC, FP, PP and MCH, in that order, so 9 is PP and 10 is MCH. DTtxt1 to DTtxt10 follow the
    ''' same numbering.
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
    Private DTtxt1 As DataTable
    Private DTtxt1M As DataTable
    Private DTtxt2 As DataTable
    Private DTtxt3 As DataTable
    Private DTtxt4 As DataTable
    Private DTtxt5 As DataTable
    Private DTtxt6 As DataTable
    Private DTtxt7 As DataTable
    Private DTtxt8 As DataTable
    Private DTtxt9 As DataTable
    Private DTtxt10 As DataTable
    ''' <summary>
    ''' Overwritten with the first five fields of each line just before that line is loaded. After a
    ''' throw in a field read, it still holds the previous line's values.
    ''' </summary>
    Private tmpError As String
    Private DTmdb As DataTable
    Private DRtxt() As DataRow
    Private tmpDataClinic As String
    Private tableList() As String
    Private Sub frmImport18_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The progress bar stays hidden until ImportText shows it, and Import hides it again after
        ' success.
        Me.ToolStripProgressBar1.Visible = False
        With lsvResult
            ' Four columns; DisplayData fills file name, amount, type description and send date in
            ' this same order.
            .Columns.Add("แฟ้ม", 100, HorizontalAlignment.Center)
            .Columns.Add("จำนวน", 80, HorizontalAlignment.Center)
            .Columns.Add("ประเภทไฟล์", 100, HorizontalAlignment.Center)
            .Columns.Add("วันเวลาที่นำเข้า", 150, HorizontalAlignment.Center)
        End With
        lsvResult.View = View.Details
        lsvResult.GridLines = True
        ' Button1 opens the check form for a batch, so it stays disabled until Import has finished
        ' without an exception and tmpRowID holds that batch's id.
        Button1.Enabled = False
    End Sub
    ''' <summary>
    ''' ExpTree Select
    ''' </summary>
    Private Sub AfterNodeSelect(ByVal pathName As String, ByVal CSI As CShItem) Handles ExpTree1.ExpTreeNodeSelected

        ' Folders and files are gathered separately so that folders can be listed first. Each list
        ' item keeps its CShItem in Tag, and the items are filled in before icons are assigned by
        ' the worker started through LoadLV1Images.
        Dim ArrDirs As New ArrayList
        Dim ArrFiles As New ArrayList

        LastSelectedCSI = CSI
        ' Don't bother with MyComputer
        If CSI.DisplayName.Equals(CShItem.strMyComputer) Then
            ' The My Computer node shows only its child folders and drives, so ArrFiles stays
            ' empty and intCount counts folders alone.
            ArrDirs = CSI.GetDirectories(True) ' Just get the subfolders
        Else
            'Get the directories
            ArrDirs = CSI.GetDirectories(True) 'Just get the directories
            ArrFiles = CSI.GetFiles()
        End If
        ' This blocks until the previous icon thread has handed its loop to the UI thread, before
        ' lv1's items are cleared. IconLoadDone starts signalled, so the first selection doesn't wait.
        IconLoadDone.WaitOne()

        Dim intCount As Integer = ArrDirs.Count + ArrFiles.Count
        ' An empty folder takes the else branch: lv1 is cleared and sbr1 gets the path followed by
        ' " Has No Items". The text that cmdImport_Click later reads is then more than a bare
        ' path.
        If intCount > 0 Then
            ' Each list is sorted with the items' own comparison before the two are joined,
            ' folders first and files after.
            ArrDirs.Sort()
            ArrFiles.Sort()
            ' sbr1.Text doubles as the folder that cmdImport_Click imports from and that
            ' ImportText records as tmpFilename, so it must hold the bare path here.
            Me.Text = pathName
            sbr1.Text = pathName
            Dim AL As New ArrayList(intCount)
            AL.AddRange(ArrDirs)
            AL.AddRange(ArrFiles)
            ' BeginUpdate and EndUpdate hold back redrawing while the list is cleared and
            ' refilled. Without them the list would repaint once for every item added.
            lv1.BeginUpdate()
            lv1.Items.Clear()
            lv1.Refresh()
            Dim SFI As CShItem

            For Each SFI In AL
                ' Each item is built inside its own Try with an empty Catch. An item that throws
                ' while its columns are built, for instance in GetAttr, is left out, and the loop
                ' carries on with the rest.
                Try
                    Dim lvi As New ListViewItem(SFI.GetFileName)
                    With lvi
                        ' Attribute letters are shown only for file-system items that are neither
                        ' drives nor shortcuts. They are added in the order S, H, R, A, so a
                        ' hidden read-only file shows "HR". Every other item gets an empty column
                        ' so that the later columns stay aligned.
                        If (SFI.IsDisk = False) And (SFI.IsFileSystem = True) And (SFI.IsLink = False) Then
                            Dim FileAttributes As IO.FileAttributes
                            FileAttributes = GetAttr(SFI.Path)
                            Dim strlAttributes As New Text.StringBuilder
                            If (FileAttributes And IO.FileAttributes.System) = IO.FileAttributes.System Then strlAttributes.Append("S")
                            If (FileAttributes And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden Then strlAttributes.Append("H")
                            If (FileAttributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then strlAttributes.Append("R")
                            If (FileAttributes And IO.FileAttributes.Archive) = IO.FileAttributes.Archive Then strlAttributes.Append("A")
                            .SubItems.Add(strlAttributes.ToString)
                        Else
                            .SubItems.Add("")
                        End If

                        ' Size is shown only for files. Anything over 1024 bytes is divided by
                        ' 1024 and rounded by the format, so 5000 bytes gives 4.88, which shows as
                        ' "5 KB". A file of 1024 bytes or less shows its raw count, such as "1024
                        ' Bytes" or "0 Bytes".
                        If (SFI.IsDisk = False) And (SFI.IsFileSystem = True) And (SFI.IsFolder = False) Then
                            If SFI.Length > 1024 Then
                                .SubItems.Add(Format(SFI.Length / 1024, "#,### KB"))
                            Else
                                .SubItems.Add(Format(SFI.Length, "##0 Bytes"))
                            End If
                        Else
                            .SubItems.Add("")
                        End If
                        ' Type name comes next, then the last-write time. Drives and items whose
                        ' time equals testTime get an empty date column.
                        .SubItems.Add(SFI.TypeName)
                        If SFI.IsDisk Then
                            .SubItems.Add("")
                        Else
                            If DateTime.Compare(SFI.LastWriteTime, testTime) = 0 Then
                                .SubItems.Add("")
                            Else
                                .SubItems.Add(SFI.LastWriteTime)
                            End If
                        End If

                        ' The CShItem kept in Tag is read by the icon loop, by drag and by
                        ' double-click.
                        .Tag = SFI
                    End With
                    lv1.Items.Add(lvi)
                Catch
                End Try
            Next
            lv1.EndUpdate()
            ' Called after EndUpdate so that the icon pass sees the full, final set of items for
            ' this folder.
            LoadLV1Images()
        Else
            lv1.Items.Clear()
            sbr1.Text = pathName & " Has No Items"
        End If
    End Sub
    ''' <summary>
    ''' Resets IconLoadDone before the thread starts, so the next AfterNodeSelect blocks until this
    ''' worker has queued the icon loop on the UI thread. The thread is given a single-threaded
    ''' apartment before Start, which has to be done before the thread runs.
    ''' </summary>
    Private Sub LoadLV1Images()
        Dim ThumbNailThread As Thread
        Dim ts As ThreadStart
        ts = New ThreadStart(AddressOf DoLoadLv)
        ThumbNailThread = New Thread(ts)
        ThumbNailThread.SetApartmentState(ApartmentState.STA)
        IconLoadDone.Reset()
        ThumbNailThread.Start()
    End Sub
    ''' <summary>
    ''' Runs twice for each selection. First, on the worker thread, it only queues itself onto the
    ''' UI thread and signals IconLoadDone. Then, on the UI thread, InvokeRequired is false and it
    ''' assigns the icons.
    ''' </summary>
    Private Sub DoLoadLv()
        If lv1.InvokeRequired Then
            ' lv1's items belong to the UI thread, so the loop below runs there. BeginInvoke
            ' doesn't wait for it, as the UI thread may be waiting on IconLoadDone in AfterNodeSelect.
            lv1.BeginInvoke(New MethodInvoker(AddressOf DoLoadLv))
            IconLoadDone.Set()
            Exit Sub
        End If
        Dim lvi As ListViewItem
        ' Each item's icon index comes from the CShItem in its Tag, so every item in lv1 must
        ' carry one, as AfterNodeSelect ensures.
        For Each lvi In lv1.Items
            With lvi
                .ImageIndex = SystemImageListManager.GetIconIndex(CType(lvi.Tag, CShItem), ExpTreeLib.ExpTree.bShowShortCutOverLay, False)

            End With
        Next
        ' Setting the event a second time is harmless: a ManualResetEvent stays signalled until it
        ' is reset again.
        IconLoadDone.Set()

    End Sub
    ''' <summary>
    ''' Starts a drag of the selected items. The data object offers them as a shell item list, as
    ''' plain file paths and as the raw CShItem list, and the effects offered depend on the mouse
    ''' button.
    ''' </summary>
    Private Sub lv1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lv1.ItemDrag
        With lv1
            If .SelectedItems.Count > 0 Then
                Dim ArrDraggedItems As New ArrayList
                Dim DraggedFilePaths(.SelectedItems.Count - 1) As String
                Dim I As Integer
                Dim lvi As ListViewItem
                For Each lvi In .SelectedItems
                    ArrDraggedItems.Add(lvi.Tag)
                    DraggedFilePaths(I) = CType(lvi.Tag, CShItem).Path
                    I += 1
                Next

                Dim dobj As New DataObject
                ' MakeShellIDArray may return Nothing. In that case the shell id list format is
                ' left out, and the drop target gets only the file paths and the item list.
                Dim MS As IO.MemoryStream = CProcDataObject.MakeShellIDArray(ArrDraggedItems)
                With dobj
                    If Not MS Is Nothing Then .SetData("Shell IDList Array", True, MS)
                    .SetData("FileDrop", True, DraggedFilePaths)
                    ' SetData with a single argument stores the ArrayList under its own type name,
                    ' for drop targets that read CShItem lists directly.
                    .SetData(ArrDraggedItems)
                End With

                Dim allowedEffects As DragDropEffects
                ' A right-button drag also offers Link, so the drop target can offer a shortcut; a
                ' left-button drag offers only Copy and Move.
                If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
                    allowedEffects = DragDropEffects.Copy Or DragDropEffects.Move Or DragDropEffects.Link
                Else
                    allowedEffects = DragDropEffects.Copy Or DragDropEffects.Move
                End If
                .DoDragDrop(dobj, allowedEffects)
            End If
        End With
    End Sub
    Private Sub lv1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv1.DoubleClick
        ' Reads the first selected item, which the double-click has just selected. Folders are
        ' opened in the tree through ExpandANode, and anything else is started with Process.Start,
        ' so its file association decides what opens.
        Dim CSI As CShItem = CType(lv1.SelectedItems.Item(0).Tag, CShItem)
        If CSI.IsFolder Then
            ExpTree1.ExpandANode(CSI)
        Else
            Try
                Process.Start(CSI.Path)
            Catch ex As Exception
                MsgBox(ex.Message, , "Error in starting application")
            End Try
        End If
    End Sub

    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Dim ds As DataSet
        ' The connection is opened before CheckM_UPLOAD. Any row that comes back means this folder
        ' has already been uploaded or still has unchecked data, so the import stops with a
        ' warning before anything is read.
        clsDataAccess.Lc_DataAcc.getDB_Conn()
        ' Every backslash is removed from the path before the lookup, so "C:\data\jan" is checked
        ' as "C:datajan"; two paths that differ only in their separators look the same here.
        ds = ClsBusiness.Lc_Business.CheckM_UPLOAD(sbr1.Text.Replace("\", ""))
        If ds.Tables(0).Rows.Count > 0 Then
            MessageBox.Show("ไม่สามารถนำเข้าได้เนื่องจากมีการนำเข้าไฟล์นี้แล้วหรือยังมีไฟล์ที่ยังไม่ตรวจสอบ!!!", "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim A As Integer
        Try

            ' Only *.txt files directly in the selected folder are listed; subfolders are not
            ' searched.
            chkFileList = Directory.GetFiles(sbr1.Text, "*.txt")
            fileListUC = chkFileList.Clone()
            ' Names are upper-cased without their extension, so "person.TXT" becomes "PERSON" and
            ' the lookups below match whatever case the files use.
            For A = 0 To fileListUC.Length - 1
                fileListUC(A) = Path.GetFileNameWithoutExtension(chkFileList(A)).ToUpper
            Next
            ' The four required files are checked in this order, and the first one missing is
            ' reported before anything is written. DRUG, EPI, ANC, FP, PP and MCH are not checked
            ' here. For a missing one, Array.IndexOf returns -1 in ImportText and the array read
            ' throws before the batch header is written.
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
            If Array.IndexOf(fileListUC, "PROCED") = -1 Then
                MsgBox("ไฟล์ไม่ครบ ขาดไฟล์ PROCED")
                Exit Sub
            End If
            ' Any exception from Import itself is handled inside it. The Catch here covers the
            ' file listing and the checks above.
            Import()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Walks a folder tree with an explicit stack instead of recursion. The files of each folder
    ''' popped are added, then its subfolders are pushed, so subfolders come off in reverse listing
    ''' order: with children A then B, B's files are collected before A's.
    ''' </summary>
    Private Function GetFilesRecursive(ByVal initial As String) As List(Of String)
        Dim result As New List(Of String)
        Dim stack As New Stack(Of String)
        stack.Push(initial)

        Do While stack.Count > 0
            Dim dir As String = stack.Pop
            ' A folder that throws, for instance through denied access, is skipped silently along
            ' with everything under it, and the walk goes on with the rest of the stack.
            Try
                result.AddRange(Directory.GetFiles(dir, "*.*"))
                Dim strDirectory As String

                For Each strDirectory In Directory.GetDirectories(dir)
                    stack.Push(strDirectory)
                    tmpSubDir = strDirectory
                Next
            Catch ex As Exception
            End Try
        Loop

        Return result
    End Function
    ''' <summary>
    ''' Runs ImportText under a wait cursor. On success it reports, restores the status bar and
    ''' shows the batch summary. On any exception it shows the message and removes the batch through
    ''' Delete_Batch, and the cursor is restored either way.
    ''' </summary>
    Private Sub Import()
        Try

            Me.Cursor = Cursors.WaitCursor
            ' ImportText rethrows every failure, so execution reaches the success message only
            ' when all ten files and their checks completed.
            Call ImportText()
            Me.Cursor = Cursors.Hand
            MessageBox.Show("นำเข้าข้อมูลเสร็จเรียบร้อย")
            Me.ToolStripProgressBar1.Visible = False
            ' The status text is replaced here, so sbr1 no longer holds the folder path. Another
            ' import needs a fresh node selection first.
            sbr1.Text = "นำเข้าข้อมูลเสร็จเรียบร้อยแล้ว โปรแกรมจะนำเข้าเฉพาะข้อมูลที่จะตรวจสอบเท่านั้น "
            StatusStrip1.Refresh()
            Dim ods As DataSet
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ' Reloads the summary rows for this batch with the same "1" argument that ImportText
            ' uses after each file.
            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            DisplayData(ods)
            ' Enabled only on this success path, so Button1_Click never passes a batch whose
            ' import failed.
            Button1.Enabled = True
        Catch ex As Exception
            MessageBox.Show("เกิดข้อผิดพลาดในการนำเข้าข้อมูล" & vbCrLf & ex.Message)
            ' The failed batch's rows are removed, so none stay and it can be imported again.
            clsBusinessEntity.Lc_BusinessEntity.Delete_Batch(tmpRowID)
        Finally
            ' Runs after both the success and the failure path, so the wait cursor never stays on.
            Me.Cursor = Cursors.Hand
        End Try
    End Sub
    Public Sub ImportText()
        ' Shows the progress bar and refreshes the status strip at once, because the whole import
        ' runs on the UI thread and the form does not repaint on its own until it ends.
        Me.ToolStripProgressBar1.Visible = True
        StatusStrip1.Refresh()

        Dim strArrLine() As String
        Dim ods As DataSet

        ' The folder path is captured before the status text is overwritten with per-file
        ' messages, and it is recorded with the batch header and every M_UPLOAD row.
        tmpFilename = sbr1.Text
        Dim tmpSourceSer As String
        Dim tmpSourceDiag As String
        Dim tmpSourceDrug As String
        Dim tmpSourcePers As String
        Dim tmpSourceProc As String
        Dim tmpSourceEpi As String
        Dim tmpSourceAnc As String
        Dim tmpSourceFp As String
        Dim tmpSourceMch As String
        Dim tmpSourcePp As String

        Try
            ' Each name is looked up in fileListUC and its index used on chkFileList. A name that
            ' is absent gives -1, and the array read throws into the general Catch below.
            tmpSourcePers = chkFileList(Array.IndexOf(fileListUC, "PERSON"))
            tmpSourceSer = chkFileList(Array.IndexOf(fileListUC, "SERVICE"))
            tmpSourceDiag = chkFileList(Array.IndexOf(fileListUC, "DIAG"))
            tmpSourceProc = chkFileList(Array.IndexOf(fileListUC, "PROCED"))
            tmpSourceDrug = chkFileList(Array.IndexOf(fileListUC, "DRUG"))
            tmpSourceEpi = chkFileList(Array.IndexOf(fileListUC, "EPI"))
            tmpSourceAnc = chkFileList(Array.IndexOf(fileListUC, "ANC"))
            tmpSourceFp = chkFileList(Array.IndexOf(fileListUC, "FP"))
            tmpSourceMch = chkFileList(Array.IndexOf(fileListUC, "MCH"))
            tmpSourcePp = chkFileList(Array.IndexOf(fileListUC, "PP"))


            ' Every file is read in full with Encoding.Default, the machine's ANSI code page, so
            ' non-ASCII text must be saved in that code page to come through intact. All ten are
            ' read before anything is written, so a read failure leaves the database untouched.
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
            ' The batch id is the AMOUNT value plus one; AMOUNT 41 gives batch "42", and a null
            ' AMOUNT gives "1". The Integer result is stored in the String field tmpRowID.
            Dim ods1 As DataSet = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_FILES_UPLOAD")

            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpRowID = "1"
            End If

            ' The batch header row is written once, before any file's rows. If a later file fails,
            ' Import removes this row and the rows already saved under the batch.
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_FILE_UPLOAD(tmpRowID, tmpFilename, "1", "18 แฟ้ม", Date.Now)

            'Start file Person
            sbr1.Text = "นำเข้าแฟ้ม PERSON"
            Me.StatusStrip1.Refresh()
            ods1 = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_PERSON")


            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpDataRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            ' The table returned by ImportDataTable_M_18 collects this file's rows in memory, and
            ' AdapterUpdate saves them all at once after the loop.
            DTtxt1 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_PERSON").Tables(0)
            strArrLine = fileText1.Split(ControlChars.Lf)
            ' Maximum counts every piece of the split, skipped ones included, while PerformStep
            ' runs only for loaded lines and advances by the bar's Step value.
            Me.ToolStripProgressBar1.Maximum = strArrLine.Length
            ' Lines are split on LF, and a CRLF line's carriage return is removed before the
            ' line is split into fields. Lines with no "|" at all are skipped, including the empty
            ' piece after a final newline. A line with fewer than 33 fields makes the index throw
            ' and ends the whole import. Fields past the 33rd are ignored.
            For I = 0 To strArrLine.Length - 1
                If strArrLine(I).IndexOf("|") = -1 Then
                Else
                    Dim strArrValue() As String = strArrLine(I).Replace(vbCr, "").Split("|")
                    ' The row id uses the line's index in the split text, not a count of loaded
                    ' lines, so a skipped line leaves a gap in the ids.
                    Dim strRowID As String = (I + tmpDataRowID).ToString
                    Dim str01 As String = strArrValue(0)
                    Dim str02 As String = strArrValue(1)
                    Dim str03 As String = strArrValue(2)
                    Dim str04 As String = strArrValue(3)
                    Dim str05 As String = strArrValue(4)
                    Dim str06 As String = strArrValue(5)
                    Dim str07 As String = strArrValue(6)
                    Dim str08 As String = strArrValue(7)
                    Dim str09 As String = strArrValue(8)
                    Dim str10 As String = strArrValue(9)
                    Dim str11 As String = strArrValue(10)
                    Dim str12 As String = strArrValue(11)
                    Dim str13 As String = strArrValue(12)
                    Dim str14 As String = strArrValue(13)
                    Dim str15 As String = strArrValue(14)
                    Dim str16 As String = strArrValue(15)
                    Dim str17 As String = strArrValue(16)
                    Dim str18 As String = strArrValue(17)
                    Dim str19 As String = strArrValue(18)
                    Dim str20 As String = strArrValue(19)
                    Dim str21 As String = strArrValue(20)
                    Dim str22 As String = strArrValue(21)
                    Dim str23 As String = strArrValue(22)
                    Dim str24 As String = strArrValue(23)
                    Dim str25 As String = strArrValue(24)
                    Dim str26 As String = strArrValue(25)
                    Dim str27 As String = strArrValue(26)
                    Dim str28 As String = strArrValue(27)
                    Dim str29 As String = strArrValue(28)
                    Dim str30 As String = strArrValue(29)
                    Dim str31 As String = strArrValue(30)
                    Dim str32 As String = strArrValue(31)
                    Dim str33 As String = strArrValue(32)

                    tmpError = str01 & "," & str02 & "," & str03 & "," & str04 & "," & str05 & "..."
                    ' The values are row id, 33 fields and batch id, 35 in all, in the table's
                    ' column order. With LoadOption.Upsert, a row that matches no key is added and
                    ' keeps the Added state.
                    DTtxt1.LoadDataRow(New Object() {strRowID, str01, str02, str03, str04, str05, str06, str07, str08, str09, str10 _
                    , str11, str12, str13, str14, str15, str16, str17, str18, str19, str20, str21 _
                    , str22, str23, str24, str25, str26, str27, str28, str29, str30, str31 _
                    , str32, str33, tmpRowID}, LoadOption.Upsert)
                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next
            ' Called once per file after the loop, so a throw on any line means none of this
            ' file's rows are saved. Rows from earlier files stay saved and are removed by
            ' Import's catch.
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt1)

            'Update StatusM_FILE_UPLOAD
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_PERSON", tmpRowID)

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ods = ClsBusiness.Lc_Business.countM_UPLOAD("M_PERSON", tmpRowID)
            ' The row count for this table and batch is formatted with thousands separators, then
            ' stored back into the Integer tmpAmount before it is passed to InstTables_M_UPLOAD.
            tmpAmount = CInt(ods.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            'Update M_UPLOAD
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PERSON", tmpAmount, "1", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)

            'Update STATUS
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_PERSON", tmpRowID)

            'Update Code_ID
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1101", "PCUCODE", "5", tmpRowID)
            ' Each check is given the table, an error code with a leading comma, the column and
            ' the batch id; checkDIGIT also gets a length as text, here "13" for CID. PE1140 is
            ' passed for both MSTATUS and TYPEAREA.
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1102", "CID", "13", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PERSON", ",PE1103", "PID", tmpRowID)
            ' The allowed values are passed as one quoted, comma-separated string, such as
            ' "'1','2'" for SEX.
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE1107", "SEX", "'1','2'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_PERSON", ",PE1109", "BIRTH", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE1140", "MSTATUS", "'9','1','2','3','4','5','6'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1111", "OCCUPA", "3", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PERSON", ",PE1112", "NATION", "3", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PERSON", ",PE1140", "TYPEAREA", "'0','1','2','3','4'", tmpRowID)
            ' update_CODE_ID comes after all of this table's checks, and the same order is kept
            ' for every file.
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PERSON", tmpRowID)

            ' The bar is reset so the next file's progress starts from zero.
            Me.ToolStripProgressBar1.Value = 0
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            ' lsvResult is rebuilt after every file, so the summary grows by one row per file as
            ' the import goes on.
            DisplayData(ods)
            lsvResult.Refresh()
            'End file Person

            'Start file service
            sbr1.Text = "นำเข้าแฟ้ม SERVICE"
            StatusStrip1.Refresh()
            ' The reused ods1 now holds this table's AMOUNT for the row id base; the batch id from
            ' the header step does not change.
            ods1 = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_SERVICE")
            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpDataRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt2 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_SERVICE").Tables(0)
            Dim strArrLine1() As String = fileText2.Split(ControlChars.Lf)
            Me.ToolStripProgressBar1.Maximum = strArrLine1.Length
            For I = 0 To strArrLine1.Length - 1
                If strArrLine1(I).IndexOf("|") = -1 Then
                Else
                    ' The carriage return is removed from the whole line before it is split, so
                    ' the last field is clean whatever the line ending.
                    Dim strArrValue() As String = strArrLine1(I).Replace(vbCr, "").Split("|")
                    Dim strSetRowID As String = (I + tmpDataRowID).ToString
                    Dim str01 As String = strArrValue(0)
                    Dim str02 As String = strArrValue(1)
                    Dim str09 As String = strArrValue(2)
                    Dim str11 As String = strArrValue(3)
                    Dim str12 As String = strArrValue(4)
                    Dim str13 As String = strArrValue(5)
                    Dim str14 As String = strArrValue(6)
                    Dim str15 As String = strArrValue(7)
                    Dim str16 As String = strArrValue(8)
                    Dim str17 As String = strArrValue(9)
                    Dim str03 As String = strArrValue(10)
                    Dim str04 As String = strArrValue(11)
                    Dim str05 As String = strArrValue(12)
                    Dim str06 As String = strArrValue(13)
                    Dim str07 As String = strArrValue(14)
                    Dim str08 As String = strArrValue(15)
                    Dim str18 As String = strArrValue(16)
                    Dim str19 As String = strArrValue(17)
                    Dim str20 As String = strArrValue(18)
                    Dim str21 As String = strArrValue(19)
                    Dim strCLINIC As String
                    ' CLINIC is derived from field 17 when it is not blank after trimming. Mid
                    ' takes the first three characters of the untrimmed value, so "00101" gives
                    ' "001", " 00101" gives " 00", and "01" stays "01".
                    If Not str19.Trim = "" Then
                        strCLINIC = Mid(strArrValue(17), 1, 3)
                    Else
                        strCLINIC = ""
                    End If
                    tmpError = str01 & "," & str02 & "," & str09 & "," & str11 & "," & str12 & "..."
                    ' The array restores file order 0 to 19, then adds strCLINIC and the batch
                    ' id, for 23 values. Keep this order in step with the reads above when editing
                    ' either.
                    DTtxt2.LoadDataRow(New Object() {strSetRowID, str01, str02, str09, str11, str12, str13, str14, str15, str16, str17 _
                    , str03, str04, str05, str06, str07, str08, str18, str19, str20, str21, strCLINIC, tmpRowID}, LoadOption.Upsert)
                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next
            ' From here SERVICE takes the same post-save steps as PERSON, with its own check
            ' codes.
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt2)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_SERVICE", tmpRowID)
            ods1 = ClsBusiness.Lc_Business.countM_UPLOAD("M_SERVICE", tmpRowID)
            tmpAmount = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("SERVICE", tmpAmount, "1", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_SERVICE", tmpRowID)

            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_SERVICE", ",SE1101", "PCUCODE", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1102", "PID", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1104", "SEQ", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_SERVICE", ",SE1105", "DATE_SERV", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_SERVICE", ",SE1106", "CLINIC", "5", tmpRowID)
            ' PRICE and PAY each get three checks that share one error code: checkMoney,
            ' checkMoneyDot and checkNotNull.
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_SERVICE", ",SE1120", "PRICE", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_SERVICE", ",SE1120", "PRICE", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1120", "PRICE", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_SERVICE", ",SE1121", "PAY", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_SERVICE", ",SE1121", "PAY", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_SERVICE", ",SE1121", "PAY", tmpRowID)
            ' checkREFER1 is given two columns together, the refer flag and its hospital column,
            ' plus a length of "5".
            clsBusinessEntity.Lc_BusinessEntity.checkREFER1("M_SERVICE", ",SE1126", "REFERIN", "REFINHOS", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkREFER1("M_SERVICE", ",SE1128", "REFEROUT", "REFOUHOS", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_SERVICE", ",SE1125", "REFERIN", "'0','1'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_SERVICE", ",SE1127", "REFEROUT", "'0','1'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_SERVICE", ",SE1140", "SERVICE_TYPE", "'1','2'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_SERVICE", tmpRowID)

            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            DisplayData(ods)
            lsvResult.Refresh()
            'End file service


            Me.ToolStripProgressBar1.Value = 0
            'Start file diag
            sbr1.Text = "นำเข้าแฟ้ม DIAG"
            StatusStrip1.Refresh()
            ods1 = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_DIAG")
            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpDataRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt3 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_DIAG").Tables(0)
            Dim strArrLine3() As String = fileText3.Split(ControlChars.Lf)
            Me.ToolStripProgressBar1.Maximum = strArrLine3.Length
            For I = 0 To strArrLine3.Length - 1
                If strArrLine3(I).IndexOf("|") = -1 Then
                Else
                    ' The line is split with its carriage return still in place; only the last
                    ' field has it removed below.
                    Dim strArrValue() As String = strArrLine3(I).Split("|")
                    Dim strRowID As String = (I + tmpDataRowID).ToString
                    Dim str01 As String = strArrValue(0)
                    Dim str02 As String = strArrValue(1)
                    Dim str03 As String = strArrValue(2)
                    Dim str04 As String = strArrValue(3)
                    Dim str05 As String = strArrValue(4)
                    Dim str06 As String = strArrValue(5)
                    Dim str07 As String = strArrValue(6)
                    ' DIAG, PROCED and DRUG strip the carriage return from the last field they
                    ' read; the other files strip it from the line before it is split.
                    Dim str08 As String = strArrValue(7).Replace(vbCr, "")

                    tmpError = str01 & "," & str02 & "," & str03 & "," & str04 & "," & str05 & "..."
                    ' DIAG has 8 fields, so the row holds 10 values: row id, the fields in file
                    ' order, and batch id.
                    DTtxt3.LoadDataRow(New Object() {strRowID, str01, str02, str03, str04 _
                    , str05, str06, str07, str08, tmpRowID}, LoadOption.Upsert)

                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt3)
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_DIAG", tmpRowID)
            ods1 = ClsBusiness.Lc_Business.countM_UPLOAD("M_DIAG", tmpRowID)
            tmpAmount = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("DIAG", tmpAmount, "1", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_DIAG", tmpRowID)

            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DIAG", ",DX1101", "PCUCODE", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DIAG", ",DX1102", "PID", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DIAG", ",DX1104", "SEQ", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_DIAG", ",DX1105", "DATE_SERV", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DIAG", ",DX1106", "CLINIC", "5", tmpRowID)
            ' DIAGCODE must be present, and DIAGTYPE is limited to the five listed values.
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DIAG", ",DX1130", "DIAGCODE", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_DIAG", ",DX1131", "DIAGTYPE", "'1','2','3','4','5'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_DIAG", tmpRowID)


            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            DisplayData(ods)
            lsvResult.Refresh()
            'End file diag

            Me.ToolStripProgressBar1.Value = 0
            'Start file PROCED
            sbr1.Text = "นำเข้าแฟ้ม PROCED"
            StatusStrip1.Refresh()
            ods1 = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_PROCED")
            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpDataRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt4 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_PROCED").Tables(0)
            Dim strArrLine4() As String = fileText4.Split(ControlChars.Lf)
            Me.ToolStripProgressBar1.Maximum = strArrLine4.Length
            For I = 0 To strArrLine4.Length - 1
                If strArrLine4(I).IndexOf("|") = -1 Then
                Else
                    ' PROCED has the same 8-field layout and the same carriage-return handling as
                    ' DIAG.
                    Dim strArrValue() As String = strArrLine4(I).Split("|")
                    Dim strRowID As String = (I + tmpDataRowID).ToString
                    Dim str01 As String = strArrValue(0)
                    Dim str02 As String = strArrValue(1)
                    Dim str03 As String = strArrValue(2)
                    Dim str04 As String = strArrValue(3)
                    Dim str05 As String = strArrValue(4)
                    Dim str06 As String = strArrValue(5)
                    Dim str07 As String = strArrValue(6)
                    Dim str08 As String = strArrValue(7).Replace(vbCr, "")

                    tmpError = str01 & "," & str02 & "," & str03 & "," & str04 & "," & str05 & "..."
                    DTtxt4.LoadDataRow(New Object() {strRowID, str01, str02, str03, str04 _
                    , str05, str06, str07, str08, tmpRowID}, LoadOption.Upsert)
                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt4)

            'Update StatusM_FILE_UPLOAD
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_PROCED", tmpRowID)

            ods1 = ClsBusiness.Lc_Business.countM_UPLOAD("M_PROCED", tmpRowID)
            tmpAmount = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PROCED", tmpAmount, "1", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_PROCED", tmpRowID)

            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PROCED", ",PX1101", "PCUCODE", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PROCED", ",PX1102", "PID", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PROCED", ",PX1104", "SEQ", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_PROCED", ",PX1105", "DATE_SERV", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PROCED", ",PX1106", "CLINIC", "5", tmpRowID)
            ' The PROCED column itself must be present; its other checks match the DIAG ones.
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PROCED", ",PX1130", "PROCED", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PROCED", tmpRowID)

            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            DisplayData(ods)
            lsvResult.Refresh()

            'End file PROCED

            Me.ToolStripProgressBar1.Value = 0
            'Start file DRUG
            sbr1.Text = "นำเข้าแฟ้ม DRUG"
            StatusStrip1.Refresh()
            ods1 = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_DRUG")
            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpDataRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt5 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_DRUG").Tables(0)
            Dim strArrLine5() As String = fileText5.Split(ControlChars.Lf)
            Me.ToolStripProgressBar1.Maximum = strArrLine5.Length
            For I = 0 To strArrLine5.Length - 1
                If strArrLine5(I).IndexOf("|") = -1 Then
                Else
                    ' DRUG reads 14 fields and strips the carriage return only from the last of
                    ' them.
                    Dim strArrValue() As String = strArrLine5(I).Split("|")
                    Dim strRowID As String = (I + tmpDataRowID).ToString
                    Dim str01 As String = strArrValue(0)
                    Dim str02 As String = strArrValue(1)
                    ' The variable names do not follow field positions. str11 to str14 hold fields
                    ' 2 to 5, and str03 to str10 hold fields 6 to 13.
                    Dim str11 As String = strArrValue(2)
                    Dim str12 As String = strArrValue(3)
                    Dim str13 As String = strArrValue(4)
                    Dim str14 As String = strArrValue(5)
                    Dim str03 As String = strArrValue(6)
                    Dim str04 As String = strArrValue(7)
                    Dim str05 As String = strArrValue(8)
                    Dim str06 As String = strArrValue(9)
                    Dim str07 As String = strArrValue(10)
                    Dim str08 As String = strArrValue(11)
                    Dim str09 As String = strArrValue(12)
                    Dim str10 As String = strArrValue(13).Replace(vbCr, "")

                    tmpError = str01 & "," & str02 & "," & str11 & "," & str12 & "," & str13 & "..."
                    ' The array lists the values in file order, fields 0 to 13, between the row id
                    ' and the batch id, for 16 values. Keep the names and the order in step when
                    ' editing either.
                    DTtxt5.LoadDataRow(New Object() {strRowID, str01, str02, str11, str12, str13, str14, str03, str04, str05 _
                        , str06, str07, str08, str09, str10, tmpRowID}, LoadOption.Upsert)
                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt5)

            'Update StatusM_FILE_UPLOAD
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_DRUG", tmpRowID)

            ods1 = ClsBusiness.Lc_Business.countM_UPLOAD("M_DRUG", tmpRowID)
            tmpAmount = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("DRUG", tmpAmount, "1", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_DRUG", tmpRowID)

            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DRUG", ",RX1101", "PCUCODE", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DRUG", ",RX1102", "PID", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DRUG", ",RX1104", "SEQ", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_DRUG", ",RX1105", "DATE_SERV", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DRUG", ",RX1106", "CLINIC", "5", tmpRowID)
            ' DRUGPRIC and DRUGCOST each get checkMoney and checkMoneyDot under their own codes.
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_DRUG", ",RX1120", "DRUGPRIC", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_DRUG", ",RX1121", "DRUGCOST", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_DRUG", ",RX1120", "DRUGPRIC", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkMoneyDot("M_DRUG", ",RX1121", "DRUGCOST", tmpRowID)
            ' DIDSTD is checked with a length of "24", the longest length passed in this import.
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_DRUG", ",RX1130", "DIDSTD", "24", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_DRUG", ",RX1131", "AMOUNT", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_DRUG", tmpRowID)

            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            DisplayData(ods)
            lsvResult.Refresh()

            'End file DRUG

            Me.ToolStripProgressBar1.Value = 0
            'Start file EPI
            sbr1.Text = "นำเข้าแฟ้ม EPI"
            StatusStrip1.Refresh()
            ods1 = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_EPI")
            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpDataRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt6 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_EPI").Tables(0)
            Dim strArrLine6() As String = fileText6.Split(ControlChars.Lf)
            Me.ToolStripProgressBar1.Maximum = strArrLine6.Length
            For I = 0 To strArrLine6.Length - 1
                If strArrLine6(I).IndexOf("|") = -1 Then
                Else
                    ' EPI strips the carriage return from the whole line, like PERSON and SERVICE.
                    Dim strArrValue() As String = strArrLine6(I).Replace(vbCr, "").Split("|")
                    Dim strRowID As String = (I + tmpDataRowID).ToString
                    Dim str01 As String = strArrValue(0)
                    Dim str02 As String = strArrValue(1)
                    Dim str03 As String = strArrValue(2)
                    Dim str04 As String = strArrValue(3)
                    Dim str05 As String = strArrValue(4)
                    Dim str06 As String = strArrValue(5)
                    Dim str07 As String = strArrValue(6)

                    tmpError = str01 & "," & str02 & "," & str03 & "," & str04 & "," & str05 & "..."
                    ' 7 fields plus the row id and batch id make 9 values.
                    DTtxt6.LoadDataRow(New Object() {strRowID, str01, str02, str03, str04, str05, str06, str07, tmpRowID}, LoadOption.Upsert)
                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt6)

            'Update StatusM_FILE_UPLOAD

            clsBusinessEntity.Lc_BusinessEntity.update_table("M_EPI", tmpRowID)

            ods1 = ClsBusiness.Lc_Business.countM_UPLOAD("M_EPI", tmpRowID)
            tmpAmount = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("EPI", tmpAmount, "1", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_EPI", tmpRowID)

            ' EPI requires PID, SEQ, VCCTYPE and VCCPLACE and checks DATE_SERV; it has no
            ' value-list check.
            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_EPI", ",EP3101", "PCUCODE", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3102", "PID", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3104", "SEQ", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_EPI", ",EP3105", "DATE_SERV", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3130", "VCCTYPE", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_EPI", ",EP3131", "VCCPLACE", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_EPI", tmpRowID)

            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            DisplayData(ods)
            lsvResult.Refresh()
            'End file EPI

            Me.ToolStripProgressBar1.Value = 0
            'Start file ANC
            sbr1.Text = "นำเข้าแฟ้ม ANC"
            StatusStrip1.Refresh()
            ods1 = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_ANC")
            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpDataRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt7 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_ANC").Tables(0)
            Dim strArrLine7() As String = fileText7.Split(ControlChars.Lf)
            Me.ToolStripProgressBar1.Maximum = strArrLine7.Length
            For I = 0 To strArrLine7.Length - 1
                If strArrLine7(I).IndexOf("|") = -1 Then
                Else
                    ' ANC reads 10 fields, which with the row id and batch id make 12 values.
                    Dim strArrValue() As String = strArrLine7(I).Replace(vbCr, "").Split("|")
                    Dim strRowID As String = (I + tmpDataRowID).ToString
                    Dim str01 As String = strArrValue(0)
                    Dim str02 As String = strArrValue(1)
                    Dim str03 As String = strArrValue(2)
                    Dim str04 As String = strArrValue(3)
                    Dim str05 As String = strArrValue(4)
                    Dim str06 As String = strArrValue(5)
                    Dim str07 As String = strArrValue(6)
                    Dim str08 As String = strArrValue(7)
                    Dim str09 As String = strArrValue(8)
                    Dim str10 As String = strArrValue(9)

                    tmpError = str01 & "," & str02 & "," & str03 & "," & str04 & "," & str05 & "..."
                    DTtxt7.LoadDataRow(New Object() {strRowID, str01, str02, str03, str04, str05, str06, str07, str08, str09 _
                    , str10, tmpRowID}, LoadOption.Upsert)
                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt7)

            'Update StatusM_FILE_UPLOAD
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_ANC", tmpRowID)

            ods1 = ClsBusiness.Lc_Business.countM_UPLOAD("M_ANC", tmpRowID)
            tmpAmount = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("ANC", tmpAmount, "1", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_ANC", tmpRowID)

            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_ANC", ",AN3101", "PCUCODE", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3103", "PID", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3104", "SEQ", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_ANC", ",AN3105", "DATE_SERV", tmpRowID)
            ' APLACE and GA must be present, and ANCRES is limited to "1" or "2".
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3131", "APLACE", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_ANC", ",AN3141", "GA", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_ANC", ",AN3142", "ANCRES", "'1','2'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_ANC", tmpRowID)

            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            DisplayData(ods)
            lsvResult.Refresh()
            'End file ANC

            Me.ToolStripProgressBar1.Value = 0
            'Start file FP
            sbr1.Text = "นำเข้าแฟ้ม FP"
            StatusStrip1.Refresh()
            ods1 = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_FP")
            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpDataRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt8 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_FP").Tables(0)
            Dim strArrLine8() As String = fileText8.Split(ControlChars.Lf)
            Me.ToolStripProgressBar1.Maximum = strArrLine8.Length
            For I = 0 To strArrLine8.Length - 1
                If strArrLine8(I).IndexOf("|") = -1 Then
                Else
                    ' FP reads 9 fields, giving 11 values with the row id and batch id.
                    Dim strArrValue() As String = strArrLine8(I).Replace(vbCr, "").Split("|")
                    Dim strRowID As String = (I + tmpDataRowID).ToString
                    Dim str01 As String = strArrValue(0)
                    Dim str02 As String = strArrValue(1)
                    Dim str03 As String = strArrValue(2)
                    Dim str04 As String = strArrValue(3)
                    Dim str05 As String = strArrValue(4)
                    Dim str06 As String = strArrValue(5)
                    Dim str07 As String = strArrValue(6)
                    Dim str08 As String = strArrValue(7)
                    Dim str09 As String = strArrValue(8)
                    tmpError = str01 & "," & str02 & "," & str03 & "," & str04 & "," & str05 & "..."
                    DTtxt8.LoadDataRow(New Object() {strRowID, str01, str02, str03, str04, str05, str06, str07, str08, str09 _
                    , tmpRowID}, LoadOption.Upsert)
                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt8)

            'Update StatusM_FILE_UPLOAD
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_FP", tmpRowID)

            ods1 = ClsBusiness.Lc_Business.countM_UPLOAD("M_FP", tmpRowID)
            tmpAmount = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("FP", tmpAmount, "1", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_FP", tmpRowID)

            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_FP", ",FP3101", "PCUCODE", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_FP", ",FP3103", "PID", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_FP", ",FP3104", "SEQ", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_FP", ",FP3105", "DATE_SERV", tmpRowID)
            ' FPTYPE is limited to the seven values "1" to "7".
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_FP", ",FP3130", "FPTYPE", "'1','2','3','4','5','6','7'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_FP", ",FP3131", "FPPLACE", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_FP", tmpRowID)

            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            DisplayData(ods)
            lsvResult.Refresh()
            'End file FP

            Me.ToolStripProgressBar1.Value = 0
            'Start file PP
            sbr1.Text = "นำเข้าแฟ้ม PP"
            StatusStrip1.Refresh()
            ods1 = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_PP")
            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpDataRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt9 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_PP").Tables(0)
            Dim strArrLine9() As String = fileText9.Split(ControlChars.Lf)
            Me.ToolStripProgressBar1.Maximum = strArrLine9.Length
            For I = 0 To strArrLine9.Length - 1
                If strArrLine9(I).IndexOf("|") = -1 Then
                Else
                    ' PP reads 17 fields, giving 19 values with the row id and batch id.
                    Dim strArrValue() As String = strArrLine9(I).Replace(vbCr, "").Split("|")
                    Dim strRowID As String = (I + tmpDataRowID).ToString
                    Dim str01 As String = strArrValue(0)
                    Dim str02 As String = strArrValue(1)
                    Dim str03 As String = strArrValue(2)
                    Dim str04 As String = strArrValue(3)
                    Dim str05 As String = strArrValue(4)
                    Dim str06 As String = strArrValue(5)
                    Dim str07 As String = strArrValue(6)

                    Dim str08 As String = strArrValue(7)
                    Dim str09 As String = strArrValue(8)

                    Dim str10 As String = strArrValue(9)
                    Dim str11 As String = strArrValue(10)
                    Dim str12 As String = strArrValue(11)
                    Dim str13 As String = strArrValue(12)
                    Dim str14 As String = strArrValue(13)
                    Dim str15 As String = strArrValue(14)
                    Dim str16 As String = strArrValue(15)
                    Dim str17 As String = strArrValue(16)

                    tmpError = str01 & "," & str02 & "," & str03 & "," & str04 & "," & str05 & "..."
                    DTtxt9.LoadDataRow(New Object() {strRowID, str01, str02, str03, str04 _
                    , str05, str06, str07, str08, str09, str10 _
                    , str11, str12, str13, str14, str15 _
                    , str16, str17, tmpRowID}, LoadOption.Upsert)
                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt9)

            'Update StatusM_FILE_UPLOAD
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_PP", tmpRowID)

            ods1 = ClsBusiness.Lc_Business.countM_UPLOAD("M_PP", tmpRowID)
            tmpAmount = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")

            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PP", tmpAmount, "1", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_PP", tmpRowID)

            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_PP", ",PP3101", "PCUCODE", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP3103", "PID", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP3140", "BWEIGHT", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_PP", ",PP3143", "GRAVIDA", tmpRowID)
            ' GRAVIDA gets checkNotNull, checkValue and checkMoney, all with the same code; MCH
            ' repeats these three for its own GRAVIDA column.
            clsBusinessEntity.Lc_BusinessEntity.checkValue("M_PP", ",PP3143", "GRAVIDA", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_PP", ",PP3143", "GRAVIDA", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3144", "BPLACE", "'1','2','3','4','5'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3145", "BTYPE", "'1','2','3','4','5'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3146", "BDOCTOR", "'1','2','3','4','5'", tmpRowID)
            ' The three BCARE columns use checkDate2 instead of the checkDate used for service
            ' dates.
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_PP", ",PP3148", "BCARE1", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_PP", ",PP3149", "BCARE2", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_PP", ",PP3150", "BCARE3", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_PP", ",PP3151", "BCRES", "'1','2'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_PP", tmpRowID)


            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            DisplayData(ods)
            lsvResult.Refresh()
            'End file PP

            Me.ToolStripProgressBar1.Value = 0
            'Start file MCH
            sbr1.Text = "นำเข้าแฟ้ม MCH"
            StatusStrip1.Refresh()
            ods1 = ClsBusiness.Lc_Business.countM_FILE_UPLOAD("M_MCH")
            If IsDBNull(ods1.Tables(0).Rows(0).Item("AMOUNT")) = False Then
                tmpDataRowID = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")) + 1
            Else
                tmpDataRowID = 0
            End If

            DTtxt10 = ClsBusiness.Lc_Business.ImportDataTable_M_18("M_MCH").Tables(0)
            Dim strArrLine10() As String = fileText10.Split(ControlChars.Lf)
            Me.ToolStripProgressBar1.Maximum = strArrLine10.Length
            For I = 0 To strArrLine10.Length - 1
                If strArrLine10(I).IndexOf("|") = -1 Then
                Else
                    ' MCH is the widest file after PERSON: 28 fields, read from index 0 to 27.
                    Dim strArrValue() As String = strArrLine10(I).Replace(vbCr, "").Split("|")
                    Dim strRowID As String = (I + tmpDataRowID).ToString
                    Dim str01 As String = strArrValue(0)
                    Dim str02 As String = strArrValue(1)
                    ' str18 holds field 2 and str19 holds field 18, so the names do not follow
                    ' positions, but the values still run in file order.
                    Dim str18 As String = strArrValue(2)
                    Dim str03 As String = strArrValue(3)
                    Dim str04 As String = strArrValue(4)
                    Dim str05 As String = strArrValue(5)
                    Dim str06 As String = strArrValue(6)
                    Dim str07 As String = strArrValue(7)
                    Dim str08 As String = strArrValue(8)
                    Dim str09 As String = strArrValue(9)
                    Dim str10 As String = strArrValue(10)
                    Dim str11 As String = strArrValue(11)
                    Dim str12 As String = strArrValue(12)
                    Dim str13 As String = strArrValue(13)
                    Dim str14 As String = strArrValue(14)
                    Dim str15 As String = strArrValue(15)
                    Dim str16 As String = strArrValue(16)
                    Dim str17 As String = strArrValue(17)
                    Dim str19 As String = strArrValue(18)
                    Dim str20 As String = strArrValue(19)
                    Dim str21 As String = strArrValue(20)

                    Dim str22 As String = strArrValue(21)
                    Dim str23 As String = strArrValue(22)
                    Dim str24 As String = strArrValue(23)
                    Dim str25 As String = strArrValue(24)
                    Dim str26 As String = strArrValue(25)
                    Dim str27 As String = strArrValue(26)
                    Dim str28 As String = strArrValue(27)

                    tmpError = str01 & "," & str02 & "," & str18 & "," & str03 & "," & str04 & "..."
                    ' The values run in file order, fields 0 to 27, between the row id and the
                    ' batch id, 30 values in all.
                    DTtxt10.LoadDataRow(New Object() {strRowID, str01, str02, str18, str03, str04 _
                    , str05, str06, str07, str08, str09 _
                    , str10, str11, str12, str13, str14 _
                    , str15, str16, str17, str19, str20 _
                    , str21, str22, str23, str24, str25 _
                    , str26, str27, str28, tmpRowID}, LoadOption.Upsert)


                    Me.ToolStripProgressBar1.PerformStep()
                End If
            Next
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt10)

            'Update StatusM_FILE_UPLOAD
            clsBusinessEntity.Lc_BusinessEntity.update_table("M_MCH", tmpRowID)

            ods1 = ClsBusiness.Lc_Business.countM_UPLOAD("M_MCH", tmpRowID)
            tmpAmount = CInt(ods1.Tables(0).Rows(0).Item("AMOUNT")).ToString("#,##0")
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("MCH", tmpAmount, "1", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.update_status("M_MCH", tmpRowID)

            clsBusinessEntity.Lc_BusinessEntity.checkDIGIT("M_MCH", ",MC3101", "PCUCODE", "5", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC3103", "PID", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC3143", "GRAVIDA", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkValue("M_MCH", ",MC3143", "GRAVIDA", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkMoney("M_MCH", ",MC3143", "GRAVIDA", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_MCH", ",MCP3144", "LMP", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_MCH", ",MCP3145", "EDC", tmpRowID)
            ' VDRL_RS, HB_RS and THALASS share the value list "1", "2", "8", "9".
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3146", "VDRL_RS", "'1','2','8','9'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3147", "HB_RS", "'1','2','8','9'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3148", "THALASS", "'1','2','8','9'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3149", "DENTAL", "'0','1'", tmpRowID)
            '------------------------------ มีให้ขอไม่ว่างด้วย
            clsBusinessEntity.Lc_BusinessEntity.checkNotNull("M_MCH", ",MC3150", "TCARIES", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3151", "TARTAR", "'0','1','8'", tmpRowID)
            '------------------------------ ยกเว้น (0,1,8)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3152", "GUMINF", "'0','1','8'", tmpRowID)
            '------------------------------ ยกเว้น (0,1,8)
            clsBusinessEntity.Lc_BusinessEntity.checkDate("M_MCH", ",MCP3153", "BDATE", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3154", "BPLACE", "'1','2','3','4','5'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3155", "BTYPE", "'1','2','3','4','5'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3156", "BDOCTOR", "'1','2','3','4','5'", tmpRowID)
            ' The PPCARE columns use checkDate2, like the BCARE columns in PP.
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_MCH", ",MC3157", "PPCARE1", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_MCH", ",MC3158", "PPCARE2", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkDate2("M_MCH", ",MC3159", "PPCARE3", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.checkNotInValue("M_MCH", ",MC3160", "PPRES", "'1','2'", tmpRowID)
            clsBusinessEntity.Lc_BusinessEntity.update_CODE_ID("M_MCH", tmpRowID)

            ods = ClsBusiness.Lc_Business.SelectM_UPLOAD("1", tmpRowID)
            DisplayData(ods)
            lsvResult.Refresh()

            'End file MCH

            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("PROCED", "0", "A", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            ' With the PROCED call just above, three more M_UPLOAD rows are written after all ten
            ' files: PROCED, DRUG and REFER. Each has an amount of "0" and "A" where each file's
            ' own row used "1".
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("DRUG", "0", "A", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
            clsBusinessEntity.Lc_BusinessEntity.InstTables_M_UPLOAD("REFER", "0", "A", "18 แฟ้ม", tmpRowID, tmpFilename, Date.Now)
        Catch fe As FileNotFoundException
            ' A missing file is rethrown untouched without a dialog here, and Import shows its
            ' message once.
            Throw
        Catch ex As Exception
            ' Any other error is shown here in parentheses and then rethrown, so Import shows it a
            ' second time and removes the batch.
            MessageBox.Show("(" & ex.Message & ")")
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds lsvResult from the first table of the given data set, one row per upload record,
    ''' and shades every other row.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)
        Dim dr As DataRow = Nothing
        Try
            lsvResult.Items.Clear()

            For I = 0 To ds.Tables(0).Rows.Count - 1
                dr = ds.Tables(0).Rows(I)

                ' Reads FILENAME, AMOUNT, TYPE_DESC and DATE_SEND, matching the four columns added
                ' in frmImport18_Load.
                Dim lvi As ListViewItem = lsvResult.Items.Add(dr("FILENAME"))
                ' AMOUNT is shown with thousands separators, so 12345 becomes "12,345".
                lvi.SubItems.Add(CInt(dr("AMOUNT")).ToString("#,##0"))
                lvi.SubItems.Add(dr("TYPE_DESC"))
                lvi.SubItems.Add(dr("DATE_SEND"))

                ' Rows at even indexes 0, 2, 4 and so on get the MintCream background, which gives
                ' the list a striped look.
                If lvi.Index Mod 2 = 0 Then
                    lvi.BackColor = Color.MintCream
                End If
            Next
        Catch ex As Exception
            ' On an error the list keeps whatever rows were added before it, and the message
            ' appears under the title "Error002".
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The batch id is handed over through mdConfig.tmpFilenameSend before frmChk18 opens.
        ' ShowDialog blocks until that form closes, and then this form closes as well.
        mdConfig.tmpFilenameSend = tmpRowID
        Dim frm As New frmChk18
        frm.ShowDialog()
        Me.Close()
    End Sub
End Class

Imports System.IO

Public Class frmL_Drug
    ''' <summary>
    ''' chkFileList holds full paths of the .txt files found in the Import folder, and fileListUC
    ''' holds, at the same index, each file's name without extension in upper case, so an index
    ''' found by name in one array picks the path in the other.
    ''' </summary>
    Dim chkFileList() As String
    Dim fileListUC() As String
    ''' <summary>
    ''' Row count read back from the database after an import; shown in the completion message and
    ''' in lblAmount.
    ''' </summary>
    Dim tmpAmount As Integer
    Dim fileText1 As String
    Dim DTtxt1 As DataTable

#Region "LOAD"
    ''' <summary>
    ''' Builds seven columns whose order matches DisplayData: the item text is STD_CODE, then six
    ''' subitems in the order TRADENAME, DRUGNAME, STRENGTH, DGDSFNM, UNIT, COMP.
    ''' </summary>
    Private Sub frmL_Drug_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolStripProgressBar1.Visible = False
        sbr1.Visible = False

        With ListView1
            .Columns.Add("รหัสยา", 200, HorizontalAlignment.Center)
            .Columns.Add("ชื่อการค้า ", 300, HorizontalAlignment.Left)
            .Columns.Add("ชื่อยา ", 300, HorizontalAlignment.Left)
            .Columns.Add("ขนาดยา ", 200, HorizontalAlignment.Left)
            .Columns.Add("รูปแบบยา ", 150, HorizontalAlignment.Left)
            .Columns.Add("หน่วย ", 80, HorizontalAlignment.Left)
            .Columns.Add("ผู้ผลิต ", 300, HorizontalAlignment.Left)

        End With

        ListView1.View = View.Details
        ListView1.GridLines = True

    End Sub

    ''' <summary>
    ''' Refills ListView1 from the first table of ds: one item per row, text from STD_CODE, and each
    ''' of the six other columns shown as "-" when it is DBNull.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)
        Dim row As DataRow
        Dim drL As ListViewItem

        Cursor.Current = Cursors.WaitCursor

        Try
            ListView1.Items.Clear()

            ' Repainting is held back until EndUpdate, so adding many rows does not redraw the
            ' list each time.
            ListView1.BeginUpdate()

            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

                row = ds.Tables(0).Rows(i)
                drL = ListView1.Items.Add(row("STD_CODE"))

                If Not IsDBNull(row("TRADENAME")) Then
                    drL.SubItems.Add(row("TRADENAME"))
                Else
                    drL.SubItems.Add("-")
                End If

                If Not IsDBNull(row("DRUGNAME")) Then
                    drL.SubItems.Add(row("DRUGNAME"))
                Else
                    drL.SubItems.Add("-")
                End If


                If Not IsDBNull(row("STRENGTH")) Then
                    drL.SubItems.Add(row("STRENGTH"))
                Else
                    drL.SubItems.Add("-")
                End If
                If Not IsDBNull(row("DGDSFNM")) Then
                    drL.SubItems.Add(row("DGDSFNM"))
                Else
                    drL.SubItems.Add("-")
                End If

                If Not IsDBNull(row("UNIT")) Then
                    drL.SubItems.Add(row("UNIT"))
                Else
                    drL.SubItems.Add("-")
                End If


                If Not IsDBNull(row("COMP")) Then
                    drL.SubItems.Add(row("COMP"))
                Else
                    drL.SubItems.Add("-")
                End If


                ' Rows at index 0, 2, 4 and so on get an Ivory background, so every other row is
                ' shaded starting with the first.
                If (drL.Index Mod 2 = 0) Then drL.BackColor = Color.Ivory

            Next i

            ListView1.EndUpdate()

        Catch ex As Exception
            ' The method returns from here, so the cursor reset at its end does not run on this
            ' path.
            MessageBox.Show(ex.Message(), "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Cursor.Current = Cursors.Default

    End Sub

#End Region

#Region "Button"

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        Dim dsL As DataSet
        ' Backslashes and single quotes are doubled so the text can sit inside the quoted LIKE
        ' patterns; for example O'Neil becomes O''Neil.
        Dim keySearch As String = txtSearch.Text.Replace("\", "\\").Replace("'", "''")

        Call clsDataAccess.Lc_DataAcc.getDB_Conn()

        ' A row matches when the text appears anywhere in either the code or the trade name; an
        ' empty search gives '%%', which matches every non-null value.
        dsL = ClsBusiness.Lc_Business.SelectL_TABLE("L_DRUGS", "WHERE STD_CODE LIKE '%" & keySearch & "%' OR TRADENAME LIKE '%" & keySearch & "%'")
        DisplayData(dsL)
        ' The count is formatted with a thousands separator, so 12345 shows as 12,345.
        lblAmount.Text = "จำนวนข้อมูล " & dsL.Tables(0).Rows.Count.ToString("#,##0") & " รายการ"
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInput.Click
        Dim fileDialog As New OpenFileDialog()

        sbr1.Visible = True
        'Set filter options and filter index.
        fileDialog.InitialDirectory = "c:\"
        fileDialog.Filter = "zip files (*.zip)|*.zip|All files (*.*)|*.*"
        fileDialog.FilterIndex = 1
        fileDialog.RestoreDirectory = True

        ' The chosen path is kept in sbr1.Text and read back from there as the archive to extract.
        If fileDialog.ShowDialog() = DialogResult.OK Then
            sbr1.Text = fileDialog.FileName
        Else
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        Try
        ' Either way the Import folder ends up empty before extraction, so files from an earlier
        ' archive cannot be picked up.
        If Not Directory.Exists(Application.StartupPath & "\Import") Then
            Directory.CreateDirectory(Application.StartupPath & "\Import")

            ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
        Else

            Directory.Delete(Application.StartupPath & "\Import", True)
            Directory.CreateDirectory(Application.StartupPath & "\Import")

            ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")

        End If


            ' Only .txt files directly in the Import folder are checked first.
            chkFileList = Directory.GetFiles(Application.StartupPath & "\Import", "*.txt")

            fileListUC = chkFileList.Clone()

            For i As Integer = 0 To fileListUC.Length - 1
                ' For example, a path ending in \Import\drugs.txt becomes DRUGS.
                fileListUC(i) = Path.GetFileNameWithoutExtension(chkFileList(i)).ToUpper

            Next


            ' When the archive keeps its files in a subfolder, no DRUGS appears at the top level,
            ' so both arrays are rebuilt from a search of all subfolders.
            If Array.IndexOf(fileListUC, "DRUGS") = -1 Then
                chkFileList = GetFilesRecursive(Application.StartupPath & "\Import").ToArray()

                fileListUC = chkFileList.Clone()

                For i As Integer = 0 To fileListUC.Length - 1
                    fileListUC(i) = Path.GetFileNameWithoutExtension(chkFileList(i)).ToUpper

                Next
            End If

            ' If DRUGS is still missing, the user is told and nothing is imported.
            If Array.IndexOf(fileListUC, "DRUGS") = -1 Then
                MsgBox("ไฟล์ไม่ครบ ขาดไฟล์ DRUGS")
                Exit Sub
            Else

                Import()
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Runs ImportText, reports the imported count, hides the progress display and reloads the
    ''' whole L_DRUGS table into the list.
    ''' </summary>
    Private Sub Import()
        Try

            Me.Cursor = Cursors.WaitCursor
            ' ImportText rethrows most errors, which land in the Catch below, so the success
            ' message and the reload are skipped.
            ImportText()

            Me.Cursor = Cursors.Hand

            MessageBox.Show("นำเข้าข้อมูลเสร็จเรียบร้อย จำนวน " & tmpAmount.ToString("#,##0") & " รายการ")
            ToolStripProgressBar1.Visible = False
            sbr1.Visible = False
            StatusStrip1.Refresh()

            Dim dsExL As DataSet

            Call clsDataAccess.Lc_DataAcc.getDB_Conn()
            ' An empty condition selects every row of L_DRUGS.
            dsExL = ClsBusiness.Lc_Business.SelectL_TABLE("L_DRUGS", "")
            DisplayData(dsExL)
            ' The label uses the count read by ImportText, not the row count of dsExL.
            lblAmount.Text = "จำนวนข้อมูล " & tmpAmount.ToString("#,##0") & " รายการ"

        Catch ex As Exception
            MessageBox.Show("เกิดข้อผิดพลาดในการนำเข้าข้อมูล" & vbCrLf & ex.Message)
            Exit Sub
        Finally
            Me.Cursor = Cursors.Hand

        End Try
    End Sub

    Sub ImportText()
        ToolStripProgressBar1.Visible = True
        StatusStrip1.Refresh()

        Try
            Dim fileName As String
            Dim UNIT As String
            Dim STD_CODE As String
            Dim TRADENAME As String
            Dim DRUGNAME As String
            Dim STRENGTH As String
            Dim DGDSFNM As String
            Dim COMP As String

            Dim ds As DataSet


            ' Precondition: DRUGS is present in fileListUC, which cmdInput_Click checks before
            ' calling Import.
            fileName = chkFileList(Array.IndexOf(fileListUC, "DRUGS"))

            ' Encoding.Default reads the file with the system's ANSI code page.
            fileText1 = My.Computer.FileSystem.ReadAllText _
           (fileName, System.Text.Encoding.Default)

            ' The table is emptied before any line is parsed, so rows present before the import
            ' are not kept.
            Call clsBusinessEntity.Lc_BusinessEntity.Delete_table_all("L_DRUGS")

            sbr1.Text = "นำเข้าข้อมูลยา"
            StatusStrip1.Refresh()
            DTtxt1 = ClsBusiness.Lc_Business.ImportDataTable_M_18("L_DRUGS").Tables(0)
            ' Carriage returns are removed and the text is split on line feeds, so CRLF and LF
            ' files both give one entry per line; a trailing newline gives a final empty entry.
            Dim lines() As String = fileText1.Replace(vbCr, "").Split(vbLf)

            ' The maximum counts every line, including those skipped below.
            ToolStripProgressBar1.Maximum = lines.Length

            For i As Integer = 0 To lines.Length - 1
                ' Lines with fewer than seven pipe-separated fields, such as empty lines, are
                ' skipped; fields after the seventh are ignored.
                If lines(i).Split("|").Length < 7 Then
                Else
                    Dim values() As String = lines(i).Split("|")
                    ' Fields are taken by position: for "A|B|C|D|E|F|G", UNIT is E and DGDSFNM is
                    ' F.
                    STD_CODE = values(0)
                    TRADENAME = values(1)
                    DRUGNAME = values(2)
                    STRENGTH = values(3)
                    UNIT = values(4)
                    DGDSFNM = values(5)
                    COMP = values(6)

                    ' LoadDataRow assigns values to columns by position, so this array order must
                    ' match DTtxt1's column order; with Upsert a row whose primary key matches is
                    ' updated if the table defines a key, otherwise a row is added.
                    DTtxt1.LoadDataRow(New String() {STD_CODE, TRADENAME, DRUGNAME, STRENGTH, UNIT, DGDSFNM, COMP}, LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()

                End If
            Next


            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt1)
            clsBusinessEntity.Lc_BusinessEntity.updateL_table("L_DRUGS", "STD_CODE = 'STD_CODE'")


            Call clsDataAccess.Lc_DataAcc.getDB_Conn()
            ds = ClsBusiness.Lc_Business.countM_UPLOAD("L_DRUGS", "")

            ' tmpAmount comes from the AMOUNT column of the first row the count query returns.
            tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT"))


        Catch ex As FileNotFoundException

        Catch ex As Exception

            ' Other errors are shown here and then rethrown, so Import's Catch shows a second
            ' message.
            MessageBox.Show("(" & ex.Message & ")")
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the folder tree with an explicit stack instead of recursion and returns the .txt files
    ''' of initial and all its subfolders; a folder whose listing throws is skipped along with
    ''' everything below it.
    ''' </summary>
    Private Function GetFilesRecursive(ByVal initial As String) As List(Of String)
        Dim result As New List(Of String)
        Dim stack As New Stack(Of String)
        stack.Push(initial)

        Do While (stack.Count > 0)
            Dim dir As String = stack.Pop
            Try

                result.AddRange(Directory.GetFiles(dir, "*.txt"))

                For Each strPath As String In Directory.GetDirectories(dir)
                    stack.Push(strPath)


                Next
            Catch ex As Exception

            End Try
        Loop

        Return result
    End Function

#End Region

End Class

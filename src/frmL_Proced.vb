Imports System.IO
''' <summary>
''' Lets the user search code and description rows in a ListView, and replace that table's contents
''' from a zip archive. The import button extracts the chosen zip into an Import folder under the
''' startup path. It then looks for a text file whose base name is ICD9_OP, first at the top level
''' and then in subfolders, and calls Import. Import runs ImportText, reports the result and reloads
''' the list. chkFileList and fileListUC are filled by the button handler and read by ImportText, so
''' ImportText depends on that handler having run first. tmpAmount carries the row count from
''' ImportText back to Import.
''' </summary>
Public Class frmL_Proced
    ''' <summary>
    ''' Full paths of the .txt files found, in the same order as fileListUC.
    ''' </summary>
    Dim chkFileList() As String
    ''' <summary>
    ''' Upper-cased base names, so the index Array.IndexOf finds for "ICD9_OP" also picks the
    ''' matching path in chkFileList.
    ''' </summary>
    Dim fileListUC() As String
    Dim tmpAmount As Integer
    Dim fileText1 As String
    Dim DTtxt1 As DataTable

    Private Sub frmL_Proced_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolStripProgressBar1.Visible = False
        sbr1.Visible = False

        With ListView1
            .Columns.Add("รหัส", 80, HorizontalAlignment.Center)
            .Columns.Add("คำอธิบาย ", 500, HorizontalAlignment.Left)
        End With

        ListView1.View = View.Details
        ListView1.GridLines = True
    End Sub
    ''' <summary>
    ''' Fills both columns from the first table of ds, showing "-" for a null DESC_R and shading
    ''' even-indexed rows Ivory so the rows alternate. On an error the message is shown and the
    ''' method returns before the cursor is reset.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)
        Cursor.Current = Cursors.WaitCursor
        Try
            ListView1.Items.Clear()
            ListView1.BeginUpdate()
            Dim row As DataRow
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                row = ds.Tables(0).Rows(i)
                Dim _lv As ListViewItem = ListView1.Items.Add(row("CODE"))
                If Not IsDBNull(row("DESC_R")) Then
                    _lv.SubItems.Add(row("DESC_R"))
                Else
                    _lv.SubItems.Add("-")
                End If
                If _lv.Index Mod 2 = 0 Then
                    _lv.BackColor = Color.Ivory
                End If
            Next
            ListView1.EndUpdate()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Cursor.Current = Cursors.Default
    End Sub
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        ' Backslashes and single quotes are doubled because the text is spliced straight into the
        ' LIKE filter. An empty search becomes LIKE '%%', which matches every non-null CODE or
        ' DESC_R.
        Dim tmpSearch As String = txtSearch.Text.Replace("\", "\\").Replace("'", "''")

        Call Lc_DataAcc.getDB_Conn()
        Dim ds As DataSet = Lc_Business.SelectL_TABLE("L_ICD9", "WHERE CODE LIKE '%" & tmpSearch & "%' OR DESC_R LIKE '%" & tmpSearch & "%'")
        DisplayData(ds)
        ' The count is formatted with thousands separators, e.g. 1234 shows as "1,234".
        lblAmount.Text = "จำนวนข้อมูล " & ds.Tables(0).Rows.Count.ToString("#,##0") & " รายการ"
    End Sub


    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInput.Click
        Dim openFile As New OpenFileDialog()
        sbr1.Visible = True
        openFile.InitialDirectory = "c:\"
        openFile.Filter = "zip files (*.zip)|*.zip|All files (*.*)|*.*"
        openFile.FilterIndex = 1
        openFile.RestoreDirectory = True
        If openFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sbr1.Text = openFile.FileName
        Else
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        Try
        ' Both branches leave a freshly created, empty Import folder before extracting, so files
        ' left from an earlier import cannot be matched.
        If Not IO.Directory.Exists(Application.StartupPath & "\Import") Then
            IO.Directory.CreateDirectory(Application.StartupPath & "\Import")
            ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
        Else
            System.IO.Directory.Delete(Application.StartupPath & "\Import", True)
            IO.Directory.CreateDirectory(Application.StartupPath & "\Import")
            ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
        End If

            chkFileList = Directory.GetFiles(Application.StartupPath & "\Import", "*.txt")
            ' Clone gives an array of the same length, which is then overwritten with names, e.g.
            ' "...\Import\icd9_op.txt" becomes "ICD9_OP".
            fileListUC = chkFileList.Clone

            For i As Integer = 0 To fileListUC.Length - 1
                fileListUC(i) = Path.GetFileNameWithoutExtension(chkFileList(i)).ToUpper
            Next


            ' When the archive nests its files in folders, nothing matches at the top level, so
            ' every subfolder is searched.
            If Array.IndexOf(fileListUC, "ICD9_OP") = -1 Then
                chkFileList = GetFilesRecursive(Application.StartupPath & "\Import").ToArray()
                fileListUC = chkFileList.Clone

                For i As Integer = 0 To fileListUC.Length - 1
                    fileListUC(i) = Path.GetFileNameWithoutExtension(chkFileList(i)).ToUpper
                Next
            End If

            If Array.IndexOf(fileListUC, "ICD9_OP") = -1 Then
                MsgBox("ไฟล์ไม่ครบ ขาดไฟล์ ICD9_OP")
                Exit Sub
            Else
                Call Import()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Exceptions rethrown by ImportText land in this Catch. After a success the whole table is
    ''' reloaded without a filter.
    ''' </summary>
    Private Sub Import()
        Try
            Me.Cursor = Cursors.WaitCursor
            Call ImportText()
            Me.Cursor = Cursors.Hand
            MessageBox.Show("นำเข้าข้อมูลเสร็จเรียบร้อย จำนวน " & tmpAmount.ToString("#,##0") & " รายการ")
            ToolStripProgressBar1.Visible = False
            sbr1.Visible = False
            StatusStrip1.Refresh()
            Call Lc_DataAcc.getDB_Conn()
            Dim ds As DataSet = Lc_Business.SelectL_TABLE("L_ICD9", "")
            Call DisplayData(ds)
            lblAmount.Text = "จำนวนข้อมูล " & tmpAmount.ToString("#,##0") & " รายการ"
        Catch ex As Exception
            MessageBox.Show("เกิดข้อผิดพลาดในการนำเข้าข้อมูล" & vbCrLf & ex.Message)
        Finally
            Me.Cursor = Cursors.Hand
        End Try
    End Sub
    Public Sub ImportText()
        Dim ds1 As DataSet
        ToolStripProgressBar1.Visible = True
        StatusStrip1.Refresh()

        Try

            ' Only the first entry named ICD9_OP is used.
            Dim strFilename1 As String = chkFileList(Array.IndexOf(fileListUC, "ICD9_OP"))
            Dim strLines() As String
            Dim strDelimit() As String
            Dim no, code, desc As String
            Dim icd10_ori, othai, odate As String


            ' The file is read with the system's default ANSI code page.
            fileText1 = My.Computer.FileSystem.ReadAllText(strFilename1, System.Text.Encoding.Default)


            Call clsBusinessEntity.Lc_BusinessEntity.Delete_table_all("L_ICD9")
            sbr1.Text = "นำเข้าข้อมูลรหัสหัตถการ"
            StatusStrip1.Refresh()
            'แก้เอง เนื่องจากจำนวนฟิลด์ไม่เท่าที่use
            DTtxt1 = Lc_Business.ImportDataTable_M_18("L_ICD9").Tables(0)
            ' Removing CR before splitting on LF handles both CRLF and LF endings. A trailing
            ' newline leaves an empty last line, which the field-count check then skips.
            strLines = fileText1.Replace(ControlChars.Cr, "").Split(ControlChars.Lf)
            ToolStripProgressBar1.Maximum = strLines.Length
            For i As Integer = 0 To strLines.Length - 1
                ' Lines with fewer than six pipe-separated fields are skipped, and fields after
                ' the sixth are ignored. For example, "1|A|B|C|D|E" yields six fields and is
                ' loaded.
                If strLines(i).Split("|"c).Length < 6 Then
                Else
                    strDelimit = strLines(i).Split("|"c)

                    no = strDelimit(0)
                    code = strDelimit(1)
                    desc = strDelimit(2)
                    icd10_ori = strDelimit(3)
                    othai = strDelimit(4)
                    odate = strDelimit(5)
                    DTtxt1.LoadDataRow(New String() {no, code, desc, icd10_ori, othai, odate}, LoadOption.Upsert)

                    ' The bar steps only for loaded lines, so it stops short of Maximum when lines
                    ' are skipped.
                    ToolStripProgressBar1.PerformStep()
                End If
            Next
            Call Lc_Business.AdapterUpdate(DTtxt1)
            clsBusinessEntity.Lc_BusinessEntity.updateL_table("L_ICD9", "CODE = 'CODE'")
            Call Lc_DataAcc.getDB_Conn()
            ds1 = Lc_Business.countM_UPLOAD("L_ICD9", "")
            ' The row count is read back from the AMOUNT column and shown by Import.
            tmpAmount = CInt(ds1.Tables(0).Rows(0).Item("AMOUNT"))
        Catch ex As FileNotFoundException
        Catch ex As Exception
            MessageBox.Show("(" & ex.Message & ")")
            ' Other errors are shown here and then rethrown, so Import shows a second message.
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Walks the folder tree depth-first with an explicit stack, starting with the given folder
    ''' itself. A folder whose listing throws is skipped, and the walk continues with the rest.
    ''' </summary>
    Private Function GetFilesRecursive(ByVal initial As String) As List(Of String)
        Dim result As New List(Of String)
        Dim stack As New Stack(Of String)
        stack.Push(initial)

        Do While (stack.Count > 0)
            Dim dir As String = stack.Pop
            Try
                result.AddRange(Directory.GetFiles(dir, "*.txt"))

                For Each strDir As String In Directory.GetDirectories(dir)
                    stack.Push(strDir)
                Next
            Catch ex As Exception
            End Try

        Loop
        Return result
    End Function
End Class

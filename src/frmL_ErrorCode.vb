' Lists error codes with their description and remedy, searches them by code, and replaces the
' whole L_ERROR_CODE table from a pipe-delimited text file inside a chosen zip archive.
' cmdInput_Click extracts the archive into an emptied Import folder under the startup path and
' looks for a .txt file named ErrorCode in any letter case, first at the top level and then in
' subfolders. Import then calls ImportText, which parses and saves the rows and stores the new row
' count in tmpAmount, and Import reloads the list from the database.
Imports System.IO

Public Class frmL_ErrorCode
#Region "Initialization"
    ''' <summary>
    ''' chkFileList holds full paths and fileListUC holds, at the same index, each file's
    ''' upper-cased name without extension, so a name found in one gives the path in the other.
    ''' </summary>
    Dim chkFileList() As String
    Dim fileListUC() As String
    ''' <summary>
    ''' Row count read back from the database after an import and shown by Import.
    ''' </summary>
    Dim tmpAmount As Integer
    Dim fileText1 As String
    ''' <summary>
    ''' Table for L_ERROR_CODE that ImportText fills from the text file and passes to AdapterUpdate.
    ''' </summary>
    Dim DTtxt1 As DataTable
#End Region
    Private Sub frmL_ErrorCode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ToolStripProgressBar1.Visible = False
        sbr1.Visible = False

        With ListView1
            .Columns.Add("Error Code", 80, HorizontalAlignment.Center)
            .Columns.Add("คำอธิบาย ", 350, HorizontalAlignment.Left)
            .Columns.Add("แนวทางการแก้ไข ", 350, HorizontalAlignment.Left)
        End With
        ListView1.View = View.Details
        ListView1.GridLines = True

    End Sub
    ''' <summary>
    ''' Expects columns CODE_ID, EXPLAIN and REMARK in the first table; a null EXPLAIN or REMARK is
    ''' shown as "-". On an exception the handler returns early, so the cursor reset at the end is
    ''' not reached.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)
        Cursor.Current = Cursors.WaitCursor
        Try

            ListView1.Items.Clear()
            ListView1.BeginUpdate()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim aRow As DataRow = ds.Tables(0).Rows(i)

                Dim aLi As ListViewItem = ListView1.Items.Add(aRow("CODE_ID"))

                If Not IsDBNull(aRow("EXPLAIN")) Then
                    aLi.SubItems.Add(aRow("EXPLAIN"))
                Else
                    aLi.SubItems.Add("-")
                End If
                If Not IsDBNull(aRow("REMARK")) Then
                    aLi.SubItems.Add(aRow("REMARK"))
                Else
                    aLi.SubItems.Add("-")
                End If

                ' Items at index 0, 2, 4 and so on are shaded, so the first, third and fifth rows
                ' are ivory.
                If (aLi.Index Mod (2)) = 0 Then
                    aLi.BackColor = Color.Ivory
                End If
            Next
            ListView1.EndUpdate()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        ' Backslashes and single quotes are doubled before the text goes into the quoted LIKE
        ' pattern, so O'K becomes O''K. An empty box gives '%%', which matches every code.
        Dim strSearch As String = txtSearch.Text.Replace("\", "\\").Replace("'", "''")
        Dim ds As DataSet
        clsDataAccess.Lc_DataAcc.getDB_Conn()
        ds = ClsBusiness.Lc_Business.SelectL_TABLE("L_ERROR_CODE", "WHERE CODE_ID LIKE '%" & strSearch & "%' ORDER BY CODE_ID")
        DisplayData(ds)
        lblAmount.Text = "จำนวนข้อมูล " & ds.Tables(0).Rows.Count.ToString("#,##0") & " รายการ"
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInput.Click
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        sbr1.Visible = True

        ofd.InitialDirectory = "c:\"
        ofd.Filter = "zip files (*.zip)|*.zip|All files (*.*)|*.*"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True

        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sbr1.Text = ofd.FileName
        Else
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        Try
        ' Any earlier Import folder is deleted with its contents, so only files from the newly
        ' chosen archive can be matched.
        If System.IO.Directory.Exists(Application.StartupPath & "\Import") = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Import")
            ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
        Else
            System.IO.Directory.Delete(Application.StartupPath & "\Import", True)
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Import")
            ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
        End If

            chkFileList = Directory.GetFiles(Application.StartupPath & "\Import", "*.txt")
            ' The clone only gives fileListUC the right length; the loop then overwrites each
            ' entry, so C:\App\Import\ErrorCode.txt becomes ERRORCODE.
            fileListUC = CType(Me.chkFileList.Clone, String())
            For i As Integer = 0 To Me.fileListUC.Length - 1
                Me.fileListUC(i) = IO.Path.GetFileNameWithoutExtension(Me.chkFileList(i)).ToUpper
            Next
            ' Both arrays are rebuilt together from the recursive list so their indexes still line
            ' up for ImportText.
            If Array.IndexOf(Me.fileListUC, "ERRORCODE") = -1 Then
                ' The walk lists the .txt files of Import and of every folder beneath it.
                chkFileList = GetFilesRecursive(Application.StartupPath & "\Import").ToArray()
                fileListUC = CType(Me.chkFileList.Clone, String())
                For j As Integer = 0 To Me.fileListUC.Length - 1
                    Me.fileListUC(j) = IO.Path.GetFileNameWithoutExtension(Me.chkFileList(j)).ToUpper
                Next
            End If

            ' If no ErrorCode file is found at any depth, the table is left untouched.
            If Array.IndexOf(Me.fileListUC, "ERRORCODE") = -1 Then
                MsgBox("ไฟล์ไม่ครบ ขาดไฟล์ ErroeCode")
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
    ''' The label uses tmpAmount, the count returned by the database, and the list is reloaded
    ''' without a filter so every row shows.
    ''' </summary>
    Private Sub Import()
        Try
            Me.Cursor = Cursors.WaitCursor
            ImportText()

            Me.Cursor = Cursors.Hand
            MessageBox.Show("นำเข้าข้อมูลเสร็จเรียบร้อย จำนวน " & tmpAmount.ToString("#,##0") & " รายการ")
            Me.ToolStripProgressBar1.Visible = False
            Me.sbr1.Visible = False
            StatusStrip1.Refresh()
            Dim ds As DataSet
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ds = ClsBusiness.Lc_Business.SelectL_TABLE("L_ERROR_CODE", "")

            DisplayData(ds)

            lblAmount.Text = "จำนวนข้อมูล " & tmpAmount.ToString("#,##0") & " รายการ"
        Catch ex As Exception
            MessageBox.Show("เกิดข้อผิดพลาดในการนำเข้าข้อมูล" & vbCrLf & ex.Message)
        Finally
            Me.Cursor = Cursors.Hand
        End Try
    End Sub

#Region "Function Text"
    Public Sub ImportText()

        Me.ToolStripProgressBar1.Visible = True
        StatusStrip1.Refresh()
        Try
            Dim filePath As String
            ' Uses the position of the name in fileListUC to pick the path. If several folders
            ' hold an ErrorCode file, IndexOf takes the first in list order.
            filePath = chkFileList(Array.IndexOf(Me.fileListUC, "ERRORCODE"))

            ' Encoding.Default reads the file in the system's ANSI code page.
            fileText1 = My.Computer.FileSystem.ReadAllText(filePath, System.Text.Encoding.Default)

            clsBusinessEntity.Lc_BusinessEntity.Delete_table_all("L_ERROR_CODE")

            sbr1.Text = "นำเข้าข้อมูลรหัสหัตถการ"
            StatusStrip1.Refresh()

            DTtxt1 = ClsBusiness.Lc_Business.ImportDataTable_M_18("L_ERROR_CODE").Tables(0)
            ' Carriage returns are removed before splitting on line feeds, so both CRLF and LF
            ' files split into the same lines.
            Dim lines As String() = fileText1.Replace(ControlChars.Cr, "").Split(ControlChars.Lf)
            ToolStripProgressBar1.Maximum = lines.Length
            For j As Integer = 0 To (lines.Length) - 1
                ' Lines with fewer than three fields are skipped, which drops blank lines, short
                ' lines and the empty piece after a final line feed.
                If lines(j).Split("|").Length < 3 Then
                    Continue For
                Else
                    Dim fields As String()
                    Dim id, explain, remark As String
                    ' Only the first three fields are used. For example, "E01|Timeout|Retry|x"
                    ' stores E01, Timeout and Retry and ignores x.
                    fields = lines(j).Split("|")
                    id = fields(0)
                    explain = fields(1)
                    remark = fields(2)
                    ' With LoadOption.Upsert, if the table has a primary key, a line that repeats
                    ' a code updates the row already loaded instead of adding a second one.
                    DTtxt1.LoadDataRow(New String() _
                                         {id, _
                                         explain, _
                                         remark}, LoadOption.Upsert)
                    ToolStripProgressBar1.PerformStep()
                End If
            Next
            ' Rows are saved first, then counted in a separate query, so tmpAmount reflects what
            ' the database holds.
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt1)
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            Dim ds As DataSet
            ds = ClsBusiness.Lc_Business.countM_UPLOAD("L_ERROR_CODE", "")
            tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT"))
        Catch ex As System.IO.FileNotFoundException
        Catch ex As Exception
            ' A FileNotFoundException is swallowed above without a message. Other errors are shown
            ' here and rethrown, so Import shows a second message.
            MessageBox.Show("(" & ex.Message & ")")
            Throw ex
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Walks folders depth-first with a stack instead of recursion. The starting folder's files
    ''' come first. A folder that throws, for example on denied access, is skipped along with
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
                Dim directoryName As String
                For Each directoryName In Directory.GetDirectories(dir)
                    stack.Push(directoryName)
                Next

            Catch ex As Exception
            End Try
        Loop

        Return result
    End Function
End Class

Option Strict Off
Imports System.IO

Public Class frmL_Diag

#Region " Import  "

    ''' <summary>
    ''' Full paths of the .txt files found after extraction; fileListUC holds their upper-cased base
    ''' names at the same indices, so a name found in fileListUC gives the path in chkFileList.
    ''' </summary>
    Dim chkFileList() As String
    Dim fileListUC() As String

    ''' <summary>
    ''' Row count of L_ICD10 read back after an import, shown both in the completion message and in
    ''' lblAmount.
    ''' </summary>
    Dim tmpAmount As Integer
    Dim fileText1 As String
    Dim DTtxt1 As DataTable

#End Region

    ''' <summary>
    ''' Sets up nine columns in the same order that DisplayData fills the item text and subitems, so
    ''' the two must change together.
    ''' </summary>
    Private Sub frmL_Diag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolStripProgressBar1.Visible = False
        sbr1.Visible = False

        With Me.ListView1
            .Columns.Add("รหัส", 80, HorizontalAlignment.Center)
            .Columns.Add("คำอธิบาย ", 300, HorizontalAlignment.Left)
            .Columns.Add("ICD10 WHO ", 80, HorizontalAlignment.Center)
            .Columns.Add("ICD10TM ", 80, HorizontalAlignment.Center)
            .Columns.Add("แผนไทย ", 80, HorizontalAlignment.Center)
            .Columns.Add("เพศ ", 80, HorizontalAlignment.Center)
            .Columns.Add("AGEMIN ", 80, HorizontalAlignment.Center)
            .Columns.Add("AGEMAX ", 80, HorizontalAlignment.Center)
            .Columns.Add("AGEDMIN ", 80, HorizontalAlignment.Center)

        End With
        Me.ListView1.View = View.Details
        Me.ListView1.GridLines = True

    End Sub

    ''' <summary>
    ''' Fills the list from the first table of ds. CODE becomes the item text and eight more fields
    ''' follow as subitems in column order, with DBNull shown as "-".
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)
        Dim Dr As DataRow = Nothing
        Dim item As ListViewItem
        Cursor.Current = Cursors.WaitCursor
        Try
            Me.ListView1.Items.Clear()
            ' BeginUpdate holds repainting until EndUpdate, so thousands of added rows cause a
            ' single redraw.
            Me.ListView1.BeginUpdate()
            Dim c As Integer

            For c = 0 To ds.Tables(0).Rows.Count - 1

                Dr = ds.Tables(0).Rows(c)
                item = Me.ListView1.Items.Add(Dr.Item("CODE"))
                '****************
                If Not IsDBNull(Dr("DESC_R")) Then
                    item.SubItems.Add(Dr("DESC_R"))
                Else
                    item.SubItems.Add("-")
                End If
                If Not IsDBNull(Dr("WHO")) Then
                    item.SubItems.Add(Dr("WHO"))
                Else
                    item.SubItems.Add("-")
                End If
                If Not IsDBNull(Dr("10TM")) Then
                    item.SubItems.Add(Dr("10TM"))
                Else
                    item.SubItems.Add("-")
                End If
                If Not IsDBNull(Dr("10TMD")) Then
                    item.SubItems.Add(Dr("10TMD"))
                Else
                    item.SubItems.Add("-")
                End If
                If Not IsDBNull(Dr("SEX")) Then
                    item.SubItems.Add(Dr("SEX"))
                Else
                    item.SubItems.Add("-")
                End If
                If Not IsDBNull(Dr("AGEMIN")) Then
                    item.SubItems.Add(Dr("AGEMIN"))
                Else
                    item.SubItems.Add("-")
                End If
                If Not IsDBNull(Dr("AGEMAX")) Then
                    item.SubItems.Add(Dr("AGEMAX"))
                Else
                    item.SubItems.Add("-")
                End If
                If Not IsDBNull(Dr("AGEDMIN")) Then
                    item.SubItems.Add(Dr("AGEDMIN"))
                Else
                    item.SubItems.Add("-")
                End If

                ' Tints rows with an even index, so rows 0, 2, 4 are Ivory and the rest keep the
                ' default color.
                If (item.Index Mod 2) = 0 Then
                    item.BackColor = System.Drawing.Color.Ivory

                End If

            Next c
            Me.ListView1.EndUpdate()

        Catch ee As Exception
            MessageBox.Show(ee.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        ' Backslashes and single quotes are doubled before the text goes inside a quoted LIKE
        ' pattern, so a search for O'B is sent as O''B.
        Dim strsearch As String = txtSearch.Text.Replace("\", "\\").Replace("'", "''")
        Dim dss As DataSet
        '
        clsDataAccess.Lc_DataAcc.getDB_Conn()
        ' Matches the text anywhere in CODE or DESC_R. An empty search box gives LIKE '%%', which
        ' returns every row whose CODE or DESC_R is not null.
        dss = ClsBusiness.Lc_Business.SelectL_TABLE("L_ICD10", "WHERE CODE LIKE '%" & strsearch & "%' OR DESC_R LIKE '%" & strsearch & "%'")
        DisplayData(dss)
        ' The count is formatted with a thousands separator, so 12345 rows show as 12,345.
        lblAmount.Text = "จำนวนข้อมูล " & dss.Tables(0).Rows.Count.ToString("#,##0") & " รายการ"

    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Lets the user pick a zip file and extracts it into the Import folder under the startup path.
    ''' It then finds ICD10_OP.txt and hands over to Import; sbr1.Text carries the chosen archive
    ''' path to the extraction calls.
    ''' </summary>
    Private Sub cmdInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInput.Click

        Dim ofd As New OpenFileDialog
        sbr1.Visible = True

        ofd.InitialDirectory() = "c:\"
        ofd.Filter = "zip files (*.zip)|*.zip|All files (*.*)|*.*"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True

        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then

            sbr1.Text = ofd.FileName
        Else
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        Try
        If Directory.Exists(Application.StartupPath & "\Import") = False Then
            Directory.CreateDirectory(Application.StartupPath & "\Import")
            ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
        Else
            ' Clears any earlier Import folder first, so files left from a previous archive can't
            ' be matched as ICD10_OP.
            Directory.Delete(Application.StartupPath & "\Import", True)
            Directory.CreateDirectory(Application.StartupPath & "\Import")
            ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
        End If

            ' Only the top level is searched at first; if the archive put its files in a
            ' subfolder, GetFilesRecursive below searches every level.
            chkFileList = Directory.GetFiles(Application.StartupPath & "\Import", "*.txt")
            ' Cloning keeps the same length and order, so indices in both arrays point to the same
            ' file. Upper-casing makes the name match case-insensitive, e.g. icd10_op.txt becomes
            ' ICD10_OP.
            fileListUC = DirectCast(chkFileList.Clone(), String())
            For i As Integer = 0 To fileListUC.Length - 1
                fileListUC(i) = Path.GetFileNameWithoutExtension(chkFileList(i)).ToUpper
            Next
            If Array.IndexOf(fileListUC, "ICD10_OP") = -1 Then
                chkFileList = GetFilesRecursive(Application.StartupPath & "\Import").ToArray() 'เข้าวนลูปตัดเอาเฉพาะ txt
                fileListUC = DirectCast(chkFileList.Clone(), String())
                For j As Integer = 0 To fileListUC.Length - 1
                    fileListUC(j) = Path.GetFileNameWithoutExtension(chkFileList(j)).ToUpper
                Next
            End If

            ' If the file is still missing, the user is told and nothing in the database is
            ' touched.
            If Array.IndexOf(fileListUC, "ICD10_OP") = -1 Then

                MsgBox("ไฟล์ไม่ครบ ขาดไฟล์ ICD10_OP")
                Exit Sub
            End If

            Import()

        Catch ee As Exception
            MessageBox.Show(ee.Message)
        End Try

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs ImportText, reports the stored row count, then reloads the whole table with an empty
    ''' WHERE clause. Errors rethrown by ImportText land in this Catch.
    ''' </summary>
    Private Sub Import()
        Try
            Me.Cursor = Cursors.WaitCursor

            ImportText()

            Me.Cursor = Cursors.Hand
            MessageBox.Show("นำเข้าข้อมูลเสร็จเรียบร้อย จำนวน " & tmpAmount.ToString("#,##0") & " รายการ")
            ToolStripProgressBar1.Visible = False
            sbr1.Visible = False
            StatusStrip1.Refresh()

            '../ SHOW DATA
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            Dim ds2 As DataSet = ClsBusiness.Lc_Business.SelectL_TABLE("L_ICD10", "")
            DisplayData(ds2)
            lblAmount.Text = "จำนวนข้อมูล " & tmpAmount.ToString("#,##0") & " รายการ"

        Catch ex As Exception
            MessageBox.Show("เกิดข้อผิดพลาดในการนำเข้าข้อมูล" & vbCrLf & ex.Message)
        Finally
            Me.Cursor = Cursors.Hand
        End Try
    End Sub


    ''' <summary>
    ''' Replaces the contents of L_ICD10 with the pipe-separated lines of ICD10_OP. The path comes
    ''' from the parallel arrays filled in cmdInput_Click, so it must run after them.
    ''' </summary>
    Sub ImportText()

        ToolStripProgressBar1.Visible = True
        StatusStrip1.Refresh()

        Dim ds As DataSet

        'Declare line for read
        Dim columnArray() As String

        'Declare columns variable (code)
        Dim CODE, DESC_R, WHO, v10TM, V10TMD, SEX, AGEMIN, AGEMAX As String
        Dim AGEDMIN, NOTE, SCORE_0, SCORE_1 As String

        Try
            Dim filePath As String
            ' IndexOf is known to succeed here because cmdInput_Click stops earlier when ICD10_OP
            ' is absent.
            filePath = chkFileList(Array.IndexOf(fileListUC, "ICD10_OP"))
            ' The text is decoded with Encoding.Default rather than being detected from the file.
            fileText1 = My.Computer.FileSystem.ReadAllText(filePath, System.Text.Encoding.Default)

            '......DELETE DATA FROM L_TABLE
            clsBusinessEntity.Lc_BusinessEntity.Delete_table_all("L_ICD10")
            sbr1.Text = "นำเข้าข้อมูลรหัสการวินิจฉัยโรค"
            StatusStrip1.Refresh()

            DTtxt1 = ClsBusiness.Lc_Business.ImportDataTable_M_18("L_ICD10").Tables(0)

            ' Dropping CR and splitting on LF handles both CRLF and LF line endings the same way.
            Dim tmpRows() As String = fileText1.Replace(vbCr, "").Split(vbLf)

            Me.ToolStripProgressBar1.Maximum = tmpRows.Length

            For i As Integer = 0 To tmpRows.Length - 1

                ' Lines with fewer than 12 pipe-separated fields are skipped; e.g. the empty
                ' string after a final newline gives one field. Fields beyond the twelfth are
                ' ignored.
                If tmpRows(i).Split("|").Length < 12 Then
                Else
                    columnArray = tmpRows(i).Split("|")
                    CODE = columnArray(0)
                    DESC_R = columnArray(1)
                    WHO = columnArray(2)
                    v10TM = columnArray(3)
                    V10TMD = columnArray(4)
                    SEX = columnArray(5)
                    AGEMIN = columnArray(6)
                    AGEMAX = columnArray(7)
                    AGEDMIN = columnArray(8)
                    NOTE = columnArray(9)
                    SCORE_0 = columnArray(10)
                    SCORE_1 = columnArray(11)
                    DTtxt1.LoadDataRow(New String() {CODE, DESC_R, WHO, v10TM, V10TMD, SEX, AGEMIN, AGEMAX, AGEDMIN, NOTE, SCORE_0, SCORE_1}, LoadOption.Upsert)
                    Me.ToolStripProgressBar1.PerformStep()

                End If
            Next
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt1)

            clsBusinessEntity.Lc_BusinessEntity.updateL_table("L_ICD10", "CODE = 'CODE'")
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            ds = ClsBusiness.Lc_Business.countM_UPLOAD("L_ICD10", "")
            ' AMOUNT from the first row of the count query becomes the figure reported by Import.
            tmpAmount = CInt(ds.Tables(0).Rows(0).Item("AMOUNT"))

        Catch fu As System.IO.FileNotFoundException
        Catch ex As Exception
            MessageBox.Show("(" & ex.Message & ")")
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Walks the directory tree with an explicit stack instead of recursion and collects .txt paths
    ''' from the starting folder and all folders below it. The stack is last-in first-out, so the
    ''' last subdirectory listed is searched first.
    ''' </summary>
    Private Function GetFilesRecursive(ByVal initial As String) As List(Of String)
        ' This list stores the results.
        Dim result As New List(Of String)

        ' This stack stores the directories to process.
        Dim stack As New Stack(Of String)

        ' Add the initial directory
        stack.Push(initial)

        ' Continue processing for each stacked directory
        Do Until (stack.Count = 0)
            ' Get top directory string
            Dim dir As String = stack.Pop

            ' A folder that throws, for example one that can't be read, is skipped along with its
            ' subfolders, and the walk goes on with the rest.
            Try
                ' Add all immediate file paths
                result.AddRange(Directory.GetFiles(dir, "*.txt"))

                ' Loop through all subdirectories and add them to the stack.
                Dim directoryName As String
                For Each directoryName In Directory.GetDirectories(dir)
                    stack.Push(directoryName)
                Next

            Catch ex As Exception
                ' Ignore
            End Try
        Loop

        ' Return the list
        Return result
    End Function

End Class

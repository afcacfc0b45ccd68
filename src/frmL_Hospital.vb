Imports System.IO

Public Class frmL_Hospital

    ''' <summary>
    ''' Full paths of the candidate .txt files found in the Import folder; fileListUC holds their
    ''' upper-cased bare names in the same order, so an index found in fileListUC picks the matching
    ''' path here.
    ''' </summary>
    Dim chkFileList() As String
    Dim fileListUC() As String
    ''' <summary>
    ''' Row count read back from the database after an import; shown in the completion message and
    ''' the amount label.
    ''' </summary>
    Dim tmpAmount As Integer
    Dim fileText1 As String
    ''' <summary>
    ''' Table filled from the text file and then handed to AdapterUpdate to be saved.
    ''' </summary>
    Dim DTtxt1 As DataTable

#Region "Form Load"
    Private Sub frmL_Hospital_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolStripProgressBar1.Visible = False
        sbr1.Visible = False
        With ListView1
            .Columns.Add("รหัส", 100, HorizontalAlignment.Center)
            .Columns.Add("ชื่อหน่วยบริการ", 510, HorizontalAlignment.Left)
        End With
        ListView1.View = View.Details
        ListView1.GridLines = True
    End Sub

    ''' <summary>
    ''' Fills ListView1 from the first table of the DataSet, which must have PCUCODE and NAME
    ''' columns; the first column holds the code and the second holds the name.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)
        Dim row As DataRow = Nothing
        Dim item As ListViewItem
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            ListView1.Items.Clear()
            ' Suspending redraw keeps the control from repainting once per added row.
            ListView1.BeginUpdate()
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                row = ds.Tables(0).Rows(i)
                item = ListView1.Items.Add(row("PCUCODE"))
                item.SubItems.Add(row("NAME"))
                ' Even-indexed rows (0, 2, 4, …) are tinted so alternate lines stand out.
                If item.Index Mod 2 = 0 Then item.BackColor = Color.Ivory
            Next
            ListView1.EndUpdate()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
#End Region

#Region "Search"
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        ' Backslashes are doubled and single quotes become two quotes before the text is embedded
        ' in the quoted LIKE patterns below, so input such as O'Neil stays inside the string
        ' literal.
        Dim strSearchField As String = txtSearch.Text.Replace("\", "\\").Replace("'", "''")
        clsDataAccess.Lc_DataAcc.getDB_Conn()
        ' The same search text is matched anywhere within either the code or the name.
        Dim ds As DataSet = ClsBusiness.Lc_Business.SelectL_TABLE("L_HOSPITALS", "WHERE PCUCODE LIKE '%" & strSearchField & "%' OR NAME LIKE '%" & strSearchField & "%'")
        DisplayData(ds)
        ' The count is formatted with thousands separators, e.g. 1234 rows shows as 1,234.
        lblAmount.Text = "จำนวนข้อมูล " & ds.Tables(0).Rows.Count.ToString("#,##0") & " รายการ"
    End Sub
#End Region

#Region "End"
    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        Me.Close()
    End Sub
#End Region

#Region "Import"
    Private Sub cmdInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInput.Click
        Dim openFile As New OpenFileDialog()
        sbr1.Visible = True
        openFile.InitialDirectory = "c:\"
        openFile.Filter = "zip files (*.zip)|*.zip|All files (*.*)|*.*"
        openFile.FilterIndex = 1
        openFile.RestoreDirectory = True
        Dim intI As Integer
        If openFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            sbr1.Text = openFile.FileName
        Else
            Exit Sub
        End If
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
        ' The Import folder is recreated empty on every run so files left from an earlier archive
        ' cannot be picked up; both branches then extract the chosen zip into it.
        If Not (Directory.Exists(Application.StartupPath & "\Import")) Then
            Directory.CreateDirectory(Application.StartupPath & "\Import")
            ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
        Else
            Directory.Delete(Application.StartupPath & "\Import", True)
            Directory.CreateDirectory(Application.StartupPath & "\Import")
            ClsUnZip.unzip.ExtractArchive(sbr1.Text, Application.StartupPath & "\Import")
        End If
            '--กำหนดตัวแปรอาร์เรย์ fileList ให้รับค่าไฟล์ในไดเร็คทอรี่ Application.StartupPath & "\Import" เฉพาะไฟล์ .txt
            chkFileList = Directory.GetFiles(Application.StartupPath & "\Import", "*.txt")
            ' The clone gives an array of the same length and order, which the loop then
            ' overwrites with bare upper-cased names, e.g. C:\App\Import\hospitals.txt becomes
            ' HOSPITALS.
            fileListUC = chkFileList.Clone()
            '--แปลงตัวอักษรเล็กให้เป็นใหญ่
            For intI = 0 To fileListUC.Length - 1
                fileListUC(intI) = System.IO.Path.GetFileNameWithoutExtension(chkFileList(intI)).ToUpper
            Next
            '--กรณีไม่พบไฟล์ต้องการ ให้หาใน $SubDir
            If Array.IndexOf(fileListUC, "HOSPITALS") = -1 Then
                '--หาข้อมูลในโฟลเดอร์ย่อย
                chkFileList = GetFilesRecursive(Application.StartupPath & "\Import").ToArray()
                fileListUC = chkFileList.Clone()
                '--แปลงตัวอักษรเล็กให้เป็นใหญ่
                For intI = 0 To fileListUC.Length - 1
                    fileListUC(intI) = System.IO.Path.GetFileNameWithoutExtension(chkFileList(intI)).ToUpper
                Next
            End If
            '--ไฟล์ไม่ครบ ให้หยุดทำงาน
            If Array.IndexOf(fileListUC, "HOSPITALS") = -1 Then
                MsgBox("ไฟล์ไม่ครบ ขาดไฟล์ HOSPITALS")
                Exit Sub
            End If

            '--นำเข้าข้อมูล
            Import()

        Catch Ex As Exception
            MessageBox.Show(Ex.Message)
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub Import()
        Try
            Me.Cursor = Cursors.WaitCursor
            '-----------------เริ่มการนำเข้า-----------------'
            ImportText()
            '-----------------------------------------------'
            Me.Cursor = Cursors.Hand
            MessageBox.Show("นำเข้าข้อมูลเสร็จเรียบร้อย จำนวน " & tmpAmount.ToString("#,##0") & " รายการ")
            ToolStripProgressBar1.Visible = False
            sbr1.Visible = False
            StatusStrip1.Refresh()

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            Dim dst As DataSet = ClsBusiness.Lc_Business.SelectL_TABLE("L_HOSPITALS", "")
            DisplayData(dst)
            lblAmount.Text = "จำนวนข้อมูล " & tmpAmount.ToString("#,##0") & " รายการ"
        Catch ex As Exception
            MessageBox.Show("เกิดข้อผิดพลาดในการนำเข้าข้อมูล" & vbCrLf & ex.Message)
        Finally
            Me.Cursor = Cursors.Hand
        End Try
    End Sub

    Public Sub ImportText()
        ToolStripProgressBar1.Visible = True
        StatusStrip1.Refresh()
        Try
            Dim chkFileName As String
            ' The index from the upper-cased names is valid in chkFileList because both arrays
            ' share one order.
            chkFileName = chkFileList(Array.IndexOf(fileListUC, "HOSPITALS"))
            ' The file is decoded with the system's default ANSI code page, so it must be saved in
            ' that encoding for its text to come through intact.
            fileText1 = My.Computer.FileSystem.ReadAllText(chkFileName, System.Text.Encoding.Default)
            clsBusinessEntity.Lc_BusinessEntity.Delete_table_all("L_HOSPITALS")
            sbr1.Text = "นำเข้าข้อมูลหน่วยบริการ"
            StatusStrip1.Refresh()
            DTtxt1 = ClsBusiness.Lc_Business.ImportDataTable_M_18("L_HOSPITALS").Tables(0)
            ' Removing CR and splitting on LF handles both CRLF and LF line endings.
            Dim lines() As String = fileText1.Replace(vbCr, "").Split(vbLf)
            ' The bar's maximum is the raw line count, which includes lines that are later
            ' skipped.
            ToolStripProgressBar1.Maximum = lines.Length
            Dim intI As Integer
            Dim fields() As String

            For intI = 0 To lines.Length - 1
                ' Lines with fewer than six pipe-separated fields, such as a trailing empty line,
                ' are skipped; extra fields are ignored, so A|B|C|D|E|F|G loads only A through F.
                If lines(intI).Split("|").Length < 6 Then
                    Continue For
                End If
                fields = lines(intI).Split("|")
                ' Upsert updates a row whose primary key already exists in the table and otherwise
                ' adds a new row.
                DTtxt1.LoadDataRow(New String() {fields(0), fields(1), fields(2), fields(3), fields(4), fields(5)}, LoadOption.Upsert)
                ToolStripProgressBar1.PerformStep()
            Next

            '----บันทึก datatable ลงในฐานข้อมูล----'
            ClsBusiness.Lc_Business.AdapterUpdate(DTtxt1)
            '----DELETE จาก TEXT ซ้ำออก----'
            clsBusinessEntity.Lc_BusinessEntity.update_table("L_HOSPITALS", "")
            clsDataAccess.Lc_DataAcc.getDB_Conn()
            Dim ds As DataSet = ClsBusiness.Lc_Business.countM_UPLOAD("L_HOSPITALS", "")
            ' The AMOUNT column of the first result row becomes the count reported to the user.
            tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        Catch ex As System.IO.FileNotFoundException
        Catch ex As Exception
            MessageBox.Show("(" & ex.Message & ")")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first with an explicit stack instead of recursion and collects .txt
    ''' paths from the starting folder and all folders below it.
    ''' </summary>
    Private Function GetFilesRecursive(ByVal initial As String) As List(Of String)
        'This list stores the results
        Dim result As New List(Of String)
        'This stack stores the directories to process
        Dim stack As New Stack(Of String)
        'Add the initial directory
        stack.Push(initial)
        'Continue processing for each stacked directory
        Do While (stack.Count > 0)
            'Get top directory string
            Dim dir As String = stack.Pop
            ' A folder that cannot be read is skipped silently, along with the folders beneath it,
            ' while the walk goes on with the rest of the stack.
            Try
                'Add all immediate file paths
                result.AddRange(Directory.GetFiles(dir, "*.txt"))
                'Loop through all subdirectories and add them to the stack
                Dim directoryName As String
                For Each directoryName In Directory.GetDirectories(dir)
                    stack.Push(directoryName)
                Next
            Catch ex As Exception
            End Try
        Loop
        'Return the list
        Return result
    End Function
#End Region

End Class

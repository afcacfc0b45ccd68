''' <summary>
''' Lists imported upload files and lets the user delete the data of one upload or of all imports.
''' Loading builds a details ListView and fills it from Lc_Business.SelectM_UPLOAD_FILE. Selecting
''' an item stores its hidden ROWID and file name in the form fields, and cmdDel_Click passes that
''' ROWID to Lc_BusinessEntity.Delete_Batch. Both delete buttons reload the list afterwards, so
''' removed files disappear from view.
''' </summary>
Public Class frmFileManage

#Region "ตัวแปร"
    ''' <summary>
    ''' tmpRowId holds the hidden ROWID of the chosen upload and tmpFilename its file name,
    ''' which is used only in messages. An empty tmpRowId means no row has been chosen.
    ''' </summary>
    Dim tmpRowId As String = ""
    Dim tmpFilename As String = ""
#End Region

#Region "Form Event"

    Private Sub frmFileManage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        With Me.ListView1
            ' The ROWID column has width 0, so the user cannot see it. Each item still carries the
            ' ROWID as its text, which the selection handlers read back.
            .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
            .Columns.Add("ชื่อไฟล์", 350, HorizontalAlignment.Left)
            .Columns.Add("ประเภทไฟล์", 80, HorizontalAlignment.Center)
            .Columns.Add("วันเวลาที่นำเข้า", 140, HorizontalAlignment.Center)
            .Columns.Add("สถานะ", 90, HorizontalAlignment.Center)
        End With

        Me.ListView1.View = View.Details
        Me.ListView1.GridLines = True

        ' The columns must exist before showData adds items, because each item fills its subitems
        ' in this column order.
        showData()

    End Sub

    Private Sub showData()

        Dim ds As DataSet

        With Lc_DataAcc
            .getDB_Conn()
            ' getDB_Conn is called before every query. showData is also called after deletions to
            ' refresh the list.
            ds = Lc_Business.SelectM_UPLOAD_FILE()
            DisplayData(ds)
        End With

    End Sub

    Private Sub DisplayData(ByVal ds As DataSet)

        Dim row As DataRow

        Try
            With Me.ListView1
                ' Cleared first so that a reload replaces the list instead of adding duplicates.
                .Items.Clear()
                Dim StartI As Integer = 0
                Dim stopI As Integer = ds.Tables(0).Rows.Count - 1

                Dim lvi As ListViewItem

                ' When the result is empty, stopI is -1, so the loop does not run and the list
                ' stays empty.
                For i As Integer = StartI To stopI

                    row = ds.Tables(0).Rows(i)

                    lvi = .Items.Add(row("ROWID")) 'Label

                    lvi.SubItems.Add(row("FILENAME"))
                    lvi.SubItems.Add(row("TYPE_DESC"))
                    lvi.SubItems.Add(row("DATE_SEND"))
                    ' Only status "0" shows as not yet checked. Any other value, including one
                    ' other than "1", shows as checked.
                    If row("STATUS") = "0" Then
                        lvi.SubItems.Add("ยังไม่ตรวจสอบ")
                    Else
                        lvi.SubItems.Add("ตรวจสอบแล้ว")
                    End If

                    ' Status "1" rows are shown in green, and the other rows at even indexes are
                    ' shown in mint. Example: with status "0" at indexes 0, 1 and 2, indexes 0 and
                    ' 2 turn mint and index 1 keeps the default color. If index 2 had status "1",
                    ' it would turn green instead.
                    If row("STATUS") = "1" Then
                        lvi.BackColor = Color.GreenYellow
                    ElseIf lvi.Index Mod 2 = 0 Then
                        lvi.BackColor = Color.MintCream
                    End If

                Next
            End With

        Catch ex As Exception
            ' If a failure stops filling partway, the items already added stay in the list.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region "ListView Events"

    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        ' Click and SelectedIndexChanged run the same loop, so the choice is captured after both
        ' mouse and keyboard selection. With several items selected, the last one wins. With none,
        ' the loop is skipped and the earlier choice is kept.
        For index As Integer = 0 To ListView1.SelectedItems.Count - 1
            Dim s As ListViewItem = ListView1.SelectedItems(index)
            ' SubItems(0) is the item's own text, which holds the hidden ROWID.
            tmpRowId = s.SubItems(0).Text
            tmpFilename = s.SubItems(1).Text
        Next index
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        For index As Integer = 0 To ListView1.SelectedItems.Count - 1
            Dim s As ListViewItem = ListView1.SelectedItems(index)
            tmpRowId = s.SubItems(0).Text
            tmpFilename = s.SubItems(1).Text
        Next index
    End Sub

#End Region

#Region "Button Events"

    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click
        If tmpRowId = "" Then
            MessageBox.Show("เลือกไฟล์ที่ต้องการลบก่อน", "ผลการทำงาน", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' Nothing is deleted unless the user answers Yes.
            If MessageBox.Show("ต้องการลบไฟล์ " & tmpFilename & " ใช่หรือไม่?", "ยืนยันการลบไฟล์ที่นำเข้า", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.Cursor = Cursors.WaitCursor

                ' Every table filled by an import is cleared by the same ROWID, with the upload
                ' records last. A table added to Delete_Batch also belongs in cmdDelAll_Click.
                Lc_BusinessEntity.Delete_Batch(tmpRowId)

                MessageBox.Show("ลบข้อมูลจากไฟล์ " & tmpFilename & " เรียบร้อยแล้ว", "ผลการทำงาน", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Reloads the list so the removed upload no longer appears.
                showData()
                ' The cursor is set to Hand, not to Default.
                Me.Cursor = Cursors.Hand
            End If
        End If
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdDelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelAll.Click
        ' Two separate Yes answers are needed before anything is removed, because this clears
        ' every import table rather than one upload.
        If MessageBox.Show("ต้องการลบไฟล์ที่นำเข้าทั้งหมดใช่หรือไม่?", "ยืน้ยันการลบไฟล์ที่นำเข้าทั้งหมด", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            If MessageBox.Show("ยืนยันอีกครั้งเพื่อลบไฟล์และข้อมูลที่นำเข้าทั้งหมด", "ยืนยันการลบไฟล์ที่นำเข้าทั้งหมด", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                With Lc_BusinessEntity
                    ' The twelve tables are cleared one at a time in this order. Person and
                    ' service data come first, and the upload tables M_UPLOAD and M_FILES_UPLOAD
                    ' come last.
                    .Delete_table_all("M_PERSON")
                    .Delete_table_all("M_SERVICE")
                    .Delete_table_all("M_DIAG")
                    .Delete_table_all("M_PROCED")
                    .Delete_table_all("M_DRUG")
                    .Delete_table_all("M_EPI")
                    .Delete_table_all("M_ANC")
                    .Delete_table_all("M_FP")
                    .Delete_table_all("M_MCH")
                    .Delete_table_all("M_PP")
                    .Delete_table_all("M_UPLOAD")
                    .Delete_table_all("M_FILES_UPLOAD")
                End With
                MessageBox.Show("ลบข้อมูลทั้งหมดเรียบร้อยแล้ว", "ผลการทำงาน", MessageBoxButtons.OK, MessageBoxIcon.Information)
                showData()
                Me.Cursor = Cursors.Hand
            End If
        End If
    End Sub

#End Region

End Class

Partial Public Class frmChk18
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that handlers in the class can attach to its events with Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    Private Sub frmChk18_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolStripProgressBar1.Visible = False

        With ListView1
            .Columns.Add("แฟ้ม", 60, HorizontalAlignment.Center)
            .Columns.Add("จำนวน", 65, HorizontalAlignment.Center)
            .Columns.Add("ข้อมูลที่ไม่ผ่าน", 85, HorizontalAlignment.Center)
            .Columns.Add("ผ่านร้อยละ", 80, HorizontalAlignment.Center)
        End With
        ListView1.View = View.Details
        ListView1.GridLines = True

        With ListView3
            .Columns.Add("CODE", 60, HorizontalAlignment.Center)
            .Columns.Add("คำอธิบาย", 360, HorizontalAlignment.Left)
            .Columns.Add("การแก้ไข", 300, HorizontalAlignment.Left)
        End With
        ListView3.View = View.Details
        ListView3.GridLines = True

        With ListView4
            .Columns.Add("รายการ Add On", 150, HorizontalAlignment.Left)
            .Columns.Add("Point", 140, HorizontalAlignment.Center)
        End With
        ListView4.View = View.Details
        ListView4.GridLines = True

        ' Called before the two SelectM_UPLOAD queries that follow.
        clsDataAccess.Lc_DataAcc.getDB_Conn()
        Dim ds As DataSet

        ' Code "1" with the same file name loads the rows that DisplayData writes into ListView1;
        ' code "A" below feeds DisplayData4 instead.
        ds = Lc_Business.SelectM_UPLOAD("1", tmpFilenameSend)
        DisplayData(ds)

        ds = Lc_Business.SelectM_UPLOAD("A", tmpFilenameSend)
        DisplayData4(ds)

        ' With no index chosen ListView1_Click would build an empty STATUS filter.
        cboSelect.SelectedIndex = 0

        ' Only a status of exactly "1" disables cmdCheck; any other value, including an empty
        ' string, enables it.
        If tmpFileStatus = "1" Then
            cmdCheck.Enabled = False
        Else
            cmdCheck.Enabled = True
        End If
        ' The file name and import date are appended to the existing caption.
        Me.Text = Me.Text & " ชื่อไฟล์ : " & tmpFilename_send & " นำเข้าเมื่อ : " & tmpDate_send
    End Sub

    ''' <summary>
    ''' Refills ListView1 with one row per data row: file name, record count, failed count and pass
    ''' percentage, with counts formatted with thousands separators.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)

        Try
            Dim li As ListViewItem
            Dim dr As DataRow
            Dim amt, err, i As Integer
            ' Clearing first means a repeated call replaces the rows instead of appending
            ' duplicates.
            ListView1.Items.Clear()
            ' An empty table skips the loop and leaves the list empty; a missing table throws and
            ' lands in the Catch.
            For i = 0 To ds.Tables(0).Rows.Count - 1

                'Step1. รับค่าจาก dataset
                dr = ds.Tables(0).Rows(i)
                ' This count is the divisor for the pass percentage below.
                amt = CInt(dr.Item("AMOUNT"))
                li = ListView1.Items.Add(dr("FILENAME"))
                li.SubItems.Add(CInt(dr.Item("AMOUNT")).ToString("#,##0"))
                'Step2. กำหนดค่า ของ error, error%
                If dr.Item("ERROR").ToString.Length = 0 Then
                    li.SubItems.Add("-")
                    li.SubItems.Add("-")
                Else
                    li.SubItems.Add(CInt(dr.Item("ERROR")).ToString("#,##0"))

                    If CInt(dr.Item("ERROR")) > 0 Then
                        err = CInt(dr.Item("ERROR"))
                        ' Regular division keeps the fraction, so 5 errors in 200 records shows
                        ' 97.50.
                        li.SubItems.Add((100 - (err * 100) / amt).ToString("##0.00"))
                    ElseIf CInt(dr.Item("ERROR")) = 0 Then
                        li.SubItems.Add("100.00")
                    Else
                        ' A negative error count still shows its count, but the accuracy shows a
                        ' dash.
                        li.SubItems.Add("-")
                    End If
                End If
                'สร้าง Zebra stripes
                If li.Index Mod 2 = 0 Then
                    li.BackColor = Color.MintCream
                End If
            Next

        Catch ex As Exception
            ' Rows added before the failure stay listed.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class

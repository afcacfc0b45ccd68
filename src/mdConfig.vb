Module mdConfig
    Public tmpChkFrm As String = ""
    Public tmpFilenameSend As String = ""
    Public tmpFileStatus As String = ""
    Public tmpFilename_send As String = ""
    Public tmpDate_send As String = ""
    Public tmpHcode_Send As String = ""

    ''' <summary>
    ''' Saves what a list shows to a comma-separated file the user picks: UTF-8 with a byte-order
    ''' mark, the column headers first, a value holding a comma or a quote quoted.
    ''' </summary>
    Public Sub ExportListViewToCsv(ByVal lv As ListView)
        If lv.Items.Count = 0 Then
            MessageBox.Show("ไม่มีข้อมูลที่จะส่งออก", "OP-PP NHSO 2554", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim dlg As New SaveFileDialog
        dlg.Filter = "CSV (*.csv)|*.csv"
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
        Using sw As New IO.StreamWriter(dlg.FileName, False, New Text.UTF8Encoding(True))
            sw.WriteLine(String.Join(",", lv.Columns.Cast(Of ColumnHeader)().Select(Function(c) CsvValue(c.Text))))
            For Each li As ListViewItem In lv.Items
                sw.WriteLine(String.Join(",", li.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) CsvValue(s.Text))))
            Next
        End Using
    End Sub

    Private Function CsvValue(ByVal s As String) As String
        If s.Contains(",") OrElse s.Contains("""") Then Return """" & s.Replace("""", """""") & """"
        Return s
    End Function
End Module

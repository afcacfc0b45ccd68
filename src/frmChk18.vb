Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Partial Public Class frmChk18
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    Private Sub DisplayData(ByVal ds As DataSet)

        Try
            Dim o As ListViewItem
            Dim str() As String = Nothing
            Dim dr As DataRow
            Dim amt, err, i As Integer
            ListView1.Items.Clear()
            For i = 0 To ds.Tables(0).Rows.Count - 1

                'Step1. รับค่าจาก dataset
                dr = ds.Tables(0).Rows(i)
                amt = CInt(dr.Item("AMOUNT"))
                o = ListView1.Items.Add(dr("FILENAME"))
                o.SubItems.Add(CInt(dr.Item("AMOUNT")).ToString("#,##0"))
                'Step2. กำหนดค่า ของ error, error%
                If dr.Item("ERROR").ToString.Length = 0 Then
                    o.SubItems.Add("-")
                    o.SubItems.Add("-")
                Else
                    o.SubItems.Add(CInt(dr.Item("ERROR")).ToString("#,##0"))

                    If CInt(dr.Item("ERROR")) > 0 Then
                        err = CInt(dr.Item("ERROR"))
                        ' Regular division keeps the fraction, so 5 errors in 200 records shows
                        ' 97.50.
                        o.SubItems.Add((100 - (err * 100) / amt).ToString("##0.00"))
                    ElseIf CInt(dr.Item("ERROR")) = 0 Then
                        o.SubItems.Add("100.00")
                    Else
                        ' A negative error count still shows its count, but the accuracy shows a
                        ' dash.
                        o.SubItems.Add("-")
                    End If
                End If
                'สร้าง Zebra stripes
                If o.Index Mod 2 = 0 Then
                    o.BackColor = Color.MintCream
                End If
            Next

        Catch ex As Exception
            ' Rows added before the failure stay listed.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class

' Lists upload groups of one category and opens a detail dialog for a clicked row. The shared
' value mdConfig.tmpChkFrm must hold "18", "OP" or "PP" before the form loads. It picks the TYPE
' filter passed to SelectM_UPLOAD_GROUP and which detail form opens. A click copies the row's
' fields into shared mdConfig values for that detail form. The list is reloaded after the dialog
' closes.
Imports System.Windows.Forms

Public Class frmChk

    Private Sub frmChk_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        With ListView1
            ' Column order must match the order DisplayData adds subitems. UPLOAD_ID has width 0
            ' and STATUS width 2, so both are effectively hidden, yet their text is still read on
            ' click.
            .Columns.Add("UPLOAD_ID", 0, HorizontalAlignment.Center)
            .Columns.Add("STATUS", 2)
            .Columns.Add("ชื่อไฟล์", 350, HorizontalAlignment.Left)
            .Columns.Add("จำนวน", 80, HorizontalAlignment.Center)
            .Columns.Add("ประเภทไฟล์", 80, HorizontalAlignment.Center)
            .Columns.Add("วันเวลาที่นำเข้า", 140, HorizontalAlignment.Center)
        End With

        ListView1.View = View.Details

        ListView1.GridLines = True

        ' Opens the connection before any query in this form runs.
        clsDataAccess.Lc_DataAcc.getDB_Conn()

        Dim ds As DataSet

        ' Any other value of tmpChkFrm runs no query, and the list stays empty.
        If mdConfig.tmpChkFrm = "18" Then


            ds = ClsBusiness.Lc_Business.SelectM_UPLOAD_GROUP(" (TYPE = '1' OR TYPE = 'A') ")
            Call DisplayData(ds)


        ElseIf mdConfig.tmpChkFrm = "OP" Then


            ds = ClsBusiness.Lc_Business.SelectM_UPLOAD_GROUP(" (TYPE = '2' OR TYPE = 'B') ")
            Call DisplayData(ds)


        ElseIf mdConfig.tmpChkFrm = "PP" Then


            ds = ClsBusiness.Lc_Business.SelectM_UPLOAD_GROUP(" (TYPE = '3') ")
            Call DisplayData(ds)

        End If

    End Sub

    ''' <summary>
    ''' Clears the list and refills it from the first table. An exception stops the fill, keeps the
    ''' rows already added and shows a message box.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet)

        Try

            ' insert the values from the DataSet into the listview
            Dim i As Integer
            Dim rowData As DataRow
            Dim item As ListViewItem
            With ds
                ListView1.Items.Clear()

                For i = 0 To ds.Tables(0).Rows.Count - 1

                    rowData = ds.Tables(0).Rows.Item(i)
                    item = ListView1.Items.Add(rowData("UPLOAD_ID"))
                    item.SubItems.Add(rowData("STATUS"))
                    item.SubItems.Add(rowData("FILENAME_SEND"))
                    ' CInt rounds fractional amounts, and the format adds thousands separators, so
                    ' 1234567 shows as "1,234,567".
                    item.SubItems.Add(CInt(rowData("SUM_AMOUNT")).ToString("#,##0"))
                    item.SubItems.Add(rowData("TYPE_DESC"))
                    item.SubItems.Add(rowData("SEND_DATE"))


                    ' Rows with status "1" are always highlighted. Other rows are shaded only at
                    ' even indexes (0, 2, 4…), giving alternating stripes.
                    If rowData("STATUS") = "1" Then
                        item.BackColor = System.Drawing.Color.GreenYellow
                    ElseIf (item.Index Mod 2 = 0) Then
                        item.BackColor = System.Drawing.Color.MintCream
                    End If

                Next
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Click

        Dim selectedItem As ListViewItem
        Dim i As Integer
        ' If several rows are selected, the last one's values remain in the shared fields.
        For i = 0 To ListView1.SelectedItems.Count - 1
            selectedItem = ListView1.SelectedItems(i)
            mdConfig.tmpFilenameSend = selectedItem.SubItems(0).Text
            mdConfig.tmpFileStatus = selectedItem.SubItems(1).Text
            mdConfig.tmpFilename_send = selectedItem.SubItems(2).Text
            mdConfig.tmpDate_send = selectedItem.SubItems(5).Text

        Next i

        ' ShowDialog blocks until the detail form closes, so the reload below reflects changes
        ' made there.
        If mdConfig.tmpChkFrm = "18" Then
            Dim loadChk As New frmChk18
            loadChk.ShowDialog()

        ElseIf mdConfig.tmpChkFrm = "OP" Then
            Dim loadChk As New frmChkOP
            loadChk.ShowDialog()

        ElseIf mdConfig.tmpChkFrm = "PP" Then
            Dim loadChk As New frmChkPP
            loadChk.ShowDialog()
        End If

        ' Repeats the load-time query with the same filter to refresh the list.
        Dim ds As DataSet

        If mdConfig.tmpChkFrm = "18" Then

            ds = ClsBusiness.Lc_Business.SelectM_UPLOAD_GROUP(" (TYPE = '1' OR TYPE = 'A') ")
            Call DisplayData(ds)


        ElseIf mdConfig.tmpChkFrm = "OP" Then


            ds = ClsBusiness.Lc_Business.SelectM_UPLOAD_GROUP(" (TYPE = '2' OR TYPE = 'B') ")
            Call DisplayData(ds)


        ElseIf mdConfig.tmpChkFrm = "PP" Then


            ds = ClsBusiness.Lc_Business.SelectM_UPLOAD_GROUP(" (TYPE = '3') ")
            Call DisplayData(ds)

        End If


    End Sub

End Class

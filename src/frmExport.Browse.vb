' Lets the user pick an export file type in lstOp1, rebuilds lstOp2's columns to suit that type,
' then queries the matching M_ table joined to person data and shows the rows with a record count.
' The click handler sets the shared fields tmpFile and tmpTable before querying, and these values
' drive both the column layout and the table name. DisplayDataPP is a separate list filler for
' lsvPP that shades alternate rows.
Partial Public Class frmExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one lsvPP item per row of the first table in ds, using strFile as each item's text. Any
    ''' exception is caught and shown in a message box instead of reaching the caller.
    ''' </summary>
    Private Sub DisplayDataPP(ByVal ds As DataSet, ByVal strFile As String)
        Try
            For intRow As Integer = 0 To ds.Tables(0).Rows.Count - 1

                Dim itm As ListViewItem = lsvPP.Items.Add(strFile)

                ' The "#,##0" format adds thousands separators with no decimals, so 12345 shows as
                ' 12,345.
                itm.SubItems.Add(tmpAmount.ToString("#,##0"))
                ' Striping uses the item's position in the whole list, not the loop counter. Items
                ' 0, 2 and 4 get the tint, and it carries on correctly across repeated calls.
                If (itm.Index Mod 2 = 0) Then
                    itm.BackColor = Color.MintCream
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub lstOp1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstOp1.Click
        Dim ds As DataSet
        Dim objItem As ListViewItem

        ' With several selections, each pass overwrites tmpFile, so the last selected item wins.
        ' With none selected, tmpFile keeps its value from the previous click.
        For index As Integer = 0 To lstOp1.SelectedItems.Count - 1
            objItem = lstOp1.SelectedItems.Item(index)
            tmpFile = objItem.SubItems(0).Text
        Next
        ' Clear removes the items as well as the columns, so the old file's layout never mixes
        ' with the new one.
        lstOp2.Clear()
        lstOp2.Columns.Clear()

        ' The file name picks the column set. A name outside these five branches leaves lstOp2
        ' with no columns, though the query below still runs.
        If tmpFile = "PERSON" Then

            With lstOp2
                ' ROWID, STATUS and CODE_ID have width 0. They keep their positions but are
                ' hidden, so the first visible column is index 3 (PCUCODE) in every layout.
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEX", 60, HorizontalAlignment.Center)
                .Columns.Add("BIRTH", 100, HorizontalAlignment.Center)
                .Columns.Add("MSTATUS", 60, HorizontalAlignment.Center)
                .Columns.Add("OCCUPA", 60, HorizontalAlignment.Center)
                .Columns.Add("NATION", 60, HorizontalAlignment.Center)
                .Columns.Add("TYPEAREA", 60, HorizontalAlignment.Center)
            End With
        ElseIf tmpFile = "SERVICE" Then
            With lstOp2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("CLINIC", 60, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("PRICE", 60, HorizontalAlignment.Center)
                .Columns.Add("PAY", 60, HorizontalAlignment.Center)
                .Columns.Add("REFERIN", 60, HorizontalAlignment.Center)
                .Columns.Add("REFINHOS", 60, HorizontalAlignment.Center)
                .Columns.Add("REFEROUT", 60, HorizontalAlignment.Center)
                .Columns.Add("REFOUHOS", 60, HorizontalAlignment.Center)
                .Columns.Add("PROCED", 60, HorizontalAlignment.Center)
                .Columns.Add("DRUG", 60, HorizontalAlignment.Center)
                .Columns.Add("REFER", 60, HorizontalAlignment.Center)
            End With

        ElseIf tmpFile = "DIAG" Then
            With lstOp2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("CLINIC", 60, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("DIAGCODE", 60, HorizontalAlignment.Center)
                .Columns.Add("DIAGTYPE", 60, HorizontalAlignment.Center)
            End With
        ElseIf tmpFile = "PROCED" Then

            With lstOp2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("CLINIC", 60, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("PROCED", 60, HorizontalAlignment.Center)
            End With

        ElseIf tmpFile = "DRUG" Then
            With lstOp2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("CLINIC", 60, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("DIDSTD", 150, HorizontalAlignment.Center)
                .Columns.Add("AMOUNT", 60, HorizontalAlignment.Center)
                .Columns.Add("DRUGPRIC", 60, HorizontalAlignment.Center)
                .Columns.Add("DRUGCOST", 60, HorizontalAlignment.Center)
            End With
        End If

        ' The caption is a Thai label followed by the file name.
        lblTable.Text = "แฟ้ม " + tmpFile
        ' Builds the table name from the file name by adding a prefix, so "DIAG" queries M_DIAG.
        tmpTable = "M_" + tmpFile
        ' Sets up the database connection before either query runs.
        clsDataAccess.Lc_DataAcc.getDB_Conn()
        ' PERSON uses its own query, pairing M_PERSON with M_SERVICE rather than with itself. The
        ' condition matches PCUCODE, PID and FILENAME between aliases A and B.
        If tmpFile = "PERSON" Then
            ds = ClsBusiness.Lc_Business.Select_EXPORT_OP1("M_PERSON", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.FILENAME = B.FILENAME")
        Else
            ' Every other file type pairs its own table with M_PERSON using the same three-key
            ' condition.
            ds = ClsBusiness.Lc_Business.Select_EXPORT_OP(tmpTable, "M_PERSON", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.FILENAME = B.FILENAME ")
        End If
        DisplayRecords(ds)
        ' The count is taken from the first result table and formatted with thousands separators
        ' inside a Thai caption.
        lblAmount.Text = "จำนวนข้อมูล " + ds.Tables(0).Rows.Count.ToString("#,##0") + " รายการ"
        ' Details view is set after filling, so the columns built above appear as a grid with
        ' visible lines.
        lstOp2.View = View.Details
        lstOp2.GridLines = True
    End Sub

End Class

' Looks up error codes for the row picked in ListView2 and lists their details in ListView3.
' Selecting or clicking a row reads its third column as a comma-separated list of codes, queries
' each one through ClsBusiness, and appends the returned rows with every other row shaded.
' DisplayData4 fills ListView4 separately with file names and error counts. Both display routines
' suspend redraw and show a wait cursor while filling, and report exceptions in a message box
' instead of raising them.
Partial Public Class frmChk18
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListView3 As System.Windows.Forms.ListView
    Friend WithEvents ListView4 As System.Windows.Forms.ListView

    ''' <summary>
    ''' Clears ListView3 once, then appends the rows of each lookup in list order, so "E1,E2" shows
    ''' E1's rows before E2's. An empty string leaves the list empty, and an exception stops the
    ''' remaining codes but keeps rows already added.
    ''' </summary>
    Private Sub LoadValidateResult(ByVal strVal As String)
        Dim strArr() As String
        Dim strVal2 As String
        Dim ds As DataSet
        Try
            Me.ListView3.Items.Clear()

            If strVal = "" Then Return

            ' The parts are not trimmed, so "A, B" passes " B", with its leading space, to the
            ' lookup.
            strArr = strVal.Split(","c)

            For Each strVal2 In strArr
                clsDataAccess.Lc_DataAcc.getDB_Conn()
                ds = ClsBusiness.Lc_Business.SelectErrorCODE(strVal2)

                DisplayData3(ds)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Appends without clearing, because LoadValidateResult clears once and then calls this once
    ''' per code.
    ''' </summary>
    Private Sub DisplayData3(ByVal ds As DataSet)
        Dim iCounter As Integer
        Dim iRowCount As Integer
        Dim logicalDr As DataRow
        Dim lstviewitem As ListViewItem

        Cursor.Current = Cursors.WaitCursor
        Try
            Me.ListView3.BeginUpdate()
            iRowCount = ds.Tables(0).Rows.Count - 1
            For iCounter = 0 To iRowCount
                logicalDr = ds.Tables(0).Rows(iCounter)
                lstviewitem = Me.ListView3.Items.Add(logicalDr.Item("CODE_ID"))

                lstviewitem.SubItems.Add(logicalDr.Item("EXPLAIN"))
                lstviewitem.SubItems.Add(logicalDr.Item("REMARK"))

                ' Index counts over the whole list, so the shading stays alternating across
                ' several lookups: rows 0, 2 and 4 are tinted.
                If lstviewitem.Index Mod 2 = 0 Then
                    lstviewitem.BackColor = Color.MintCream
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Finally still runs after this Return, so EndUpdate and the cursor reset happen even
            ' on failure.
            Return
        Finally
            Me.ListView3.EndUpdate()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Private Sub ListView2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.Click
        Dim iCount As Integer

        Dim lstViewItem As ListViewItem
        Dim strVal As String = ""

        Me.ListView3.Items.Clear()
        ' With several rows selected, only the last selected row's third column survives the loop.
        For iCount = 0 To ListView2.SelectedItems.Count - 1
            lstViewItem = ListView2.SelectedItems.Item(iCount)
            strVal = lstViewItem.SubItems(2).Text
        Next
        Call LoadValidateResult(strVal)
    End Sub
    ''' <summary>
    ''' Unlike DisplayData3, this clears ListView4 itself, so each call replaces the whole list.
    ''' </summary>
    Private Sub DisplayData4(ByVal ds As DataSet)
        Dim iCounter As Integer
        Dim iRowCount As Integer
        Dim logicalDr As DataRow
        Dim lstviewitem As ListViewItem

        Cursor.Current = Cursors.WaitCursor
        Try
            Me.ListView4.Items.Clear()
            Me.ListView4.BeginUpdate()
            iRowCount = ds.Tables(0).Rows.Count - 1
            For iCounter = 0 To iRowCount
                logicalDr = ds.Tables(0).Rows(iCounter)
                lstviewitem = Me.ListView4.Items.Add(logicalDr.Item("FILENAME"))

                ' A null count shows "-". Otherwise it is formatted with group separators, e.g.
                ' 12345 becomes "12,345".
                If Not IsDBNull(logicalDr("ERROR")) Then
                    lstviewitem.SubItems.Add((CInt(logicalDr("ERROR"))).ToString("#,##0"))
                Else
                    lstviewitem.SubItems.Add("-")
                End If

                If lstviewitem.Index Mod 2 = 0 Then
                    lstviewitem.BackColor = Color.MintCream
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        Finally
            Me.ListView4.EndUpdate()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Repeats the Click handler. Both can fire for one click, and because ListView3 is cleared
    ''' first, the second run gives the same list.
    ''' </summary>
    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        Dim iCount As Integer

        Dim lstViewItem As ListViewItem
        Dim strVal As String = ""

        Me.ListView3.Items.Clear()
        For iCount = 0 To ListView2.SelectedItems.Count - 1
            lstViewItem = ListView2.SelectedItems.Item(iCount)
            strVal = lstViewItem.SubItems(2).Text
        Next
        Call LoadValidateResult(strVal)
    End Sub
End Class

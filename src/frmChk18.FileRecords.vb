' Shows the records of one data file picked in ListView1, filtered by the record status chosen in
' cboSelect. A click on ListView1 reads the file name and turns the combo index into a STATUS
' condition fragment. It then rebuilds ListView2's columns for that file, opens the connection,
' queries the M_-prefixed table and passes the DataSet to DisplayData2 and to the row-count label.
' The three module-level strings carry the file, table and filter from one click to the next.
Partial Public Class frmChk18
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ListView2's columns are rebuilt on every ListView1 click, so any columns set on it elsewhere
    ''' are replaced before data is shown.
    ''' </summary>
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    ''' <summary>
    ''' Only SelectedIndex values 0, 1 and 2 map to a filter; any other index leaves tmpDataType as
    ''' it was.
    ''' </summary>
    Friend WithEvents cboSelect As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' lblTable and lblAmount are rewritten on each click: the first with the file name, the second
    ''' with the row count of the query result.
    ''' </summary>
    Friend WithEvents lblTable As System.Windows.Forms.Label
    Friend WithEvents lblAmount As System.Windows.Forms.Label

    ''' <summary>
    ''' tmpFile holds the file name taken from the first column of ListView1, and tmpTable holds the
    ''' table name built from it. tmpDataType holds the STATUS filter text. All three persist
    ''' between clicks, so a value that is not reset is reused on the next one.
    ''' </summary>
    Dim tmpFile As String
    Dim tmpTable As String
    Dim tmpDataType As String

    ''' <summary>
    ''' Runs the whole load for one click in a fixed order: pick the file, pick the filter, lay out
    ''' the columns, build the table name, connect, query, show and count. DisplayData2 runs only
    ''' after the columns for the current file exist, and the query uses whatever tmpFile and
    ''' tmpDataType hold at that moment.
    ''' </summary>
    Private Sub ListView1_Click(sender As System.Object, e As System.EventArgs) Handles ListView1.Click
        ' With several items selected, the loop keeps overwriting tmpFile, so the last selected
        ' item wins. With none selected, the loop body never runs and tmpFile keeps the previous
        ' click's value, so the previous file is loaded again.
        For i As Integer = 0 To ListView1.SelectedItems.Count - 1
            Dim lvi As ListViewItem = ListView1.SelectedItems(i)
            tmpFile = lvi.SubItems(0).Text
        Next
        ' Each filter text starts with a quoted value and chains further A.STATUS comparisons, so
        ' it reads as a condition only after a leading comparison. Index 0 gives status 1 only,
        ' index 1 gives 2 or 3, and index 2 gives all three. An index of -1 (nothing chosen) or
        ' above 2 keeps the earlier filter; before the first assignment the filter is Nothing.
        If cboSelect.SelectedIndex = 0 Then
            tmpDataType = "'1'"
        ElseIf cboSelect.SelectedIndex = 1 Then
            tmpDataType = "'2' OR A.STATUS = '3'"
        ElseIf cboSelect.SelectedIndex = 2 Then
            tmpDataType = "'1' OR A.STATUS = '2' OR A.STATUS = '3'"
        End If
        ' Both items and columns are removed here, so the new column set depends only on the
        ' current file and not on what was shown before.
        ListView2.Clear()
        ListView2.Columns.Clear()
        ' The branches compare exactly and case-sensitively against fixed file names. A name that
        ' matches none leaves ListView2 with no columns, but the table name, query, display and
        ' count below still run.
        If tmpFile = "PERSON" Then
            With ListView2
                ' Every layout starts with ROWID, STATUS and CODE_ID at width 0. They stay in the
                ' column list but are hidden, so the first visible column is at index 3 (PCUCODE).
                ' Removing them would shift the index of every later column.
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                ' PCUCODE, PID, HN, CID and NAME follow in this same order and with the same
                ' widths in every layout. NAME and ERROR_CODE are the only left-aligned columns.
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
                ' ERROR_CODE is the last column of every layout, 200 wide and left-aligned, so its
                ' position is always the column count minus one.
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "SERVICE" Then
            With ListView2
                ' SERVICE, DIAG, PROCED and DRUG all add SEQ, CLINIC and DATE_SERV right after
                ' NAME, then their own value columns.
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
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "DIAG" Then
            With ListView2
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
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "PROCED" Then
            With ListView2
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
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "DRUG" Then
            With ListView2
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
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "EPI" Then
            ' EPI, ANC and FP have no CLINIC column and go straight from SEQ to DATE_SERV. This
            ' puts their file-specific columns one position earlier than in SERVICE, DIAG, PROCED
            ' and DRUG.
            With ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("VCCTYPE", 60, HorizontalAlignment.Center)
                .Columns.Add("VCCPLACE", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "ANC" Then
            With ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("GA", 60, HorizontalAlignment.Center)
                .Columns.Add("APLACE", 60, HorizontalAlignment.Center)
                .Columns.Add("ANCRES", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "FP" Then
            With ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("SEQ", 120, HorizontalAlignment.Center)
                .Columns.Add("DATE_SERV", 100, HorizontalAlignment.Center)
                .Columns.Add("FPTYPE", 60, HorizontalAlignment.Center)
                .Columns.Add("FPPLACE", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "MCH" Then
            ' MCH and PP have no SEQ or DATE_SERV. They continue from NAME with GRAVIDA and then
            ' their date and result columns.
            With ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("GRAVIDA", 120, HorizontalAlignment.Center)
                .Columns.Add("LMP", 100, HorizontalAlignment.Center)
                .Columns.Add("EDC", 100, HorizontalAlignment.Center)
                .Columns.Add("VDRL_RS", 60, HorizontalAlignment.Center)
                .Columns.Add("HB_RS", 60, HorizontalAlignment.Center)
                .Columns.Add("THALASS", 60, HorizontalAlignment.Center)
                .Columns.Add("DENTAL", 60, HorizontalAlignment.Center)
                .Columns.Add("TCARIES", 60, HorizontalAlignment.Center)
                .Columns.Add("TARTAR", 60, HorizontalAlignment.Center)
                .Columns.Add("GUMINF", 60, HorizontalAlignment.Center)
                .Columns.Add("BDATE", 100, HorizontalAlignment.Center)
                .Columns.Add("BPLACE", 60, HorizontalAlignment.Center)
                .Columns.Add("BTYPE", 60, HorizontalAlignment.Center)
                .Columns.Add("BDOCTOR", 60, HorizontalAlignment.Center)
                .Columns.Add("PPCARE1", 100, HorizontalAlignment.Center)
                .Columns.Add("PPCARE2", 100, HorizontalAlignment.Center)
                .Columns.Add("PPCARE3", 100, HorizontalAlignment.Center)
                .Columns.Add("PPRES", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        ElseIf tmpFile = "PP" Then
            With ListView2
                .Columns.Add("ROWID", 0, HorizontalAlignment.Center)
                .Columns.Add("STATUS", 0, HorizontalAlignment.Center)
                .Columns.Add("CODE_ID", 0, HorizontalAlignment.Center)
                .Columns.Add("PCUCODE", 70, HorizontalAlignment.Center)
                .Columns.Add("PID", 100, HorizontalAlignment.Center)
                .Columns.Add("HN", 100, HorizontalAlignment.Center)
                .Columns.Add("CID", 120, HorizontalAlignment.Center)
                .Columns.Add("NAME", 150, HorizontalAlignment.Left)
                .Columns.Add("GRAVIDA", 120, HorizontalAlignment.Center)
                .Columns.Add("BDATE", 100, HorizontalAlignment.Center)
                .Columns.Add("BPLACE", 60, HorizontalAlignment.Center)
                .Columns.Add("BTYPE", 60, HorizontalAlignment.Center)
                .Columns.Add("BDOCTOR", 60, HorizontalAlignment.Center)
                .Columns.Add("BWEIGHT", 60, HorizontalAlignment.Center)
                .Columns.Add("BCARE1", 100, HorizontalAlignment.Center)
                .Columns.Add("BCARE2", 100, HorizontalAlignment.Center)
                .Columns.Add("BCARE3", 100, HorizontalAlignment.Center)
                .Columns.Add("BCRES", 60, HorizontalAlignment.Center)
                .Columns.Add("ERROR_CODE", 200, HorizontalAlignment.Left)
            End With
        End If


        ' The label shows a fixed prefix plus the raw file name. tmpTable adds M_ in front, so
        ' selecting DRUG gives M_DRUG. With no file ever selected, tmpFile is Nothing and the
        ' concatenation yields just the prefix.
        lblTable.Text = "แฟ้ม " & tmpFile
        tmpTable = "M_" & tmpFile

        ' The connection is set up before either select call, on every click.
        Call clsDataAccess.Lc_DataAcc.getDB_Conn()
        Dim mds As DataSet
        ' PERSON is queried from its own table alone. Every other file goes through SelectData2,
        ' which also receives M_PERSON as a second table name, with the same filter and
        ' mdConfig.tmpFilenameSend.
        If tmpFile = "PERSON" Then
            mds = ClsBusiness.Lc_Business.SelectData(tmpTable, tmpDataType, mdConfig.tmpFilenameSend)
        Else
            mds = ClsBusiness.Lc_Business.SelectData2(tmpTable, "M_PERSON", tmpDataType, mdConfig.tmpFilenameSend)
        End If

        ' The DataSet is handed over only after the columns for this file are in place.
        DisplayData2(mds)
        ' Only the rows of the first table in the DataSet are counted. The format #,##0 groups
        ' thousands, so 12345 rows shows as 12,345 between the fixed prefix and suffix text, and 0
        ' rows shows as 0.
        lblAmount.Text = "จำนวนข้อมูล " & mds.Tables(0).Rows.Count.ToString("#,##0") & " รายการ"

        ' Details view is the mode that shows the column headers built above. It and the grid
        ' lines are set again on every click, after the data has been handed to DisplayData2.
        ListView2.View = View.Details
        ListView2.GridLines = True
    End Sub

End Class

' Fills the lstOp2 list view with the rows of the first table of a DataSet, choosing the column
' layout from the record kind held in tmpFile, which DisplayRecords reads on every row, so it must
' be set before the call. Every kind starts with the same block of columns: ROWID as the item
' text, then STATUS, CODE_ID, PCUCODE, PID, HN, CID and a joined name. Each kind then adds its own
' fields and an optional trailing CODE_ID. The list is cleared first, so each call replaces what
' was shown, and painting is held back during the fill and resumed in a Finally block. A failure
' on any row shows the error and leaves the rows added before it in place.
Imports System.Windows.Forms
Imports System.Data

Partial Public Class frmExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the list from ds.Tables(0), one item per DataRow. A DataSet with no table, or
    ''' Nothing, throws on the first Tables(0) access inside the Try and is reported like any other
    ''' error. An empty table leaves the list blank, because the loop runs from 0 to -1 and never
    ''' enters.
    ''' </summary>
    Private Sub DisplayRecords(ByVal ds As DataSet)
        Dim dr As DataRow
        ' lvi starts as an item that is never added to the list. Each matching branch replaces it
        ' with the item it adds, so after a row that matches no branch it still holds the previous
        ' row's item, or this unattached one.
        Dim lvi As New ListViewItem
        ' The wait cursor stays on while rows are added and is set back to the default when the
        ' fill ends, after an error too.
        Cursor.Current = Cursors.WaitCursor
        Try
            ' Clear runs before any row is added, so a repeat call never mixes old and new rows.
            lstOp2.Items.Clear()
            ' BeginUpdate stops the control from repainting after every added item. The matching
            ' EndUpdate sits in the Finally block, so the list is released even when a row throws
            ' part way.
            lstOp2.BeginUpdate()
            ' Rows are read by position, so items appear in the table's own order.
            For K As Integer = 0 To ds.Tables(0).Rows.Count - 1
                dr = ds.Tables(0).Rows(K)
                ' The record kind is chosen per row by comparing tmpFile with fixed names; a value
                ' matching none of them adds no item for that row. A PERSON item gets 13
                ' sub-items, or 14 when CODE_ID is not null, because CODE_ID is appended again at
                ' the end of the branch.
                If tmpFile = "PERSON" Then
                    ' Items.Add makes ROWID the item text, that is the first column, and returns
                    ' the new item that the sub-items below are added to.
                    lvi = lstOp2.Items.Add(dr("ROWID"))
                    ' Columns with no IsDBNull check, like STATUS here, are expected to hold a
                    ' value. A DBNull there cannot be converted to text for the sub-item, so the
                    ' exception ends the loop through the Catch below.
                    lvi.SubItems.Add(dr("STATUS"))
                    ' The nullable identity columns (CODE_ID, HN, CID) fall back to an empty
                    ' string, so every column after them keeps the same position in every row.
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lvi.SubItems.Add(dr("CODE_ID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("PCUCODE"))
                    lvi.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lvi.SubItems.Add(dr("HN"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lvi.SubItems.Add(dr("CID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    ' Both name parts must be non-null to show the joined text; if either is
                    ' DBNull the column is left blank rather than showing half a name. The parts
                    ' are joined with two spaces, so NAME "X" and LNAME "Y" give "X  Y".
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lvi.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lvi.SubItems.Add("")
                    End If

                    lvi.SubItems.Add(dr("SEX"))
                    lvi.SubItems.Add(dr("BIRTH"))
                    lvi.SubItems.Add(dr("MSTATUS"))
                    lvi.SubItems.Add(dr("OCCUPA"))
                    lvi.SubItems.Add(dr("NATION"))
                    lvi.SubItems.Add(dr("TYPEAREA"))
                    ' This trailing CODE_ID is skipped rather than blanked when null, unlike the
                    ' earlier CODE_ID column. Rows with a null CODE_ID therefore have one sub-item
                    ' fewer than the others.
                    If Not IsDBNull(dr("CODE_ID")) Then lvi.SubItems.Add(dr("CODE_ID"))
                ElseIf tmpFile = "SERVICE" Then
                    lvi = lstOp2.Items.Add(dr("ROWID"))
                    lvi.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lvi.SubItems.Add(dr("CODE_ID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("PCUCODE"))
                    lvi.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lvi.SubItems.Add(dr("HN"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lvi.SubItems.Add(dr("CID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lvi.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("SEQ"))
                    lvi.SubItems.Add(dr("CLINIC"))
                    lvi.SubItems.Add(dr("DATE_SERV"))
                    lvi.SubItems.Add(dr("PRICE"))
                    lvi.SubItems.Add(dr("PAY"))
                    lvi.SubItems.Add(dr("REFERIN"))
                    lvi.SubItems.Add(dr("REFINHOS"))
                    lvi.SubItems.Add(dr("REFEROUT"))
                    lvi.SubItems.Add(dr("REFOUHOS"))

                    ' The three *_AF columns show "-" instead of an empty string when null; they
                    ' are the only columns in this method that use that placeholder.
                    If Not IsDBNull(dr("PROCED_AF")) Then
                        lvi.SubItems.Add(dr("PROCED_AF"))
                    Else
                        lvi.SubItems.Add("-")
                    End If

                    If Not IsDBNull(dr("DRUG_AF")) Then
                        lvi.SubItems.Add(dr("DRUG_AF"))
                    Else
                        lvi.SubItems.Add("-")
                    End If

                    If Not IsDBNull(dr("REFER_AF")) Then
                        lvi.SubItems.Add(dr("REFER_AF"))
                    Else
                        lvi.SubItems.Add("-")
                    End If
                    If Not IsDBNull(dr("CODE_ID")) Then lvi.SubItems.Add(dr("CODE_ID"))
                ElseIf tmpFile = "DIAG" Then
                    lvi = lstOp2.Items.Add(dr("ROWID"))
                    lvi.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lvi.SubItems.Add(dr("CODE_ID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("PCUCODE"))
                    lvi.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lvi.SubItems.Add(dr("HN"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lvi.SubItems.Add(dr("CID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lvi.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("SEQ"))
                    lvi.SubItems.Add(dr("CLINIC"))
                    lvi.SubItems.Add(dr("DATE_SERV"))
                    lvi.SubItems.Add(dr("DIAGCODE"))
                    lvi.SubItems.Add(dr("DIAGTYPE"))
                    If Not IsDBNull(dr("CODE_ID")) Then lvi.SubItems.Add(dr("CODE_ID"))
                ElseIf tmpFile = "PROCED" Then
                    lvi = lstOp2.Items.Add(dr("ROWID"))
                    lvi.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lvi.SubItems.Add(dr("CODE_ID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("PCUCODE"))
                    lvi.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lvi.SubItems.Add(dr("HN"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lvi.SubItems.Add(dr("CID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lvi.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("SEQ"))
                    lvi.SubItems.Add(dr("CLINIC"))
                    lvi.SubItems.Add(dr("DATE_SERV"))
                    lvi.SubItems.Add(dr("PROCED"))
                    If Not IsDBNull(dr("CODE_ID")) Then lvi.SubItems.Add(dr("CODE_ID"))
                ElseIf tmpFile = "DRUG" Then
                    lvi = lstOp2.Items.Add(dr("ROWID"))
                    lvi.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lvi.SubItems.Add(dr("CODE_ID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("PCUCODE"))
                    lvi.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lvi.SubItems.Add(dr("HN"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lvi.SubItems.Add(dr("CID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lvi.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("SEQ"))
                    lvi.SubItems.Add(dr("CLINIC"))
                    lvi.SubItems.Add(dr("DATE_SERV"))
                    lvi.SubItems.Add(dr("DIDSTD"))
                    lvi.SubItems.Add(dr("AMOUNT"))
                    lvi.SubItems.Add(dr("DRUGPRIC"))
                    lvi.SubItems.Add(dr("DRUGCOST"))
                    If Not IsDBNull(dr("CODE_ID")) Then lvi.SubItems.Add(dr("CODE_ID"))
                ElseIf tmpFile = "EPI" Then
                    lvi = lstOp2.Items.Add(dr("ROWID"))
                    lvi.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lvi.SubItems.Add(dr("CODE_ID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("PCUCODE"))
                    lvi.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lvi.SubItems.Add(dr("HN"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lvi.SubItems.Add(dr("CID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lvi.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("SEQ"))
                    lvi.SubItems.Add(dr("DATE_SERV"))
                    lvi.SubItems.Add(dr("VCCTYPE"))
                    lvi.SubItems.Add(dr("VCCPLACE"))
                    If Not IsDBNull(dr("CODE_ID")) Then lvi.SubItems.Add(dr("CODE_ID"))
                ElseIf tmpFile = "ANC" Then
                    lvi = lstOp2.Items.Add(dr("ROWID"))
                    lvi.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lvi.SubItems.Add(dr("CODE_ID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("PCUCODE"))
                    lvi.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lvi.SubItems.Add(dr("HN"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lvi.SubItems.Add(dr("CID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lvi.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("SEQ"))
                    lvi.SubItems.Add(dr("DATE_SERV"))
                    lvi.SubItems.Add(dr("GA"))
                    lvi.SubItems.Add(dr("APLACE"))
                    lvi.SubItems.Add(dr("ANCRES"))
                    If Not IsDBNull(dr("CODE_ID")) Then lvi.SubItems.Add(dr("CODE_ID"))
                ElseIf tmpFile = "FP" Then
                    lvi = lstOp2.Items.Add(dr("ROWID"))
                    lvi.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lvi.SubItems.Add(dr("CODE_ID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("PCUCODE"))
                    lvi.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lvi.SubItems.Add(dr("HN"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lvi.SubItems.Add(dr("CID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lvi.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("SEQ"))
                    lvi.SubItems.Add(dr("DATE_SERV"))
                    lvi.SubItems.Add(dr("FPTYPE"))
                    lvi.SubItems.Add(dr("FPPLACE"))
                    If Not IsDBNull(dr("CODE_ID")) Then lvi.SubItems.Add(dr("CODE_ID"))
                ElseIf tmpFile = "MCH" Then
                    lvi = lstOp2.Items.Add(dr("ROWID"))
                    lvi.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lvi.SubItems.Add(dr("CODE_ID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("PCUCODE"))
                    lvi.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lvi.SubItems.Add(dr("HN"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lvi.SubItems.Add(dr("CID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lvi.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lvi.SubItems.Add("")
                    End If

                    ' None of these 18 columns is checked for DBNull, so one missing value in an
                    ' MCH row stops the fill at that row.
                    lvi.SubItems.Add(dr("GRAVIDA"))
                    lvi.SubItems.Add(dr("LMP"))
                    lvi.SubItems.Add(dr("EDC"))
                    lvi.SubItems.Add(dr("VDRL_RS"))
                    lvi.SubItems.Add(dr("HB_RS"))
                    lvi.SubItems.Add(dr("THALASS"))
                    lvi.SubItems.Add(dr("DENTAL"))
                    lvi.SubItems.Add(dr("TCARIES"))
                    lvi.SubItems.Add(dr("TARTAR"))
                    lvi.SubItems.Add(dr("GUMINF"))
                    lvi.SubItems.Add(dr("BDATE"))
                    lvi.SubItems.Add(dr("BPLACE"))
                    lvi.SubItems.Add(dr("BTYPE"))
                    lvi.SubItems.Add(dr("BDOCTOR"))
                    lvi.SubItems.Add(dr("PPCARE1"))
                    lvi.SubItems.Add(dr("PPCARE2"))
                    lvi.SubItems.Add(dr("PPCARE3"))
                    lvi.SubItems.Add(dr("PPRES"))
                    If Not IsDBNull(dr("CODE_ID")) Then lvi.SubItems.Add(dr("CODE_ID"))
                ElseIf tmpFile = "PP" Then
                    lvi = lstOp2.Items.Add(dr("ROWID"))
                    lvi.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lvi.SubItems.Add(dr("CODE_ID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("PCUCODE"))
                    lvi.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lvi.SubItems.Add(dr("HN"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lvi.SubItems.Add(dr("CID"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lvi.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lvi.SubItems.Add("")
                    End If
                    lvi.SubItems.Add(dr("GRAVIDA"))
                    lvi.SubItems.Add(dr("BDATE"))
                    lvi.SubItems.Add(dr("BPLACE"))
                    lvi.SubItems.Add(dr("BTYPE"))
                    lvi.SubItems.Add(dr("BDOCTOR"))
                    lvi.SubItems.Add(dr("BWEIGHT"))
                    lvi.SubItems.Add(dr("BCARE1"))
                    lvi.SubItems.Add(dr("BCARE2"))
                    lvi.SubItems.Add(dr("BCARE3"))
                    lvi.SubItems.Add(dr("BCRES"))
                    If Not IsDBNull(dr("CODE_ID")) Then lvi.SubItems.Add(dr("CODE_ID"))
                End If
                ' Index is zero-based, so Index Mod 2 = 0 tints the 1st, 3rd, 5th and later
                ' odd-numbered items, giving striped rows; Index equals K as long as every row so
                ' far added an item. If a row matched no branch, lvi still refers to the previous
                ' item or to the unattached initial one. That initial item's Index is -1, and -1
                ' Mod 2 is -1, so it gets no tint.
                If lvi.Index Mod 2 = 0 Then
                    lvi.BackColor = Color.MintCream
                End If
            Next

        Catch ex As Exception
            ' Any exception, whether from a missing column, a DBNull in an unchecked column or a
            ' missing table, is shown with its message under the caption Error002 and ends the
            ' method. Rows already added stay in the list.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Exit Sub inside Catch still runs the Finally block, so the list is released and the
            ' cursor restored before the method returns.
            Exit Sub
        Finally
            ' EndUpdate lets the list repaint once, showing every row added up to this point.
            lstOp2.EndUpdate()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
End Class

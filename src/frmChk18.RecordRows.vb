' Fills ListView2 with one item per row of the DataSet's first table, choosing the columns from
' the form-level tmpFile value, which names a record type such as PERSON, SERVICE or DRUG. Every
' branch lays out the same leading cells (ROWID as item text, then STATUS, CODE_ID, PCUCODE, PID,
' HN, CID and the joined name), then that record type's own fields, then CODE_ID again when it is
' not null. After each row is added, its background colour is set from its STATUS, the cboSelect
' filter and its position in the list. Option Strict Off lets the Object values from each DataRow
' go straight into the String-taking Add calls.
Option Strict Off
Option Explicit On

Partial Public Class frmChk18
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds ListView2 from ds in one pass. Any exception stops the loop and shows its message
    ''' under the caption "Error002", so the list keeps only the rows added before the failure. Cell
    ''' order is positional: moving or removing one Add call shifts every later cell of that branch
    ''' under a different column.
    ''' </summary>
    Private Sub DisplayData2(ByVal ds As DataSet)
        ' lstItem is reassigned to the newly added item in each branch and read after the branch
        ' to colour that row. When tmpFile matches none of the names, no item is added for the
        ' row.
        Dim dr As DataRow, lstItem As New ListViewItem

        Dim i As Integer

        ' The wait cursor is set before the Try, and the Finally block always puts it back to the
        ' default, even after an error.
        Cursor.Current = Cursors.WaitCursor
        Try
            ' The list is emptied first, so each item's Index equals its row number in the table,
            ' and the colour banding below depends on that. BeginUpdate holds off repainting until
            ' EndUpdate in the Finally block.
            ListView2.Items.Clear()
            ListView2.BeginUpdate()
            ' Only Tables(0) is read. An empty table leaves the list empty. A DataSet with no
            ' tables, or a Nothing ds, raises inside the Try and ends in the error message box.
            For i = 0 To ds.Tables(0).Rows.Count - 1
                dr = ds.Tables(0).Rows(i)
                ' PERSON layout: besides the item text, STATUS through TYPEAREA give 13 subitems,
                ' and a non-null CODE_ID adds a 14th. A row with CODE_ID "A1" therefore has 15
                ' cells in all, and the same row with a null CODE_ID has 14.
                If tmpFile = "PERSON" Then
                    lstItem = ListView2.Items.Add(dr("ROWID"))
                    lstItem.SubItems.Add(dr("STATUS"))
                    ' Nullable identity columns get an empty string instead of being skipped, so
                    ' the cells after them stay under the right headers.
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("PCUCODE"))
                    lstItem.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lstItem.SubItems.Add(dr("HN"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lstItem.SubItems.Add(dr("CID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    ' The name cell is filled only when both NAME and LNAME are non-null, joined
                    ' with two spaces, for example "Somchai  Dee". If either one is null, the
                    ' whole cell is empty.
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lstItem.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    ' These columns are added without an IsDBNull check. A DBNull here makes the
                    ' conversion to String fail, which sends control to the Catch and ends the
                    ' fill at this row.
                    lstItem.SubItems.Add(dr("SEX"))
                    lstItem.SubItems.Add(dr("BIRTH"))
                    lstItem.SubItems.Add(dr("MSTATUS"))
                    lstItem.SubItems.Add(dr("OCCUPA"))
                    lstItem.SubItems.Add(dr("NATION"))
                    lstItem.SubItems.Add(dr("TYPEAREA"))
                    ' The trailing CODE_ID is added only when it has a value; there is no empty
                    ' placeholder here. Rows with a null CODE_ID therefore have one cell fewer
                    ' than rows with one, and this holds in every branch.
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    End If
                ElseIf tmpFile = "SERVICE" Then
                    ' SERVICE layout: the shared leading cells, then SEQ, CLINIC and DATE_SERV,
                    ' the price and pay fields, four referral fields, three flag fields, and the
                    ' optional trailing CODE_ID.
                    lstItem = ListView2.Items.Add(dr("ROWID"))
                    lstItem.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("PCUCODE"))
                    lstItem.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lstItem.SubItems.Add(dr("HN"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lstItem.SubItems.Add(dr("CID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lstItem.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("SEQ"))
                    lstItem.SubItems.Add(dr("CLINIC"))
                    lstItem.SubItems.Add(dr("DATE_SERV"))
                    lstItem.SubItems.Add(dr("PRICE"))
                    lstItem.SubItems.Add(dr("PAY"))
                    lstItem.SubItems.Add(dr("REFERIN"))
                    lstItem.SubItems.Add(dr("REFINHOS"))
                    lstItem.SubItems.Add(dr("REFEROUT"))
                    lstItem.SubItems.Add(dr("REFOUHOS"))
                    ' The PROCED_AF, DRUG_AF and REFER_AF flags show "-" when null, not the empty
                    ' string the identity columns use. A blank name or HN cell and a missing flag
                    ' therefore look different in the list.
                    If Not IsDBNull(dr("PROCED_AF")) Then
                        lstItem.SubItems.Add(dr("PROCED_AF"))
                    Else
                        lstItem.SubItems.Add("-")
                    End If
                    If Not IsDBNull(dr("DRUG_AF")) Then
                        lstItem.SubItems.Add(dr("DRUG_AF"))
                    Else
                        lstItem.SubItems.Add("-")
                    End If
                    If Not IsDBNull(dr("REFER_AF")) Then
                        lstItem.SubItems.Add(dr("REFER_AF"))
                    Else
                        lstItem.SubItems.Add("-")
                    End If
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    End If
                ElseIf tmpFile = "DIAG" Then
                    ' DIAG layout: the shared leading cells, then SEQ, CLINIC, DATE_SERV, DIAGCODE
                    ' and DIAGTYPE, and the optional trailing CODE_ID.
                    lstItem = ListView2.Items.Add(dr("ROWID"))
                    lstItem.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If

                    lstItem.SubItems.Add(dr("PCUCODE"))
                    lstItem.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lstItem.SubItems.Add(dr("HN"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lstItem.SubItems.Add(dr("CID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lstItem.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("SEQ"))
                    lstItem.SubItems.Add(dr("CLINIC"))
                    lstItem.SubItems.Add(dr("DATE_SERV"))
                    lstItem.SubItems.Add(dr("DIAGCODE"))
                    lstItem.SubItems.Add(dr("DIAGTYPE"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    End If
                ElseIf tmpFile = "PROCED" Then
                    ' PROCED layout: the shared leading cells, then SEQ, CLINIC, DATE_SERV and the
                    ' PROCED column, and the optional trailing CODE_ID.
                    lstItem = ListView2.Items.Add(dr("ROWID"))
                    lstItem.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("PCUCODE"))
                    lstItem.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lstItem.SubItems.Add(dr("HN"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lstItem.SubItems.Add(dr("CID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lstItem.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("SEQ"))
                    lstItem.SubItems.Add(dr("CLINIC"))
                    lstItem.SubItems.Add(dr("DATE_SERV"))
                    lstItem.SubItems.Add(dr("PROCED"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    End If
                ElseIf tmpFile = "DRUG" Then
                    ' DRUG layout: the shared leading cells, then SEQ, CLINIC, DATE_SERV, DIDSTD,
                    ' AMOUNT, DRUGPRIC and DRUGCOST, and the optional trailing CODE_ID.
                    lstItem = ListView2.Items.Add(dr("ROWID"))
                    lstItem.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("PCUCODE"))
                    lstItem.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lstItem.SubItems.Add(dr("HN"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lstItem.SubItems.Add(dr("CID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lstItem.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("SEQ"))
                    lstItem.SubItems.Add(dr("CLINIC"))
                    lstItem.SubItems.Add(dr("DATE_SERV"))
                    lstItem.SubItems.Add(dr("DIDSTD"))
                    lstItem.SubItems.Add(dr("AMOUNT"))
                    lstItem.SubItems.Add(dr("DRUGPRIC"))
                    lstItem.SubItems.Add(dr("DRUGCOST"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    End If
                ElseIf tmpFile = "EPI" Then
                    ' EPI layout: unlike SERVICE, DIAG, PROCED and DRUG, it has no CLINIC cell.
                    ' SEQ and DATE_SERV are followed directly by VCCTYPE and VCCPLACE.
                    lstItem = ListView2.Items.Add(dr("ROWID"))
                    lstItem.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("PCUCODE"))
                    lstItem.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lstItem.SubItems.Add(dr("HN"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lstItem.SubItems.Add(dr("CID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lstItem.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lstItem.SubItems.Add("")
                    End If

                    lstItem.SubItems.Add(dr("SEQ"))
                    lstItem.SubItems.Add(dr("DATE_SERV"))
                    lstItem.SubItems.Add(dr("VCCTYPE"))
                    lstItem.SubItems.Add(dr("VCCPLACE"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    End If
                ElseIf tmpFile = "ANC" Then
                    ' ANC layout: the shared leading cells, then SEQ, DATE_SERV, GA, APLACE and
                    ' ANCRES, with no CLINIC cell, and the optional trailing CODE_ID.
                    lstItem = ListView2.Items.Add(dr("ROWID"))
                    lstItem.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("PCUCODE"))
                    lstItem.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lstItem.SubItems.Add(dr("HN"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lstItem.SubItems.Add(dr("CID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lstItem.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("SEQ"))
                    lstItem.SubItems.Add(dr("DATE_SERV"))
                    lstItem.SubItems.Add(dr("GA"))
                    lstItem.SubItems.Add(dr("APLACE"))
                    lstItem.SubItems.Add(dr("ANCRES"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    End If
                ElseIf tmpFile = "FP" Then
                    ' FP layout: the shared leading cells, then SEQ, DATE_SERV, FPTYPE and
                    ' FPPLACE, with no CLINIC cell, and the optional trailing CODE_ID.
                    lstItem = ListView2.Items.Add(dr("ROWID"))
                    lstItem.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If

                    lstItem.SubItems.Add(dr("PCUCODE"))
                    lstItem.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lstItem.SubItems.Add(dr("HN"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lstItem.SubItems.Add(dr("CID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If

                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lstItem.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lstItem.SubItems.Add("")
                    End If

                    lstItem.SubItems.Add(dr("SEQ"))
                    lstItem.SubItems.Add(dr("DATE_SERV"))
                    lstItem.SubItems.Add(dr("FPTYPE"))
                    lstItem.SubItems.Add(dr("FPPLACE"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    End If
                ElseIf tmpFile = "MCH" Then
                    ' MCH layout: it has no SEQ or DATE_SERV. After the shared leading cells come
                    ' GRAVIDA and the pregnancy, lab, dental, birth and postpartum-care fields, 18
                    ' cells in all, then the optional trailing CODE_ID.
                    lstItem = ListView2.Items.Add(dr("ROWID"))
                    lstItem.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("PCUCODE"))
                    lstItem.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lstItem.SubItems.Add(dr("HN"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lstItem.SubItems.Add(dr("CID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lstItem.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("GRAVIDA"))
                    lstItem.SubItems.Add(dr("LMP"))
                    lstItem.SubItems.Add(dr("EDC"))
                    lstItem.SubItems.Add(dr("VDRL_RS"))
                    lstItem.SubItems.Add(dr("HB_RS"))
                    lstItem.SubItems.Add(dr("THALASS"))
                    lstItem.SubItems.Add(dr("DENTAL"))
                    lstItem.SubItems.Add(dr("TCARIES"))
                    lstItem.SubItems.Add(dr("TARTAR"))
                    lstItem.SubItems.Add(dr("GUMINF"))
                    lstItem.SubItems.Add(dr("BDATE"))
                    lstItem.SubItems.Add(dr("BPLACE"))
                    lstItem.SubItems.Add(dr("BTYPE"))
                    lstItem.SubItems.Add(dr("BDOCTOR"))
                    lstItem.SubItems.Add(dr("PPCARE1"))
                    lstItem.SubItems.Add(dr("PPCARE2"))
                    lstItem.SubItems.Add(dr("PPCARE3"))
                    lstItem.SubItems.Add(dr("PPRES"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    End If
                ElseIf tmpFile = "PP" Then
                    ' PP layout: no SEQ or DATE_SERV. The shared leading cells are followed by
                    ' GRAVIDA, the birth fields, BWEIGHT, three BCARE visits and BCRES, 10 cells
                    ' in all.
                    lstItem = ListView2.Items.Add(dr("ROWID"))
                    lstItem.SubItems.Add(dr("STATUS"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("PCUCODE"))
                    lstItem.SubItems.Add(dr("PID"))
                    If Not IsDBNull(dr("HN")) Then
                        lstItem.SubItems.Add(dr("HN"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("CID")) Then
                        lstItem.SubItems.Add(dr("CID"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    If Not IsDBNull(dr("NAME")) And Not IsDBNull(dr("LNAME")) Then
                        lstItem.SubItems.Add(dr("NAME") & "  " & dr("LNAME"))
                    Else
                        lstItem.SubItems.Add("")
                    End If
                    lstItem.SubItems.Add(dr("GRAVIDA"))
                    lstItem.SubItems.Add(dr("BDATE"))
                    lstItem.SubItems.Add(dr("BPLACE"))
                    lstItem.SubItems.Add(dr("BTYPE"))
                    lstItem.SubItems.Add(dr("BDOCTOR"))
                    lstItem.SubItems.Add(dr("BWEIGHT"))
                    lstItem.SubItems.Add(dr("BCARE1"))
                    lstItem.SubItems.Add(dr("BCARE2"))
                    lstItem.SubItems.Add(dr("BCARE3"))
                    lstItem.SubItems.Add(dr("BCRES"))
                    If Not IsDBNull(dr("CODE_ID")) Then
                        lstItem.SubItems.Add(dr("CODE_ID"))
                    End If
                End If
                ' A row is tinted MistyRose only when its STATUS is "1" and the third filter entry
                ' (index 2) is selected in cboSelect.
                If dr("STATUS") = "1" And cboSelect.SelectedIndex = 2 Then
                    ' The even-index MintCream is replaced on the next line, so a matching row
                    ' ends up MistyRose whatever its position.
                    If lstItem.Index Mod 2 = 0 Then lstItem.BackColor = Color.MintCream
                    lstItem.BackColor = Color.MistyRose
                Else
                    ' Rows outside that case are banded by position. Even indexes get MintCream
                    ' and odd indexes keep the default background. For example, index 4 with
                    ' STATUS "0" is MintCream, and index 3 is left unchanged.
                    If lstItem.Index Mod 2 = 0 Then lstItem.BackColor = Color.MintCream
                End If
            Next i
        Catch ex As Exception
            ' Exit Sub leaves the method at once, but the Finally block still runs, so the list is
            ' never left in update mode.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            ' EndUpdate pairs with BeginUpdate and runs on every path. If it were skipped after an
            ' error, ListView2 would stop repainting.
            ListView2.EndUpdate()
            Cursor.Current = Cursors.Default
        End Try

    End Sub
End Class

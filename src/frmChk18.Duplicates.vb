Partial Public Class frmChk18
    Inherits Form

#Region "Method"


    ''' <summary>
    ''' Flags duplicates on a single key column: checkDup returns the duplicated values for
    ''' strTable, and each value is handed to updateDup with strErrorCode. The click handler calls
    ''' it twice on M_PERSON, once with CID and once with PID. The query is filtered by strFile,
    ''' while the update uses the form field tmpFilenameSend; the handler passes tmpFilenameSend as
    ''' strFile, so the two match there.
    ''' </summary>
    Private Sub DupActionPerson(ByVal strTable As String, _
                           ByVal strField As String, _
                           ByVal strErrorCode As String, _
                           ByVal strFile As String)
        ' Any exception is caught here and shown in a box titled "Error002", and then the method
        ' returns normally. The click handler therefore carries on with its next check. Rows
        ' already passed to updateDup stay flagged, and the remaining rows are skipped.
        Try
            'Open database connection

            Dim dtsCheckDup As DataSet
            Dim strField_Value As String
            Dim i As Integer

            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' Each returned row must carry a column named exactly as strField, because the loop
            ' reads the value back by that name.
            dtsCheckDup = ClsBusiness.Lc_Business.checkDup(strTable, strField, strFile)

            ' With no rows returned, nothing is flagged and no update call is made.
            If dtsCheckDup.Tables(0).Rows.Count > 0 Then
                For i = 0 To dtsCheckDup.Tables(0).Rows.Count - 1
                    strField_Value = dtsCheckDup.Tables(0).Rows(i)(strField).ToString
                    ' One update is made per returned row. A value that appears in several rows of
                    ' the result is therefore sent to updateDup once for each of those rows.
                    clsBusinessEntity.Lc_BusinessEntity.updateDup(strTable, strField, strField_Value, strErrorCode, tmpFilenameSend)
                Next

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Flags duplicates on a composite key. checkDup returns the duplicate rows, and for each one a
    ''' parameterised WHERE clause plus the row's ROWID go to updateDup2. strFile is not a file name
    ''' here but a selector, "SERVICE", "DIAG" and so on, that picks the WHERE clause. A selector
    ''' matching no branch still runs the query, but the loop flags nothing.
    ''' </summary>
    Private Sub DupAction(ByVal strTable As String, _
                           ByVal strField As String, _
                           ByVal strErrorCode As String, _
                           ByVal strFile As String)
        ' Same failure handling as DupActionPerson: one message box, no rethrow, and the handler
        ' goes on to DupAction2 and the later files.
        Try
            'Open database connection

            Dim dtsCheckDup As DataSet
            Dim strWhere As String
            Dim strRowID As String
            Dim i As Integer

            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' Because strFile holds the selector, the upload file name comes from tmpFilenameSend
            ' instead.
            dtsCheckDup = ClsBusiness.Lc_Business.checkDup(strTable, strField, tmpFilenameSend)

            If dtsCheckDup.Tables(0).Rows.Count > 0 Then
                For i = 0 To dtsCheckDup.Tables(0).Rows.Count - 1

                    ' The branches compare strings exactly and case-sensitively, so "service"
                    ' would match no branch.
                    If strFile = "SERVICE" Then

                        ' The @ names in each WHERE clause are the columns the caller passes as
                        ' strField for that selector; for SERVICE that is
                        ' PCUCODE,PID,SEQ,DATE_SERV,CLINIC. The parameter values come from
                        ' DupParams over the same row and column list. Adding a key column
                        ' therefore means changing both the caller's list and this text.
                        strWhere = "PCUCODE = @PCUCODE" & _
                                          " AND PID = @PID" & _
                                          " AND SEQ = @SEQ" & _
                                          " AND DATE_SERV = @DATE_SERV" & _
                                          " AND CLINIC = @CLINIC"
                        ' Each row of the result must include a ROWID column, because it is read
                        ' by that name and passed to updateDup2 as text along with the key.
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "DIAG" Then

                        ' DIAG adds DIAGCODE to the SERVICE key, so two different diagnoses on one
                        ' visit are not duplicates.
                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND SEQ = @SEQ" & _
                                                      " AND DATE_SERV = @DATE_SERV" & _
                                                      " AND DIAGCODE = @DIAGCODE" & _
                                                      " AND CLINIC = @CLINIC"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "PROCED" Then

                        ' PROCED uses the visit key plus the procedure code, in the same shape as
                        ' DIAG.
                        strWhere = "PCUCODE = @PCUCODE" & _
                                                          " AND PID = @PID" & _
                                                          " AND SEQ = @SEQ" & _
                                                          " AND DATE_SERV = @DATE_SERV" & _
                                                          " AND PROCED = @PROCED" & _
                                                          " AND CLINIC = @CLINIC"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "DRUG" Then

                        ' DRUG uses the visit key plus DIDSTD, so the same drug code twice on one
                        ' visit is a duplicate.
                        strWhere = "PCUCODE = @PCUCODE" & _
                                                          " AND PID = @PID" & _
                                                          " AND SEQ = @SEQ" & _
                                                          " AND DATE_SERV = @DATE_SERV" & _
                                                          " AND DIDSTD = @DIDSTD" & _
                                                          " AND CLINIC = @CLINIC"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "EPI" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND DATE_SERV = @DATE_SERV" & _
                                                      " AND VCCTYPE = @VCCTYPE"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "ANC" Then

                        ' ANC matches on three columns only, so any two rows for one person and
                        ' date collide.
                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND DATE_SERV = @DATE_SERV"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "FP" Then

                        ' FP adds FPTYPE to the EPI-style key: different methods on the same day
                        ' are allowed.
                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND DATE_SERV = @DATE_SERV" & _
                                                      " AND FPTYPE = @FPTYPE"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "PP" Then

                        ' PP and MCH share the same three-column text, and the same GRAVIDA key as
                        ' their callers.
                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND GRAVIDA = @GRAVIDA"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "MCH" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND GRAVIDA = @GRAVIDA"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))


                    End If
                Next

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Mirror of DupAction, with the same selectors and WHERE texts. It differs in two calls: the
    ''' rows come from checkDup2 and are written through updateDup_2. The handler always runs it
    ''' straight after DupAction with identical arguments, so any branch added or changed in one
    ''' method must be copied to the other.
    ''' </summary>
    Private Sub DupAction2(ByVal strTable As String, _
                           ByVal strField As String, _
                           ByVal strErrorCode As String, _
                           ByVal strFile As String)

        ' A failure here is reported under the same "Error002" title as DupAction, so the message
        ' box alone does not show which of the two methods failed.
        Try
            'Open database connection

            Dim dtsCheckDup As DataSet
            Dim strWhere As String
            Dim strRowID As String
            Dim i As Integer

            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' Unlike checkDup in DupAction, checkDup2 is given only the table and key columns; no
            ' upload file name is passed to it.
            dtsCheckDup = ClsBusiness.Lc_Business.checkDup2(strTable, strField)

            ' An empty result skips the loop, so no updateDup_2 call is made.
            If dtsCheckDup.Tables(0).Rows.Count > 0 Then
                For i = 0 To dtsCheckDup.Tables(0).Rows.Count - 1

                    If strFile = "SERVICE" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                          " AND PID = @PID" & _
                                          " AND SEQ = @SEQ" & _
                                          " AND DATE_SERV = @DATE_SERV" & _
                                          " AND CLINIC = @CLINIC"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        ' The file name still reaches the update through tmpFilenameSend, even
                        ' though the query above took none.
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "DIAG" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND SEQ = @SEQ" & _
                                                      " AND DATE_SERV = @DATE_SERV" & _
                                                      " AND DIAGCODE = @DIAGCODE" & _
                                                      " AND CLINIC = @CLINIC"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "PROCED" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                                          " AND PID = @PID" & _
                                                          " AND SEQ = @SEQ" & _
                                                          " AND DATE_SERV = @DATE_SERV" & _
                                                          " AND PROCED = @PROCED" & _
                                                          " AND CLINIC = @CLINIC"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "DRUG" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                                          " AND PID = @PID" & _
                                                          " AND SEQ = @SEQ" & _
                                                          " AND DATE_SERV = @DATE_SERV" & _
                                                          " AND DIDSTD = @DIDSTD" & _
                                                          " AND CLINIC = @CLINIC"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "EPI" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND DATE_SERV = @DATE_SERV" & _
                                                      " AND VCCTYPE = @VCCTYPE"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "ANC" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND DATE_SERV = @DATE_SERV"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "FP" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND DATE_SERV = @DATE_SERV" & _
                                                      " AND FPTYPE = @FPTYPE"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "PP" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND GRAVIDA = @GRAVIDA"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))

                    ElseIf strFile = "MCH" Then

                        strWhere = "PCUCODE = @PCUCODE" & _
                                                      " AND PID = @PID" & _
                                                      " AND GRAVIDA = @GRAVIDA"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend, clsBusinessEntity.Lc_BusinessEntity.DupParams(dtsCheckDup.Tables(0).Rows(i), strField))


                    End If
                Next

            End If

        Catch ex As Exception
            ' The error is swallowed after the message, so the click handler next runs
            ' update_CODE_ID for this table as if the pair had completed.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region
End Class

Partial Public Class frmChk18
    Inherits Form

#Region "Method"


    Private Sub DupActionPerson(ByVal strTable As String, _
                           ByVal strField As String, _
                           ByVal strErrorCode As String, _
                           ByVal strFile As String)
        Try
            'Open database connection

            Dim dtsCheckDup As DataSet
            Dim strField_Value As String
            Dim i As Integer

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            dtsCheckDup = New DataSet
            dtsCheckDup.Clear()

            dtsCheckDup = ClsBusiness.Lc_Business.checkDup(strTable, strField, strFile)

            If dtsCheckDup.Tables(0).Rows.Count > 0 Then
                For i = 0 To dtsCheckDup.Tables(0).Rows.Count - 1
                    strField_Value = dtsCheckDup.Tables(0).Rows(i)(strField).ToString
                    clsBusinessEntity.Lc_BusinessEntity.updateDup(strTable, strField, strField_Value, strErrorCode, tmpFilenameSend)
                Next

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub DupAction(ByVal strTable As String, _
                           ByVal strField As String, _
                           ByVal strErrorCode As String, _
                           ByVal strFile As String)
        Try
            'Open database connection

            Dim dtsCheckDup As DataSet
            Dim strWhere As String
            Dim strRowID As String
            Dim i As Integer

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            dtsCheckDup = New DataSet
            dtsCheckDup.Clear()

            dtsCheckDup = ClsBusiness.Lc_Business.checkDup(strTable, strField, tmpFilenameSend)

            If dtsCheckDup.Tables(0).Rows.Count > 0 Then
                For i = 0 To dtsCheckDup.Tables(0).Rows.Count - 1

                    If strFile = "SERVICE" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                          "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                          "' AND SEQ = '" & dtsCheckDup.Tables(0).Rows(i).Item("SEQ").ToString & _
                                          "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                          "' AND CLINIC = '" & dtsCheckDup.Tables(0).Rows(i).Item("CLINIC").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "DIAG" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND SEQ = '" & dtsCheckDup.Tables(0).Rows(i).Item("SEQ").ToString & _
                                                      "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                                      "' AND DIAGCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("DIAGCODE").ToString & _
                                                      "' AND CLINIC = '" & dtsCheckDup.Tables(0).Rows(i).Item("CLINIC").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "PROCED" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                          "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                          "' AND SEQ = '" & dtsCheckDup.Tables(0).Rows(i).Item("SEQ").ToString & _
                                                          "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                                          "' AND PROCED = '" & dtsCheckDup.Tables(0).Rows(i).Item("PROCED").ToString & _
                                                          "' AND CLINIC = '" & dtsCheckDup.Tables(0).Rows(i).Item("CLINIC").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "DRUG" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                          "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                          "' AND SEQ = '" & dtsCheckDup.Tables(0).Rows(i).Item("SEQ").ToString & _
                                                          "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                                          "' AND DIDSTD = '" & dtsCheckDup.Tables(0).Rows(i).Item("DIDSTD").ToString & _
                                                          "' AND CLINIC = '" & dtsCheckDup.Tables(0).Rows(i).Item("CLINIC").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "EPI" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                                      "' AND VCCTYPE = '" & dtsCheckDup.Tables(0).Rows(i).Item("VCCTYPE").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "ANC" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "FP" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                                      "' AND FPTYPE = '" & dtsCheckDup.Tables(0).Rows(i).Item("FPTYPE").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "PP" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND GRAVIDA = '" & dtsCheckDup.Tables(0).Rows(i).Item("GRAVIDA").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "MCH" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND GRAVIDA = '" & dtsCheckDup.Tables(0).Rows(i).Item("GRAVIDA").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)


                    End If
                Next

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub DupAction2(ByVal strTable As String, _
                           ByVal strField As String, _
                           ByVal strErrorCode As String, _
                           ByVal strFile As String)

        Try
            'Open database connection

            Dim dtsCheckDup As DataSet
            Dim strWhere As String
            Dim strRowID As String
            Dim i As Integer

            clsDataAccess.Lc_DataAcc.getDB_Conn()
            dtsCheckDup = New DataSet
            dtsCheckDup.Clear()

            dtsCheckDup = ClsBusiness.Lc_Business.checkDup2(strTable, strField)

            If dtsCheckDup.Tables(0).Rows.Count > 0 Then
                For i = 0 To dtsCheckDup.Tables(0).Rows.Count - 1

                    If strFile = "SERVICE" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                          "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                          "' AND SEQ = '" & dtsCheckDup.Tables(0).Rows(i).Item("SEQ").ToString & _
                                          "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                          "' AND CLINIC = '" & dtsCheckDup.Tables(0).Rows(i).Item("CLINIC").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "DIAG" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND SEQ = '" & dtsCheckDup.Tables(0).Rows(i).Item("SEQ").ToString & _
                                                      "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                                      "' AND DIAGCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("DIAGCODE").ToString & _
                                                      "' AND CLINIC = '" & dtsCheckDup.Tables(0).Rows(i).Item("CLINIC").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "PROCED" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                          "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                          "' AND SEQ = '" & dtsCheckDup.Tables(0).Rows(i).Item("SEQ").ToString & _
                                                          "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                                          "' AND PROCED = '" & dtsCheckDup.Tables(0).Rows(i).Item("PROCED").ToString & _
                                                          "' AND CLINIC = '" & dtsCheckDup.Tables(0).Rows(i).Item("CLINIC").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "DRUG" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                          "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                          "' AND SEQ = '" & dtsCheckDup.Tables(0).Rows(i).Item("SEQ").ToString & _
                                                          "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                                          "' AND DIDSTD = '" & dtsCheckDup.Tables(0).Rows(i).Item("DIDSTD").ToString & _
                                                          "' AND CLINIC = '" & dtsCheckDup.Tables(0).Rows(i).Item("CLINIC").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "EPI" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                                      "' AND VCCTYPE = '" & dtsCheckDup.Tables(0).Rows(i).Item("VCCTYPE").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "ANC" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "FP" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND DATE_SERV = '" & dtsCheckDup.Tables(0).Rows(i).Item("DATE_SERV").ToString & _
                                                      "' AND FPTYPE = '" & dtsCheckDup.Tables(0).Rows(i).Item("FPTYPE").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "PP" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND GRAVIDA = '" & dtsCheckDup.Tables(0).Rows(i).Item("GRAVIDA").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)

                    ElseIf strFile = "MCH" Then

                        strWhere = "PCUCODE = '" & dtsCheckDup.Tables(0).Rows(i).Item("PCUCODE").ToString & _
                                                      "' AND PID = '" & dtsCheckDup.Tables(0).Rows(i).Item("PID").ToString & _
                                                      "' AND GRAVIDA = '" & dtsCheckDup.Tables(0).Rows(i).Item("GRAVIDA").ToString & "'"
                        strRowID = dtsCheckDup.Tables(0).Rows(i).Item("ROWID").ToString
                        clsBusinessEntity.Lc_BusinessEntity.updateDup_2(strTable, strWhere, strRowID, strErrorCode, tmpFilenameSend)


                    End If
                Next

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region
End Class

Imports MySql.Data
Imports MySql.Data.MySqlClient
''' <summary>
''' Each public method builds one MySQL statement as text and hands it to CommExecuteTrans, which
''' runs and commits it. The methods load upload records, validate imported rows in place, flag
''' failures, and delete batches or whole tables. Results are reported as True or False; most
''' failures are also shown to the user in a message box.
''' </summary>
Public Class clsBusinessEntity

    ''' <summary>
    ''' Shared instance that callers can use to reach these methods. The fields below are
    ''' overwritten on every call, so statements on one instance run one at a time.
    ''' </summary>
    Public Shared Lc_BusinessEntity As New clsBusinessEntity

    Private Lc_myComm As OleDb.OleDbCommand
    ''' <summary>
    ''' The command and the transaction on the following lines are rebuilt for each statement in
    ''' CommExecuteTrans and cleared in its Finally block, so nothing carries over between calls.
    ''' </summary>
    Dim Lc_myComm_MySql As New MySqlClient.MySqlCommand

    Dim Lc_myTr As OleDb.OleDbTransaction
    Dim Lc_myTr_MySql As MySqlClient.MySqlTransaction

    ''' <summary>
    ''' Scratch builder and the SQL text it produced. Every method creates a fresh builder and
    ''' overwrites Lc_SQL, so Lc_SQL only ever holds the most recently built statement.
    ''' </summary>
    Private Lc_sb As Text.StringBuilder = Nothing
    Dim Lc_SQL As String = ""

    '-Execute SQL COmmand user input
    Public Function ExecuteSql(ByVal strSQL As String) As Boolean
        ' Runs the caller's text unchanged as one committed statement. It returns False when the
        ' connection or the statement fails.
        Return CommExecuteTrans(strSQL)
    End Function

    Public Function Delete_table_all(ByVal strTable As String) As Boolean
        Delete_table_all = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' MySQL commits a TRUNCATE implicitly, so the transaction in CommExecuteTrans cannot
            ' undo this step. The table name is inserted exactly as passed.
            Lc_sb.Append("TRUNCATE " & strTable)
            Lc_SQL = Lc_sb.ToString()

            ' CommExecuteTrans catches and shows its own errors, so the Catch below only sees
            ' exceptions raised while the string is being built. The same holds for every method
            ' in this class.
            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            Delete_table_all = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Removes one imported batch: its rows in every table an import fills, by the batch's ROWID,
    ''' with the upload records last.
    ''' </summary>
    Public Sub Delete_Batch(ByVal strFilename As String)
        ' The same strFilename value is matched against FILENAME in each data table, against
        ' UPLOAD_ID in M_UPLOAD and against ROWID in M_FILES_UPLOAD. Each delete commits on its
        ' own and its result is ignored. A failure in one table therefore shows a message and the
        ' loop carries on, while rows already removed stay removed.
        For Each strTable As String In New String() {"M_PERSON", "M_SERVICE", "M_DIAG", "M_PROCED", "M_DRUG", "M_EPI", "M_ANC", "M_FP", "M_MCH", "M_PP"}
            Delete_Table(strTable, strFilename)
        Next
        Delete_M_UPLOAD("M_UPLOAD", strFilename)
        Delete_Table_FileUpload("M_FILES_UPLOAD", strFilename)
    End Sub

    Public Function Delete_M_UPLOAD(ByVal strTable As String, ByVal strFilename As String) As Boolean
        Delete_M_UPLOAD = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Matches on UPLOAD_ID rather than FILENAME, using the same argument Delete_Batch
            ' passes to the other tables.
            Lc_sb.Append("DELETE FROM " & strTable & " WHERE UPLOAD_ID = '" & SqlText(strFilename) & "'")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            Delete_M_UPLOAD = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function Delete_Table(ByVal strTable As String, ByVal strFilename As String) As Boolean
        Delete_Table = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Removes every row of the table whose FILENAME equals the argument. A Nothing
            ' argument is treated as '' after SqlText and concatenation.
            Lc_sb.Append("DELETE FROM " & strTable & " WHERE FILENAME = '" & SqlText(strFilename) & "'")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            Delete_Table = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function Delete_Table_FileUpload(ByVal strTable As String, ByVal strFilename As String) As Boolean
        Delete_Table_FileUpload = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Matches on the ROWID column, compared as a quoted string.
            Lc_sb.Append("DELETE FROM " & strTable & " WHERE ROWID = '" & SqlText(strFilename) & "'")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            Delete_Table_FileUpload = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''-Update Teble right data
    Public Function update_table(ByVal strTable As String, ByVal tmpFilename As String) As Boolean
        update_table = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Removes only those rows of one file whose PCUCODE column holds the literal text
            ' 'PCUCODE', which is the column's own name.
            Lc_sb.Append("DELETE FROM " & strTable & " WHERE PCUCODE = 'PCUCODE' AND FILENAME = '" & SqlText(tmpFilename) & "'")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            update_table = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    '-Update code id
    Public Function update_CODE_ID(ByVal strTable As String, ByVal tmpFilename As String) As Boolean
        update_CODE_ID = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Drops the first character of CODE_ID on rows flagged STATUS '1'. It reverses
            ' update_CODE_ID2, for example turning ',A,B' into 'A,B'. A null CODE_ID stays null.
            Lc_sb.Append("UPDATE " & strTable & " SET CODE_ID = SUBSTRING(CODE_ID,2) WHERE STATUS = '1' AND FILENAME = '" & SqlText(tmpFilename) & "'")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            update_CODE_ID = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function update_CODE_ID2(ByVal strTable As String, ByVal tmpFilename As String) As Boolean
        update_CODE_ID2 = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Prepends a comma to CODE_ID on flagged rows of the file, for example turning 'A,B'
            ' into ',A,B'. CONCAT with a null CODE_ID yields null, so such rows stay null.
            Lc_sb.Append("UPDATE " & strTable & " SET CODE_ID = CONCAT(',',CODE_ID) WHERE STATUS = '1'")
            Lc_sb.Append(" AND FILENAME = '" & SqlText(tmpFilename) & "'")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            update_CODE_ID2 = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function InstTables_M_UPLOAD(ByVal FILENAME As String, ByVal AMOUNT As String, ByVal TYPE As String, _
                                        ByVal TYPE_DESC As String, ByVal UPLOAD_ID As String, _
                                        ByVal FILENAME_SEND As String, ByVal DATE_SEND As String) As Boolean
        InstTables_M_UPLOAD = False

        Try
            Lc_sb = New Text.StringBuilder
            ' Seven values follow in the listed column order. AppendSql adds a trailing comma and
            ' AppendLastSql closes the list, so every listed column needs exactly one appended
            ' value in the same order.
            Lc_sb.Append("Insert Into " & "m_upload" & " (FILENAME,AMOUNT,TYPE, TYPE_DESC, UPLOAD_ID, FILENAME_SEND, DATE_SEND) VALUES(")

            ' An exception here is swallowed without a message. A Nothing argument makes Trim in
            ' AppendSql throw, so the method simply returns False.
            Lc_sb.Append(AppendSql(FILENAME))
            Lc_sb.Append(AppendSql(AMOUNT))
            Lc_sb.Append(AppendSql(TYPE))
            Lc_sb.Append(AppendSql(TYPE_DESC))
            Lc_sb.Append(AppendSql(UPLOAD_ID))
            Lc_sb.Append(AppendSql(FILENAME_SEND))
            Lc_sb.Append(AppendLastSql(DATE_SEND))

            Lc_SQL = Lc_sb.ToString()
            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            InstTables_M_UPLOAD = True

        Catch ex As Exception
        End Try
    End Function

    Public Function InstTables_M_FILE_UPLOAD(ByVal ROWID As String, ByVal FILENAME As String, ByVal TYPE As String, _
                                        ByVal TYPE_DESC As String, ByVal DATE_SEND As String) As Boolean
        InstTables_M_FILE_UPLOAD = False

        Try
            Lc_sb = New Text.StringBuilder
            ' Uses the same scheme as InstTables_M_UPLOAD with five columns. The ROWID stored here
            ' is what Delete_Table_FileUpload later matches on.
            Lc_sb.Append("Insert Into " & "m_files_upload" & " (ROWID, FILENAME,TYPE, TYPE_DESC, DATE_SEND) VALUES(")
            Lc_sb.Append(AppendSql(ROWID))
            Lc_sb.Append(AppendSql(FILENAME))
            Lc_sb.Append(AppendSql(TYPE))
            Lc_sb.Append(AppendSql(TYPE_DESC))
            Lc_sb.Append(AppendLastSql(DATE_SEND))

            Lc_SQL = Lc_sb.ToString()
            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            InstTables_M_FILE_UPLOAD = True

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Turns one value into a SQL literal followed by a comma. Blank or all-space text becomes
    ''' null, for example "  " gives null,; anything else is escaped and wrapped in single quotes. A
    ''' Nothing value throws on Trim.
    ''' </summary>
    Private Function AppendSql(ByVal val As String) As String
        If val.Trim = "" Then
            Return "null,"
        Else
            Return "'" & SqlText(val) & "',"
        End If
    End Function
    ''' <summary>
    ''' Same as AppendSql, except that it closes the VALUES list with ')' instead of adding a comma.
    ''' </summary>
    Private Function AppendLastSql(ByVal val As String) As String
        If val.Trim = "" Then
            Return "null)"
        Else
            Return "'" & SqlText(val) & "')"
        End If
    End Function

    ''' <summary>
    ''' Nothing is returned unchanged, and VB concatenation then treats it as an empty string. Other
    ''' values pass through MySqlHelper.EscapeString, which escapes quote and backslash characters
    ''' so the value stays inside the single quotes that callers wrap around it.
    ''' </summary>
    Private Function SqlText(ByVal val As String) As String
        If val Is Nothing Then Return val
        Return MySqlHelper.EscapeString(val)
    End Function

    Public Function Delete_ConfigHcode() As Boolean
        Delete_ConfigHcode = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Empties l_confighcode completely. InstTables_L_CONFIGHCODE fills it one row per
            ' call. Like any TRUNCATE, this step commits implicitly.
            Lc_sb.Append("TRUNCATE l_confighcode ")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            Delete_ConfigHcode = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    '-Insert Teble right data

    Public Function InstTables_L_CONFIGHCODE(ByVal strHcode As String, ByVal strProvince_id As String) As Boolean
        InstTables_L_CONFIGHCODE = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)

            ' Both values are escaped and always quoted, so blank input is stored as '' rather
            ' than null, unlike values that go through AppendSql.
            Lc_sb.Append("INSERT INTO l_confighcode" & "(hcode,province_id)")
            Lc_sb.Append(" VALUES ('" & SqlText(strHcode) & "',")
            Lc_sb.Append("'" & SqlText(strProvince_id) & "')")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            InstTables_L_CONFIGHCODE = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Every method in this class runs its SQL through this function. It checks the shared
    ''' connection via clsDataAccess, then runs one statement inside its own transaction and
    ''' commits. On any error it rolls back, shows the message with the SQL text, and returns False.
    ''' Because each call commits separately, no sequence of calls forms one atomic unit.
    ''' </summary>
    Private Function CommExecuteTrans(ByVal SqlStr As String, Optional ByVal params() As MySqlParameter = Nothing) As Boolean

        CommExecuteTrans = False

        Try
            ' If getDB_Conn reports failure, nothing runs and this function shows no message of
            ' its own.
            If Not clsDataAccess.Lc_DataAcc.getDB_Conn() Then
                Return False
            End If
            ' The transaction is opened on clsDataAccess.G_ConnMDB_MySql, and the command below is
            ' given the same connection object.
            Lc_myTr_MySql = clsDataAccess.G_ConnMDB_MySql.BeginTransaction()

            'Open connection and begin transure

            Lc_myComm_MySql = New MySqlCommand

            With Lc_myComm_MySql
                .Transaction = Lc_myTr_MySql
                .CommandText = SqlStr
                .CommandType = CommandType.Text
                .Connection = clsDataAccess.G_ConnMDB_MySql
                ' Parameters are bound only when a caller supplies them, as updateDup2, updateDup3
                ' and updateDup_2 can do with the @names made by DupParams. All other methods pass
                ' none.
                If params IsNot Nothing Then .Parameters.AddRange(params)
                ' The affected row count is discarded, so an UPDATE or DELETE that matches no rows
                ' still counts as success.
                .ExecuteNonQuery()
            End With
            'Command SQL
            'Commit transure 
            Lc_myTr_MySql.Commit()
            CommExecuteTrans = True

        Catch ex As Exception
            'Rollback 
            If Lc_myTr_MySql IsNot Nothing Then Lc_myTr_MySql.Rollback()
            ' Rollback is skipped when BeginTransaction itself threw, because Finally cleared the
            ' transaction field after the previous call. The message includes the full SQL text.
            MsgBox(ex.Message & vbNewLine & SqlStr)
        Finally
            ' Runs on success and on failure alike, so the next call always starts with no command
            ' or transaction left over.
            If Lc_myComm_MySql IsNot Nothing Then Lc_myComm_MySql.Dispose()
            Lc_myComm_MySql = Nothing
            Lc_myTr_MySql = Nothing
        End Try


    End Function

#Region "updatedata"

    Public Function update_status_af(ByVal strTable As String, ByVal tmpFilename As String) As Boolean
        update_status_af = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Moves rows of one file that are still STATUS '0' to '2'; rows flagged '1' by the
            ' checks keep their flag. Together with update_status, which sets '0', and update2to3,
            ' which moves '2' to '3', the status codes seen in this class are 0, 1, 2 and 3.
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '2' WHERE FILENAME = '" & SqlText(tmpFilename) & "' AND STATUS = '0' ")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            update_status_af = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function update_status(ByVal strTable As String, ByVal tmpFilename As String) As Boolean
        update_status = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Resets every row of the file to STATUS '0', whatever its current status, and leaves
            ' CODE_ID as it was.
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '0' WHERE FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            update_status = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkDIGIT(ByVal strTable As String, ByVal strErrCode As String, ByVal strFIELD As String, ByVal strDIGIT As String, ByVal tmpFilename As String) As Boolean
        checkDIGIT = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)

            ' Every check method shares this SET clause. It marks the row STATUS '1' and appends
            ' strErrCode to CODE_ID after removing any copy already there, so running a check
            ' twice does not list its code twice. For example, CODE_ID 'E1E2' with code 'E1'
            ' becomes 'E2E1', and a null CODE_ID becomes 'E1'.
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Flags rows whose trimmed field length differs from strDIGIT, with null counted as
            ' length 0. With strDIGIT "5", '12345' passes, while ' 1234 ' (trimmed length 4) and
            ' null are flagged. strFIELD and strDIGIT are inserted as raw SQL.
            Lc_sb.Append(" WHERE LENGTH(TRIM(IFNULL(" & strFIELD & ",''))) <> " & strDIGIT & " AND FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkDIGIT = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkDIGIT2(ByVal strTable As String, ByVal strErrCode As String, ByVal strFIELD As String, ByVal strDIGIT As String, ByVal tmpFilename As String) As Boolean
        checkDIGIT2 = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Flags only values longer than strDIGIT; shorter or empty values pass. With "3", 'AB'
            ' passes and 'ABCD' is flagged.
            Lc_sb.Append(" WHERE LENGTH(TRIM(IFNULL(" & strFIELD & ",''))) > " & strDIGIT & " AND FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()
            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkDIGIT2 = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkNotNull(ByVal strTable As String, ByVal strErrCode As String, ByVal strFIELD As String, ByVal tmpFilename As String) As Boolean
        checkNotNull = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Null, empty and all-space values all trim to length 0 and are flagged; any other
            ' content passes.
            Lc_sb.Append(" WHERE (LENGTH(TRIM(IFNULL(" & strFIELD & ",''))) = 0)  AND FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkNotNull = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkMoney(ByVal strTable As String, ByVal strErrCode As String, ByVal strFIELD As String, ByVal tmpFilename As String) As Boolean
        checkMoney = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Removes every dot, then requires one or more digits and nothing else. '125.50'
            ' becomes '12550' and passes, and '1.2.3' also passes. '-5', '1,000' and empty or null
            ' values are flagged.
            Lc_sb.Append(" WHERE (REPLACE(TRIM(IFNULL(" & strFIELD & ",'')),'.','')  NOT REGEXP '^[0-9]+$') AND FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkMoney = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkMoneyDot(ByVal strTable As String, ByVal strErrCode As String, ByVal strFIELD As String, ByVal tmpFilename As String) As Boolean
        checkMoneyDot = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Requires the third character from the right to be a dot. '125.50' yields '.50' and
            ' passes; '125.5' yields '5.5' and '12' yields '12', so both are flagged. A null field
            ' yields null, which is not flagged.
            Lc_sb.Append(" WHERE SUBSTR(RIGHT(" & strFIELD & " ,3),1,1)  <> '.' AND FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkMoneyDot = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function checkValue(ByVal strTable As String, ByVal strErrCode As String, ByVal strFIELD As String, ByVal tmpFilename As String) As Boolean
        checkValue = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID  = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Comparing text with 0 makes MySQL convert the text to a number. Empty values, nulls
            ' (through IFNULL) and non-numeric text become 0 and are flagged, as are negative
            ' values. '3abc' converts to 3 and passes.
            Lc_sb.Append(" WHERE TRIM(IFNULL(" & strFIELD & ",'')) <= 0  AND FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkValue = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkREFER1(ByVal strTable As String, ByVal strErrCode As String, ByVal strFIELD As String, ByVal strFIELD2 As String, ByVal strDIGIT As String, ByVal tmpFilename As String) As Boolean
        checkREFER1 = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID  = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Only rows whose strFIELD is '1' are tested, and for them strFIELD2 must have trimmed
            ' length strDIGIT. Rows holding any other value in strFIELD are never flagged here.
            Lc_sb.Append(" WHERE " & strFIELD & " = '1' AND LENGTH(TRIM(IFNULL(" & strFIELD2 & ",''))) <> " & strDIGIT & " AND FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkREFER1 = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function checkNotInValue(ByVal strTable As String, ByVal strErrCode As String, ByVal strFIELD As String, ByVal strValue As String, ByVal tmpFilename As String) As Boolean
        checkNotInValue = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' strValue is pasted in as the IN list, so it must already be a quoted,
            ' comma-separated list such as "'1','2'". A null field is compared as '' and is
            ' flagged unless '' is in the list.
            Lc_sb.Append(" WHERE IFNULL(" & strFIELD & ",'') NOT IN(" & strValue & ") AND FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkNotInValue = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function checkDate(ByVal strTable As String, ByVal strErrCode As String, ByVal strDATE As String, ByVal tmpFilename As String) As Boolean
        checkDate = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Flags values that are not exactly eight characters long, or whose first four
            ' characters, taken as a number, exceed 2400. '20230115' passes; '25660115' and
            ' '2023011' are flagged; null counts as length 0 and is flagged.
            Lc_sb.Append(" WHERE (LENGTH(TRIM(IFNULL(" & strDATE & ",''))) <> 8 OR SUBSTRING(" & strDATE & ",1,4) > 2400)  AND FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkDate = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function checkDate2(ByVal strTable As String, ByVal strErrCode As String, ByVal strDATE As String, ByVal tmpFilename As String) As Boolean
        checkDate2 = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Works like checkDate, except that an empty or null value passes. Only non-blank
            ' values are held to the eight-character and 2400 rules.
            Lc_sb.Append(" WHERE (LENGTH(TRIM(IFNULL(" & strDATE & ",''))) <> 0 AND (LENGTH(TRIM(IFNULL(" & strDATE & ",''))) <> 8 OR SUBSTRING(" & strDATE & ",1,4) > 2400 )) AND FILENAME = '" & SqlText(tmpFilename) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkDate2 = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function



    Public Function checkPersonRelate(ByVal strTable1 As String, ByVal strTable2 As String, ByVal strFile As String) As Boolean
        checkPersonRelate = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Sets PERSON_USE '1' on rows that have at least one row in strTable2 with the same
            ' PID and FILENAME. It never touches STATUS or CODE_ID, and never clears PERSON_USE on
            ' rows without a match.
            Lc_sb.Append(" UPDATE " & strTable1 & " A  JOIN " & strTable2 & " B ON(A.PID = B.PID AND A.FILENAME = B.FILENAME) SET A.PERSON_USE = '1' WHERE A.FILENAME = '" & SqlText(strFile) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkPersonRelate = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function checkServiceRelate(ByVal strTable As String, ByVal strTable2 As String, ByVal strOnJoin As String, ByVal strErrCode As String, ByVal strFile As String) As Boolean
        checkServiceRelate = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' strOnJoin is raw SQL relating A to B. In this LEFT JOIN, A rows with no match have a
            ' null B.ROWID and are flagged, as are rows whose match already has STATUS '1'.
            ' strTable2 must therefore have ROWID and STATUS columns.
            Lc_sb.Append(" UPDATE " & strTable & " A " & " LEFT JOIN  " & strTable2 & " B" & " ON(" & strOnJoin & ")" & " SET A.STATUS = '1', ")
            Lc_sb.Append(" A.CODE_ID = CONCAT(REPLACE(IFNULL(A.CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "') WHERE (B.ROWID IS NULL OR B.STATUS = '1') ")
            Lc_sb.Append(" AND A.FILENAME = '" & SqlText(strFile) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkServiceRelate = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    '-checkRelatePerson = update (insert error codeid)
    Public Function checkRelatePerson(ByVal strTable As String, ByVal strTablePerson As String, ByVal strErrCode As String, ByVal strFile As String) As Boolean
        checkRelatePerson = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append(" UPDATE " & strTable & "  SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Only M_PERSON rows of the same file with STATUS '0' count, so person rows must
            ' already carry their check results for this test to reflect them. A row whose PID is
            ' null is not flagged, because NOT IN then yields null.
            Lc_sb.Append(" WHERE FILENAME = '" & SqlText(strFile) & "' AND PID NOT IN(SELECT PID FROM M_PERSON WHERE STATUS = '0' AND FILENAME = '" & SqlText(strFile) & "') ")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkRelatePerson = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkRelateData(ByVal strTable As String, ByVal strErrCode As String, ByVal strField1 As String, ByVal strField2 As String, ByVal strTable2 As String, ByVal strFile As String) As Boolean
        checkRelateData = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append(" UPDATE " & strTable & "  SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "') ")
            ' Searches all of strTable2, not just this file, so a matching value anywhere in it
            ' satisfies the check. A null strField1 is not flagged, because NOT IN yields null.
            Lc_sb.Append("  WHERE FILENAME = '" & SqlText(strFile) & "' AND " & strField1 & " NOT IN(SELECT " & strField2 & " FROM " & strTable2 & " ) ")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkRelateData = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkRelateDataForRefer(ByVal strTable As String, ByVal strErrCode As String, ByVal strField1 As String, ByVal strField2 As String, ByVal strTable2 As String, ByVal strFile As String) As Boolean
        checkRelateDataForRefer = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Same test as checkRelateData, but it only records the code in CODE_ID and leaves
            ' STATUS unchanged, so the row is not marked as failed.
            Lc_sb.Append(" UPDATE " & strTable & "  SET CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "') ")
            Lc_sb.Append("  WHERE FILENAME = '" & SqlText(strFile) & "' AND " & strField1 & " NOT IN(SELECT " & strField2 & " FROM " & strTable2 & " ) ")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkRelateDataForRefer = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function


    '-Update Teble error ตารางที่ซ้ำกัน
    Public Function updateDup(ByVal strTable As String, ByVal strField As String, ByVal strValue As String, ByVal strErrCode As String, ByVal strFile As String) As Boolean
        updateDup = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append(" UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Flags every row of the file holding this value, including the first copy. updateDup2
            ' instead spares rows up to a given ROWID.
            Lc_sb.Append(" WHERE " & strField & " = '" & SqlText(strValue) & "' AND FILENAME = '" & SqlText(strFile) & "'")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            updateDup = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' One parameter @FIELD for each comma-separated field, with the row's value, for a condition
    ''' written as FIELD = @FIELD.
    ''' </summary>
    Public Function DupParams(ByVal dr As DataRow, ByVal strField As String) As MySqlParameter()
        ' Field names are not trimmed, so the list must contain no spaces. "PID,SEQ" gives @PID
        ' and @SEQ, carrying the row's values as strings. A DBNull value becomes '', and a name
        ' missing from the row throws.
        Return Array.ConvertAll(strField.Split(","), Function(f) New MySqlParameter("@" & f, dr.Item(f).ToString))
    End Function
    Public Function updateDup2(ByVal strTable As String, ByVal strWhere As String, ByVal strRowId As String, ByVal strErrCode As String, ByVal strFile As String, Optional ByVal params() As MySqlParameter = Nothing) As Boolean
        updateDup2 = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append(" UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Adding 0 forces a numeric comparison: '10' > '9' holds as numbers but not as text.
            ' Only rows with a ROWID above strRowId that also match strWhere are flagged, so the
            ' row at strRowId and any earlier ones keep their status. strWhere can refer to the
            ' @names from DupParams.
            Lc_sb.Append(" WHERE FILENAME  = '" & SqlText(strFile) & "' AND (" & strWhere & ") AND (ROWID+0) > (" & strRowId & "+0) ")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL, params) Then Exit Function

            updateDup2 = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function updateDup3(ByVal strTable As String, ByVal strWhere As String, ByVal strRowId As String, Optional ByVal params() As MySqlParameter = Nothing) As Boolean
        updateDup3 = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append(" UPDATE " & strTable & " SET STATUS = '3' ")
            ' There is no FILENAME filter, so later matching rows in any file move from STATUS '2'
            ' to '3'. Rows in any other status are left alone.
            Lc_sb.Append(" WHERE (ROWID+0) > (" & strRowId & "+0) AND STATUS = '2' AND (" & strWhere & ")")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL, params) Then Exit Function

            updateDup3 = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function updateDup_2(ByVal strTable As String, ByVal strWhere As String, ByVal strRowId As String, ByVal strErrCode As String, ByVal strFile As String, Optional ByVal params() As MySqlParameter = Nothing) As Boolean
        updateDup_2 = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append(" UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Same as updateDup2 but without the FILENAME filter, so later matching rows from
            ' every file are flagged.
            Lc_sb.Append(" WHERE (" & strWhere & ") AND (ROWID+0) > (" & strRowId & "+0) ")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL, params) Then Exit Function

            updateDup_2 = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    '-Update Teble error date is not international year
    Public Function checkYear(ByVal strTable As String, ByVal strErrCode As String, ByVal strField As String, ByVal strFile As String) As Boolean
        checkYear = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1', CODE_ID = CONCAT(REPLACE(IFNULL(CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' The first six characters are compared as a number against the range 201010 to
            ' 201109, inclusive. '20110915' gives 201109 and passes; '20111001' gives 201110 and
            ' '20100930' gives 201009, so both are flagged.
            Lc_sb.Append(" WHERE FILENAME = '" & SqlText(strFile) & "' AND (SUBSTRING(" & strField & ",1,6) < 201010  OR SUBSTRING(" & strField & ",1,6) > 201109) ")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkYear = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function updateCheck(ByVal strFile As String, ByVal strAmount As String, ByVal strType As String, ByVal strUploadId As String) As Boolean
        updateCheck = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' strAmount is inserted without quotes and must be a numeric literal. An empty string
            ' leaves "ERROR = " in the SQL, and CommExecuteTrans then reports the failure.
            Lc_sb.Append("UPDATE M_UPLOAD SET ERROR = " & strAmount & "")
            Lc_sb.Append(" WHERE TYPE = '" & SqlText(strType) & "' AND FILENAME = '" & SqlText(strFile) & "' AND UPLOAD_ID = '" & SqlText(strUploadId) & "'")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            updateCheck = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    '-Update Teble error Sex Disease 
    Public Function checkDiagSEX(ByVal strTable As String, ByVal strTable2 As String, ByVal strSex1 As String, ByVal strSex2 As String, ByVal strErrCode As String, ByVal strFile As String) As Boolean
        checkDiagSEX = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)

            Lc_sb.Append("UPDATE " & strTable & " A , " & strTable2 & " B, L_ICD10 C SET A.STATUS = '1', A.CODE_ID = CONCAT(REPLACE(IFNULL(A.CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Comma join of the rows, strTable2 and L_ICD10. A row is flagged when its DIAGCODE is
            ' a code with CHK_ICD 'Y' and SEX strSex2, and a strTable2 row with its PID has SEX
            ' strSex1. The PID match ignores FILENAME, so strTable2 rows from other files with the
            ' same PID also count.
            Lc_sb.Append(" WHERE A.FILENAME = '" & SqlText(strFile) & "' AND ((A.PID = B.PID AND A.DIAGCODE = C.CODE) AND C.CHK_ICD = 'Y' AND B.SEX = '" & SqlText(strSex1) & "' AND C.SEX = '" & SqlText(strSex2) & "')")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkDiagSEX = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    '-Update Teble error Age Disease 
    Public Function checkDiagAge(ByVal strTable As String, ByVal strTable2 As String, ByVal strErrCode As String, ByVal strFile As String) As Boolean

        checkDiagAge = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " A , " & strTable2 & " B, L_ICD10 C SET A.STATUS = '1', A.CODE_ID = CONCAT(REPLACE(IFNULL(A.CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            Lc_sb.Append(" WHERE A.FILENAME = '" & SqlText(strFile) & "' AND ((A.PID = B.PID AND A.DIAGCODE = C.CODE) AND C.CHK_ICD = 'Y' ")
            ' Computes whole years of age on DATE_SERV: the year difference, minus one when the
            ' service month-day falls before the birth month-day. For birth 2000-06-15 and service
            ' 2010-06-14, that is 10 − 1 = 9. The row is flagged when the age is below AGEMIN or
            ' above AGEMAX.
            Lc_sb.Append(" AND ((DATE_FORMAT(A.DATE_SERV,'%Y')-DATE_FORMAT(B.BIRTH,'%Y') - (DATE_FORMAT(A.DATE_SERV,'00-%m-%d')<DATE_FORMAT(B.BIRTH,'00-%m-%d'))) < C.AGEMIN ")
            Lc_sb.Append(" OR (DATE_FORMAT(A.DATE_SERV,'%Y')-DATE_FORMAT(B.BIRTH,'%Y') - (DATE_FORMAT(A.DATE_SERV,'00-%m-%d')<DATE_FORMAT(B.BIRTH,'00-%m-%d'))) > C.AGEMAX)) ")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkDiagAge = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function checkDiagAgeDay(ByVal strTable As String, ByVal strTable2 As String, ByVal strErrCode As String, ByVal strFile As String) As Boolean

        checkDiagAgeDay = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " A , " & strTable2 & " B, L_ICD10 C SET A.STATUS = '1', A.CODE_ID = CONCAT(REPLACE(IFNULL(A.CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            Lc_sb.Append(" WHERE A.FILENAME = '" & SqlText(strFile) & "' AND ((A.PID = B.PID AND A.DIAGCODE = C.CODE) AND C.CHK_ICD = 'Y' AND C.AGEDUSE = 'Y' ")
            ' Age in days from DATEDIFF, tested only for codes with AGEDUSE 'Y'. For birth
            ' 2020-01-01 and service 2020-01-20 the result is 19, which is flagged when AGEDMIN is
            ' above 19.
            Lc_sb.Append(" AND DATEDIFF(A.DATE_SERV,B.BIRTH) < C.AGEDMIN) ")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkDiagAgeDay = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function checkAddon(ByVal strTable As String, ByVal strTable2 As String, ByVal strField1 As String, ByVal strFile As String) As Boolean

        checkAddon = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' The join uses all five columns, so strTable2 needs PCUCODE, PID, SEQ, DATE_SERV and
            ' CLINIC. Column strField1 of A is set to '+' when a matching B row has STATUS '0';
            ' otherwise A keeps its previous value.
            Lc_sb.Append(" UPDATE " & strTable & "  A JOIN " & strTable2 & " B  ON(A.PCUCODE = B.PCUCODE AND A.PID = B.PID AND A.SEQ = B.SEQ AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC) ")
            Lc_sb.Append(" SET A." & strField1 & " = '+'  WHERE A.FILENAME = '" & SqlText(strFile) & "' AND B.STATUS = '0' ")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkAddon = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkAddon2(ByVal strTable As String, ByVal strField1 As String, ByVal strFile As String) As Boolean

        checkAddon2 = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append(" UPDATE " & strTable & " SET " & strField1 & " = '+' ")
            ' Marks refer-in or refer-out rows whose CODE_ID contains no 'RF' anywhere. A null
            ' CODE_ID counts as empty and is marked.
            Lc_sb.Append(" WHERE FILENAME = '" & SqlText(strFile) & "' AND (REFERIN = '1' OR REFEROUT = '1') AND IFNULL(CODE_ID,'') NOT LIKE '%RF%' ")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkAddon2 = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkSEX(ByVal strTable As String, ByVal strTable2 As String, ByVal strSex1 As String, ByVal strErrCode As String, ByVal strFile As String) As Boolean

        checkSEX = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)

            Lc_sb.Append("UPDATE " & strTable & " A , " & strTable2 & " B SET A.STATUS = '1', A.CODE_ID = CONCAT(REPLACE(IFNULL(A.CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' strSex1 is inserted unquoted, so it must be a number or carry its own quotes. Rows
            ' are matched to strTable2 on PID and FILENAME together.
            Lc_sb.Append(" WHERE (A.PID = B.PID AND A.FILENAME = B.FILENAME) AND B.SEX = " & strSex1 & " ")
            Lc_sb.Append("  AND A.FILENAME = '" & SqlText(strFile) & "'")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkSEX = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    '-Update Teble error Age
    Public Function checkAge(ByVal strTable As String, ByVal strTable2 As String, ByVal strAge1 As String, ByVal strAge2 As String, ByVal strField As String, ByVal strErrCode As String, ByVal strFile As String) As Boolean
        checkAge = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)

            Lc_sb.Append("UPDATE " & strTable & " A , " & strTable2 & " B SET A.STATUS = '1', A.CODE_ID = CONCAT(REPLACE(IFNULL(A.CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' strField is raw SQL placed directly after the join condition, inside the
            ' parentheses, so it must be empty or start with AND, for example "AND B.SEX = '1'".
            ' Age is computed the same way as in checkDiagAge and compared with strAge1 and
            ' strAge2.
            Lc_sb.Append(" WHERE A.FILENAME = '" & SqlText(strFile) & "' AND ((A.PID = B.PID AND A.FILENAME = B.FILENAME) " & strField & " ")
            Lc_sb.Append(" AND ((DATE_FORMAT(A.DATE_SERV,'%Y')-DATE_FORMAT(B.BIRTH,'%Y') - (DATE_FORMAT(A.DATE_SERV,'00-%m-%d')<DATE_FORMAT(B.BIRTH,'00-%m-%d'))) < " & strAge1 & "")
            Lc_sb.Append(" OR (DATE_FORMAT(A.DATE_SERV,'%Y')-DATE_FORMAT(B.BIRTH,'%Y') - (DATE_FORMAT(A.DATE_SERV,'00-%m-%d')<DATE_FORMAT(B.BIRTH,'00-%m-%d'))) > " & strAge2 & "))")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkAge = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkAgeMCH(ByVal strTable As String, ByVal strTable2 As String, ByVal strAge1 As String, ByVal strAge2 As String, ByVal strField As String, ByVal strErrCode As String, ByVal strFile As String) As Boolean
        checkAgeMCH = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)

            Lc_sb.Append("UPDATE " & strTable & " A , " & strTable2 & " B SET A.STATUS = '1', A.CODE_ID = CONCAT(REPLACE(IFNULL(A.CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Rows with a blank PPCARE1 are skipped, and age is taken at PPCARE1 instead of
            ' DATE_SERV. PPCARE1 is written without an alias, so it must not also exist in
            ' strTable2.
            Lc_sb.Append(" WHERE A.FILENAME = '" & SqlText(strFile) & "' AND (A.PID = B.PID AND A.FILENAME = B.FILENAME) AND (LENGTH(TRIM(IFNULL(PPCARE1,''))) <> 0 ) ")
            Lc_sb.Append(" AND ((DATE_FORMAT(A.PPCARE1,'%Y')-DATE_FORMAT(B.BIRTH,'%Y') - (DATE_FORMAT(A.PPCARE1,'00-%m-%d')<DATE_FORMAT(B.BIRTH,'00-%m-%d'))) < " & strAge1 & "")
            Lc_sb.Append(" OR (DATE_FORMAT(A.PPCARE1,'%Y')-DATE_FORMAT(B.BIRTH,'%Y') - (DATE_FORMAT(A.PPCARE1,'00-%m-%d')<DATE_FORMAT(B.BIRTH,'00-%m-%d'))) > " & strAge2 & ")")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkAgeMCH = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkGA(ByVal strTable As String, ByVal strErrCode As String, ByVal strFile As String) As Boolean
        checkGA = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " A SET A.STATUS = '1', A.CODE_ID = CONCAT(REPLACE(IFNULL(A.CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' Flags GA below 4 or above 45; the values 4 and 45 pass. A null GA is not flagged.
            Lc_sb.Append(" WHERE A.FILENAME = '" & SqlText(strFile) & "' AND (A.GA < 4 or A.GA >45) ")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkGA = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function checkOTHER(ByVal strTable As String, ByVal strErrCode As String, ByVal strString As String, ByVal strFile As String) As Boolean
        checkOTHER = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " A SET A.STATUS = '1', A.CODE_ID = CONCAT(REPLACE(IFNULL(A.CODE_ID,''),'" & strErrCode & "',''),'" & strErrCode & "')")
            ' strString is any raw condition on alias A. Wrapping it in parentheses keeps an OR
            ' inside it limited to this file.
            Lc_sb.Append(" WHERE A.FILENAME = '" & SqlText(strFile) & "' AND (" & strString & ") ")

            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            checkOTHER = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Public Function updateL_table(ByVal strTable As String, ByVal strWhere As String) As Boolean
        updateL_table = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Deletes with a caller-built condition. An empty strWhere produces invalid SQL, which
            ' CommExecuteTrans reports before returning False.
            Lc_sb.Append("DELETE FROM " & strTable & " WHERE " & strWhere & "")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            updateL_table = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    Public Function InsertM_table(ByVal strTable As String, ByVal strValues As String) As Boolean
        InsertM_table = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' No column list is given, so strValues must supply every column of strTable, in table
            ' order and already quoted.
            Lc_sb.Append("INSERT INTO " & strTable & " VALUES (" & strValues & ")")
            Lc_SQL = Lc_sb.ToString()


            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            InsertM_table = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    '-complete
    Public Function update2to3(ByVal strTable As String) As Boolean
        update2to3 = False
        Try
            Lc_sb = New Text.StringBuilder
            Lc_sb.Remove(0, Lc_sb.Length)
            ' Acts on the whole table across every file, moving all STATUS '2' rows to '3'.
            Lc_sb.Append(" UPDATE " & strTable & " SET STATUS = '3' ")
            Lc_sb.Append(" WHERE STATUS = '2'")
            Lc_SQL = Lc_sb.ToString()

            If Not CommExecuteTrans(Lc_SQL) Then Exit Function

            update2to3 = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
#End Region
End Class

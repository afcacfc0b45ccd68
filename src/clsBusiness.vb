Imports MySql.Data.MySqlClient

Public Class ClsBusiness
    ''' <summary>
    ''' A single shared instance that callers can reuse. The query fields below belong to each
    ''' instance, but the adapter and builder fields are shared by all instances.
    ''' </summary>
    Public Shared Lc_Business As New ClsBusiness
    ''' <summary>
    ''' Holds the adapter from the most recent query started by GetDataAdp, whichever instance ran
    ''' it. AdapterUpdate writes changes back through it, so the table being saved must come from
    ''' the last query run before the save.
    ''' </summary>
    Public Shared Lc_DataAdp As Object
    ''' <summary>
    ''' Keeps the command builder attached to Lc_DataAdp, so the adapter can get insert, update and
    ''' delete commands derived from its last SELECT.
    ''' </summary>
    Public Shared Lc_CommandBuilder As Object
    ''' <summary>
    ''' Text of the last statement built, set just before each GetDataAdp call.
    ''' </summary>
    Private Lc_SQL As String = Nothing
    Private Lc_sb As System.Text.StringBuilder = Nothing
    ''' <summary>
    ''' Records the outcome of the last GetDataAdp call: "not connected", "connected", or the
    ''' message of a swallowed exception.
    ''' </summary>
    Private Lc_Errmsg As String = Nothing

    ''' <summary>
    ''' Nothing becomes "" so a missing value yields an empty literal instead of an error. Otherwise
    ''' MySqlHelper.EscapeString backslash-escapes quotes and backslashes, so O'Brien becomes
    ''' O\'Brien inside the single-quoted literals below. Only values pass through here; table
    ''' names, field lists and condition fragments are concatenated as given.
    ''' </summary>
    Private Shared Function EscapeValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(value)
    End Function

    ''' <summary>
    ''' Runs SqlStr through a new MySqlDataAdapter and returns the filled DataSet, with the result
    ''' in a table named TbName. Every public method goes through here. On no connection or on a
    ''' swallowed error it returns Nothing, so callers must test for Nothing before reading Tables.
    ''' </summary>
    Private Function GetDataAdp( _
        ByVal SqlStr As String, _
        ByVal TbName As String, _
        Optional ByRef ds As DataSet = Nothing) As DataSet
        Dim adp As MySqlDataAdapter

        ' The ByRef ds is replaced at once, so whatever the caller passed is discarded and the
        ' caller's variable already points at this empty DataSet. If one of the rethrows below
        ' fires, the caller is left holding this empty DataSet rather than Nothing.
        ds = New DataSet
        Try
            ' getDB_Conn must return True before any SQL is attempted; False skips the adapter
            ' entirely.
            If Not clsDataAccess.Lc_DataAcc.getDB_Conn() Then
                ds = Nothing
                Lc_Errmsg = "not connected"
            Else
                adp = New MySqlDataAdapter(SqlStr, clsDataAccess.G_ConnMDB_MySql)
                ' Stored before Fill, so AdapterUpdate can later reach this adapter; it is
                ' replaced even if Fill then fails.
                Lc_DataAdp = adp
                ' Fill executes whatever SqlStr holds, including the UPDATE text from
                ' UpdateM_UPLOAD and UpdateM_UPLOAD2. A statement that returns no rows still runs,
                ' but leaves nothing to read in the DataSet.
                adp.Fill(ds, TbName)
                ' Built after Fill so that its insert, update and delete commands come from the
                ' SELECT just run; AdapterUpdate relies on these.
                Lc_CommandBuilder = New MySqlCommandBuilder(Lc_DataAdp)
                Lc_Errmsg = "connected"
            End If
        Catch oleerr As OleDb.OleDbException
            ' Only this error code propagates to the caller. Any other OLE DB error is recorded in
            ' Lc_Errmsg and turned into a Nothing result.
            If oleerr.ErrorCode = &H80040E37 Then
                Throw oleerr
            End If
            ds = Nothing
            Lc_Errmsg = oleerr.Message

        Catch sqlErr As MySqlException
            ' The same pattern for MySQL: this one code is rethrown, and every other
            ' MySqlException becomes a Nothing result with its message kept.
            If sqlErr.ErrorCode = &H80004005 Then '-2147467259
                Throw sqlErr
            End If
            ds = Nothing
            Lc_Errmsg = sqlErr.Message

        Catch err As Exception
            ' Any remaining exception type also ends as Nothing with its message kept.
            ds = Nothing
            Lc_Errmsg = err.Message
        End Try
        Return ds

    End Function

    ''' <summary>
    ''' Prefix search: both pcucode and name are matched with LIKE 'value%', and results are ordered
    ''' by pcucode. Example: "  123 " is trimmed to "123" and matches codes or names starting with
    ''' 123. An empty string becomes LIKE '%' and returns every row with a non-null code or name.
    ''' Passing Nothing throws at Trim; the empty Catch swallows it and Nothing is returned.
    ''' </summary>
    Public Function FnTableHospital(ByVal strHmain As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT h.pcucode,h.name,h.PROVINCE_ID")
            Lc_sb.Append(" FROM l_hospitals AS h")
            Lc_sb.Append(" Where (h.pcucode like '" & EscapeValue(strHmain.Trim) & "%'")
            Lc_sb.Append(" Or h.name like '" & EscapeValue(strHmain.Trim) & "%')")
            Lc_sb.Append(" order by h.pcucode asc ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        End Try
        Return ds

    End Function

    ''' <summary>
    ''' Exact match on the trimmed pcucode, so only rows sharing that code come back. Nothing and
    ''' errors are handled as in FnTableHospital.
    ''' </summary>
    Public Function FnTableHospital2(ByVal strHmain As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT pcucode,name,PROVINCE_ID")
            Lc_sb.Append(" FROM l_hospitals ")
            Lc_sb.Append(" Where pcucode = '" & EscapeValue(strHmain.Trim) & "'")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        End Try
        Return ds

    End Function

    ''' <summary>
    ''' Looks up a province by exact PROVINCE_ID. The id is trimmed first, so " 10 " and "10"
    ''' produce the same query.
    ''' </summary>
    Public Function FnTableProvince(ByVal strProvince_id As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Append("SELECT p.province_id,p.PROVINCE_NAME")
            Lc_sb.Append(" FROM l_province AS p")
            Lc_sb.Append(" Where p.PROVINCE_ID ='" & EscapeValue(strProvince_id.Trim) & "'")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        End Try
        Return ds

    End Function

    ''' <summary>
    ''' An implicit inner join of the three tables: a l_confighcode row appears only when its hcode
    ''' exists in l_hospitals and its province_id exists in l_province. hcodename is the code, a
    ''' space and the hospital name, so code 123 with name X gives "123 X".
    ''' </summary>
    Public Function ConfigHcode() As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT c.hcode, concat(c.hcode , ' ' , h.name) as hcodename, p.province_name")
            Lc_sb.Append(" FROM l_confighcode c, l_hospitals h,l_province p")
            Lc_sb.Append(" where c.hcode = h.pcucode ")
            Lc_sb.Append(" and c.province_id = p.province_id")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Returns all m_upload rows of one type for one upload id, oldest date_send first. Neither
    ''' argument is trimmed, so surrounding spaces become part of the compared value.
    ''' </summary>
    Public Function SelectM_UPLOAD(ByVal strType As String, ByVal strUploadId As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT * ")
            Lc_sb.Append(" FROM m_upload ")
            Lc_sb.Append(" where type = '" + EscapeValue(strType) + "' and UPLOAD_ID = '" + EscapeValue(strUploadId) + "' order by date_send asc")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Sets STATUS to '1' on every row of strTable with the given UPLOAD_ID. The statement runs
    ''' through GetDataAdp's Fill, so the returned DataSet carries no result table, and it is
    ''' Nothing on failure. strTable is inserted as written and must be a valid table name.
    ''' </summary>
    Public Function UpdateM_UPLOAD(ByVal strTable As String, ByVal strUploadId As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1' ")
            Lc_sb.Append(" WHERE UPLOAD_ID = '" & EscapeValue(strUploadId) & "'")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Works like UpdateM_UPLOAD, but picks rows by ROWID, compared as a quoted string.
    ''' </summary>
    Public Function UpdateM_UPLOAD2(ByVal strTable As String, ByVal strRowId As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("UPDATE " & strTable & " SET STATUS = '1' ")
            Lc_sb.Append(" WHERE ROWID = '" & EscapeValue(strRowId) & "'")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Returns all rows of strTable that were loaded from one file name.
    ''' </summary>
    Public Function SelectTmpData(ByVal strTable As String, ByVal strfile As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("Select * From " & strTable & "")
            Lc_sb.Append(" where filename = '" + EscapeValue(strfile) + "'")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Lists every m_files_upload row in descending rowid order. Unlike the MAX(ROWID+0) queries
    ''' below, no numeric conversion is applied, so the order follows the column's own type.
    ''' </summary>
    Public Function SelectM_UPLOAD_FILE() As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT * ")
            Lc_sb.Append(" FROM m_files_upload ")
            Lc_sb.Append(" order by rowid desc ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Summarizes m_upload per upload: rows are grouped by UPLOAD_ID, FILENAME_SEND and TYPE_DESC,
    ''' AMOUNT is summed, and the earliest DATE_SEND is reported as SEND_DATE. strWhere follows
    ''' WHERE unchanged, so it must be a complete, non-empty condition. An empty string leaves
    ''' "where" with nothing after it, the query fails, and Nothing is returned.
    ''' </summary>
    Public Function SelectM_UPLOAD_GROUP(ByVal strWhere As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT UPLOAD_ID, FILENAME_SEND, TYPE_DESC, STATUS, SUM(AMOUNT) AS SUM_AMOUNT, MIN(DATE_SEND) AS SEND_DATE ")
            Lc_sb.Append(" FROM m_upload ")
            Lc_sb.Append(" where " & strWhere & "")
            Lc_sb.Append(" GROUP BY UPLOAD_ID,FILENAME_SEND, TYPE_DESC order by date_send desc ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Builds exactly the statement of SelectM_UPLOAD_GROUP, with the same requirements on
    ''' strWhere.
    ''' </summary>
    Public Function SelectM_UPLOAD_GROUP_EXPORT(ByVal strWhere As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT UPLOAD_ID, FILENAME_SEND, TYPE_DESC, STATUS, SUM(AMOUNT) AS SUM_AMOUNT, MIN(DATE_SEND) AS SEND_DATE ")
            Lc_sb.Append(" FROM m_upload ")
            Lc_sb.Append(" where " & strWhere & "")
            Lc_sb.Append(" GROUP BY UPLOAD_ID,FILENAME_SEND, TYPE_DESC order by date_send desc ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' The OR returns rows when this file name is recorded or when any file has status '0'. A
    ''' non-empty result alone therefore does not show that this file exists; callers must inspect
    ''' FILENAME and STATUS in the rows.
    ''' </summary>
    Public Function CheckM_UPLOAD(ByVal strFilename As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT FILENAME, STATUS ")
            Lc_sb.Append(" FROM m_files_upload ")
            Lc_sb.Append(" where FILENAME = '" & EscapeValue(strFilename) & "' OR status = '0' ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Counts rows of strTable with this FILENAME. The count is in column AMOUNT of the first row
    ''' of Table1, and is 0 when none match.
    ''' </summary>
    Public Function countM_UPLOAD(ByVal strTable As String, ByVal tmpFilename As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT COUNT(*) AS AMOUNT ")
            Lc_sb.Append(" FROM " & strTable & " WHERE FILENAME = '" & EscapeValue(tmpFilename) & "'")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' ROWID+0 makes MySQL compare numerically, so for ROWID values '9' and '10' the result is 10,
    ''' where a text comparison would give '9'. An empty table yields one row whose AMOUNT is
    ''' DBNull.
    ''' </summary>
    Public Function countM_FILE_UPLOAD(ByVal strTable As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT MAX(ROWID+0) AS AMOUNT ")
            Lc_sb.Append(" FROM " & strTable & "")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Like countM_UPLOAD, but counts only the file's rows whose STATUS is '1', the value the two
    ''' UpdateM_UPLOAD methods set.
    ''' </summary>
    Public Function countM_UPLOAD2(ByVal strTable As String, ByVal strFile As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT COUNT(*) AS AMOUNT ")
            Lc_sb.Append(" FROM " & strTable & " WHERE STATUS = '1' ")
            Lc_sb.Append(" AND FILENAME = '" & EscapeValue(strFile) & "'")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Counts distinct PID values among rows of strTable with STATUS '2', so several rows for one
    ''' PID count once. NULL PIDs are not counted.
    ''' </summary>
    Public Function countM_TO_EXPORT_OP1(ByVal strTable As String, ByVal strTable2 As String, ByVal strJoin As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT COUNT(DISTINCT(PID)) AS AMOUNT ")
            Lc_sb.Append(" FROM " & strTable & "  WHERE STATUS = '2' ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' An inner join of strTable (alias A) and strTable2 (alias B) on the caller's strJoin
    ''' condition, which must refer to A and B, for example A.PID = B.PID. A pair counts only when
    ''' both sides have STATUS '2'. One A row matching three B rows counts three times.
    ''' </summary>
    Public Function countM_TO_EXPORT_OP(ByVal strTable As String, ByVal strTable2 As String, ByVal strJoin As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT COUNT(*) AS AMOUNT ")
            Lc_sb.Append(" FROM " & strTable & " A JOIN  " & strTable2 & " B ON(" & strJoin & ") WHERE A.STATUS = '2' AND B.STATUS = '2' ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Returns every column of strTable rows with STATUS '2'. countM_TO_EXPORT_OP1 uses the same
    ''' filter but counts distinct PIDs, so its AMOUNT can be smaller than the row count here.
    ''' </summary>
    Public Function Select_EXPORT_OP1(ByVal strTable As String, ByVal strTable2 As String, ByVal strJoin As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT * ")
            Lc_sb.Append(" FROM " & strTable & " WHERE STATUS = '2' ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' The row-level counterpart of countM_TO_EXPORT_OP: with the same join and filter, its row
    ''' count equals that method's AMOUNT. SELECT * returns the columns of both joined tables.
    ''' </summary>
    Public Function Select_EXPORT_OP(ByVal strTable As String, ByVal strTable2 As String, ByVal strJoin As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT * ")
            Lc_sb.Append(" FROM " & strTable & " A JOIN " & strTable2 & " B ON(" & strJoin & ") WHERE A.STATUS = '2' AND B.STATUS = '2' ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' A SELECT built entirely from the caller's text: strField is the column list and strTable the
    ''' source. strWhere must not be empty, because WHERE is always written.
    ''' </summary>
    Public Function Select_EXPORT_TEXT(ByVal strField As String, ByVal strTable As String, ByVal strWhere As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT " & strField & " ")
            Lc_sb.Append(" FROM " & strTable & " WHERE " & strWhere & " ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Counts STATUS '2' rows in strTable without any file filter.
    ''' </summary>
    Public Function countM_TO_EXPORT_SERVICE(ByVal strTable As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT COUNT(*) AS AMOUNT ")
            Lc_sb.Append(" FROM " & strTable & " WHERE STATUS = '2'")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' strTable is declared without a type, so it arrives as Object and becomes text through the
    ''' concatenation. Loading the whole table also leaves Lc_DataAdp and its command builder ready
    ''' for AdapterUpdate on that table.
    ''' </summary>
    Public Function ImportDataTable_M_18(ByVal strTable) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Append("SELECT * FROM " & strTable & "")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Writes the added, changed and deleted rows of dt back through Lc_DataAdp and returns the
    ''' number of rows affected. Lc_DataAdp is an Object, so the call is resolved at run time, and
    ''' it is Nothing until some query has run. The command builder can only produce UPDATE and
    ''' DELETE commands when the last SELECT was on a single table and returned a primary key or
    ''' unique column.
    ''' </summary>
    Public Function AdapterUpdate(ByVal dt As DataTable) As Integer
        Try
            Return Lc_DataAdp.update(dt)
        Catch ex As Exception
            ' Errors are passed on to the caller here, rather than swallowed as in the query
            ' methods.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Finds duplicate values of strField within one file. Each returned row is one duplicated
    ''' value, with the lowest numeric ROWID in its group and the group's count. For example, two
    ''' rows sharing a key with ROWIDs '12' and '3' give ROWID 3 and COUNT(*) 2. Values that occur
    ''' once are not returned.
    ''' </summary>
    Public Function checkDup(ByVal strTable As String, ByVal strField As String, ByVal strFile As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT " & strField & ", MIN(ROWID+0) ROWID, COUNT(*) FROM " & strTable & " WHERE FILENAME = '" & EscapeValue(strFile) & "' GROUP BY " & strField & " HAVING COUNT(*) > 1  ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Runs the same duplicate search across all files, limited to rows with STATUS '0', '2' or
    ''' '3'.
    ''' </summary>
    Public Function checkDup2(ByVal strTable As String, ByVal strField As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT " & strField & ", MIN(ROWID+0) ROWID, COUNT(*) FROM " & strTable & " WHERE STATUS = '0' OR STATUS = '2' OR STATUS = '3' GROUP BY " & strField & " HAVING COUNT(*) > 1  ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Runs the duplicate search across all files, limited to STATUS '2' rows.
    ''' </summary>
    Public Function checkDup3(ByVal strTable As String, ByVal strField As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT " & strField & ", MIN(ROWID+0) ROWID, COUNT(*) FROM " & strTable & " WHERE STATUS = '2' GROUP BY " & strField & " HAVING COUNT(*) > 1  ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' strStatus is placed unquoted inside parentheses, so the caller supplies any quotes. A value
    ''' such as '0' OR A.STATUS = '3' stays grouped and is still ANDed with the file name.
    ''' </summary>
    Public Function SelectData(ByVal strTable As String, ByVal strStatus As String, ByVal strFile As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT * FROM " & strTable & " A WHERE (A.STATUS = " & strStatus & ") AND FILENAME = '" & EscapeValue(strFile) & "'")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' The LEFT JOIN keeps every matching A row of the file even when strTable2 has no row with the
    ''' same PID and FILENAME; B's columns are then null. The status filter applies to A only.
    ''' </summary>
    Public Function SelectData2(ByVal strTable As String, ByVal strTable2 As String, ByVal strStatus As String, ByVal strFile As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT * FROM " & strTable & " A LEFT JOIN " & strTable2 & " B ON(A.PID = B.PID AND A.FILENAME = B.FILENAME) WHERE A.FILENAME = '" & EscapeValue(strFile) & "' AND (A.STATUS = " & strStatus & ")")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Looks up one error code row by CODE_ID. The error codes rethrown by GetDataAdp land in this
    ''' Catch, are shown in a message box, and leave ds as the empty DataSet that GetDataAdp
    ''' created. Other failures return Nothing silently.
    ''' </summary>
    Public Function SelectErrorCODE(ByVal strCodeId As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT * FROM l_error_code WHERE CODE_ID = '" & EscapeValue(strCodeId) & "'")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Counts a file's rows with STATUS '0', '2' or '3' whose strField column is exactly '+'. The
    ''' parentheses keep the ORed status tests inside the FILENAME condition.
    ''' </summary>
    Public Function countAddOn(ByVal strTable As String, ByVal strField As String, ByVal strFile As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT COUNT(*) AS AMOUNT ")
            Lc_sb.Append(" FROM " & strTable & " WHERE FILENAME = '" & EscapeValue(strFile) & "' AND (STATUS = '0' OR STATUS = '2' OR STATUS = '3') AND " & strField & " = '+' ")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' strWhere follows the table name after one space and no WHERE keyword is added. It must
    ''' therefore carry its own clause, such as "WHERE x = 1" or "ORDER BY ...", or be empty to
    ''' return every row.
    ''' </summary>
    Public Function SelectL_TABLE(ByVal strTable As String, ByVal strWhere As String) As DataSet
        Dim ds As DataSet = Nothing

        Lc_sb = New System.Text.StringBuilder
        Try
            Lc_sb.Remove(0, Lc_sb.Length)
            Lc_sb.Append("SELECT * ")
            Lc_sb.Append(" FROM " & strTable & "")
            Lc_sb.Append(" " & strWhere & "")
            Lc_SQL = Lc_sb.ToString
            ds = GetDataAdp(Lc_SQL, "Table1", ds)
        Catch ex As Exception
        Finally
        End Try
        Return ds
    End Function

End Class

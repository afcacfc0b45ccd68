' Writes database rows into pipe-delimited text files, one file per table, and each function takes
' a target path and returns True only after its header and every selected row are written. Each
' function runs the same steps. It builds an empty DataTable that only names the columns and
' writes those names as the header line. It then calls clsDataAccess.Lc_DataAcc.getDB_Conn,
' fetches rows through ClsBusiness.Lc_Business.Select_EXPORT_TEXT, and writes each row's values in
' query order. The header comes from the local column list and the data from the query's column
' list, so a column added to one must be added to the other at the same position.
Imports System.IO

Partial Public Class frmExport
    Inherits System.Windows.Forms.Form


    '--------------------person------------------------
    ''' <summary>
    ''' Writes exported M_PERSON rows to Path: one header line, then one pipe-delimited line per
    ''' row.
    ''' </summary>
    Private Function Exp_Person(ByVal Path As String) As Boolean

        ' Str is the separator written before the next field. It is empty before the first field
        ' of a line and "|" after it, so no line starts or ends with a delimiter. For example, the
        ' columns PCUCODE, CID and PID give "PCUCODE|CID|PID".
        Dim Str As String = ""

        ' The writer is created before the Try, so a bad or locked path throws out of the function
        ' without the message box, instead of returning False. Passing False for append truncates
        ' any existing file at Path.
        Dim sw As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim DS As DataSet
        Dim dt As New DataTable

        ' These 33 columns only supply header names. The table gets no rows and is replaced by the
        ' query result further down. Data fields are written by position, so this order must match
        ' the select list passed to Select_EXPORT_TEXT.
        dt.Columns.Add("PCUCODE")
        dt.Columns.Add("CID")
        dt.Columns.Add("PID")
        dt.Columns.Add("HID")
        dt.Columns.Add("PRENAME")
        dt.Columns.Add("NAME")
        dt.Columns.Add("LNAME")
        dt.Columns.Add("HN")
        dt.Columns.Add("SEX")
        dt.Columns.Add("BIRTH")
        dt.Columns.Add("HOUSE")
        dt.Columns.Add("VILLAGE")
        dt.Columns.Add("TAMBON")
        dt.Columns.Add("AMPUR")
        dt.Columns.Add("CHANGWAT")
        dt.Columns.Add("MSTATUS")
        dt.Columns.Add("OCCUPA")
        dt.Columns.Add("RACE")
        dt.Columns.Add("NATION")
        dt.Columns.Add("RELIGION")
        dt.Columns.Add("EDUCATE")
        dt.Columns.Add("FSTATUS")
        dt.Columns.Add("FATHER")
        dt.Columns.Add("MOTHER")
        dt.Columns.Add("COUPLE")
        dt.Columns.Add("MOVEIN")
        dt.Columns.Add("DISCHAR")
        dt.Columns.Add("DDISCH")
        dt.Columns.Add("BGROUP")
        dt.Columns.Add("LABOR")
        dt.Columns.Add("VHID")
        dt.Columns.Add("TYPEAREA")
        dt.Columns.Add("D_UPDATE")


        Try
            For Each cl As DataColumn In dt.Columns
                sw.Write(Str)
                Str = "|"
                sw.Write(cl.ColumnName)

            Next
            sw.WriteLine()
            ' Reset so that the first value of the first data row is not preceded by a separator.
            Str = ""
            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' The filter keeps persons with STATUS '2' who also have at least one M_SERVICE row
            ' with STATUS '2'. A person whose own status is '2' but who has no such service row is
            ' left out.
            DS = ClsBusiness.Lc_Business.Select_EXPORT_TEXT("PCUCODE,CID,PID,HID,PRENAME,NAME,LNAME,HN,SEX,BIRTH,HOUSE,VILLAGE,TAMBON,AMPUR,CHANGWAT,MSTATUS,OCCUPA,RACE,NATION,RELIGION,EDUCATE,FSTATUS,FATHER,MOTHER,COUPLE,MOVEIN,DISCHAR,DDISCH,BGROUP,LABOR,VHID,TYPEAREA,D_UPDATE", "M_PERSON", " STATUS = '2' AND PID IN(SELECT PID FROM M_SERVICE WHERE STATUS = '2') ")
            ' Only the first table of the result is read. If it has no rows, the file holds just
            ' the header and the function still returns True.
            dt = DS.Tables(0)
            For Each dr As DataRow In dt.Rows
                ' ItemArray returns values in the query's column order. Write(Object) writes each
                ' value's ToString, so a DBNull becomes an empty field, as in "A||C", and dates
                ' and numbers take the current culture's format.
                Dim objarr As Object() = dr.ItemArray
                For i As Integer = 0 To objarr.Length - 1
                    Dim obj As Object = objarr(i)
                    sw.Write(Str)
                    Str = "|"
                    sw.Write(obj)
                Next
                ' Reset after each row so the next line begins without a separator. WriteLine then
                ' ends the current line.
                Str = ""
                sw.WriteLine()
            Next
            ' This is reached only after the last row is written. Any exception skips it, and the
            ' function returns the Boolean default, False.
            Exp_Person = True
        Catch ex As Exception
            ' A failure is shown and False is returned, so the caller stops the export. The file
            ' keeps the header plus any rows written before the failure.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This runs on success and on failure. Closing flushes the buffered text and releases
            ' the file, so the caller can reopen or move it.
            sw.Close()
            sw.Dispose()
            dt.Dispose()
        End Try

    End Function
    '-------------- service----------------------------------------------
    Private Function Exp_Service(ByVal Path As String) As Boolean

        Dim Str As String = ""

        ' This export is built the same way as the person export: the file at Path is overwritten,
        ' and a failure to open it escapes without a message.
        Dim sw As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim DS As DataSet
        Dim dt As New DataTable

        ' These 20 header names must stay in the same order as the 20 names in the select list
        ' below. SERVICE_TYPE and COST come last in both.
        dt.Columns.Add("PCUCODE")
        dt.Columns.Add("PID")
        dt.Columns.Add("SEQ")
        dt.Columns.Add("DATE_SERV")
        dt.Columns.Add("LOCATE")
        dt.Columns.Add("PTTYPE")
        dt.Columns.Add("INTIME")
        dt.Columns.Add("PRICE")
        dt.Columns.Add("INSTYPE")
        dt.Columns.Add("INSID")
        dt.Columns.Add("MAIN")
        dt.Columns.Add("PAY")
        dt.Columns.Add("REFERIN")
        dt.Columns.Add("REFINHOS")
        dt.Columns.Add("REFEROUT")
        dt.Columns.Add("REFOUHOS")
        dt.Columns.Add("D_UPDATE")
        dt.Columns.Add("CLINIC")
        dt.Columns.Add("SERVICE_TYPE")
        dt.Columns.Add("COST")

        Try
            For Each cl As DataColumn In dt.Columns
                sw.Write(Str)
                Str = "|"
                sw.Write(cl.ColumnName)

            Next
            sw.WriteLine()
            ' Cleared so the data rows start fresh after the header's trailing "|" state.
            Str = ""
            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' Only the table's own STATUS = '2' filters these rows. They are the rows the person
            ' export's subquery checks, so every person in the person file has at least one line
            ' in this file.
            DS = ClsBusiness.Lc_Business.Select_EXPORT_TEXT("PCUCODE,PID,SEQ,DATE_SERV,LOCATE,PTTYPE,INTIME,PRICE,INSTYPE,INSID,MAIN,PAY,REFERIN,REFINHOS,REFEROUT,REFOUHOS,D_UPDATE,CLINIC,SERVICE_TYPE,COST", "M_SERVICE", "STATUS = '2' ")
            dt = DS.Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim objarr As Object() = dr.ItemArray
                For i As Integer = 0 To objarr.Length - 1
                    Dim obj As Object = objarr(i)
                    sw.Write(Str)
                    Str = "|"
                    ' A value that itself contains "|" is written as it is, so it would split into
                    ' extra fields for any reader that splits on the pipe.
                    sw.Write(obj)
                Next
                Str = ""
                sw.WriteLine()
            Next
            ' Only a complete pass sets True; a failure returns False and leaves a partial file
            ' behind.
            Exp_Service = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            sw.Close()
            sw.Dispose()
            dt.Dispose()
        End Try

    End Function
    '----------------------diag-----------------------
    Private Function Exp_Diag(ByVal Path As String) As Boolean

        Dim Str As String = ""

        Dim sw As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim DS As DataSet
        Dim dt As New DataTable

        ' These eight columns, ending with CLINIC, match the select list below position for
        ' position.
        dt.Columns.Add("PCUCODE")
        dt.Columns.Add("PID")
        dt.Columns.Add("SEQ")
        dt.Columns.Add("DATE_SERV")
        dt.Columns.Add("DIAGTYPE")
        dt.Columns.Add("DIAGCODE")
        dt.Columns.Add("D_UPDATE")
        dt.Columns.Add("CLINIC")
        Try
            For Each cl As DataColumn In dt.Columns
                sw.Write(Str)
                Str = "|"
                sw.Write(cl.ColumnName)

            Next
            sw.WriteLine()
            Str = ""
            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' Only the first table from the result is written. An empty result gives a file with
            ' just the header line.
            DS = ClsBusiness.Lc_Business.Select_EXPORT_TEXT("PCUCODE,PID,SEQ,DATE_SERV,DIAGTYPE,DIAGCODE,D_UPDATE,CLINIC", "M_DIAG", "STATUS = '2' ")
            dt = DS.Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim objarr As Object() = dr.ItemArray
                ' Each value is written as its ToString, so a null database value comes out as an
                ' empty field between two pipes.
                For i As Integer = 0 To objarr.Length - 1
                    Dim obj As Object = objarr(i)
                    sw.Write(Str)
                    Str = "|"
                    sw.Write(obj)
                Next
                Str = ""
                sw.WriteLine()
            Next
            ' Set only after every row is written. An exception skips this, so the caller gets
            ' False.
            Exp_Diag = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Close flushes the buffered text and releases the file in both the success and the
            ' failure case.
            sw.Close()
            sw.Dispose()
            dt.Dispose()
        End Try

    End Function
    '--------------------proced-----------------------------------------------------
    Private Function Exp_Proced(ByVal Path As String) As Boolean

        Dim Str As String = ""

        Dim sw As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim DS As DataSet
        Dim dt As New DataTable

        ' The eight header columns must keep the order of the select list below. PROCED and
        ' SERVPRIC sit between DATE_SERV and D_UPDATE.
        dt.Columns.Add("PCUCODE")
        dt.Columns.Add("PID")
        dt.Columns.Add("SEQ")
        dt.Columns.Add("DATE_SERV")
        dt.Columns.Add("PROCED")
        dt.Columns.Add("SERVPRIC")
        dt.Columns.Add("D_UPDATE")
        dt.Columns.Add("CLINIC")
        Try
            For Each cl As DataColumn In dt.Columns
                sw.Write(Str)
                Str = "|"
                sw.Write(cl.ColumnName)

            Next
            sw.WriteLine()
            Str = ""
            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' Filtered on the table's own STATUS = '2' only. Unlike the person export, there is no
            ' check against M_SERVICE.
            DS = ClsBusiness.Lc_Business.Select_EXPORT_TEXT("PCUCODE,PID,SEQ,DATE_SERV,PROCED,SERVPRIC,D_UPDATE,CLINIC", "M_PROCED", "STATUS = '2' ")
            dt = DS.Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim objarr As Object() = dr.ItemArray
                For i As Integer = 0 To objarr.Length - 1
                    Dim obj As Object = objarr(i)
                    sw.Write(Str)
                    Str = "|"
                    ' Numeric values such as SERVPRIC are written through ToString, so the decimal
                    ' separator follows the current culture.
                    sw.Write(obj)
                Next
                Str = ""
                sw.WriteLine()
            Next
            Exp_Proced = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            sw.Close()
            sw.Dispose()
            ' By this point dt may be the table returned by the query rather than the one built
            ' above, and that table is what gets disposed.
            dt.Dispose()
        End Try

    End Function
    '---------------------drug-----------------------
    Private Function Exp_Drug(ByVal Path As String) As Boolean

        Dim Str As String = ""

        Dim sw As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim DS As DataSet
        Dim dt As New DataTable

        ' The 14 header columns run from PCUCODE to CLINIC. DNAME, DIDSTD, UNIT and UNIT_PACKING
        ' must stay between DRUGCOST and D_UPDATE to match the query order.
        dt.Columns.Add("PCUCODE")
        dt.Columns.Add("PID")
        dt.Columns.Add("SEQ")
        dt.Columns.Add("DATE_SERV")
        dt.Columns.Add("DID")
        dt.Columns.Add("AMOUNT")
        dt.Columns.Add("DRUGPRIC")
        dt.Columns.Add("DRUGCOST")
        dt.Columns.Add("DNAME")
        dt.Columns.Add("DIDSTD")
        dt.Columns.Add("UNIT")
        dt.Columns.Add("UNIT_PACKING")
        dt.Columns.Add("D_UPDATE")
        dt.Columns.Add("CLINIC")
        Try
            For Each cl As DataColumn In dt.Columns
                sw.Write(Str)
                Str = "|"
                sw.Write(cl.ColumnName)

            Next
            sw.WriteLine()
            Str = ""
            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' The query asks for the same 14 names. A rename here without the same change to the
            ' header list would leave the header and the data misaligned.
            DS = ClsBusiness.Lc_Business.Select_EXPORT_TEXT("PCUCODE,PID,SEQ,DATE_SERV,DID,AMOUNT,DRUGPRIC,DRUGCOST,DNAME,DIDSTD,UNIT,UNIT_PACKING,D_UPDATE,CLINIC", "M_DRUG", "STATUS = '2' ")
            dt = DS.Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim objarr As Object() = dr.ItemArray
                For i As Integer = 0 To objarr.Length - 1
                    Dim obj As Object = objarr(i)
                    sw.Write(Str)
                    Str = "|"
                    ' Text columns such as DNAME go out unquoted, so a name containing "|" or a
                    ' line break would shift every later field of that row for a reader that
                    ' splits on the pipe.
                    sw.Write(obj)
                Next
                Str = ""
                sw.WriteLine()
            Next
            ' Set only after the last drug row has been written.
            Exp_Drug = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            sw.Close()
            sw.Dispose()
            dt.Dispose()
        End Try

    End Function
    '------------epi------------------------
    Private Function Exp_Epi(ByVal Path As String) As Boolean

        Dim Str As String = ""

        Dim sw As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim DS As DataSet
        Dim dt As New DataTable

        ' Seven columns, with no CLINIC, unlike the diagnosis, procedure and drug exports. The
        ' select list below uses the same seven in the same order.
        dt.Columns.Add("PCUCODE")
        dt.Columns.Add("PID")
        dt.Columns.Add("SEQ")
        dt.Columns.Add("DATE_SERV")
        dt.Columns.Add("VCCTYPE")
        dt.Columns.Add("VCCPLACE")
        dt.Columns.Add("D_UPDATE")

        Try
            For Each cl As DataColumn In dt.Columns
                sw.Write(Str)
                Str = "|"
                sw.Write(cl.ColumnName)

            Next
            sw.WriteLine()
            Str = ""
            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' The filter is STATUS = '2' on M_EPI only.
            DS = ClsBusiness.Lc_Business.Select_EXPORT_TEXT("PCUCODE,PID,SEQ,DATE_SERV,VCCTYPE,VCCPLACE,D_UPDATE", "M_EPI", "STATUS = '2' ")
            dt = DS.Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim objarr As Object() = dr.ItemArray
                For i As Integer = 0 To objarr.Length - 1
                    Dim obj As Object = objarr(i)
                    sw.Write(Str)
                    Str = "|"
                    sw.Write(obj)
                Next
                ' Reset so that each row starts without a leading "|". A row therefore holds
                ' exactly one fewer separator than it has fields.
                Str = ""
                sw.WriteLine()
            Next
            Exp_Epi = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            sw.Close()
            sw.Dispose()
            dt.Dispose()
        End Try

    End Function
    '--------------------anc-----------------------------------------------------
    Private Function Exp_Anc(ByVal Path As String) As Boolean

        Dim Str As String = ""

        Dim sw As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim DS As DataSet
        Dim dt As New DataTable

        ' Ten columns, in the same order as the query below. GRAVIDA, ANCNO, GA and ANCRES sit
        ' between APLACE and D_UPDATE.
        dt.Columns.Add("PCUCODE")
        dt.Columns.Add("PID")
        dt.Columns.Add("SEQ")
        dt.Columns.Add("DATE_SERV")
        dt.Columns.Add("APLACE")
        dt.Columns.Add("GRAVIDA")
        dt.Columns.Add("ANCNO")
        dt.Columns.Add("GA")
        dt.Columns.Add("ANCRES")
        dt.Columns.Add("D_UPDATE")


        Try
            For Each cl As DataColumn In dt.Columns
                sw.Write(Str)
                Str = "|"
                sw.Write(cl.ColumnName)

            Next
            sw.WriteLine()
            Str = ""
            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' Only rows with STATUS = '2' are written. Other statuses are never read.
            DS = ClsBusiness.Lc_Business.Select_EXPORT_TEXT("PCUCODE,PID,SEQ,DATE_SERV,APLACE,GRAVIDA,ANCNO,GA,ANCRES,D_UPDATE", "M_ANC", "STATUS = '2' ")
            dt = DS.Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim objarr As Object() = dr.ItemArray
                For i As Integer = 0 To objarr.Length - 1
                    Dim obj As Object = objarr(i)
                    sw.Write(Str)
                    Str = "|"
                    sw.Write(obj)
                Next
                Str = ""
                sw.WriteLine()
            Next
            ' True is returned only after the full file has been written. Any earlier failure
            ' falls to the Catch and returns False.
            Exp_Anc = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            sw.Close()
            sw.Dispose()
            dt.Dispose()
        End Try

    End Function
    '---------------------fp------------------------------------------------
    Private Function Exp_Fp(ByVal Path As String) As Boolean

        Dim Str As String = ""

        Dim sw As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim DS As DataSet
        Dim dt As New DataTable

        ' Nine columns. DID and AMOUNT share their names with columns in the drug export but are
        ' written here from M_FP.
        dt.Columns.Add("PCUCODE")
        dt.Columns.Add("PID")
        dt.Columns.Add("SEQ")
        dt.Columns.Add("DATE_SERV")
        dt.Columns.Add("FPTYPE")
        dt.Columns.Add("DID")
        dt.Columns.Add("AMOUNT")
        dt.Columns.Add("FPPLACE")
        dt.Columns.Add("D_UPDATE")

        Try
            For Each cl As DataColumn In dt.Columns
                sw.Write(Str)
                Str = "|"
                sw.Write(cl.ColumnName)

            Next
            sw.WriteLine()
            Str = ""
            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' The select list must name these nine columns in the same order as the header,
            ' because values are written by position.
            DS = ClsBusiness.Lc_Business.Select_EXPORT_TEXT("PCUCODE,PID,SEQ,DATE_SERV,FPTYPE,DID,AMOUNT,FPPLACE,D_UPDATE", "M_FP", "STATUS = '2' ")
            dt = DS.Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim objarr As Object() = dr.ItemArray
                For i As Integer = 0 To objarr.Length - 1
                    Dim obj As Object = objarr(i)
                    sw.Write(Str)
                    Str = "|"
                    sw.Write(obj)
                Next
                Str = ""
                sw.WriteLine()
            Next
            ' Reached only when the query and every write succeeded.
            Exp_Fp = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            sw.Close()
            sw.Dispose()
            dt.Dispose()
        End Try

    End Function
    '-----------------------mch--------------------------------------------
    Private Function Exp_Mch(ByVal Path As String) As Boolean

        Dim Str As String = ""

        Dim sw As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim DS As DataSet
        Dim dt As New DataTable

        ' All 28 columns are listed. This table has no SEQ or DATE_SERV, so its lines do not
        ' follow the PCUCODE|PID|SEQ|DATE_SERV layout of the visit-level exports.
        dt.Columns.Add("PCUCODE")
        dt.Columns.Add("PID")
        dt.Columns.Add("GRAVIDA")
        dt.Columns.Add("LMP")
        dt.Columns.Add("EDC")
        dt.Columns.Add("VDRL_RS")
        dt.Columns.Add("HB_RS")
        dt.Columns.Add("HIV_RS")
        dt.Columns.Add("DATEHCT")
        dt.Columns.Add("HCT_RS")
        dt.Columns.Add("THALASS")
        dt.Columns.Add("DENTAL")
        dt.Columns.Add("TCARIES")
        dt.Columns.Add("TARTAR")
        dt.Columns.Add("GUMINF")
        dt.Columns.Add("BDATE")
        dt.Columns.Add("BRESULT")
        dt.Columns.Add("BPLACE")
        dt.Columns.Add("BHOSP")
        dt.Columns.Add("BTYPE")
        dt.Columns.Add("BDOCTOR")
        dt.Columns.Add("LBORN")
        dt.Columns.Add("SBORN")
        dt.Columns.Add("PPCARE1")
        dt.Columns.Add("PPCARE2")
        dt.Columns.Add("PPCARE3")
        dt.Columns.Add("PPRES")
        dt.Columns.Add("D_UPDATE")

        Try
            For Each cl As DataColumn In dt.Columns
                sw.Write(Str)
                Str = "|"
                sw.Write(cl.ColumnName)

            Next
            sw.WriteLine()
            Str = ""
            clsDataAccess.Lc_DataAcc.getDB_Conn()

            ' This list must keep the same 28 names in the same order as the header. The leading
            ' space in the filter string makes no difference to which rows match STATUS = '2'.
            DS = ClsBusiness.Lc_Business.Select_EXPORT_TEXT("PCUCODE,PID,GRAVIDA,LMP,EDC,VDRL_RS,HB_RS,HIV_RS,DATEHCT,HCT_RS,THALASS,DENTAL,TCARIES,TARTAR,GUMINF,BDATE,BRESULT,BPLACE,BHOSP,BTYPE,BDOCTOR,LBORN,SBORN,PPCARE1,PPCARE2,PPCARE3,PPRES,D_UPDATE", "M_MCH", " STATUS = '2' ")
            dt = DS.Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim objarr As Object() = dr.ItemArray
                For i As Integer = 0 To objarr.Length - 1
                    Dim obj As Object = objarr(i)
                    sw.Write(Str)
                    Str = "|"
                    ' Date columns such as LMP, EDC and BDATE are written through ToString, so
                    ' their text format follows the current culture and not a fixed pattern.
                    sw.Write(obj)
                Next
                Str = ""
                sw.WriteLine()
            Next
            ' Set only after every MCH row has been written. A failure leaves the Boolean default,
            ' False.
            Exp_Mch = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The writer is closed on every path through the Try, so the file handle is never left
            ' open after the function returns.
            sw.Close()
            sw.Dispose()
            dt.Dispose()
        End Try

    End Function

End Class

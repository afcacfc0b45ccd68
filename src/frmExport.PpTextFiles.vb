' Writes two pipe-delimited text exports for postpartum care. Exp_Pp writes delivery records from
' M_PP, and Exp_Person_pp writes the M_PERSON rows of people who have a mother or child record.
' Both open the file, write a header built from a local DataTable's column names, query rows with
' STATUS '2' through Lc_Business.Select_EXPORT_TEXT, and write one line per row. Each returns True
' only when every step finishes; otherwise it returns the default False.
Imports System.IO

Partial Public Class frmExport
    Inherits System.Windows.Forms.Form

    '=========================================
    '=============ระบบการดูแลหลังคลอด (PUERPERAL)=========
    '=========================================

    Private Function Exp_Pp(ByVal Path As String) As Boolean
        ' The file is overwritten, not appended. It is written with Encoding.Default, so any
        ' reader must decode it with that same encoding.
        Dim s As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim ds As DataSet
        Dim dt As New DataTable
        Dim SField As String = ""
        ' These columns exist only to produce the header line. Their order must match the field
        ' list passed to Select_EXPORT_TEXT below, because the data values are written by
        ' position, not by name.
        dt.Columns.Add("PCUCODE")  '1
        dt.Columns.Add("PID")
        dt.Columns.Add("MPID")
        dt.Columns.Add("GRAVIDA")
        dt.Columns.Add("BDATE")  'YYYYMMDD
        dt.Columns.Add("BPLACE")
        dt.Columns.Add("BHOSP")
        dt.Columns.Add("BTYPE")
        dt.Columns.Add("BDOCTOR")
        dt.Columns.Add("BWEIGHT")
        dt.Columns.Add("ASPHYXIA")
        dt.Columns.Add("VITK")
        dt.Columns.Add("BCARE1")
        dt.Columns.Add("BCARE2")
        dt.Columns.Add("BCARE3")
        dt.Columns.Add("BCRES")
        dt.Columns.Add("D_UPDATE") '17
        Try
            For Each c As DataColumn In dt.Columns
                ' SField is empty before the first name and "|" after it, so the separator goes
                ' between names and never leads the line; columns A, B and C give A|B|C.
                s.Write(SField)
                SField = "|"
                s.Write(c.ColumnName)
            Next
            s.WriteLine()
            ' Reset so the first value of the first data row also has no leading separator.
            SField = ""
            With Lc_DataAcc
                .getDB_Conn()
                ' Only rows with STATUS = '2' are exported, and getDB_Conn is called before the
                ' query.
                ds = Lc_Business.Select_EXPORT_TEXT("PCUCODE,PID,MPID,GRAVIDA,BDATE,BPLACE,BHOSP,BTYPE,BDOCTOR,BWEIGHT,ASPHYXIA,VITK,BCARE1,BCARE2,BCARE3,BCRES,D_UPDATE", "M_PP", " STATUS = '2' ")
                ' From here dt is the query result, so the Finally block disposes that table.
                dt = ds.Tables(0)
                For Each r As DataRow In dt.Rows
                    Dim itmArr As Object() = r.ItemArray
                    For i = 0 To itmArr.Length - 1
                        Dim itm = itmArr(i)
                        s.Write(SField)
                        SField = "|"
                        ' Write(Object) writes the value's ToString. A DBNull becomes an empty
                        ' field between two pipes, and dates come out in the current culture's
                        ' format.
                        s.Write(itm)
                    Next
                    SField = ""
                    s.WriteLine()
                Next
            End With
            ' Assigning to the function name sets the result. An exception skips this assignment,
            ' so the function returns False.
            Exp_Pp = True


        Catch ex As Exception
            ' A failure is shown and False is returned, so the caller stops the export. The file may
            ' hold just the header or part of the rows.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and failure alike, so the file is closed even when the query throws.
            s.Close()
            s.Dispose()
            dt.Dispose()
        End Try
    End Function

    Private Function Exp_Person_pp(ByVal Path As String) As Boolean
        Dim s As New StreamWriter(Path, False, System.Text.Encoding.Default)
        Dim ds As DataSet
        Dim dt As New DataTable
        Dim SField As String = ""
        dt.Columns.Add("PCUCODE")  '1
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
        dt.Columns.Add("RELIGION") '20
        dt.Columns.Add("EDUCATE")
        dt.Columns.Add("FSTATUS")
        dt.Columns.Add("FATHER")
        dt.Columns.Add("MOTHER")
        dt.Columns.Add("COUPLE")
        dt.Columns.Add("MOVEIN")
        dt.Columns.Add("DISCHAR")
        dt.Columns.Add("DDISCH")
        dt.Columns.Add("BGROUP")
        dt.Columns.Add("LABOR") '30
        dt.Columns.Add("VHID")
        dt.Columns.Add("TYPEAREA")
        dt.Columns.Add("D_UPDATE")
        Try
            For Each c As DataColumn In dt.Columns
                s.Write(SField)
                SField = "|"
                s.Write(c.ColumnName)
            Next
            s.WriteLine()
            SField = ""
            With Lc_DataAcc
                .getDB_Conn()
                ' A person is exported when their own STATUS is '2' and their PCUCODE and PID,
                ' joined with CONCAT, appear among the STATUS '2' rows of at least one of M_EPI,
                ' M_ANC, M_FP, M_MCH or M_PP. The outer parentheses keep the STATUS test applied
                ' to every OR branch.
                ds = Lc_Business.Select_EXPORT_TEXT("PCUCODE,CID,PID,HID,PRENAME,NAME,LNAME,HN,SEX,BIRTH,HOUSE,VILLAGE,TAMBON,AMPUR,CHANGWAT,MSTATUS,OCCUPA,RACE,NATION,RELIGION,EDUCATE,FSTATUS,FATHER,MOTHER,COUPLE,MOVEIN,DISCHAR,DDISCH,BGROUP,LABOR,VHID,TYPEAREA,D_UPDATE", "M_PERSON", " STATUS = '2' AND (CONCAT(PCUCODE,PID) IN(SELECT CONCAT(PCUCODE,PID) FROM M_EPI WHERE STATUS = '2') OR CONCAT(PCUCODE,PID) IN (SELECT CONCAT(PCUCODE,PID) FROM M_ANC WHERE STATUS ='2') " & _
                                               " OR CONCAT(PCUCODE,PID) IN (SELECT CONCAT(PCUCODE,PID) FROM M_FP WHERE STATUS ='2') " & _
                                               " OR CONCAT(PCUCODE,PID) IN (SELECT CONCAT(PCUCODE,PID) FROM M_MCH WHERE STATUS ='2') " & _
                                               " OR CONCAT(PCUCODE,PID) IN (SELECT CONCAT(PCUCODE,PID) FROM M_PP WHERE STATUS ='2')) ")
                dt = ds.Tables(0)
                For Each r As DataRow In dt.Rows
                    Dim itmArr As Object() = r.ItemArray
                    For i = 0 To itmArr.Length - 1
                        Dim itm = itmArr(i)
                        s.Write(SField)
                        SField = "|"
                        s.Write(itm)
                    Next
                    SField = ""
                    s.WriteLine()
                Next
            End With
            Exp_Person_pp = True


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            s.Close()
            s.Dispose()
            dt.Dispose()
        End Try
    End Function

End Class

' Reads the database settings from Datas\DBconfig.ini under the startup folder and opens one MySQL
' connection held in a Shared field for the rest of the program. GetConfigDB is the entry point.
' Depending on whether the ini file exists and on SaveConfig, it either has EditConfig write the
' file from TypeDB and G_DBPathName, or reads the type and path from the file and then calls
' getDB_Conn. Server, user, password and port must already be in the Shared fields, because
' getDB_Conn reads them directly. Most failures show a message box and give a False result.
Imports System.Windows.Forms
Imports System.IO
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class clsDataAccess
    ''' <summary>
    ''' SaveConfigValue and TypeDBValue belong to each instance, so the SaveConfig and TypeDB
    ''' setters and GetConfigDB must all be called on the same instance, such as this one.
    ''' </summary>
    Public Shared Lc_DataAcc As New clsDataAccess
    Public Shared G_ConnMDB As OleDbConnection
    Public Shared G_DBPathName As String
    Public Shared G_DBUserName As String
    Public Shared G_DBPassword As String

    '+++++ MySQL +++++
    Public Shared G_ConnMDB_MySql As New MySqlConnection
    Public Shared G_DBName As String
    Public Shared G_DBIPServer As String
    Public Shared G_DBPortServer As String = "3306"
    Public Shared G_DBService_Name As String
    Public Shared G_DBSID As String
    Private SaveConfigValue As Boolean
    ''' <summary>
    ''' Database type code as a string: "1" Access, "2" Oracle, "3" SqlServer, "4" MySql, the
    ''' mapping shared by GetConfigDB and EditConfig.
    ''' </summary>
    Public TypeDBValue As String

    '+++++ Connect MySql +++++
    Public Function getDB_Conn() As Boolean

        Dim chkCon As Boolean
        Dim strConn As String = ""

        Try
            ' The database name is overwritten on every call, so any value set in G_DBName
            ' beforehand is ignored.
            G_DBName = "FENTEZA2554"

            strConn = "Data Source=" & G_DBIPServer & _
                      ";user id=" & G_DBUserName & _
                      ";password=" & G_DBPassword & _
                      ";port=" & G_DBPortServer & _
                      ";charset=utf8;"

            With G_ConnMDB_MySql
                ' A connection's ConnectionString cannot be changed while it is open, so the
                ' shared connection is closed first and then reused rather than replaced.
                If .State = ConnectionState.Open Then .Close()
                .ConnectionString = strConn
                .Open()
            End With

            ' The connection string names no database, so the schema is selected with a USE
            ' statement after opening.
            Dim command As New MySqlCommand("Use " & G_DBName, G_ConnMDB_MySql)
            command.ExecuteNonQuery()
            chkCon = True

        Catch myEx As MySqlException
            MsgBox(myEx.Message)
            chkCon = False
        Catch ex As Exception
            MsgBox(ex.Message)
            chkCon = False
        End Try

        Return chkCon

    End Function

    Public Function GetConfigDB() As Boolean
        Dim chkConfigDB As Boolean

        Dim PathFileConFig As String = Application.StartupPath & "\Datas\DBconfig.ini"
        Dim DBConfigs() As String = Nothing
        Dim loopConfigDB As Integer = 0


        If Not File.Exists(PathFileConFig) Then
            ' In VB, Nothing compares equal to an empty string, so this also covers fields never
            ' assigned. In that case chkConfigDB keeps its default False.
            If TypeDBValue = "" And G_DBPathName = "" Then

                MsgBox("กรุณาตั้งค่าฐานข้อมูล !", MsgBoxStyle.Exclamation, "ข้อผิดพลาด")

            Else
                If Not EditConfig() Then

                    chkConfigDB = False

                Else

                    chkConfigDB = True

                End If
            End If
        Else
            If SaveConfigValue = True Then

                If Not EditConfig() Then

                    chkConfigDB = False

                Else

                    chkConfigDB = True

                End If

            Else


                '+++++++++++++++++ Of File ++++++++++++++++++++++++++++++++++++++ 

                DBConfigs = File.ReadAllLines(PathFileConFig)

                Dim chkTypeDB, chkPathName As Boolean
                Dim TypeDB, pathName As String
                chkTypeDB = False
                chkPathName = False
                TypeDB = ""
                pathName = ""

                ' Each marker line is read together with the line after it. For example, the lines
                ' [DBTYPE], Access, [PATHNAME], C:\db.mdb give TypeDB "1" and pathName C:\db.mdb.
                ' A type name outside the four leaves TypeDB empty but still counts the marker as
                ' found.
                For loopConfigDB = 0 To DBConfigs.Length - 1

                    Dim strLine As String
                    strLine = DBConfigs(loopConfigDB)

                    If strLine = "[DBTYPE]" Then
                        chkTypeDB = True
                        If DBConfigs(loopConfigDB + 1) = "Access" Then
                            TypeDB = "1"
                        ElseIf DBConfigs(loopConfigDB + 1) = "Oracle" Then
                            TypeDB = "2"
                        ElseIf DBConfigs(loopConfigDB + 1) = "SqlServer" Then
                            TypeDB = "3"
                        ElseIf DBConfigs(loopConfigDB + 1) = "MySql" Then
                            TypeDB = "4"
                        End If
                    ElseIf strLine = "[PATHNAME]" Then
                        chkPathName = True
                        pathName = DBConfigs(loopConfigDB + 1)

                    End If

                Next

                '- 1.Access , 2.Oracle, 3.SqlServer 4.MySql

                If chkTypeDB = False Then

                    MsgBox("กรุณาตั้งค่าฐานข้อมูล !", MsgBoxStyle.Exclamation, "ข้อผิดพลาด")
                    Return False

                Else
                    ' Only Access needs a path, so for the other types a missing [PATHNAME] is
                    ' accepted.
                    If chkPathName = False And TypeDB = "1" Then

                        MsgBox("กรุณาตั้งค่าฐานข้อมูล !", MsgBoxStyle.Exclamation, "ข้อผิดพลาด")
                        Return False

                    Else
                        ' And evaluates both sides, so File.Exists runs for every type, but only
                        ' Access fails on a missing file.
                        If Not File.Exists(pathName) And TypeDB = "1" Then

                            MsgBox("ค้นหาไฟล์ฐานข้อมูลไม่พบ !", MsgBoxStyle.Exclamation, "ข้อผิดพลาด")
                            Return False

                        Else

                            TypeDBValue = TypeDB
                            G_DBPathName = pathName

                            ' Whatever type was read, the connection attempted is the MySQL one in
                            ' getDB_Conn.
                            If Not getDB_Conn() Then

                                Return False

                            Else

                                Return True

                            End If

                        End If

                    End If

                End If


            End If

        End If

        Return chkConfigDB

    End Function

    Public Function EditConfig() As Boolean
        Dim PathFileConFig As String = Application.StartupPath & "\Datas\DBconfig.ini"
        Dim DBConfigWrite() As String = Nothing

        Try

            ' With SaveConfigValue False nothing is written, and the function ends with the
            ' default result False.
            If SaveConfigValue = True Then

                ' TypeDBValue is a string compared against integer cases, so it is converted to a
                ' number and "1" matches Case 1.
                Select Case TypeDBValue                 '1.Access , 2.Oracle, 3.SqlServer , 4.MySql

                    ' Access is the only type that also stores its file path, giving four lines
                    ' instead of two.
                    Case 1

                        ReDim DBConfigWrite(3)
                        DBConfigWrite.SetValue("[DBTYPE]", 0)
                        DBConfigWrite.SetValue("Access", 1)
                        DBConfigWrite.SetValue("[PATHNAME]", 2)
                        DBConfigWrite.SetValue(G_DBPathName, 3)

                    Case 2

                        ReDim DBConfigWrite(1)
                        DBConfigWrite.SetValue("[DBTYPE]", 0)
                        DBConfigWrite.SetValue("Oracle", 1)

                    Case 3

                        ReDim DBConfigWrite(1)
                        DBConfigWrite.SetValue("[DBTYPE]", 0)
                        DBConfigWrite.SetValue("SqlServer", 1)

                    Case 4

                        ReDim DBConfigWrite(1)
                        DBConfigWrite.SetValue("[DBTYPE]", 0)
                        DBConfigWrite.SetValue("MySql", 1)

                End Select

                ' If no case matched, DBConfigWrite is still Nothing, so writing fails into the
                ' Catch and returns False. A missing Datas folder fails the same way.
                File.Create(PathFileConFig).Close()
                File.WriteAllLines(PathFileConFig, DBConfigWrite)

                Return True

            End If

        Catch ex As Exception

            MsgBox(ex.Message)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Setting this True before GetConfigDB makes it save the current TypeDB and G_DBPathName
    ''' instead of reading the file.
    ''' </summary>
    Public Property SaveConfig() As Boolean

        Get

            Return SaveConfigValue

        End Get

        Set(ByVal value As Boolean)

            SaveConfigValue = value

        End Set

    End Property

    Public Property TypeDB() As String
        Get
            Return TypeDBValue
        End Get
        Set(ByVal value As String)
            TypeDBValue = value
        End Set

    End Property
End Class

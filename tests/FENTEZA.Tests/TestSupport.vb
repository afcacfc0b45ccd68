Imports MySql.Data.MySqlClient

''' <summary>
''' What the tests share: the database the program uses, and the message boxes its forms show.
''' </summary>
Public Module TestSupport
    ''' <summary>
    ''' The test server's port: 3306, or FENTEZA_DB_PORT where a developer runs a server of their own.
    ''' </summary>
    Public ReadOnly DbPort As String = If(Environment.GetEnvironmentVariable("FENTEZA_DB_PORT"), "3306")
    Public ReadOnly ConnString As String = "server=127.0.0.1;port=" & DbPort & ";user id=fenteza;password=fenteza;database=FENTEZA2554;charset=utf8"

    ''' <summary>
    ''' Empties every table but l_province and points the program at the test database.
    ''' </summary>
    Public Sub ResetDatabase()
        clsDataAccess.G_DBIPServer = "127.0.0.1"
        clsDataAccess.G_DBPortServer = DbPort
        clsDataAccess.G_DBUserName = "fenteza"
        clsDataAccess.G_DBPassword = "fenteza"
        ' The shipped settings file, with the test server's port.
        ClsVariableShare.XmlConfigDbPath = Path.Combine(Path.GetTempPath(), "FENTEZA-ConfigDB.xml")
        File.WriteAllText(ClsVariableShare.XmlConfigDbPath, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config", "ConfigDB.xml")).Replace("<Port>3306</Port>", "<Port>" & DbPort & "</Port>"))
        For Each r As DataRow In Query("SHOW TABLES").Rows
            If Not r(0).ToString().Equals("l_province", StringComparison.OrdinalIgnoreCase) Then Exec("TRUNCATE " & r(0).ToString())
        Next
    End Sub

    Public Sub Exec(ByVal sql As String, ByVal ParamArray args() As Object)
        Using cn As New MySqlConnection(ConnString), cmd As New MySqlCommand(sql, cn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Query(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
        Dim dt As New DataTable
        Using cn As New MySqlConnection(ConnString), adp As New MySqlDataAdapter(sql, cn)
            For i As Integer = 0 To args.Length - 1
                adp.SelectCommand.Parameters.AddWithValue("@p" & i, args(i))
            Next
            adp.Fill(dt)
        End Using
        Return dt
    End Function

    Public Function Scalar(ByVal sql As String, ByVal ParamArray args() As Object) As String
        Dim dt As DataTable = Query(sql, args)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0).ToString())
    End Function

    ''' <summary>
    ''' Runs an action on this thread and answers each message box it shows with the given button
    ''' (or closes it); returns the texts of the boxes in the order shown. Any other modal form the
    ''' action opens is handed once to onDialog, which must close it. The boxes' titles go to titles if given.
    ''' </summary>
    Public Function Answering(ByVal action As Action, Optional ByVal answer As DialogResult = DialogResult.OK, Optional ByVal onDialog As Action(Of Form) = Nothing, Optional ByVal titles As List(Of String) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    If Not f.Modal OrElse Not seen.Add(f) Then Continue For
                    If f.GetType().Name = "MessageBoxForm" Then
                        texts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                        If titles IsNot Nothing Then titles.Add(f.Text)
                        Dim b As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = answer.ToString())
                        If b IsNot Nothing Then b.PerformClick() Else f.Close()
                    ElseIf onDialog IsNot Nothing Then
                        onDialog(f)
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>
    ''' Writes a zip of the given entries: pairs of entry name and UTF-8 text.
    ''' </summary>
    Public Sub WriteZip(ByVal zip As String, ByVal ParamArray nameText() As String)
        Using z As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(File.Create(zip))
            For i As Integer = 0 To nameText.Length - 1 Step 2
                z.PutNextEntry(New ICSharpCode.SharpZipLib.Zip.ZipEntry(nameText(i)))
                Dim b() As Byte = Text.Encoding.UTF8.GetBytes(nameText(i + 1))
                z.Write(b, 0, b.Length)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Answers a file dialog (a modal form under Mono) as a user does: types the path into its
    ''' file-name box and presses its Open or Save button.
    ''' </summary>
    Public Function PickFile(ByVal file As String) As Action(Of Form)
        Return Sub(d)
                   d.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   CType(d.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Raises a control's event as a user's action does, through its protected On... method
    ''' (e.g. "OnClick" of a ListView whose item the test has selected).
    ''' </summary>
    Public Sub Raise(ByVal ctl As Control, ByVal onMethod As String, Optional ByVal e As EventArgs = Nothing)
        If e Is Nothing Then e = EventArgs.Empty
        ctl.GetType().GetMethod(onMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing).Invoke(ctl, New Object() {e})
    End Sub
End Module

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    Public Sub New()
        ResetDatabase()
        ' The unit the main window shows; without it the program stops after its settings form.
        Exec("INSERT INTO l_hospitals (PCUCODE, NAME, PROVINCE_ID) VALUES ('04321', 'รพ.สต.ทดสอบ', '10')")
        ' The status bar checked below shows this unit's code with its l_hospitals name.
        Exec("INSERT INTO l_confighcode (hcode, province_id) VALUES ('04321', '1000')")
    End Sub

    <Fact>
    Public Sub MainWindowShowsConnectionAndUnit()
        Dim f As New frmMain
        Dim shown = Answering(Sub() f.Show())
        ' With the database reachable and the unit set, loading shows no message box.
        Assert.Empty(shown)
        Assert.Equal("เชื่อมต่อฐานข้อมูล MySQL ได้  ", f.ToolStripStatusLabel1.Text)
        Assert.Equal(" หน่วยบริการ : 04321  รพ.สต.ทดสอบ", f.ToolStripStatusLabel2.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub ExitClosesMainWindow()
        Dim f As New frmMain
        Answering(Sub() f.Show())
        f.SubMenuExit.PerformClick()
        ' Exit closes the shown main window, which disposes it.
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub AboutShowsProgramTitle()
        Dim f As New frmMain
        Answering(Sub() f.Show())
        Dim titles As New List(Of String)
        ' The About box's caption goes to titles and its text to shown. The text is expected to
        ' equal the main window's title.
        Dim shown = Answering(Sub() f.SubMenuAbout.PerformClick(), titles:=titles)
        Assert.Equal({f.Text}, shown)
        Assert.Equal({"เกี่ยวกับโปรแกรม"}, titles)
        f.Close()
    End Sub
End Class

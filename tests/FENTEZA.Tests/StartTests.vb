<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    Public Sub New()
        ResetDatabase()
    End Sub

    <Fact>
    Public Sub MainWindowShowsConnectionAndUnit()
        Exec("INSERT INTO l_hospitals (PCUCODE, NAME, PROVINCE_ID) VALUES ('04321', 'รพ.สต.ทดสอบ', '10')")
        Exec("INSERT INTO l_confighcode (hcode, province_id) VALUES ('04321', '1000')")
        Dim f As New frmMain
        Dim shown = Answering(Sub() f.Show())
        Assert.Empty(shown)
        Assert.Equal("เชื่อมต่อฐานข้อมูล MySQL ได้  ", f.ToolStripStatusLabel1.Text)
        Assert.Equal(" หน่วยบริการ : 04321  รพ.สต.ทดสอบ", f.ToolStripStatusLabel2.Text)
        f.Close()
    End Sub
End Class

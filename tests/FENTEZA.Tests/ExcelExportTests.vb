''' <summary>
''' Fills one upload batch and its person row, opens frmChkOP on that batch, exports the selected
''' row through Button3 with the save dialog answered by a temp path, and checks the CSV byte for
''' byte.
''' </summary>
Public Class ExcelExportTests
    Public Sub New()
        ResetDatabase()
    End Sub

    <Fact>
    Public Sub ExcelButtonSavesWhatListView2Shows()
        Exec("INSERT INTO m_upload (FILENAME, AMOUNT, TYPE, UPLOAD_ID, STATUS) VALUES ('PERSON', 1, '2', 'B1', '1')")
        Exec("INSERT INTO m_person (ROWID, PCUCODE, CID, PID, NAME, LNAME, HN, SEX, BIRTH, MSTATUS, OCCUPA, NATION, TYPEAREA, FILENAME, STATUS, CODE_ID) " &
             "VALUES (1, '04321', '1234567890123', 'P1', 'สมชาย ""ชัย""', 'ใจดี', 'H1', '1', '19800101', '1', '000', '099', '1', 'B1', '1', ',PE9202')")
        ' Batch B1 is the UPLOAD_ID and FILENAME that both inserted rows carry.
        mdConfig.tmpFilenameSend = "B1"
        Dim csv As String = Path.Combine(Path.GetTempPath(), "fenteza-export-test.csv")
        File.Delete(csv)
        Dim f As New frmChkOP
        ' Mono's SaveFileDialog is a modal form: type the path in its file-name box and press Save.
        Dim shown = Answering(Sub()
                                  f.Show()
                                  f.ListView1.Items(0).Selected = True
                                  Raise(f.ListView1, "OnClick")
                                  f.Button3.PerformClick()
                              End Sub, , PickFile(csv))
        f.Close()
        Assert.Empty(shown)
        Dim bytes As Byte() = File.ReadAllBytes(csv)
        File.Delete(csv)
        ' The first three bytes are checked on their own, and decoding starts after them.
        Assert.Equal(New Byte() {&HEF, &HBB, &HBF}, bytes.Take(3).ToArray())
        ' NAME and LNAME are joined with two spaces, and a field holding a quote or comma is
        ' quoted with its quotes doubled, so ',PE9202' becomes ",PE9202" in CODE_ID and again in
        ' ERROR_CODE.
        Assert.Equal({"ROWID,STATUS,CODE_ID,PCUCODE,PID,HN,CID,NAME,SEX,BIRTH,MSTATUS,OCCUPA,NATION,TYPEAREA,ERROR_CODE",
                      "1,1,"",PE9202"",04321,P1,H1,1234567890123,""สมชาย """"ชัย""""  ใจดี"",1,19800101,1,000,099,1,"",PE9202"""},
                     Text.Encoding.UTF8.GetString(bytes, 3, bytes.Length - 3).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub
End Class

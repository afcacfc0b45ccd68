''' <summary>
''' The check of an 18-file batch (frmChk18): a batch imported through frmImport18zip, then checked
''' with cmdCheck as a user does after clicking the batch in frmChk.
''' </summary>
Public Class Check18Tests
    Public Sub New()
        ResetDatabase()
        Exec("INSERT INTO l_hospitals (PCUCODE, NAME) VALUES ('04321', 'TEST')")
        Exec("INSERT INTO l_clinic (CLINIC_CODE) VALUES ('010')")
        Exec("INSERT INTO l_icd10 (CODE, CHK_ICD, AGEDUSE) VALUES ('J00', 'N', 'N')")
    End Sub

    <Fact>
    Public Sub CheckShowsCountsErrorsAndExplanation()
        ' Person 2 is used by no file (PE9200); visit 2 lies before the date window (OP9205), so
        ' its diagnosis has no valid visit (DX9200).
        Exec("INSERT INTO l_error_code (CODE_ID, `EXPLAIN`, REMARK) VALUES ('OP9205', 'DATE_SERV out of range', 'fix the date')")
        Dim id As String = ImportBatch({Person("1111111111111", "1"), Person("2222222222222", "2")},
                                       {Service("1", "1", "20110315"), Service("1", "2", "20100915")},
                                       {Diag("1", "1", "20110315"), Diag("1", "2", "20100915")}, {}, {})
        Dim f As frmChk18 = Checked(id)

        Dim row = Function(name As String) f.ListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = name).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()
        Assert.Equal({"PERSON", "2", "1", "50.00"}, row("PERSON"))
        Assert.Equal({"SERVICE", "2", "1", "50.00"}, row("SERVICE"))
        Assert.Equal({"DIAG", "2", "1", "50.00"}, row("DIAG"))
        Assert.Equal({"PP", "0", "0", "100.00"}, row("PP"))
        Assert.Equal("1,1,1", String.Join(",", Query("SELECT ERROR FROM m_upload WHERE TYPE = '1' AND FILENAME IN ('PERSON','SERVICE','DIAG') AND UPLOAD_ID = @p0 AND STATUS = '1'", id).Rows.Cast(Of DataRow)().Select(Function(r) r(0))))
        Assert.Equal("1", Scalar("SELECT STATUS FROM m_files_upload WHERE ROWID = @p0", id))
        Assert.Equal({"2:", "1:PE9200"}, Rows("M_PERSON"))
        Assert.Equal({"2:", "1:OP9205"}, Rows("M_SERVICE"))
        Assert.Equal({"2:", "1:DX9200"}, Rows("M_DIAG"))

        f.ListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "SERVICE").Selected = True
        Assert.Empty(Answering(Sub() Raise(f.ListView1, "OnClick")))
        Assert.Equal(1, f.ListView2.Items.Count)
        Assert.Equal("20100915", f.ListView2.Items(0).SubItems(10).Text)
        Assert.Equal("OP9205", f.ListView2.Items(0).SubItems(2).Text)
        Assert.Empty(Answering(Sub()
                                   f.ListView2.Items(0).Selected = True
                                   Raise(f.ListView2, "OnClick")
                               End Sub))
        Assert.Equal(1, f.ListView3.Items.Count)
        Assert.Equal({"OP9205", "DATE_SERV out of range", "fix the date"}, f.ListView3.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub ListsStayLiveAfterAFailedFill()
        ' A NULL where a list expects text stops its fill with an error box; the row added so far
        ' is still laid out, as a row across the list's columns, and the wait cursor is gone.
        Dim laidOut = Function(lv As ListView) lv.Items(0).Bounds.Height > 0 AndAlso lv.Items(0).Bounds.Width = lv.Columns.Cast(Of ColumnHeader)().Sum(Function(c) c.Width)
        Exec("INSERT INTO l_error_code (CODE_ID, `EXPLAIN`, REMARK) VALUES ('PE9200', 'person not used', NULL)")
        Dim id As String = ImportBatch({Person("1111111111111", "1")}, {}, {}, {}, {})
        Dim f As frmChk18 = Checked(id)
        Exec("UPDATE m_person SET SEX = NULL")
        f.ListView1.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "PERSON").Selected = True
        Assert.NotEmpty(Answering(Sub() Raise(f.ListView1, "OnClick")))
        Assert.True(laidOut(f.ListView2))
        Assert.Equal(Cursors.Default, Cursor.Current)
        Assert.NotEmpty(Answering(Sub()
                                      f.ListView2.Items(0).Selected = True
                                      Raise(f.ListView2, "OnClick")
                                  End Sub))
        Assert.True(laidOut(f.ListView3))
        Assert.Equal(Cursors.Default, Cursor.Current)
        f.Close()

        Exec("UPDATE m_upload SET FILENAME = NULL WHERE TYPE = 'A' AND FILENAME = 'REFER'")
        f = New frmChk18
        Assert.NotEmpty(Answering(Sub() f.Show()))
        Assert.True(laidOut(f.ListView4))
        Assert.Equal(Cursors.Default, Cursor.Current)
        f.Close()
    End Sub

    <Fact>
    Public Sub DuplicatesFlagOnlyTheRightRecords()
        ' Two groups of persons share a CID; person 5 has two PP groups, each a repeated
        ' PCUCODE+PID+GRAVIDA, the second starting at a ROWID above its GRAVIDA; person 6, a
        ' woman, has one repeated MCH record; person 5 also has a repeated visit whose SEQ holds
        ' a quote.
        Dim id As String = ImportBatch({Person("1111111111111", "1"), Person("1111111111111", "2"), Person("3333333333333", "3"), Person("3333333333333", "4"), Person("5555555555555", "5"), Person("6666666666666", "6")},
                                       {Service("5", "S'1", "20110315"), Service("5", "S'1", "20110315")}, {Diag("5", "S'1", "20110315")}, {Pp("5", "2"), Pp("5", "2"), Pp("5", "1"), Pp("5", "1")}, {Mch("6", "1"), Mch("6", "1")})
        Exec("UPDATE m_person SET SEX = '2' WHERE PID = '6'")
        Checked(id).Close()

        ' Every person holding a duplicated CID is flagged (first group too); they are used by no
        ' file either.
        Assert.Equal({"1:PE9202,PE9200", "1:PE9202,PE9200", "1:PE9202,PE9200", "1:PE9202,PE9200", "2:", "2:"}, Rows("M_PERSON"))
        ' Only the later record of each service, PP or MCH group is flagged, under its code alone.
        Assert.Equal({"2:", "1:OP9299"}, Rows("M_SERVICE"))
        Assert.Equal({"2:", "1:PP9299", "2:", "1:PP9299"}, Rows("M_PP"))
        Assert.Equal({"2:", "1:MC9299"}, Rows("M_MCH"))
    End Sub

    <Theory>
    <InlineData("M_PERSON", "CID", 1)>
    <InlineData("M_PP", "GRAVIDA", 2)>
    Public Sub FailedDuplicateCheckIsShown(ByVal table As String, ByVal column As String, ByVal passes As Integer)
        ' A duplicate check whose query fails (here on a renamed key column) tells the user, once
        ' for each of its passes.
        Dim id As String = ImportBatch({Person("1111111111111", "1")}, {}, {}, {Pp("1", "1")}, {})
        Exec("ALTER TABLE " & table & " RENAME COLUMN " & column & " TO OLD_" & column)
        Try
            Dim shown As New List(Of String)
            Checked(id, shown).Close()
            Assert.Equal(passes, shown.Count)
        Finally
            Exec("ALTER TABLE " & table & " RENAME COLUMN OLD_" & column & " TO " & column)
        End Try
    End Sub

    Private Shared Function Rows(ByVal table As String) As String()
        Return Query("SELECT STATUS, CODE_ID FROM " & table & " ORDER BY ROWID").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString() & ":" & r(1).ToString()).ToArray()
    End Function

    Private Shared Function Person(ByVal cid As String, ByVal pid As String) As String
        Return String.Join("|", {"04321", cid, pid, "1", "MR", "A", "B", pid, "1", "19800101", "1", "1", "01", "01", "10", "1", "001", "099", "099", "1", "1", "1", "", "", "", "", "", "", "", "", "", "1", "20110301"})
    End Function

    Private Shared Function Service(ByVal pid As String, ByVal seq As String, ByVal dateServ As String) As String
        Return String.Join("|", {"04321", pid, seq, dateServ, "1", "1", "1", "100.00", "UC", "", "04321", "0.00", "0", "", "0", "", "20110301", "01000", "1", "100.00"})
    End Function

    Private Shared Function Diag(ByVal pid As String, ByVal seq As String, ByVal dateServ As String) As String
        Return String.Join("|", {"04321", pid, seq, dateServ, "1", "J00", "20110301", "01000"})
    End Function

    Private Shared Function Pp(ByVal pid As String, ByVal gravida As String) As String
        Return String.Join("|", {"04321", pid, "", gravida, "20110301", "1", "04321", "1", "1", "3000", "", "", "20110305", "", "", "1", "20110310"})
    End Function

    Private Shared Function Mch(ByVal pid As String, ByVal gravida As String) As String
        Return String.Join("|", {"04321", pid, gravida, "20100601", "20110308", "1", "1", "1", "20100701", "1", "1", "0", "0", "0", "0", "20110301", "1", "1", "04321", "1", "1", "1", "0", "20110305", "", "", "1", "20110310"})
    End Function

    ''' <summary>
    ''' Writes the ten files into a zip and imports it with frmImport18zip; returns the batch id.
    ''' </summary>
    Private Shared Function ImportBatch(ByVal person() As String, ByVal service() As String, ByVal diag() As String, ByVal pp() As String, ByVal mch() As String) As String
        Dim zip As String = Path.Combine(Path.GetTempPath(), "hc18-" & Guid.NewGuid().ToString("N") & ".zip")
        Dim files As New Dictionary(Of String, String()) From {{"PERSON", person}, {"SERVICE", service}, {"DIAG", diag}, {"PP", pp}, {"MCH", mch}}
        WriteZip(zip, {"PERSON", "SERVICE", "DIAG", "PROCED", "DRUG", "EPI", "ANC", "FP", "PP", "MCH"}.SelectMany(Function(name) {name & ".txt", If(files.ContainsKey(name), String.Join(vbLf, files(name)), "")}).ToArray())
        Dim f As New frmImport18zip
        Dim shown = Answering(Sub()
                                  f.Show()
                                  f.txtFilename.Text = Path.GetFileName(zip)
                                  f.sbr1.Text = zip
                                  f.cmdImport.PerformClick()
                              End Sub)
        f.Close()
        File.Delete(zip)
        Assert.Equal({"นำเข้าข้อมูลเสร็จเรียบร้อย"}, shown)
        Return Scalar("SELECT ROWID FROM m_files_upload")
    End Function

    ''' <summary>
    ''' Sets the batch as frmChk does when it is clicked, opens frmChk18 and presses its check button;
    ''' the texts of the message boxes go to shown if given, else there must be none.
    ''' </summary>
    Private Shared Function Checked(ByVal id As String, Optional ByVal shown As List(Of String) = Nothing) As frmChk18
        Dim b As DataRow = Query("SELECT UPLOAD_ID, STATUS, FILENAME_SEND, MIN(DATE_SEND) FROM m_upload WHERE UPLOAD_ID = @p0 GROUP BY UPLOAD_ID", id).Rows(0)
        mdConfig.tmpFilenameSend = b(0).ToString()
        mdConfig.tmpFileStatus = b(1).ToString()
        mdConfig.tmpFilename_send = b(2).ToString()
        mdConfig.tmpDate_send = b(3).ToString()
        Dim f As New frmChk18
        Dim texts = Answering(Sub()
                                  f.Show()
                                  Assert.True(f.cmdCheck.Enabled)
                                  f.cmdCheck.PerformClick()
                              End Sub)
        If shown Is Nothing Then Assert.Empty(texts) Else shown.AddRange(texts)
        Return f
    End Function

    <Fact>
    Public Sub MchAgeCheckLeavesOtherBatchesAlone()
        ' An earlier batch's mother who is 3 at PPCARE1: checking batch 1 must not flag her (MC9240).
        Exec("INSERT INTO M_PERSON (ROWID, PCUCODE, PID, BIRTH, FILENAME, STATUS) VALUES (1, '04321', '7', '20080101', '9', '0')")
        Exec("INSERT INTO M_MCH (ROWID, PCUCODE, PID, PPCARE1, FILENAME, STATUS, CODE_ID) VALUES (1, '04321', '7', '20110301', '9', '0', '')")
        Checked(ImportBatch({Person("1111111111111", "1")}, {}, {}, {}, {})).Close()
        Assert.Equal("0:", Scalar("SELECT CONCAT(STATUS, ':', CODE_ID) FROM M_MCH WHERE FILENAME = '9'"))
    End Sub
End Class

''' <summary>
''' Looks up a five-character service unit code, shows its name and province, and saves it as the
''' configured code. On load, any stored code is put in the text box and searched at once, and
''' pressing Enter in the box does the same. A search fills four text boxes from a hospital lookup
''' and then a province lookup, and clears them all if either finds nothing. Saving deletes the
''' stored config, inserts the new one and ends the program.
''' </summary>
Public Class frmHcodeSetting

    Private Sub frmHcodeSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The connection is opened before the config is read. Any failure here is swallowed,
            ' so the form opens empty.
            Lc_DataAcc.getDB_Conn()

            Dim dt As DataSet
            dt = Lc_Business.ConfigHcode()

            If dt.Tables(0).Rows.Count > 0 Then
                txtHcode.Text = dt.Tables(0).Rows(0).Item("hcode").ToString
                ' Calling the click handler directly lets the load path use the same checks and
                ' lookups as the button.
                cmdSearch_Click(cmdSearch, New System.EventArgs)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        Try
            ' Only the trimmed length is checked, so any five characters pass.
            If txtHcode.Text.Trim.Length <> 5 Then
                MessageBox.Show("ใส่รหัสหน่วยบริการ 5 หลัก ", "แนะนำ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            Dim dt As DataSet

            Dim chk As Boolean = False

            dt = Lc_Business.FnTableHospital2(txtHcode.Text.Trim)

            If dt.Tables(0).Rows.Count > 0 Then
                ' The code box is overwritten with the stored pcucode, so Save writes the table's
                ' value rather than the typed text.
                txtHcode.Text = dt.Tables(0).Rows(0).Item("pcucode").ToString()
                txtHcodeName.Text = dt.Tables(0).Rows(0).Item("NAME").ToString().Trim()
                ' A PROVINCE_ID of "10" becomes "1000". This padded value is the key for the
                ' province lookup and is also what Save stores.
                txtProvinceID.Text = dt.Tables(0).Rows(0).Item("PROVINCE_ID").ToString().Trim() & "00"
                chk = True
                dt.Dispose()
                ' The hospital DataSet is disposed before the variable is reused, and the Dispose
                ' below releases the last one.
                dt = Lc_Business.FnTableProvince(txtProvinceID.Text.Trim)
                If dt.Tables(0).Rows.Count > 0 Then
                    txtProvinceName.Text = dt.Tables(0).Rows(0).Item("province_name").ToString().Trim()
                    chk = True
                Else
                    ' If the province is missing, the hospital fields are cleared too, so no
                    ' half-filled result is shown.
                    txtHcode.Text = ""
                    txtHcodeName.Text = ""
                    txtProvinceID.Text = ""
                    txtProvinceName.Text = ""
                    chk = False
                End If
            Else
                txtHcode.Text = ""
                txtHcodeName.Text = ""
                txtProvinceID.Text = ""
                txtProvinceName.Text = ""
                chk = False
            End If

            If chk = False Then
                MessageBox.Show("ไม่พบรหัสหน่วยบริการ กรุณาลองใหม่อีกครั้งหนึ่ง ", "แนะนำ", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            dt.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "แนะนำ", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            ' The old config is removed before the insert, so if the insert fails no code is
            ' stored.
            Lc_BusinessEntity.Delete_ConfigHcode()
            ' The values are taken from the text boxes as they stand, and these are empty after a
            ' failed search.
            Dim chk As Boolean = Lc_BusinessEntity.InstTables_L_CONFIGHCODE(txtHcode.Text, txtProvinceID.Text)
            If chk = True Then
                MessageBox.Show("บันทึกเสร็จเรียบร้อยแล้ว โปรแกรมจะปิดเพื่อเข้าระบบใหม่ !!!", "ผลการทำงาน", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                End
            Else
                MessageBox.Show("ไม่สามารถบันทึกข้อมูล กรุณาลองใหม่ !!!", "ผลการทำงาน", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("มีข้อผิดพลาด ดังนี้ : " & ex.ToString, "คำเตือน", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub txtHcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHcode.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                cmdSearch_Click(cmdSearch, New System.EventArgs)
                ' Focus moves to Save whether or not the search succeeded.
                cmdSave.Focus()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closes the form without saving.
        Me.Close()
    End Sub
End Class

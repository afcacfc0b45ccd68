<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.รายการToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuDatabase = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuHcode = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.นำเขาขอมลToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuImport18 = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuImport18zip = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuImport18Text = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuImportOP = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuImportPP = New System.Windows.Forms.ToolStripMenuItem
        Me.MainMenuCheck = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuCheck18 = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuCheckOP = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuCheckPP = New System.Windows.Forms.ToolStripMenuItem
        Me.สงออกขอมลToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuExportOP = New System.Windows.Forms.ToolStripMenuItem
        Me.ตารางทเกยวของToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuHospitals = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuDiag = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuProced = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuDrug = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuErrorCode = New System.Windows.Forms.ToolStripMenuItem
        Me.SubMenuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.subMenuFileManger = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 673)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(947, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(4, 17)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(4, 17)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.รายการToolStripMenuItem, Me.นำเขาขอมลToolStripMenuItem, Me.MainMenuCheck, Me.สงออกขอมลToolStripMenuItem, Me.ตารางทเกยวของToolStripMenuItem, Me.SubMenuAbout})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(947, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'รายการToolStripMenuItem
        '
        Me.รายการToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SubMenuDatabase, Me.SubMenuHcode, Me.subMenuFileManger, Me.SubMenuExit})
        Me.รายการToolStripMenuItem.Name = "รายการToolStripMenuItem"
        Me.รายการToolStripMenuItem.Size = New System.Drawing.Size(95, 20)
        Me.รายการToolStripMenuItem.Text = "การจัดการระบบ"
        '
        'SubMenuDatabase
        '
        Me.SubMenuDatabase.Name = "SubMenuDatabase"
        Me.SubMenuDatabase.Size = New System.Drawing.Size(193, 22)
        Me.SubMenuDatabase.Text = "ตั้งค่าฐานข้อมูล"
        '
        'SubMenuHcode
        '
        Me.SubMenuHcode.Name = "SubMenuHcode"
        Me.SubMenuHcode.Size = New System.Drawing.Size(193, 22)
        Me.SubMenuHcode.Text = "ตั้งค่าหน่วยบริการ"
        '
        'SubMenuExit
        '
        Me.SubMenuExit.Name = "SubMenuExit"
        Me.SubMenuExit.Size = New System.Drawing.Size(193, 22)
        Me.SubMenuExit.Text = "ออกจากโปรแกรม"
        '
        'นำเขาขอมลToolStripMenuItem
        '
        Me.นำเขาขอมลToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SubMenuImportOP, Me.SubMenuImportPP, Me.SubMenuImport18})
        Me.นำเขาขอมลToolStripMenuItem.Name = "นำเขาขอมลToolStripMenuItem"
        Me.นำเขาขอมลToolStripMenuItem.Size = New System.Drawing.Size(77, 20)
        Me.นำเขาขอมลToolStripMenuItem.Text = "นำเข้าข้อมูล"
        '
        'SubMenuImport18
        '
        Me.SubMenuImport18.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SubMenuImport18zip, Me.SubMenuImport18Text})
        Me.SubMenuImport18.Name = "SubMenuImport18"
        Me.SubMenuImport18.Size = New System.Drawing.Size(201, 22)
        Me.SubMenuImport18.Text = "นำเข้าข้อมูลแบบ 18 แฟ้ม"
        '
        'SubMenuImport18zip
        '
        Me.SubMenuImport18zip.Name = "SubMenuImport18zip"
        Me.SubMenuImport18zip.Size = New System.Drawing.Size(152, 22)
        Me.SubMenuImport18zip.Text = "แบบ zip ไฟล์"
        '
        'SubMenuImport18Text
        '
        Me.SubMenuImport18Text.Name = "SubMenuImport18Text"
        Me.SubMenuImport18Text.Size = New System.Drawing.Size(152, 22)
        Me.SubMenuImport18Text.Text = "แบบ Text ไฟล์"
        '
        'SubMenuImportOP
        '
        Me.SubMenuImportOP.Name = "SubMenuImportOP"
        Me.SubMenuImportOP.Size = New System.Drawing.Size(201, 22)
        Me.SubMenuImportOP.Text = "นำเข้าข้อมูล OP Package"
        '
        'SubMenuImportPP
        '
        Me.SubMenuImportPP.Name = "SubMenuImportPP"
        Me.SubMenuImportPP.Size = New System.Drawing.Size(201, 22)
        Me.SubMenuImportPP.Text = "นำเข้าข้อมูล PP Package"
        '
        'MainMenuCheck
        '
        Me.MainMenuCheck.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SubMenuCheckOP, Me.SubMenuCheckPP, Me.SubMenuCheck18})
        Me.MainMenuCheck.Name = "MainMenuCheck"
        Me.MainMenuCheck.Size = New System.Drawing.Size(94, 20)
        Me.MainMenuCheck.Text = "ตรวจสอบข้อมูล"
        '
        'SubMenuCheck18
        '
        Me.SubMenuCheck18.Name = "SubMenuCheck18"
        Me.SubMenuCheck18.Size = New System.Drawing.Size(218, 22)
        Me.SubMenuCheck18.Text = "ตรวจสอบข้อมูล 18 แฟ้ม"
        '
        'SubMenuCheckOP
        '
        Me.SubMenuCheckOP.Name = "SubMenuCheckOP"
        Me.SubMenuCheckOP.Size = New System.Drawing.Size(218, 22)
        Me.SubMenuCheckOP.Text = "ตรวจสอบข้อมูล OP Package"
        '
        'SubMenuCheckPP
        '
        Me.SubMenuCheckPP.Name = "SubMenuCheckPP"
        Me.SubMenuCheckPP.Size = New System.Drawing.Size(218, 22)
        Me.SubMenuCheckPP.Text = "ตรวจสอบข้อมูล PP Package"
        '
        'สงออกขอมลToolStripMenuItem
        '
        Me.สงออกขอมลToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SubMenuExportOP})
        Me.สงออกขอมลToolStripMenuItem.Name = "สงออกขอมลToolStripMenuItem"
        Me.สงออกขอมลToolStripMenuItem.Size = New System.Drawing.Size(111, 20)
        Me.สงออกขอมลToolStripMenuItem.Text = "ส่งข้อมูลให้ สปสช."
        '
        'SubMenuExportOP
        '
        Me.SubMenuExportOP.Name = "SubMenuExportOP"
        Me.SubMenuExportOP.Size = New System.Drawing.Size(251, 22)
        Me.SubMenuExportOP.Text = "ส่งออก OP/PP Package ให้ สปสช."
        '
        'ตารางทเกยวของToolStripMenuItem
        '
        Me.ตารางทเกยวของToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SubMenuHospitals, Me.SubMenuDiag, Me.SubMenuProced, Me.SubMenuDrug, Me.SubMenuErrorCode})
        Me.ตารางทเกยวของToolStripMenuItem.Name = "ตารางทเกยวของToolStripMenuItem"
        Me.ตารางทเกยวของToolStripMenuItem.Size = New System.Drawing.Size(102, 20)
        Me.ตารางทเกยวของToolStripMenuItem.Text = "ตารางที่เกี่ยวข้อง"
        '
        'SubMenuHospitals
        '
        Me.SubMenuHospitals.Name = "SubMenuHospitals"
        Me.SubMenuHospitals.Size = New System.Drawing.Size(194, 22)
        Me.SubMenuHospitals.Text = "ตารางรหัสหน่วยบริการ"
        '
        'SubMenuDiag
        '
        Me.SubMenuDiag.Name = "SubMenuDiag"
        Me.SubMenuDiag.Size = New System.Drawing.Size(194, 22)
        Me.SubMenuDiag.Text = "ตารางรหัสการวินิจฉัยโรค"
        '
        'SubMenuProced
        '
        Me.SubMenuProced.Name = "SubMenuProced"
        Me.SubMenuProced.Size = New System.Drawing.Size(194, 22)
        Me.SubMenuProced.Text = "ตารางรหัสหัตถการ"
        '
        'SubMenuDrug
        '
        Me.SubMenuDrug.Name = "SubMenuDrug"
        Me.SubMenuDrug.Size = New System.Drawing.Size(194, 22)
        Me.SubMenuDrug.Text = "ตารางรหัสยา"
        '
        'SubMenuErrorCode
        '
        Me.SubMenuErrorCode.Name = "SubMenuErrorCode"
        Me.SubMenuErrorCode.Size = New System.Drawing.Size(194, 22)
        Me.SubMenuErrorCode.Text = "ตารางรหัส Error Code"
        '
        'SubMenuAbout
        '
        Me.SubMenuAbout.Name = "SubMenuAbout"
        Me.SubMenuAbout.Size = New System.Drawing.Size(103, 20)
        Me.SubMenuAbout.Text = "เกี่ยวกับโปรแกรม"
        '
        'subMenuFileManger
        '
        Me.subMenuFileManger.Name = "subMenuFileManger"
        Me.subMenuFileManger.Size = New System.Drawing.Size(193, 22)
        Me.subMenuFileManger.Text = "จัดการไฟล์ข้อมูลที่นำเข้า"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(947, 695)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "OP-PP NHSO 2554 (VERSION BETA)"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents รายการToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents นำเขาขอมลToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainMenuCheck As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents สงออกขอมลToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ตารางทเกยวของToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuHcode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuImport18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuImportOP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuImportPP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuCheck18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuCheckOP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuCheckPP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuExportOP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuHospitals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuDiag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuProced As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuDrug As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuErrorCode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SubMenuImport18zip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubMenuImport18Text As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents subMenuFileManger As System.Windows.Forms.ToolStripMenuItem

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the count of the file being processed, shared between Load and DisplayData;
    ''' DisplayData shows this value, so it must be set before each call.
    ''' </summary>
    Dim tmpAmount As Integer = 0
    Dim tmpFile As String = ""
    Dim tmpTable As String = ""
    Dim PersonPath As String = ""
    Dim ServicePath As String = ""
    Dim DiagPath As String = ""
    Dim ProcedPath As String = ""
    Dim DrugPath As String = ""
    Dim EpiPath As String = ""
    Dim AncPath As String = ""
    Dim FpPath As String = ""
    Dim MchPath As String = ""
    Dim PpPath As String = ""
    Dim PersonPpPath As String = ""
    ''' <summary>
    ''' These flags start False and Load only ever sets them True, so a file with zero waiting
    ''' records keeps its flag False.
    ''' </summary>
    Dim CheckService As Boolean = False
    Dim CheckProced As Boolean = False
    Dim CheckDrug As Boolean = False
    Dim CheckEpi As Boolean = False
    Dim CheckAnc As Boolean = False
    Dim CheckFp As Boolean = False
    Dim CheckMch As Boolean = False
    Dim CheckPP As Boolean = False
    Dim FileName_OP As String = ""
    Dim FileName_PP As String = ""
    Dim tmpFolder As String = ""
    ''' <summary>
    ''' Reused by every count query in Load, so it only ever holds the latest result; each display
    ''' call gets it as a parameter right after it is filled.
    ''' </summary>
    Dim ds As DataSet

    ''' <summary>
    ''' InitializeComponent must run here, before Load fires, because Load adds columns to lstOp1
    ''' and lsvPP and those controls only exist once it has created them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call came from finalization, so managed components are left
        ' alone; components stays Nothing if the designer added no non-visual components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed on both paths, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExport))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdExportOP = New System.Windows.Forms.Button
        Me.lstOp1 = New System.Windows.Forms.ListView
        Me.Label3 = New System.Windows.Forms.Label
        Me.lstOp2 = New System.Windows.Forms.ListView
        Me.lblAmount = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lsvPP = New System.Windows.Forms.ListView
        Me.Label1 = New System.Windows.Forms.Label
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.sbr1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.cmdExit = New System.Windows.Forms.Button
        Me.lblTable = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdExportOP)
        Me.GroupBox1.Controls.Add(Me.lstOp1)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(14, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(227, 230)
        Me.GroupBox1.TabIndex = 330
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ข้อมูลรอส่ง OP Package"
        '
        'cmdExportOP
        '
        Me.cmdExportOP.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdExportOP.Location = New System.Drawing.Point(19, 26)
        Me.cmdExportOP.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdExportOP.Name = "cmdExportOP"
        Me.cmdExportOP.Size = New System.Drawing.Size(160, 31)
        Me.cmdExportOP.TabIndex = 335
        Me.cmdExportOP.Text = "ส่งออก OP/PP Package"
        Me.cmdExportOP.UseVisualStyleBackColor = True
        '
        'lstOp1
        '
        Me.lstOp1.FullRowSelect = True
        Me.lstOp1.Location = New System.Drawing.Point(19, 64)
        Me.lstOp1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstOp1.Name = "lstOp1"
        Me.lstOp1.Size = New System.Drawing.Size(195, 147)
        Me.lstOp1.TabIndex = 0
        Me.lstOp1.UseCompatibleStateImageBehavior = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(28, 440)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 128)
        Me.Label3.TabIndex = 341
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'lstOp2
        '
        Me.lstOp2.FullRowSelect = True
        Me.lstOp2.Location = New System.Drawing.Point(249, 80)
        Me.lstOp2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstOp2.Name = "lstOp2"
        Me.lstOp2.Size = New System.Drawing.Size(527, 449)
        Me.lstOp2.TabIndex = 339
        Me.lstOp2.UseCompatibleStateImageBehavior = False
        '
        'lblAmount
        '
        Me.lblAmount.AutoSize = True
        Me.lblAmount.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblAmount.Location = New System.Drawing.Point(247, 537)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.Size = New System.Drawing.Size(0, 14)
        Me.lblAmount.TabIndex = 338
        Me.lblAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lsvPP)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(14, 253)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(229, 183)
        Me.GroupBox2.TabIndex = 331
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "ข้อมูลรอส่ง PP Package"
        '
        'lsvPP
        '
        Me.lsvPP.FullRowSelect = True
        Me.lsvPP.Location = New System.Drawing.Point(17, 23)
        Me.lsvPP.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lsvPP.Name = "lsvPP"
        Me.lsvPP.Size = New System.Drawing.Size(197, 144)
        Me.lsvPP.TabIndex = 0
        Me.lsvPP.UseCompatibleStateImageBehavior = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.Location = New System.Drawing.Point(680, 718)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 14)
        Me.Label1.TabIndex = 338
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sbr1, Me.ToolStripProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 580)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(790, 23)
        Me.StatusStrip1.TabIndex = 333
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'sbr1
        '
        Me.sbr1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.sbr1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.sbr1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbr1.Name = "sbr1"
        Me.sbr1.Size = New System.Drawing.Size(4, 18)
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(233, 17)
        '
        'cmdExit
        '
        Me.cmdExit.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdExit.Location = New System.Drawing.Point(655, 537)
        Me.cmdExit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(121, 31)
        Me.cmdExit.TabIndex = 336
        Me.cmdExit.Text = "ออก"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'lblTable
        '
        Me.lblTable.AutoSize = True
        Me.lblTable.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTable.ForeColor = System.Drawing.Color.Blue
        Me.lblTable.Location = New System.Drawing.Point(247, 49)
        Me.lblTable.Name = "lblTable"
        Me.lblTable.Size = New System.Drawing.Size(0, 14)
        Me.lblTable.TabIndex = 340
        '
        'frmExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(790, 603)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.lblTable)
        Me.Controls.Add(Me.lblAmount)
        Me.Controls.Add(Me.lstOp2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmExport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ส่งออกข้อมูล OP/PP Package ให้ สปสช. "
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents on these designer fields is what lets Handles clauses bind to their events.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdExportOP As System.Windows.Forms.Button
    Friend WithEvents lblAmount As System.Windows.Forms.Label
    ''' <summary>
    ''' The OP-package list; DisplayData appends to it, so its rows build up in the order Load calls
    ''' DisplayData.
    ''' </summary>
    Friend WithEvents lstOp1 As System.Windows.Forms.ListView
    Friend WithEvents lstOp2 As System.Windows.Forms.ListView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' The PP-package list, filled by DisplayDataPP with the EPI, ANC, FP, MCH and PP counts.
    ''' </summary>
    Friend WithEvents lsvPP As System.Windows.Forms.ListView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents sbr1 As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Hidden by Load as soon as the form opens.
    ''' </summary>
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents lblTable As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

    ''' <summary>
    ''' Runs once when the form opens. It sets up lstOp1, opens the connection, and counts PERSON,
    ''' SERVICE, DIAG, PROCED and DRUG into lstOp1. It then sets up lsvPP and counts EPI, ANC, FP,
    ''' MCH and PP into it, setting a Check flag for each file whose count is positive.
    ''' </summary>
    Private Sub frmExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ToolStripProgressBar1.Visible = False

        With lstOp1
            ' The first column holds the file label passed to DisplayData and the second its
            ' pending count, 60 and 120 pixels wide.
            .Columns.Add("แฟ้ม", 60, HorizontalAlignment.Center)
            .Columns.Add("จำนวนข้อมูลรอส่ง", 120, HorizontalAlignment.Center)
        End With
        ' The columns added above only appear in Details view.
        lstOp1.View = View.Details
        lstOp1.GridLines = True

        ' Every count query below runs after this call.
        clsDataAccess.Lc_DataAcc.getDB_Conn()

        ' PERSON
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_OP1("M_PERSON", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.PID = B.PID")
        ' Rows(0) assumes the count query always returns at least one row; an empty table throws
        ' here and the rest of Load does not run.
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        ' Must follow the tmpAmount assignment above, because DisplayData shows tmpAmount rather
        ' than reading the row itself.
        Call DisplayData(ds, "PERSON")

        ' SERVICE
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_SERVICE")
        ' SERVICE is counted from its own table through the single-table helper, with no join.
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        ' Only a strictly positive count sets the flag, so a count of 0 leaves CheckService False.
        If tmpAmount > 0 Then
            CheckService = True
        End If
        Call DisplayData(ds, "SERVICE")

        ' DIAG
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_OP("M_DIAG", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.SEQ = B.SEQ AND A.PID = B.PID AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC")
        ' DIAG, like PERSON, is counted and listed but sets no Check flag.
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        ' DIAG's count is displayed, but its value is then overwritten by the PROCED count.
        Call DisplayData(ds, "DIAG")

        ' PROCED
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_OP("M_PROCED", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.SEQ = B.SEQ AND A.PID = B.PID AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC")
        ' PROCED and DRUG use the same five-column join to M_SERVICE as DIAG (PCUCODE, SEQ, PID,
        ' DATE_SERV, CLINIC).
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        If tmpAmount > 0 Then
            CheckProced = True
        End If
        Call DisplayData(ds, "PROCED")

        ' DRUG
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_OP("M_DRUG", "M_SERVICE", "A.PCUCODE = B.PCUCODE AND A.SEQ = B.SEQ AND A.PID = B.PID AND A.DATE_SERV = B.DATE_SERV AND A.CLINIC = B.CLINIC")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        If tmpAmount > 0 Then
            CheckDrug = True
        End If
        Call DisplayData(ds, "DRUG")

        ' PP-package files go to this second list through DisplayDataPP, not DisplayData.
        With lsvPP
            ' Same two columns and widths as lstOp1, so both lists read alike.
            .Columns.Add("แฟ้ม", 60, HorizontalAlignment.Center)
            .Columns.Add("จำนวนข้อมูลรอส่ง", 120, HorizontalAlignment.Center)
        End With
        lsvPP.View = View.Details
        lsvPP.GridLines = True
        ' EPI
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_EPI")
        ' Each PP file is counted from its own table with the single-table helper, with no join to
        ' M_SERVICE.
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        If tmpAmount > 0 Then
            CheckEpi = True
        End If
        Call DisplayDataPP(ds, "EPI")

        ' ANC
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_ANC")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        If tmpAmount > 0 Then
            CheckAnc = True
        End If
        Call DisplayDataPP(ds, "ANC")

        ' FP
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_FP")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        If tmpAmount > 0 Then
            CheckFp = True
        End If
        Call DisplayDataPP(ds, "FP")

        ' MCH
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_MCH")
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        If tmpAmount > 0 Then
            CheckMch = True
        End If
        Call DisplayDataPP(ds, "MCH")

        ' PP
        ds = ClsBusiness.Lc_Business.countM_TO_EXPORT_SERVICE("M_PP")
        ' After this last count, tmpAmount keeps the PP value once Load returns.
        tmpAmount = CInt(ds.Tables(0).Rows(0)("AMOUNT"))
        If tmpAmount > 0 Then
            CheckPP = True
        End If
        Call DisplayDataPP(ds, "PP")

    End Sub

    ''' <summary>
    ''' Fills lstOp1 from the count DataSet and the label in strFile. It takes the count from
    ''' tmpAmount, so the caller must assign it first.
    ''' </summary>
    Private Sub DisplayData(ByVal ds As DataSet, ByVal strFile As String)
        Try
            Dim oListViewItem As ListViewItem

            ' Adds one list row per data row, and every row shows the same tmpAmount.
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                ' Items.Add returns the new item, and its Index is its position in the whole list,
                ' not within this call.
                oListViewItem = lstOp1.Items.Add(strFile)
                ' The format groups thousands, so 12345 shows as 12,345 under a culture that
                ' groups with commas.
                oListViewItem.SubItems.Add(tmpAmount.ToString("#,##0"))
                ' Shades the even-indexed items, so PERSON (0), DIAG (2) and DRUG (4) get the
                ' MintCream background.
                If oListViewItem.Index Mod 2 = 0 Then
                    ' Index keeps counting across calls because lstOp1 is never cleared, so the
                    ' shading alternates over the full list of files.
                    oListViewItem.BackColor = Color.MintCream
                End If
            Next
        Catch ex As Exception
            ' The error is shown and swallowed, so Load carries on with the next file.
            MessageBox.Show(ex.Message, "Error002", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class

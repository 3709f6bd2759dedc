<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtRunOpenCal = New System.Windows.Forms.TextBox()
        Me.btnRunBrowseCal = New System.Windows.Forms.Button()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.tcbCalibrations = New System.Windows.Forms.TabControl()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.lstLog = New System.Windows.Forms.ComboBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtEditOpen = New System.Windows.Forms.TextBox()
        Me.btnEditOpen = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmbStdsFuncs = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.FlowLayoutPanel4 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.nudPrimary = New System.Windows.Forms.NumericUpDown()
        Me.cmbPrimary = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.nudSecondary = New System.Windows.Forms.NumericUpDown()
        Me.cmbSecondary = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtAlt = New System.Windows.Forms.TextBox()
        Me.cmbCommonCmds = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.nudMaxTime = New System.Windows.Forms.NumericUpDown()
        Me.btnFuncReplace = New System.Windows.Forms.Button()
        Me.btnAddFuncBefore = New System.Windows.Forms.Button()
        Me.btnAddFuncAfter = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.clbTP = New System.Windows.Forms.ListBox()
        Me.btnPullSFData = New System.Windows.Forms.Button()
        Me.btnAddTPBefore = New System.Windows.Forms.Button()
        Me.btnAddTPAfter = New System.Windows.Forms.Button()
        Me.btnTPReplace = New System.Windows.Forms.Button()
        Me.chkExcLast = New System.Windows.Forms.CheckBox()
        Me.txtTPName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtTestRecord = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnPullTPData = New System.Windows.Forms.Button()
        Me.btnRemoveSection = New System.Windows.Forms.Button()
        Me.btnAddSection = New System.Windows.Forms.Button()
        Me.cmbSection = New System.Windows.Forms.ComboBox()
        Me.clbTestRecord = New System.Windows.Forms.CheckedListBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.FlowLayoutPanel4.SuspendLayout()
        CType(Me.nudPrimary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSecondary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1270, 535)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtRunOpenCal)
        Me.TabPage1.Controls.Add(Me.btnRunBrowseCal)
        Me.TabPage1.Controls.Add(Me.btnRun)
        Me.TabPage1.Controls.Add(Me.tcbCalibrations)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 33)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1262, 498)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Run Calibration"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 24)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Open Cal:"
        '
        'txtRunOpenCal
        '
        Me.txtRunOpenCal.Location = New System.Drawing.Point(107, 6)
        Me.txtRunOpenCal.Name = "txtRunOpenCal"
        Me.txtRunOpenCal.Size = New System.Drawing.Size(459, 29)
        Me.txtRunOpenCal.TabIndex = 8
        '
        'btnRunBrowseCal
        '
        Me.btnRunBrowseCal.Location = New System.Drawing.Point(572, 6)
        Me.btnRunBrowseCal.Name = "btnRunBrowseCal"
        Me.btnRunBrowseCal.Size = New System.Drawing.Size(131, 39)
        Me.btnRunBrowseCal.TabIndex = 9
        Me.btnRunBrowseCal.Text = "Browse"
        Me.btnRunBrowseCal.UseVisualStyleBackColor = True
        '
        'btnRun
        '
        Me.btnRun.Location = New System.Drawing.Point(6, 51)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(697, 53)
        Me.btnRun.TabIndex = 10
        Me.btnRun.Text = "Run Calibration"
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'tcbCalibrations
        '
        Me.tcbCalibrations.Location = New System.Drawing.Point(6, 110)
        Me.tcbCalibrations.Name = "tcbCalibrations"
        Me.tcbCalibrations.SelectedIndex = 0
        Me.tcbCalibrations.Size = New System.Drawing.Size(697, 375)
        Me.tcbCalibrations.TabIndex = 11
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lstLog)
        Me.GroupBox5.Location = New System.Drawing.Point(709, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(547, 489)
        Me.GroupBox5.TabIndex = 12
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Log"
        '
        'lstLog
        '
        Me.lstLog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.Location = New System.Drawing.Point(6, 28)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(535, 453)
        Me.lstLog.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.FlowLayoutPanel2)
        Me.TabPage2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage2.Location = New System.Drawing.Point(4, 33)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1262, 498)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Edit Calibration"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.Label2)
        Me.FlowLayoutPanel2.Controls.Add(Me.txtEditOpen)
        Me.FlowLayoutPanel2.Controls.Add(Me.btnEditOpen)
        Me.FlowLayoutPanel2.Controls.Add(Me.btnSave)
        Me.FlowLayoutPanel2.Controls.Add(Me.btnSaveAs)
        Me.FlowLayoutPanel2.Controls.Add(Me.GroupBox1)
        Me.FlowLayoutPanel2.Controls.Add(Me.GroupBox3)
        Me.FlowLayoutPanel2.Controls.Add(Me.GroupBox4)
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(3, 6)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(1253, 489)
        Me.FlowLayoutPanel2.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 24)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Open Cal:"
        '
        'txtEditOpen
        '
        Me.txtEditOpen.Location = New System.Drawing.Point(104, 3)
        Me.txtEditOpen.Name = "txtEditOpen"
        Me.txtEditOpen.Size = New System.Drawing.Size(459, 29)
        Me.txtEditOpen.TabIndex = 4
        '
        'btnEditOpen
        '
        Me.btnEditOpen.Location = New System.Drawing.Point(569, 3)
        Me.btnEditOpen.Name = "btnEditOpen"
        Me.btnEditOpen.Size = New System.Drawing.Size(126, 40)
        Me.btnEditOpen.TabIndex = 5
        Me.btnEditOpen.Text = "Browse"
        Me.btnEditOpen.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(701, 3)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(122, 40)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(829, 3)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(132, 40)
        Me.btnSaveAs.TabIndex = 11
        Me.btnSaveAs.Text = "Save As"
        Me.btnSaveAs.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.FlowLayoutPanel3)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 49)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(365, 433)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Standards/Functions"
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Controls.Add(Me.cmbStdsFuncs)
        Me.FlowLayoutPanel3.Controls.Add(Me.GroupBox2)
        Me.FlowLayoutPanel3.Controls.Add(Me.Label7)
        Me.FlowLayoutPanel3.Controls.Add(Me.nudMaxTime)
        Me.FlowLayoutPanel3.Controls.Add(Me.btnFuncReplace)
        Me.FlowLayoutPanel3.Controls.Add(Me.btnAddFuncBefore)
        Me.FlowLayoutPanel3.Controls.Add(Me.btnAddFuncAfter)
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(6, 28)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(353, 399)
        Me.FlowLayoutPanel3.TabIndex = 0
        '
        'cmbStdsFuncs
        '
        Me.cmbStdsFuncs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStdsFuncs.FormattingEnabled = True
        Me.cmbStdsFuncs.Location = New System.Drawing.Point(3, 3)
        Me.cmbStdsFuncs.Name = "cmbStdsFuncs"
        Me.cmbStdsFuncs.Size = New System.Drawing.Size(350, 32)
        Me.cmbStdsFuncs.Sorted = True
        Me.cmbStdsFuncs.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.FlowLayoutPanel4)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(3, 41)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(350, 186)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Function"
        '
        'FlowLayoutPanel4
        '
        Me.FlowLayoutPanel4.Controls.Add(Me.Label3)
        Me.FlowLayoutPanel4.Controls.Add(Me.nudPrimary)
        Me.FlowLayoutPanel4.Controls.Add(Me.cmbPrimary)
        Me.FlowLayoutPanel4.Controls.Add(Me.Label4)
        Me.FlowLayoutPanel4.Controls.Add(Me.nudSecondary)
        Me.FlowLayoutPanel4.Controls.Add(Me.cmbSecondary)
        Me.FlowLayoutPanel4.Controls.Add(Me.Label5)
        Me.FlowLayoutPanel4.Controls.Add(Me.txtAlt)
        Me.FlowLayoutPanel4.Controls.Add(Me.cmbCommonCmds)
        Me.FlowLayoutPanel4.Location = New System.Drawing.Point(6, 28)
        Me.FlowLayoutPanel4.Name = "FlowLayoutPanel4"
        Me.FlowLayoutPanel4.Size = New System.Drawing.Size(338, 158)
        Me.FlowLayoutPanel4.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 24)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Primary:"
        '
        'nudPrimary
        '
        Me.nudPrimary.DecimalPlaces = 8
        Me.nudPrimary.Location = New System.Drawing.Point(87, 3)
        Me.nudPrimary.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudPrimary.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.nudPrimary.Name = "nudPrimary"
        Me.nudPrimary.Size = New System.Drawing.Size(145, 29)
        Me.nudPrimary.TabIndex = 8
        '
        'cmbPrimary
        '
        Me.cmbPrimary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrimary.FormattingEnabled = True
        Me.cmbPrimary.Location = New System.Drawing.Point(238, 3)
        Me.cmbPrimary.Name = "cmbPrimary"
        Me.cmbPrimary.Size = New System.Drawing.Size(86, 32)
        Me.cmbPrimary.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 24)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Scndry:"
        '
        'nudSecondary
        '
        Me.nudSecondary.DecimalPlaces = 8
        Me.nudSecondary.Location = New System.Drawing.Point(83, 41)
        Me.nudSecondary.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudSecondary.Minimum = New Decimal(New Integer() {100000, 0, 0, -2147483648})
        Me.nudSecondary.Name = "nudSecondary"
        Me.nudSecondary.Size = New System.Drawing.Size(149, 29)
        Me.nudSecondary.TabIndex = 9
        '
        'cmbSecondary
        '
        Me.cmbSecondary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSecondary.FormattingEnabled = True
        Me.cmbSecondary.Location = New System.Drawing.Point(238, 41)
        Me.cmbSecondary.Name = "cmbSecondary"
        Me.cmbSecondary.Size = New System.Drawing.Size(86, 32)
        Me.cmbSecondary.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 24)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Alt:"
        '
        'txtAlt
        '
        Me.txtAlt.Location = New System.Drawing.Point(45, 79)
        Me.txtAlt.Name = "txtAlt"
        Me.txtAlt.Size = New System.Drawing.Size(279, 29)
        Me.txtAlt.TabIndex = 7
        '
        'cmbCommonCmds
        '
        Me.cmbCommonCmds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCommonCmds.FormattingEnabled = True
        Me.cmbCommonCmds.Location = New System.Drawing.Point(5, 114)
        Me.cmbCommonCmds.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.cmbCommonCmds.Name = "cmbCommonCmds"
        Me.cmbCommonCmds.Size = New System.Drawing.Size(319, 32)
        Me.cmbCommonCmds.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 230)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(125, 24)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Max Time (s):"
        '
        'nudMaxTime
        '
        Me.nudMaxTime.Location = New System.Drawing.Point(134, 233)
        Me.nudMaxTime.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudMaxTime.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.nudMaxTime.Name = "nudMaxTime"
        Me.nudMaxTime.Size = New System.Drawing.Size(209, 29)
        Me.nudMaxTime.TabIndex = 6
        '
        'btnFuncReplace
        '
        Me.btnFuncReplace.Location = New System.Drawing.Point(3, 268)
        Me.btnFuncReplace.Name = "btnFuncReplace"
        Me.btnFuncReplace.Size = New System.Drawing.Size(340, 49)
        Me.btnFuncReplace.TabIndex = 5
        Me.btnFuncReplace.Text = "Replace"
        Me.btnFuncReplace.UseVisualStyleBackColor = True
        '
        'btnAddFuncBefore
        '
        Me.btnAddFuncBefore.Location = New System.Drawing.Point(3, 323)
        Me.btnAddFuncBefore.Name = "btnAddFuncBefore"
        Me.btnAddFuncBefore.Size = New System.Drawing.Size(178, 48)
        Me.btnAddFuncBefore.TabIndex = 2
        Me.btnAddFuncBefore.Text = "Add to TP Before"
        Me.btnAddFuncBefore.UseVisualStyleBackColor = True
        '
        'btnAddFuncAfter
        '
        Me.btnAddFuncAfter.Location = New System.Drawing.Point(187, 323)
        Me.btnAddFuncAfter.Name = "btnAddFuncAfter"
        Me.btnAddFuncAfter.Size = New System.Drawing.Size(156, 48)
        Me.btnAddFuncAfter.TabIndex = 3
        Me.btnAddFuncAfter.Text = "Add to TP After"
        Me.btnAddFuncAfter.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.clbTP)
        Me.GroupBox3.Controls.Add(Me.btnPullSFData)
        Me.GroupBox3.Controls.Add(Me.btnAddTPBefore)
        Me.GroupBox3.Controls.Add(Me.btnAddTPAfter)
        Me.GroupBox3.Controls.Add(Me.btnTPReplace)
        Me.GroupBox3.Controls.Add(Me.chkExcLast)
        Me.GroupBox3.Controls.Add(Me.txtTPName)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(374, 49)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(497, 433)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Test Point"
        '
        'clbTP
        '
        Me.clbTP.FormattingEnabled = True
        Me.clbTP.HorizontalScrollbar = True
        Me.clbTP.ItemHeight = 24
        Me.clbTP.Location = New System.Drawing.Point(0, 91)
        Me.clbTP.Name = "clbTP"
        Me.clbTP.Size = New System.Drawing.Size(491, 244)
        Me.clbTP.TabIndex = 10
        '
        'btnPullSFData
        '
        Me.btnPullSFData.Location = New System.Drawing.Point(246, 394)
        Me.btnPullSFData.Name = "btnPullSFData"
        Me.btnPullSFData.Size = New System.Drawing.Size(142, 33)
        Me.btnPullSFData.TabIndex = 9
        Me.btnPullSFData.Text = "<--Pull Data"
        Me.btnPullSFData.UseVisualStyleBackColor = True
        '
        'btnAddTPBefore
        '
        Me.btnAddTPBefore.Location = New System.Drawing.Point(101, 351)
        Me.btnAddTPBefore.Name = "btnAddTPBefore"
        Me.btnAddTPBefore.Size = New System.Drawing.Size(139, 37)
        Me.btnAddTPBefore.TabIndex = 6
        Me.btnAddTPBefore.Text = "Add Before"
        Me.btnAddTPBefore.UseVisualStyleBackColor = True
        '
        'btnAddTPAfter
        '
        Me.btnAddTPAfter.Location = New System.Drawing.Point(246, 351)
        Me.btnAddTPAfter.Name = "btnAddTPAfter"
        Me.btnAddTPAfter.Size = New System.Drawing.Size(142, 37)
        Me.btnAddTPAfter.TabIndex = 7
        Me.btnAddTPAfter.Text = "Add After"
        Me.btnAddTPAfter.UseVisualStyleBackColor = True
        '
        'btnTPReplace
        '
        Me.btnTPReplace.Location = New System.Drawing.Point(101, 394)
        Me.btnTPReplace.Name = "btnTPReplace"
        Me.btnTPReplace.Size = New System.Drawing.Size(139, 33)
        Me.btnTPReplace.TabIndex = 8
        Me.btnTPReplace.Text = "Replace"
        Me.btnTPReplace.UseVisualStyleBackColor = True
        '
        'chkExcLast
        '
        Me.chkExcLast.AutoSize = True
        Me.chkExcLast.Location = New System.Drawing.Point(6, 62)
        Me.chkExcLast.Name = "chkExcLast"
        Me.chkExcLast.Size = New System.Drawing.Size(226, 28)
        Me.chkExcLast.TabIndex = 5
        Me.chkExcLast.Text = "Execute Last Only if TO"
        Me.chkExcLast.UseVisualStyleBackColor = True
        '
        'txtTPName
        '
        Me.txtTPName.Location = New System.Drawing.Point(101, 27)
        Me.txtTPName.Name = "txtTPName"
        Me.txtTPName.Size = New System.Drawing.Size(390, 29)
        Me.txtTPName.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 30)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 24)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "TP Name:"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtTestRecord)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.btnPullTPData)
        Me.GroupBox4.Controls.Add(Me.btnRemoveSection)
        Me.GroupBox4.Controls.Add(Me.btnAddSection)
        Me.GroupBox4.Controls.Add(Me.cmbSection)
        Me.GroupBox4.Controls.Add(Me.clbTestRecord)
        Me.GroupBox4.Location = New System.Drawing.Point(877, 49)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(365, 433)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Test Record"
        '
        'txtTestRecord
        '
        Me.txtTestRecord.Location = New System.Drawing.Point(78, 22)
        Me.txtTestRecord.Name = "txtTestRecord"
        Me.txtTestRecord.Size = New System.Drawing.Size(277, 29)
        Me.txtTestRecord.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 25)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 24)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Name:"
        '
        'btnPullTPData
        '
        Me.btnPullTPData.Location = New System.Drawing.Point(73, 385)
        Me.btnPullTPData.Name = "btnPullTPData"
        Me.btnPullTPData.Size = New System.Drawing.Size(142, 42)
        Me.btnPullTPData.TabIndex = 10
        Me.btnPullTPData.Text = "<--Pull Data"
        Me.btnPullTPData.UseVisualStyleBackColor = True
        '
        'btnRemoveSection
        '
        Me.btnRemoveSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveSection.Location = New System.Drawing.Point(182, 95)
        Me.btnRemoveSection.Name = "btnRemoveSection"
        Me.btnRemoveSection.Size = New System.Drawing.Size(173, 34)
        Me.btnRemoveSection.TabIndex = 12
        Me.btnRemoveSection.Text = "Remove Section"
        Me.btnRemoveSection.UseVisualStyleBackColor = True
        '
        'btnAddSection
        '
        Me.btnAddSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddSection.Location = New System.Drawing.Point(6, 95)
        Me.btnAddSection.Name = "btnAddSection"
        Me.btnAddSection.Size = New System.Drawing.Size(170, 34)
        Me.btnAddSection.TabIndex = 11
        Me.btnAddSection.Text = "Add Section"
        Me.btnAddSection.UseVisualStyleBackColor = True
        '
        'cmbSection
        '
        Me.cmbSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSection.FormattingEnabled = True
        Me.cmbSection.Location = New System.Drawing.Point(6, 57)
        Me.cmbSection.Name = "cmbSection"
        Me.cmbSection.Size = New System.Drawing.Size(349, 32)
        Me.cmbSection.TabIndex = 1
        '
        'clbTestRecord
        '
        Me.clbTestRecord.FormattingEnabled = True
        Me.clbTestRecord.HorizontalScrollbar = True
        Me.clbTestRecord.Location = New System.Drawing.Point(6, 138)
        Me.clbTestRecord.Name = "clbTestRecord"
        Me.clbTestRecord.Size = New System.Drawing.Size(349, 220)
        Me.clbTestRecord.TabIndex = 0
        Me.clbTestRecord.ThreeDCheckBoxes = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Timer1
        '
        Me.Timer1.Interval = 10000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1284, 545)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Form1"
        Me.Text = "Calibration Automation Station - No Perturbation, Just Acclimitization"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.FlowLayoutPanel3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.FlowLayoutPanel4.ResumeLayout(False)
        Me.FlowLayoutPanel4.PerformLayout()
        CType(Me.nudPrimary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSecondary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtEditOpen As System.Windows.Forms.TextBox
    Friend WithEvents btnEditOpen As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmbStdsFuncs As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents FlowLayoutPanel4 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbPrimary As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbSecondary As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtAlt As System.Windows.Forms.TextBox
    Friend WithEvents btnAddFuncBefore As System.Windows.Forms.Button
    Friend WithEvents btnAddFuncAfter As System.Windows.Forms.Button
    Friend WithEvents btnFuncReplace As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkExcLast As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtTPName As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents clbTestRecord As System.Windows.Forms.CheckedListBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnAddTPBefore As System.Windows.Forms.Button
    Friend WithEvents btnAddTPAfter As System.Windows.Forms.Button
    Friend WithEvents btnTPReplace As System.Windows.Forms.Button
    Friend WithEvents btnRemoveSection As System.Windows.Forms.Button
    Friend WithEvents btnAddSection As System.Windows.Forms.Button
    Friend WithEvents cmbSection As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents nudPrimary As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudSecondary As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents nudMaxTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnPullTPData As System.Windows.Forms.Button
    Friend WithEvents clbTP As System.Windows.Forms.ListBox
    Friend WithEvents cmbCommonCmds As System.Windows.Forms.ComboBox
    Friend WithEvents btnPullSFData As System.Windows.Forms.Button
    Friend WithEvents txtTestRecord As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRunOpenCal As System.Windows.Forms.TextBox
    Friend WithEvents btnRunBrowseCal As System.Windows.Forms.Button
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents tcbCalibrations As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents lstLog As System.Windows.Forms.ComboBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class

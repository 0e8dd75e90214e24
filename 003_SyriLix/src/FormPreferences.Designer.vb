<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPreferences
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents CmdOK As System.Windows.Forms.Button
	Public WithEvents _EditsToRun_0_hide As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_0 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_1 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_2 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_3 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_4 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_5 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_6 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_7 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_8 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_9 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_10 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_11 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_12 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_13 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_14 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_15 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_16 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_17 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_18 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_19 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_21 As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_22_hide As System.Windows.Forms.CheckBox
	Public WithEvents _EditsToRun_20 As System.Windows.Forms.CheckBox
	Public WithEvents Edits As System.Windows.Forms.GroupBox
	Public WithEvents EditsToRun As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.Edits = New System.Windows.Forms.GroupBox()
        Me._EditsToRun_1 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_0 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_20 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_19 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_22_hide = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_9 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_11 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_12 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_13 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_14 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_15 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_21 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_18 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_17 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_16 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_10 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_8 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_4 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_7 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_6 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_5 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_3 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_2 = New System.Windows.Forms.CheckBox()
        Me._EditsToRun_0_hide = New System.Windows.Forms.CheckBox()
        Me.EditsToRun = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.Edits.SuspendLayout()
        CType(Me.EditsToRun, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdCancel
        '
        Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdCancel.Location = New System.Drawing.Point(561, 595)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdCancel.Size = New System.Drawing.Size(89, 25)
        Me.CmdCancel.TabIndex = 23
        Me.CmdCancel.Text = "Cancel"
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'CmdOK
        '
        Me.CmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.CmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdOK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdOK.Location = New System.Drawing.Point(466, 595)
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdOK.Size = New System.Drawing.Size(89, 25)
        Me.CmdOK.TabIndex = 22
        Me.CmdOK.Text = "OK"
        Me.CmdOK.UseVisualStyleBackColor = False
        '
        'Edits
        '
        Me.Edits.BackColor = System.Drawing.SystemColors.Control
        Me.Edits.Controls.Add(Me._EditsToRun_1)
        Me.Edits.Controls.Add(Me._EditsToRun_0)
        Me.Edits.Controls.Add(Me._EditsToRun_20)
        Me.Edits.Controls.Add(Me._EditsToRun_19)
        Me.Edits.Controls.Add(Me._EditsToRun_22_hide)
        Me.Edits.Controls.Add(Me._EditsToRun_9)
        Me.Edits.Controls.Add(Me._EditsToRun_11)
        Me.Edits.Controls.Add(Me._EditsToRun_12)
        Me.Edits.Controls.Add(Me._EditsToRun_13)
        Me.Edits.Controls.Add(Me._EditsToRun_14)
        Me.Edits.Controls.Add(Me._EditsToRun_15)
        Me.Edits.Controls.Add(Me._EditsToRun_21)
        Me.Edits.Controls.Add(Me._EditsToRun_18)
        Me.Edits.Controls.Add(Me._EditsToRun_17)
        Me.Edits.Controls.Add(Me._EditsToRun_16)
        Me.Edits.Controls.Add(Me._EditsToRun_10)
        Me.Edits.Controls.Add(Me._EditsToRun_8)
        Me.Edits.Controls.Add(Me._EditsToRun_4)
        Me.Edits.Controls.Add(Me._EditsToRun_7)
        Me.Edits.Controls.Add(Me._EditsToRun_6)
        Me.Edits.Controls.Add(Me._EditsToRun_5)
        Me.Edits.Controls.Add(Me._EditsToRun_3)
        Me.Edits.Controls.Add(Me._EditsToRun_2)
        Me.Edits.Controls.Add(Me._EditsToRun_0_hide)
        Me.Edits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Edits.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Edits.Location = New System.Drawing.Point(16, 16)
        Me.Edits.Name = "Edits"
        Me.Edits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Edits.Size = New System.Drawing.Size(634, 573)
        Me.Edits.TabIndex = 22
        Me.Edits.TabStop = False
        Me.Edits.Text = "Run Selected Edits"
        '
        '_EditsToRun_1
        '
        Me._EditsToRun_1.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_1, CType(2, Short))
        Me._EditsToRun_1.Location = New System.Drawing.Point(16, 46)
        Me._EditsToRun_1.Name = "_EditsToRun_1"
        Me._EditsToRun_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_1.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_1.TabIndex = 23
        Me._EditsToRun_1.Text = "SEER IR01B - Verify Birthplace Country Same on All Records for a Patient"
        Me._EditsToRun_1.UseVisualStyleBackColor = False
        '
        '_EditsToRun_0
        '
        Me._EditsToRun_0.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_0, CType(1, Short))
        Me._EditsToRun_0.Location = New System.Drawing.Point(16, 23)
        Me._EditsToRun_0.Name = "_EditsToRun_0"
        Me._EditsToRun_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_0.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_0.TabIndex = 22
        Me._EditsToRun_0.Text = "SEER IR01A - Verify Birthplace State Same on All Records for a Patient"
        Me._EditsToRun_0.UseVisualStyleBackColor = False
        '
        '_EditsToRun_20
        '
        Me._EditsToRun_20.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_20.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_20, CType(23, Short))
        Me._EditsToRun_20.Location = New System.Drawing.Point(16, 483)
        Me._EditsToRun_20.Name = "_EditsToRun_20"
        Me._EditsToRun_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_20.Size = New System.Drawing.Size(341, 17)
        Me._EditsToRun_20.TabIndex = 19
        Me._EditsToRun_20.Text = "NPCR IR01 - Verify IHS Linkage Same on All Records for a Patient"
        Me._EditsToRun_20.UseVisualStyleBackColor = True
        '
        '_EditsToRun_19
        '
        Me._EditsToRun_19.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_19.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_19.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_19, CType(20, Short))
        Me._EditsToRun_19.Location = New System.Drawing.Point(16, 460)
        Me._EditsToRun_19.Name = "_EditsToRun_19"
        Me._EditsToRun_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_19.Size = New System.Drawing.Size(415, 17)
        Me._EditsToRun_19.TabIndex = 18
        Me._EditsToRun_19.Text = "SEER IR15 - Verify NHIA Derived Hisp Origin Consistent for a Patient"
        Me._EditsToRun_19.UseVisualStyleBackColor = False
        '
        '_EditsToRun_22_hide
        '
        Me._EditsToRun_22_hide.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_22_hide.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_22_hide.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_22_hide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_22_hide, CType(22, Short))
        Me._EditsToRun_22_hide.Location = New System.Drawing.Point(16, 529)
        Me._EditsToRun_22_hide.Name = "_EditsToRun_22_hide"
        Me._EditsToRun_22_hide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_22_hide.Size = New System.Drawing.Size(409, 17)
        Me._EditsToRun_22_hide.TabIndex = 20
        Me._EditsToRun_22_hide.Text = "SEER IR16B - Verify Type of Reporting Source and Sequence Number--Central 60-87"
        Me._EditsToRun_22_hide.UseVisualStyleBackColor = False
        Me._EditsToRun_22_hide.Visible = False
        '
        '_EditsToRun_9
        '
        Me._EditsToRun_9.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_9, CType(10, Short))
        Me._EditsToRun_9.Location = New System.Drawing.Point(16, 230)
        Me._EditsToRun_9.Name = "_EditsToRun_9"
        Me._EditsToRun_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_9.Size = New System.Drawing.Size(612, 17)
        Me._EditsToRun_9.TabIndex = 8
        Me._EditsToRun_9.Text = "SEER IR07A - Verify Sequence Number-Central not in Conflict with Number of Primari" & _
            "es in Sequence Range of 00-59, and 99"
        Me._EditsToRun_9.UseVisualStyleBackColor = False
        '
        '_EditsToRun_11
        '
        Me._EditsToRun_11.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_11, CType(12, Short))
        Me._EditsToRun_11.Location = New System.Drawing.Point(16, 276)
        Me._EditsToRun_11.Name = "_EditsToRun_11"
        Me._EditsToRun_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_11.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_11.TabIndex = 10
        Me._EditsToRun_11.Text = "SEER IR08 - Verify Date of Follow-up Same on All Records for a Patient"
        Me._EditsToRun_11.UseVisualStyleBackColor = False
        '
        '_EditsToRun_12
        '
        Me._EditsToRun_12.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_12, CType(13, Short))
        Me._EditsToRun_12.Location = New System.Drawing.Point(16, 299)
        Me._EditsToRun_12.Name = "_EditsToRun_12"
        Me._EditsToRun_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_12.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_12.TabIndex = 11
        Me._EditsToRun_12.Text = "SEER IR09 - Verify Same Primary Not Reported Twice for a Person"
        Me._EditsToRun_12.UseVisualStyleBackColor = False
        '
        '_EditsToRun_13
        '
        Me._EditsToRun_13.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_13, CType(14, Short))
        Me._EditsToRun_13.Location = New System.Drawing.Point(16, 322)
        Me._EditsToRun_13.Name = "_EditsToRun_13"
        Me._EditsToRun_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_13.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_13.TabIndex = 12
        Me._EditsToRun_13.Text = "SEER IR10 - Verify Vital Status Same on All Records for a Patient"
        Me._EditsToRun_13.UseVisualStyleBackColor = False
        '
        '_EditsToRun_14
        '
        Me._EditsToRun_14.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_14, CType(15, Short))
        Me._EditsToRun_14.Location = New System.Drawing.Point(16, 345)
        Me._EditsToRun_14.Name = "_EditsToRun_14"
        Me._EditsToRun_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_14.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_14.TabIndex = 13
        Me._EditsToRun_14.Text = "SEER IR11 - Verify Cause of Death Same on All Records for a Patient"
        Me._EditsToRun_14.UseVisualStyleBackColor = False
        '
        '_EditsToRun_15
        '
        Me._EditsToRun_15.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_15, CType(16, Short))
        Me._EditsToRun_15.Location = New System.Drawing.Point(16, 368)
        Me._EditsToRun_15.Name = "_EditsToRun_15"
        Me._EditsToRun_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_15.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_15.TabIndex = 14
        Me._EditsToRun_15.Text = "SEER IR13A - Verify No Multiple Bladder Primaries Reported for a Person"
        Me._EditsToRun_15.UseVisualStyleBackColor = False
        '
        '_EditsToRun_21
        '
        Me._EditsToRun_21.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_21.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_21.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_21, CType(21, Short))
        Me._EditsToRun_21.Location = New System.Drawing.Point(16, 506)
        Me._EditsToRun_21.Name = "_EditsToRun_21"
        Me._EditsToRun_21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_21.Size = New System.Drawing.Size(561, 17)
        Me._EditsToRun_21.TabIndex = 19
        Me._EditsToRun_21.Text = "SEER IR16 - Verify No Duplicate Heme Cases for a Patient"
        Me._EditsToRun_21.UseVisualStyleBackColor = False
        '
        '_EditsToRun_18
        '
        Me._EditsToRun_18.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_18.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_18, CType(19, Short))
        Me._EditsToRun_18.Location = New System.Drawing.Point(16, 437)
        Me._EditsToRun_18.Name = "_EditsToRun_18"
        Me._EditsToRun_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_18.Size = New System.Drawing.Size(415, 17)
        Me._EditsToRun_18.TabIndex = 17
        Me._EditsToRun_18.Text = "SEER IR14 - Verify Spanish Surname or Origin Same on All Records for a Person"
        Me._EditsToRun_18.UseVisualStyleBackColor = False
        '
        '_EditsToRun_17
        '
        Me._EditsToRun_17.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_17.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_17.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_17, CType(18, Short))
        Me._EditsToRun_17.Location = New System.Drawing.Point(16, 414)
        Me._EditsToRun_17.Name = "_EditsToRun_17"
        Me._EditsToRun_17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_17.Size = New System.Drawing.Size(441, 17)
        Me._EditsToRun_17.TabIndex = 16
        Me._EditsToRun_17.Text = "SEER IR13C - Verify No Multiple Kaposi Sarcoma Primaries Reported for a Person"
        Me._EditsToRun_17.UseVisualStyleBackColor = False
        '
        '_EditsToRun_16
        '
        Me._EditsToRun_16.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_16, CType(17, Short))
        Me._EditsToRun_16.Location = New System.Drawing.Point(16, 391)
        Me._EditsToRun_16.Name = "_EditsToRun_16"
        Me._EditsToRun_16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_16.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_16.TabIndex = 15
        Me._EditsToRun_16.Text = "SEER IR13B - Verify No Multiple Prostate Primaries Reported for a Person"
        Me._EditsToRun_16.UseVisualStyleBackColor = False
        '
        '_EditsToRun_10
        '
        Me._EditsToRun_10.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_10, CType(11, Short))
        Me._EditsToRun_10.Location = New System.Drawing.Point(16, 253)
        Me._EditsToRun_10.Name = "_EditsToRun_10"
        Me._EditsToRun_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_10.Size = New System.Drawing.Size(618, 17)
        Me._EditsToRun_10.TabIndex = 9
        Me._EditsToRun_10.Text = "SEER IR07B - Verify Sequence Number-Central Not in Conflict with Number of Primar" & _
            "ies in Sequence Range of 60-88"
        Me._EditsToRun_10.UseVisualStyleBackColor = False
        '
        '_EditsToRun_8
        '
        Me._EditsToRun_8.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_8, CType(9, Short))
        Me._EditsToRun_8.Location = New System.Drawing.Point(16, 207)
        Me._EditsToRun_8.Name = "_EditsToRun_8"
        Me._EditsToRun_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_8.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_8.TabIndex = 7
        Me._EditsToRun_8.Text = "SEER IR06B - Verify Sequence Number-Central of 60-87 Using Dates of Diagnosis"
        Me._EditsToRun_8.UseVisualStyleBackColor = False
        '
        '_EditsToRun_4
        '
        Me._EditsToRun_4.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_4, CType(5, Short))
        Me._EditsToRun_4.Location = New System.Drawing.Point(16, 115)
        Me._EditsToRun_4.Name = "_EditsToRun_4"
        Me._EditsToRun_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_4.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_4.TabIndex = 3
        Me._EditsToRun_4.Text = "SEER IR03B - Verify Sequence Number-Central of 60-87 Using Age at Diagnosis"
        Me._EditsToRun_4.UseVisualStyleBackColor = False
        '
        '_EditsToRun_7
        '
        Me._EditsToRun_7.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_7, CType(8, Short))
        Me._EditsToRun_7.Location = New System.Drawing.Point(16, 184)
        Me._EditsToRun_7.Name = "_EditsToRun_7"
        Me._EditsToRun_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_7.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_7.TabIndex = 6
        Me._EditsToRun_7.Text = "SEER IR06A - Verify Sequence Number-Central of 00-59 Using Dates of Diagnosis"
        Me._EditsToRun_7.UseVisualStyleBackColor = False
        '
        '_EditsToRun_6
        '
        Me._EditsToRun_6.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_6, CType(7, Short))
        Me._EditsToRun_6.Location = New System.Drawing.Point(16, 161)
        Me._EditsToRun_6.Name = "_EditsToRun_6"
        Me._EditsToRun_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_6.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_6.TabIndex = 5
        Me._EditsToRun_6.Text = "SEER IR05 - Verify Sex Same on All Records for a Patient"
        Me._EditsToRun_6.UseVisualStyleBackColor = False
        '
        '_EditsToRun_5
        '
        Me._EditsToRun_5.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_5, CType(6, Short))
        Me._EditsToRun_5.Location = New System.Drawing.Point(16, 138)
        Me._EditsToRun_5.Name = "_EditsToRun_5"
        Me._EditsToRun_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_5.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_5.TabIndex = 4
        Me._EditsToRun_5.Text = "SEER IR04 - Verify Race Same on All Records for a Patient"
        Me._EditsToRun_5.UseVisualStyleBackColor = False
        '
        '_EditsToRun_3
        '
        Me._EditsToRun_3.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_3, CType(4, Short))
        Me._EditsToRun_3.Location = New System.Drawing.Point(16, 92)
        Me._EditsToRun_3.Name = "_EditsToRun_3"
        Me._EditsToRun_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_3.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_3.TabIndex = 2
        Me._EditsToRun_3.Text = "SEER IR03A - Verify Sequence Number-Central of 00-59 using Age at Diagnosis"
        Me._EditsToRun_3.UseVisualStyleBackColor = False
        '
        '_EditsToRun_2
        '
        Me._EditsToRun_2.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_2, CType(3, Short))
        Me._EditsToRun_2.Location = New System.Drawing.Point(16, 69)
        Me._EditsToRun_2.Name = "_EditsToRun_2"
        Me._EditsToRun_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_2.Size = New System.Drawing.Size(383, 17)
        Me._EditsToRun_2.TabIndex = 1
        Me._EditsToRun_2.Text = "SEER IR02 - Verify Date of Birth Same on All Records for a Patient"
        Me._EditsToRun_2.UseVisualStyleBackColor = False
        '
        '_EditsToRun_0_hide
        '
        Me._EditsToRun_0_hide.BackColor = System.Drawing.SystemColors.Control
        Me._EditsToRun_0_hide.Cursor = System.Windows.Forms.Cursors.Default
        Me._EditsToRun_0_hide.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._EditsToRun_0_hide.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EditsToRun.SetIndex(Me._EditsToRun_0_hide, CType(0, Short))
        Me._EditsToRun_0_hide.Location = New System.Drawing.Point(450, 19)
        Me._EditsToRun_0_hide.Name = "_EditsToRun_0_hide"
        Me._EditsToRun_0_hide.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._EditsToRun_0_hide.Size = New System.Drawing.Size(373, 17)
        Me._EditsToRun_0_hide.TabIndex = 0
        Me._EditsToRun_0_hide.Text = "SEER IR01 - Verify Place of Birth Same on All Records for a Patient"
        Me._EditsToRun_0_hide.UseVisualStyleBackColor = False
        Me._EditsToRun_0_hide.Visible = False
        '
        'FormPreferences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(662, 632)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.Edits)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 20)
        Me.Name = "FormPreferences"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Preferences"
        Me.Edits.ResumeLayout(False)
        CType(Me.EditsToRun, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class

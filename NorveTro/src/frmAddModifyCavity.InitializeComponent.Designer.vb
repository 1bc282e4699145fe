Partial Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdDrillTool = New System.Windows.Forms.Button()
        Me.cmdSpotTool = New System.Windows.Forms.Button()
        Me.btnSinkStep1 = New System.Windows.Forms.Button()
        Me.cmdUpdatePreview = New System.Windows.Forms.Button()
        Me.btnSinkStep2 = New System.Windows.Forms.Button()
        Me.btnSinkStep3 = New System.Windows.Forms.Button()
        Me.btnSinkStep4 = New System.Windows.Forms.Button()
        Me.btnSinkStep5 = New System.Windows.Forms.Button()
        Me.btnSinkStep6 = New System.Windows.Forms.Button()
        Me.btnSinkStep7 = New System.Windows.Forms.Button()
        Me.btnSinkStep8 = New System.Windows.Forms.Button()
        Me.btnSinkStep9 = New System.Windows.Forms.Button()
        Me.btnSinkStep10 = New System.Windows.Forms.Button()
        Me.btnSinkStep11 = New System.Windows.Forms.Button()
        Me.grpPreview = New System.Windows.Forms.GroupBox()
        Me.ChkDimFrmLS = New System.Windows.Forms.CheckBox()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.cmdPreview = New System.Windows.Forms.Button()
        Me.txtCavityMcID = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.CavityDimensions = New System.Windows.Forms.GroupBox()
        Me._txtCircleAngle_0 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_12 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_10 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_9 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_8 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_7 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_6 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_5 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_4 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_3 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_2 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_1 = New System.Windows.Forms.TextBox()
        Me._txtCircleAngle_11 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_2 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_3 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_4 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_5 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_6 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_7 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_8 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_9 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_10 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_12 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_1 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_0 = New System.Windows.Forms.TextBox()
        Me._txtCircleDia_11 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_11 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_0 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_2 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_3 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_4 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_5 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_6 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_7 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_8 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_9 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_10 = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_12 = New System.Windows.Forms.TextBox()
        Me.txtThreadClass = New System.Windows.Forms.TextBox()
        Me.txtThreadSize = New System.Windows.Forms.TextBox()
        Me.txtThreadCircle = New System.Windows.Forms.TextBox()
        Me._txtCircleDepth_1 = New System.Windows.Forms.TextBox()
        Me.txtThreadPitch = New System.Windows.Forms.TextBox()
        Me.txtThreadCircle1 = New System.Windows.Forms.TextBox()
        Me.txtThreadSize1 = New System.Windows.Forms.TextBox()
        Me.txtThreadClass1 = New System.Windows.Forms.TextBox()
        Me.txtThreadPitch1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblStep11 = New System.Windows.Forms.Label()
        Me._Label_19 = New System.Windows.Forms.Label()
        Me._Label_4 = New System.Windows.Forms.Label()
        Me._Label_18 = New System.Windows.Forms.Label()
        Me.lblStep10 = New System.Windows.Forms.Label()
        Me.lblStep9 = New System.Windows.Forms.Label()
        Me.lblStep8 = New System.Windows.Forms.Label()
        Me.lblStep7 = New System.Windows.Forms.Label()
        Me.lblStep6 = New System.Windows.Forms.Label()
        Me.lblStep3 = New System.Windows.Forms.Label()
        Me.lblStep2 = New System.Windows.Forms.Label()
        Me.lblStep5 = New System.Windows.Forms.Label()
        Me.lblStep4 = New System.Windows.Forms.Label()
        Me.lblStep1 = New System.Windows.Forms.Label()
        Me._Label_3 = New System.Windows.Forms.Label()
        Me._Label_5 = New System.Windows.Forms.Label()
        Me._Label_6 = New System.Windows.Forms.Label()
        Me.lblMaxDrillDia = New System.Windows.Forms.Label()
        Me._Label_21 = New System.Windows.Forms.Label()
        Me._Label_23 = New System.Windows.Forms.Label()
        Me._Label_20 = New System.Windows.Forms.Label()
        Me._Label_22 = New System.Windows.Forms.Label()
        Me.frmMachiningSequence = New System.Windows.Forms.GroupBox()
        Me._txtMachineDepth_0 = New System.Windows.Forms.TextBox()
        Me._txtMachineTool_0 = New System.Windows.Forms.TextBox()
        Me._txtMachineDia_1 = New System.Windows.Forms.TextBox()
        Me._txtMachineOperation_6 = New System.Windows.Forms.TextBox()
        Me._txtMachineDia_6 = New System.Windows.Forms.TextBox()
        Me._txtMachineDepth_6 = New System.Windows.Forms.TextBox()
        Me._txtMachineTool_6 = New System.Windows.Forms.TextBox()
        Me._txtMachineOperation_5 = New System.Windows.Forms.TextBox()
        Me._txtMachineDia_5 = New System.Windows.Forms.TextBox()
        Me._txtMachineDepth_5 = New System.Windows.Forms.TextBox()
        Me._txtMachineOperation_4 = New System.Windows.Forms.TextBox()
        Me._txtMachineDia_4 = New System.Windows.Forms.TextBox()
        Me._txtMachineTool_5 = New System.Windows.Forms.TextBox()
        Me._txtMachineDepth_4 = New System.Windows.Forms.TextBox()
        Me._txtMachineOperation_3 = New System.Windows.Forms.TextBox()
        Me._txtMachineDia_3 = New System.Windows.Forms.TextBox()
        Me._txtMachineDepth_3 = New System.Windows.Forms.TextBox()
        Me._txtMachineOperation_2 = New System.Windows.Forms.TextBox()
        Me._txtMachineTool_4 = New System.Windows.Forms.TextBox()
        Me._txtMachineDia_2 = New System.Windows.Forms.TextBox()
        Me._txtMachineDepth_2 = New System.Windows.Forms.TextBox()
        Me._txtMachineOperation_1 = New System.Windows.Forms.TextBox()
        Me._txtMachineDepth_1 = New System.Windows.Forms.TextBox()
        Me._txtMachineDia_0 = New System.Windows.Forms.TextBox()
        Me._txtMachineTool_3 = New System.Windows.Forms.TextBox()
        Me._txtMachineOperation_0 = New System.Windows.Forms.TextBox()
        Me._Label_44 = New System.Windows.Forms.Label()
        Me._Label_43 = New System.Windows.Forms.Label()
        Me._Label_42 = New System.Windows.Forms.Label()
        Me._Label_35 = New System.Windows.Forms.Label()
        Me._txtMachineTool_2 = New System.Windows.Forms.TextBox()
        Me._Label_41 = New System.Windows.Forms.Label()
        Me._txtMachineTool_1 = New System.Windows.Forms.TextBox()
        Me._Label_40 = New System.Windows.Forms.Label()
        Me._Label_39 = New System.Windows.Forms.Label()
        Me._Label_37 = New System.Windows.Forms.Label()
        Me._Label_38 = New System.Windows.Forms.Label()
        Me._Label_36 = New System.Windows.Forms.Label()
        Me._Label_34 = New System.Windows.Forms.Label()
        Me.PortPlugDetailGroupBox = New System.Windows.Forms.GroupBox()
        Me.txtInsertionDepth = New System.Windows.Forms.TextBox()
        Me.txtMaxPressure = New System.Windows.Forms.TextBox()
        Me.txtPlugHeadHeight = New System.Windows.Forms.TextBox()
        Me._Label_33 = New System.Windows.Forms.Label()
        Me._Label_32 = New System.Windows.Forms.Label()
        Me._Label_30 = New System.Windows.Forms.Label()
        Me.txtCavityID = New System.Windows.Forms.TextBox()
        Me.CompoundAngle = New System.Windows.Forms.GroupBox()
        Me.txtAngleAlpha = New System.Windows.Forms.TextBox()
        Me.txtAngleBeta = New System.Windows.Forms.TextBox()
        Me._Label_29 = New System.Windows.Forms.Label()
        Me._Label_28 = New System.Windows.Forms.Label()
        Me._Label_24 = New System.Windows.Forms.Label()
        Me._Label_0 = New System.Windows.Forms.Label()
        Me._Label_2 = New System.Windows.Forms.Label()
        Me._Label_1 = New System.Windows.Forms.Label()
        Me.sunCavityGroupBox = New System.Windows.Forms.GroupBox()
        Me.txtLSCircleNo = New System.Windows.Forms.TextBox()
        Me.txtLSDepth = New System.Windows.Forms.TextBox()
        Me.lblLSCircleNumber = New System.Windows.Forms.Label()
        Me.lblLSDepth = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TxtComments = New System.Windows.Forms.TextBox()
        Me.framCartidgeValvePortDetail = New System.Windows.Forms.GroupBox()
        Me.dataGridNetInfo = New System.Windows.Forms.DataGridView()
        Me.TextOEMName = New System.Windows.Forms.TextBox()
        Me.TextCavityType = New System.Windows.Forms.TextBox()
        Me.lblPortAppName = New System.Windows.Forms.Label()
        Me.clmPort = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmDia = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmDepth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmFlow = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmConnType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmConnCvity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grpPreview.SuspendLayout()
        Me.CavityDimensions.SuspendLayout()
        Me.frmMachiningSequence.SuspendLayout()
        Me.PortPlugDetailGroupBox.SuspendLayout()
        Me.CompoundAngle.SuspendLayout()
        Me.sunCavityGroupBox.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.framCartidgeValvePortDetail.SuspendLayout()
        CType(Me.dataGridNetInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 300
        '
        'cmdDrillTool
        '
        Me.cmdDrillTool.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDrillTool.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDrillTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDrillTool.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDrillTool.Location = New System.Drawing.Point(7, 306)
        Me.cmdDrillTool.Name = "cmdDrillTool"
        Me.cmdDrillTool.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDrillTool.Size = New System.Drawing.Size(28, 20)
        Me.cmdDrillTool.TabIndex = 37
        Me.cmdDrillTool.Text = "12"
        Me.cmdDrillTool.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdDrillTool, "Available Tool Diameters")
        Me.cmdDrillTool.UseVisualStyleBackColor = True
        '
        'cmdSpotTool
        '
        Me.cmdSpotTool.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSpotTool.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSpotTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSpotTool.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSpotTool.Location = New System.Drawing.Point(7, 30)
        Me.cmdSpotTool.Name = "cmdSpotTool"
        Me.cmdSpotTool.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSpotTool.Size = New System.Drawing.Size(28, 20)
        Me.cmdSpotTool.TabIndex = 0
        Me.cmdSpotTool.Text = "0"
        Me.cmdSpotTool.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdSpotTool, "Available Tool Diameters")
        Me.cmdSpotTool.UseVisualStyleBackColor = True
        '
        'btnSinkStep1
        '
        Me.btnSinkStep1.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep1.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep1.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep1.Location = New System.Drawing.Point(215, 52)
        Me.btnSinkStep1.Name = "btnSinkStep1"
        Me.btnSinkStep1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep1.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep1.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep1, "Sink Orifice Plug")
        Me.btnSinkStep1.UseVisualStyleBackColor = True
        Me.btnSinkStep1.Visible = False
        '
        'cmdUpdatePreview
        '
        Me.cmdUpdatePreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdUpdatePreview.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUpdatePreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUpdatePreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdatePreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUpdatePreview.Location = New System.Drawing.Point(199, 573)
        Me.cmdUpdatePreview.Name = "cmdUpdatePreview"
        Me.cmdUpdatePreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUpdatePreview.Size = New System.Drawing.Size(71, 23)
        Me.cmdUpdatePreview.TabIndex = 11
        Me.cmdUpdatePreview.Text = "Update"
        Me.ToolTip1.SetToolTip(Me.cmdUpdatePreview, "Update Preview")
        Me.cmdUpdatePreview.UseVisualStyleBackColor = True
        '
        'btnSinkStep2
        '
        Me.btnSinkStep2.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep2.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep2.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep2.Location = New System.Drawing.Point(215, 75)
        Me.btnSinkStep2.Name = "btnSinkStep2"
        Me.btnSinkStep2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep2.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep2.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep2, "Sink Orifice Plug")
        Me.btnSinkStep2.UseVisualStyleBackColor = True
        Me.btnSinkStep2.Visible = False
        '
        'btnSinkStep3
        '
        Me.btnSinkStep3.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep3.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep3.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep3.Location = New System.Drawing.Point(215, 98)
        Me.btnSinkStep3.Name = "btnSinkStep3"
        Me.btnSinkStep3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep3.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep3.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep3, "Sink Orifice Plug")
        Me.btnSinkStep3.UseVisualStyleBackColor = True
        Me.btnSinkStep3.Visible = False
        '
        'btnSinkStep4
        '
        Me.btnSinkStep4.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep4.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep4.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep4.Location = New System.Drawing.Point(215, 121)
        Me.btnSinkStep4.Name = "btnSinkStep4"
        Me.btnSinkStep4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep4.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep4.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep4, "Sink Orifice Plug")
        Me.btnSinkStep4.UseVisualStyleBackColor = True
        Me.btnSinkStep4.Visible = False
        '
        'btnSinkStep5
        '
        Me.btnSinkStep5.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep5.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep5.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep5.Location = New System.Drawing.Point(215, 144)
        Me.btnSinkStep5.Name = "btnSinkStep5"
        Me.btnSinkStep5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep5.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep5.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep5, "Sink Orifice Plug")
        Me.btnSinkStep5.UseVisualStyleBackColor = True
        Me.btnSinkStep5.Visible = False
        '
        'btnSinkStep6
        '
        Me.btnSinkStep6.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep6.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep6.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep6.Location = New System.Drawing.Point(215, 167)
        Me.btnSinkStep6.Name = "btnSinkStep6"
        Me.btnSinkStep6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep6.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep6.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep6, "Sink Orifice Plug")
        Me.btnSinkStep6.UseVisualStyleBackColor = True
        Me.btnSinkStep6.Visible = False
        '
        'btnSinkStep7
        '
        Me.btnSinkStep7.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep7.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep7.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep7.Location = New System.Drawing.Point(215, 190)
        Me.btnSinkStep7.Name = "btnSinkStep7"
        Me.btnSinkStep7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep7.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep7.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep7, "Sink Orifice Plug")
        Me.btnSinkStep7.UseVisualStyleBackColor = True
        Me.btnSinkStep7.Visible = False
        '
        'btnSinkStep8
        '
        Me.btnSinkStep8.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep8.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep8.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep8.Location = New System.Drawing.Point(215, 213)
        Me.btnSinkStep8.Name = "btnSinkStep8"
        Me.btnSinkStep8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep8.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep8.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep8, "Sink Orifice Plug")
        Me.btnSinkStep8.UseVisualStyleBackColor = True
        Me.btnSinkStep8.Visible = False
        '
        'btnSinkStep9
        '
        Me.btnSinkStep9.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep9.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep9.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep9.Location = New System.Drawing.Point(215, 236)
        Me.btnSinkStep9.Name = "btnSinkStep9"
        Me.btnSinkStep9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep9.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep9.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep9, "Sink Orifice Plug")
        Me.btnSinkStep9.UseVisualStyleBackColor = True
        Me.btnSinkStep9.Visible = False
        '
        'btnSinkStep10
        '
        Me.btnSinkStep10.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep10.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep10.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep10.Location = New System.Drawing.Point(215, 259)
        Me.btnSinkStep10.Name = "btnSinkStep10"
        Me.btnSinkStep10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep10.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep10.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep10, "Sink Orifice Plug")
        Me.btnSinkStep10.UseVisualStyleBackColor = True
        Me.btnSinkStep10.Visible = False
        '
        'btnSinkStep11
        '
        Me.btnSinkStep11.BackColor = System.Drawing.SystemColors.Control
        Me.btnSinkStep11.BackgroundImage = My.Resources.Resources.stretch
        Me.btnSinkStep11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSinkStep11.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSinkStep11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSinkStep11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSinkStep11.Location = New System.Drawing.Point(215, 282)
        Me.btnSinkStep11.Name = "btnSinkStep11"
        Me.btnSinkStep11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSinkStep11.Size = New System.Drawing.Size(24, 23)
        Me.btnSinkStep11.TabIndex = 73
        Me.ToolTip1.SetToolTip(Me.btnSinkStep11, "Sink Orifice Plug")
        Me.btnSinkStep11.UseVisualStyleBackColor = True
        Me.btnSinkStep11.Visible = False
        '
        'grpPreview
        '
        Me.grpPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grpPreview.BackColor = System.Drawing.SystemColors.Control
        Me.grpPreview.Controls.Add(Me.ChkDimFrmLS)
        Me.grpPreview.Controls.Add(Me.cmdUpdatePreview)
        Me.grpPreview.Controls.Add(Me.ElementHost1)
        Me.grpPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpPreview.Location = New System.Drawing.Point(659, 7)
        Me.grpPreview.Name = "grpPreview"
        Me.grpPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grpPreview.Size = New System.Drawing.Size(278, 604)
        Me.grpPreview.TabIndex = 18
        Me.grpPreview.TabStop = False
        Me.grpPreview.Text = "Preview"
        '
        'ChkDimFrmLS
        '
        Me.ChkDimFrmLS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ChkDimFrmLS.AutoSize = True
        Me.ChkDimFrmLS.Location = New System.Drawing.Point(9, 579)
        Me.ChkDimFrmLS.Name = "ChkDimFrmLS"
        Me.ChkDimFrmLS.Size = New System.Drawing.Size(155, 17)
        Me.ChkDimFrmLS.TabIndex = 173
        Me.ChkDimFrmLS.Text = "Show Dimensions from L.S."
        Me.ChkDimFrmLS.UseVisualStyleBackColor = True
        Me.ChkDimFrmLS.Visible = False
        '
        'ElementHost1
        '
        Me.ElementHost1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ElementHost1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ElementHost1.Location = New System.Drawing.Point(3, 16)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(272, 554)
        Me.ElementHost1.TabIndex = 0
        Me.ElementHost1.TabStop = False
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Nothing
        '
        'cmdPreview
        '
        Me.cmdPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPreview.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPreview.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPreview.Location = New System.Drawing.Point(849, 619)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPreview.Size = New System.Drawing.Size(88, 25)
        Me.cmdPreview.TabIndex = 10
        Me.cmdPreview.Text = "Hide Preview"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'txtCavityMcID
        '
        Me.txtCavityMcID.AcceptsReturn = True
        Me.txtCavityMcID.BackColor = System.Drawing.SystemColors.Window
        Me.txtCavityMcID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCavityMcID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCavityMcID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCavityMcID.Location = New System.Drawing.Point(124, 34)
        Me.txtCavityMcID.MaxLength = 0
        Me.txtCavityMcID.Name = "txtCavityMcID"
        Me.txtCavityMcID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCavityMcID.Size = New System.Drawing.Size(97, 20)
        Me.txtCavityMcID.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(724, 619)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(58, 25)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(787, 619)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(58, 25)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'CavityDimensions
        '
        Me.CavityDimensions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CavityDimensions.BackColor = System.Drawing.SystemColors.Control
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep11)
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep10)
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep9)
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep8)
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep7)
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep6)
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep5)
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep4)
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep3)
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep2)
        Me.CavityDimensions.Controls.Add(Me.btnSinkStep1)
        Me.CavityDimensions.Controls.Add(Me.cmdDrillTool)
        Me.CavityDimensions.Controls.Add(Me.cmdSpotTool)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_0)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_12)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_10)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_9)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_8)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_7)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_6)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_5)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_4)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_3)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_2)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_1)
        Me.CavityDimensions.Controls.Add(Me._txtCircleAngle_11)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_2)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_3)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_4)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_5)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_6)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_7)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_8)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_9)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_10)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_12)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_1)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_0)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDia_11)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_11)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_0)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_2)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_3)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_4)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_5)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_6)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_7)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_8)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_9)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_10)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_12)
        Me.CavityDimensions.Controls.Add(Me.txtThreadClass)
        Me.CavityDimensions.Controls.Add(Me.txtThreadSize)
        Me.CavityDimensions.Controls.Add(Me.txtThreadCircle)
        Me.CavityDimensions.Controls.Add(Me._txtCircleDepth_1)
        Me.CavityDimensions.Controls.Add(Me.txtThreadPitch)
        Me.CavityDimensions.Controls.Add(Me.txtThreadCircle1)
        Me.CavityDimensions.Controls.Add(Me.txtThreadSize1)
        Me.CavityDimensions.Controls.Add(Me.txtThreadClass1)
        Me.CavityDimensions.Controls.Add(Me.txtThreadPitch1)
        Me.CavityDimensions.Controls.Add(Me.Label1)
        Me.CavityDimensions.Controls.Add(Me.lblStep11)
        Me.CavityDimensions.Controls.Add(Me._Label_19)
        Me.CavityDimensions.Controls.Add(Me._Label_4)
        Me.CavityDimensions.Controls.Add(Me._Label_18)
        Me.CavityDimensions.Controls.Add(Me.lblStep10)
        Me.CavityDimensions.Controls.Add(Me.lblStep9)
        Me.CavityDimensions.Controls.Add(Me.lblStep8)
        Me.CavityDimensions.Controls.Add(Me.lblStep7)
        Me.CavityDimensions.Controls.Add(Me.lblStep6)
        Me.CavityDimensions.Controls.Add(Me.lblStep3)
        Me.CavityDimensions.Controls.Add(Me.lblStep2)
        Me.CavityDimensions.Controls.Add(Me.lblStep5)
        Me.CavityDimensions.Controls.Add(Me.lblStep4)
        Me.CavityDimensions.Controls.Add(Me.lblStep1)
        Me.CavityDimensions.Controls.Add(Me._Label_3)
        Me.CavityDimensions.Controls.Add(Me._Label_5)
        Me.CavityDimensions.Controls.Add(Me._Label_6)
        Me.CavityDimensions.Controls.Add(Me.lblMaxDrillDia)
        Me.CavityDimensions.Controls.Add(Me._Label_21)
        Me.CavityDimensions.Controls.Add(Me._Label_23)
        Me.CavityDimensions.Controls.Add(Me._Label_20)
        Me.CavityDimensions.Controls.Add(Me._Label_22)
        Me.CavityDimensions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CavityDimensions.Location = New System.Drawing.Point(7, 105)
        Me.CavityDimensions.Name = "CavityDimensions"
        Me.CavityDimensions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CavityDimensions.Size = New System.Drawing.Size(242, 437)
        Me.CavityDimensions.TabIndex = 2
        Me.CavityDimensions.TabStop = False
        Me.CavityDimensions.Text = "Cavity Dimensions"
        '
        '_txtCircleAngle_0
        '
        Me._txtCircleAngle_0.AcceptsReturn = True
        Me._txtCircleAngle_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_0.Location = New System.Drawing.Point(167, 30)
        Me._txtCircleAngle_0.MaxLength = 0
        Me._txtCircleAngle_0.Name = "_txtCircleAngle_0"
        Me._txtCircleAngle_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_0.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_0.TabIndex = 3
        '
        '_txtCircleAngle_12
        '
        Me._txtCircleAngle_12.AcceptsReturn = True
        Me._txtCircleAngle_12.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_12.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_12.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_12.Location = New System.Drawing.Point(167, 306)
        Me._txtCircleAngle_12.MaxLength = 0
        Me._txtCircleAngle_12.Name = "_txtCircleAngle_12"
        Me._txtCircleAngle_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_12.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_12.TabIndex = 40
        '
        '_txtCircleAngle_10
        '
        Me._txtCircleAngle_10.AcceptsReturn = True
        Me._txtCircleAngle_10.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_10.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_10.Location = New System.Drawing.Point(167, 260)
        Me._txtCircleAngle_10.MaxLength = 0
        Me._txtCircleAngle_10.Name = "_txtCircleAngle_10"
        Me._txtCircleAngle_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_10.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_10.TabIndex = 33
        '
        '_txtCircleAngle_9
        '
        Me._txtCircleAngle_9.AcceptsReturn = True
        Me._txtCircleAngle_9.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_9.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_9.Location = New System.Drawing.Point(167, 237)
        Me._txtCircleAngle_9.MaxLength = 0
        Me._txtCircleAngle_9.Name = "_txtCircleAngle_9"
        Me._txtCircleAngle_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_9.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_9.TabIndex = 30
        '
        '_txtCircleAngle_8
        '
        Me._txtCircleAngle_8.AcceptsReturn = True
        Me._txtCircleAngle_8.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_8.Location = New System.Drawing.Point(167, 214)
        Me._txtCircleAngle_8.MaxLength = 0
        Me._txtCircleAngle_8.Name = "_txtCircleAngle_8"
        Me._txtCircleAngle_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_8.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_8.TabIndex = 27
        '
        '_txtCircleAngle_7
        '
        Me._txtCircleAngle_7.AcceptsReturn = True
        Me._txtCircleAngle_7.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_7.Location = New System.Drawing.Point(167, 191)
        Me._txtCircleAngle_7.MaxLength = 0
        Me._txtCircleAngle_7.Name = "_txtCircleAngle_7"
        Me._txtCircleAngle_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_7.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_7.TabIndex = 24
        '
        '_txtCircleAngle_6
        '
        Me._txtCircleAngle_6.AcceptsReturn = True
        Me._txtCircleAngle_6.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_6.Location = New System.Drawing.Point(167, 168)
        Me._txtCircleAngle_6.MaxLength = 0
        Me._txtCircleAngle_6.Name = "_txtCircleAngle_6"
        Me._txtCircleAngle_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_6.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_6.TabIndex = 21
        '
        '_txtCircleAngle_5
        '
        Me._txtCircleAngle_5.AcceptsReturn = True
        Me._txtCircleAngle_5.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_5.Location = New System.Drawing.Point(167, 145)
        Me._txtCircleAngle_5.MaxLength = 0
        Me._txtCircleAngle_5.Name = "_txtCircleAngle_5"
        Me._txtCircleAngle_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_5.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_5.TabIndex = 18
        '
        '_txtCircleAngle_4
        '
        Me._txtCircleAngle_4.AcceptsReturn = True
        Me._txtCircleAngle_4.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_4.Location = New System.Drawing.Point(167, 122)
        Me._txtCircleAngle_4.MaxLength = 0
        Me._txtCircleAngle_4.Name = "_txtCircleAngle_4"
        Me._txtCircleAngle_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_4.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_4.TabIndex = 15
        '
        '_txtCircleAngle_3
        '
        Me._txtCircleAngle_3.AcceptsReturn = True
        Me._txtCircleAngle_3.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_3.Location = New System.Drawing.Point(167, 99)
        Me._txtCircleAngle_3.MaxLength = 0
        Me._txtCircleAngle_3.Name = "_txtCircleAngle_3"
        Me._txtCircleAngle_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_3.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_3.TabIndex = 12
        '
        '_txtCircleAngle_2
        '
        Me._txtCircleAngle_2.AcceptsReturn = True
        Me._txtCircleAngle_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_2.Location = New System.Drawing.Point(167, 76)
        Me._txtCircleAngle_2.MaxLength = 0
        Me._txtCircleAngle_2.Name = "_txtCircleAngle_2"
        Me._txtCircleAngle_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_2.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_2.TabIndex = 9
        '
        '_txtCircleAngle_1
        '
        Me._txtCircleAngle_1.AcceptsReturn = True
        Me._txtCircleAngle_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_1.Location = New System.Drawing.Point(167, 53)
        Me._txtCircleAngle_1.MaxLength = 0
        Me._txtCircleAngle_1.Name = "_txtCircleAngle_1"
        Me._txtCircleAngle_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_1.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_1.TabIndex = 6
        '
        '_txtCircleAngle_11
        '
        Me._txtCircleAngle_11.AcceptsReturn = True
        Me._txtCircleAngle_11.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleAngle_11.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleAngle_11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleAngle_11.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleAngle_11.Location = New System.Drawing.Point(167, 283)
        Me._txtCircleAngle_11.MaxLength = 0
        Me._txtCircleAngle_11.Name = "_txtCircleAngle_11"
        Me._txtCircleAngle_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleAngle_11.Size = New System.Drawing.Size(47, 20)
        Me._txtCircleAngle_11.TabIndex = 36
        '
        '_txtCircleDia_2
        '
        Me._txtCircleDia_2.AcceptsReturn = True
        Me._txtCircleDia_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_2.Location = New System.Drawing.Point(37, 76)
        Me._txtCircleDia_2.MaxLength = 0
        Me._txtCircleDia_2.Name = "_txtCircleDia_2"
        Me._txtCircleDia_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_2.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_2.TabIndex = 7
        '
        '_txtCircleDia_3
        '
        Me._txtCircleDia_3.AcceptsReturn = True
        Me._txtCircleDia_3.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_3.Location = New System.Drawing.Point(37, 99)
        Me._txtCircleDia_3.MaxLength = 0
        Me._txtCircleDia_3.Name = "_txtCircleDia_3"
        Me._txtCircleDia_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_3.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_3.TabIndex = 10
        '
        '_txtCircleDia_4
        '
        Me._txtCircleDia_4.AcceptsReturn = True
        Me._txtCircleDia_4.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_4.Location = New System.Drawing.Point(37, 122)
        Me._txtCircleDia_4.MaxLength = 0
        Me._txtCircleDia_4.Name = "_txtCircleDia_4"
        Me._txtCircleDia_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_4.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_4.TabIndex = 13
        '
        '_txtCircleDia_5
        '
        Me._txtCircleDia_5.AcceptsReturn = True
        Me._txtCircleDia_5.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_5.Location = New System.Drawing.Point(37, 145)
        Me._txtCircleDia_5.MaxLength = 0
        Me._txtCircleDia_5.Name = "_txtCircleDia_5"
        Me._txtCircleDia_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_5.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_5.TabIndex = 16
        '
        '_txtCircleDia_6
        '
        Me._txtCircleDia_6.AcceptsReturn = True
        Me._txtCircleDia_6.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_6.Location = New System.Drawing.Point(37, 168)
        Me._txtCircleDia_6.MaxLength = 0
        Me._txtCircleDia_6.Name = "_txtCircleDia_6"
        Me._txtCircleDia_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_6.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_6.TabIndex = 19
        '
        '_txtCircleDia_7
        '
        Me._txtCircleDia_7.AcceptsReturn = True
        Me._txtCircleDia_7.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_7.Location = New System.Drawing.Point(37, 191)
        Me._txtCircleDia_7.MaxLength = 0
        Me._txtCircleDia_7.Name = "_txtCircleDia_7"
        Me._txtCircleDia_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_7.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_7.TabIndex = 22
        '
        '_txtCircleDia_8
        '
        Me._txtCircleDia_8.AcceptsReturn = True
        Me._txtCircleDia_8.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_8.Location = New System.Drawing.Point(37, 214)
        Me._txtCircleDia_8.MaxLength = 0
        Me._txtCircleDia_8.Name = "_txtCircleDia_8"
        Me._txtCircleDia_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_8.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_8.TabIndex = 25
        '
        '_txtCircleDia_9
        '
        Me._txtCircleDia_9.AcceptsReturn = True
        Me._txtCircleDia_9.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_9.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_9.Location = New System.Drawing.Point(37, 237)
        Me._txtCircleDia_9.MaxLength = 0
        Me._txtCircleDia_9.Name = "_txtCircleDia_9"
        Me._txtCircleDia_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_9.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_9.TabIndex = 28
        '
        '_txtCircleDia_10
        '
        Me._txtCircleDia_10.AcceptsReturn = True
        Me._txtCircleDia_10.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_10.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_10.Location = New System.Drawing.Point(37, 260)
        Me._txtCircleDia_10.MaxLength = 0
        Me._txtCircleDia_10.Name = "_txtCircleDia_10"
        Me._txtCircleDia_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_10.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_10.TabIndex = 31
        '
        '_txtCircleDia_12
        '
        Me._txtCircleDia_12.AcceptsReturn = True
        Me._txtCircleDia_12.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_12.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_12.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_12.Location = New System.Drawing.Point(37, 306)
        Me._txtCircleDia_12.MaxLength = 0
        Me._txtCircleDia_12.Name = "_txtCircleDia_12"
        Me._txtCircleDia_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_12.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_12.TabIndex = 38
        '
        '_txtCircleDia_1
        '
        Me._txtCircleDia_1.AcceptsReturn = True
        Me._txtCircleDia_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_1.Location = New System.Drawing.Point(37, 53)
        Me._txtCircleDia_1.MaxLength = 0
        Me._txtCircleDia_1.Name = "_txtCircleDia_1"
        Me._txtCircleDia_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_1.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_1.TabIndex = 4
        '
        '_txtCircleDia_0
        '
        Me._txtCircleDia_0.AcceptsReturn = True
        Me._txtCircleDia_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_0.Location = New System.Drawing.Point(37, 30)
        Me._txtCircleDia_0.MaxLength = 0
        Me._txtCircleDia_0.Name = "_txtCircleDia_0"
        Me._txtCircleDia_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_0.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_0.TabIndex = 1
        '
        '_txtCircleDia_11
        '
        Me._txtCircleDia_11.AcceptsReturn = True
        Me._txtCircleDia_11.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDia_11.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDia_11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDia_11.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDia_11.Location = New System.Drawing.Point(37, 283)
        Me._txtCircleDia_11.MaxLength = 0
        Me._txtCircleDia_11.Name = "_txtCircleDia_11"
        Me._txtCircleDia_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDia_11.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDia_11.TabIndex = 34
        '
        '_txtCircleDepth_11
        '
        Me._txtCircleDepth_11.AcceptsReturn = True
        Me._txtCircleDepth_11.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_11.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_11.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_11.Location = New System.Drawing.Point(102, 283)
        Me._txtCircleDepth_11.MaxLength = 0
        Me._txtCircleDepth_11.Name = "_txtCircleDepth_11"
        Me._txtCircleDepth_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_11.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_11.TabIndex = 35
        '
        '_txtCircleDepth_0
        '
        Me._txtCircleDepth_0.AcceptsReturn = True
        Me._txtCircleDepth_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_0.Location = New System.Drawing.Point(102, 30)
        Me._txtCircleDepth_0.MaxLength = 0
        Me._txtCircleDepth_0.Name = "_txtCircleDepth_0"
        Me._txtCircleDepth_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_0.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_0.TabIndex = 2
        '
        '_txtCircleDepth_2
        '
        Me._txtCircleDepth_2.AcceptsReturn = True
        Me._txtCircleDepth_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_2.Location = New System.Drawing.Point(102, 76)
        Me._txtCircleDepth_2.MaxLength = 0
        Me._txtCircleDepth_2.Name = "_txtCircleDepth_2"
        Me._txtCircleDepth_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_2.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_2.TabIndex = 8
        '
        '_txtCircleDepth_3
        '
        Me._txtCircleDepth_3.AcceptsReturn = True
        Me._txtCircleDepth_3.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_3.Location = New System.Drawing.Point(102, 99)
        Me._txtCircleDepth_3.MaxLength = 0
        Me._txtCircleDepth_3.Name = "_txtCircleDepth_3"
        Me._txtCircleDepth_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_3.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_3.TabIndex = 11
        '
        '_txtCircleDepth_4
        '
        Me._txtCircleDepth_4.AcceptsReturn = True
        Me._txtCircleDepth_4.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_4.Location = New System.Drawing.Point(102, 122)
        Me._txtCircleDepth_4.MaxLength = 0
        Me._txtCircleDepth_4.Name = "_txtCircleDepth_4"
        Me._txtCircleDepth_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_4.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_4.TabIndex = 14
        '
        '_txtCircleDepth_5
        '
        Me._txtCircleDepth_5.AcceptsReturn = True
        Me._txtCircleDepth_5.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_5.Location = New System.Drawing.Point(102, 145)
        Me._txtCircleDepth_5.MaxLength = 0
        Me._txtCircleDepth_5.Name = "_txtCircleDepth_5"
        Me._txtCircleDepth_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_5.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_5.TabIndex = 17
        '
        '_txtCircleDepth_6
        '
        Me._txtCircleDepth_6.AcceptsReturn = True
        Me._txtCircleDepth_6.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_6.Location = New System.Drawing.Point(102, 168)
        Me._txtCircleDepth_6.MaxLength = 0
        Me._txtCircleDepth_6.Name = "_txtCircleDepth_6"
        Me._txtCircleDepth_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_6.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_6.TabIndex = 20
        '
        '_txtCircleDepth_7
        '
        Me._txtCircleDepth_7.AcceptsReturn = True
        Me._txtCircleDepth_7.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_7.Location = New System.Drawing.Point(102, 191)
        Me._txtCircleDepth_7.MaxLength = 0
        Me._txtCircleDepth_7.Name = "_txtCircleDepth_7"
        Me._txtCircleDepth_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_7.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_7.TabIndex = 23
        '
        '_txtCircleDepth_8
        '
        Me._txtCircleDepth_8.AcceptsReturn = True
        Me._txtCircleDepth_8.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_8.Location = New System.Drawing.Point(102, 214)
        Me._txtCircleDepth_8.MaxLength = 0
        Me._txtCircleDepth_8.Name = "_txtCircleDepth_8"
        Me._txtCircleDepth_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_8.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_8.TabIndex = 26
        '
        '_txtCircleDepth_9
        '
        Me._txtCircleDepth_9.AcceptsReturn = True
        Me._txtCircleDepth_9.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_9.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_9.Location = New System.Drawing.Point(102, 237)
        Me._txtCircleDepth_9.MaxLength = 0
        Me._txtCircleDepth_9.Name = "_txtCircleDepth_9"
        Me._txtCircleDepth_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_9.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_9.TabIndex = 29
        '
        '_txtCircleDepth_10
        '
        Me._txtCircleDepth_10.AcceptsReturn = True
        Me._txtCircleDepth_10.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_10.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_10.Location = New System.Drawing.Point(102, 260)
        Me._txtCircleDepth_10.MaxLength = 0
        Me._txtCircleDepth_10.Name = "_txtCircleDepth_10"
        Me._txtCircleDepth_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_10.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_10.TabIndex = 32
        '
        '_txtCircleDepth_12
        '
        Me._txtCircleDepth_12.AcceptsReturn = True
        Me._txtCircleDepth_12.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_12.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_12.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_12.Location = New System.Drawing.Point(102, 306)
        Me._txtCircleDepth_12.MaxLength = 0
        Me._txtCircleDepth_12.Name = "_txtCircleDepth_12"
        Me._txtCircleDepth_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_12.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_12.TabIndex = 39
        '
        'txtThreadClass
        '
        Me.txtThreadClass.AcceptsReturn = True
        Me.txtThreadClass.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreadClass.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtThreadClass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThreadClass.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreadClass.Location = New System.Drawing.Point(187, 388)
        Me.txtThreadClass.MaxLength = 0
        Me.txtThreadClass.Name = "txtThreadClass"
        Me.txtThreadClass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreadClass.Size = New System.Drawing.Size(46, 20)
        Me.txtThreadClass.TabIndex = 44
        '
        'txtThreadSize
        '
        Me.txtThreadSize.AcceptsReturn = True
        Me.txtThreadSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreadSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtThreadSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThreadSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreadSize.Location = New System.Drawing.Point(58, 388)
        Me.txtThreadSize.MaxLength = 0
        Me.txtThreadSize.Name = "txtThreadSize"
        Me.txtThreadSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreadSize.Size = New System.Drawing.Size(53, 20)
        Me.txtThreadSize.TabIndex = 42
        '
        'txtThreadCircle
        '
        Me.txtThreadCircle.AcceptsReturn = True
        Me.txtThreadCircle.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreadCircle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtThreadCircle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThreadCircle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreadCircle.Location = New System.Drawing.Point(16, 388)
        Me.txtThreadCircle.MaxLength = 0
        Me.txtThreadCircle.Name = "txtThreadCircle"
        Me.txtThreadCircle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreadCircle.Size = New System.Drawing.Size(36, 20)
        Me.txtThreadCircle.TabIndex = 41
        '
        '_txtCircleDepth_1
        '
        Me._txtCircleDepth_1.AcceptsReturn = True
        Me._txtCircleDepth_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtCircleDepth_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtCircleDepth_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtCircleDepth_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtCircleDepth_1.Location = New System.Drawing.Point(102, 53)
        Me._txtCircleDepth_1.MaxLength = 0
        Me._txtCircleDepth_1.Name = "_txtCircleDepth_1"
        Me._txtCircleDepth_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtCircleDepth_1.Size = New System.Drawing.Size(60, 20)
        Me._txtCircleDepth_1.TabIndex = 5
        '
        'txtThreadPitch
        '
        Me.txtThreadPitch.AcceptsReturn = True
        Me.txtThreadPitch.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreadPitch.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtThreadPitch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThreadPitch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreadPitch.Location = New System.Drawing.Point(114, 388)
        Me.txtThreadPitch.MaxLength = 0
        Me.txtThreadPitch.Name = "txtThreadPitch"
        Me.txtThreadPitch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreadPitch.Size = New System.Drawing.Size(70, 20)
        Me.txtThreadPitch.TabIndex = 43
        '
        'txtThreadCircle1
        '
        Me.txtThreadCircle1.AcceptsReturn = True
        Me.txtThreadCircle1.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreadCircle1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtThreadCircle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThreadCircle1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreadCircle1.Location = New System.Drawing.Point(16, 411)
        Me.txtThreadCircle1.MaxLength = 0
        Me.txtThreadCircle1.Name = "txtThreadCircle1"
        Me.txtThreadCircle1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreadCircle1.Size = New System.Drawing.Size(36, 20)
        Me.txtThreadCircle1.TabIndex = 45
        '
        'txtThreadSize1
        '
        Me.txtThreadSize1.AcceptsReturn = True
        Me.txtThreadSize1.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreadSize1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtThreadSize1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThreadSize1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreadSize1.Location = New System.Drawing.Point(58, 411)
        Me.txtThreadSize1.MaxLength = 0
        Me.txtThreadSize1.Name = "txtThreadSize1"
        Me.txtThreadSize1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreadSize1.Size = New System.Drawing.Size(53, 20)
        Me.txtThreadSize1.TabIndex = 46
        '
        'txtThreadClass1
        '
        Me.txtThreadClass1.AcceptsReturn = True
        Me.txtThreadClass1.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreadClass1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtThreadClass1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThreadClass1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreadClass1.Location = New System.Drawing.Point(187, 411)
        Me.txtThreadClass1.MaxLength = 0
        Me.txtThreadClass1.Name = "txtThreadClass1"
        Me.txtThreadClass1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreadClass1.Size = New System.Drawing.Size(46, 20)
        Me.txtThreadClass1.TabIndex = 48
        '
        'txtThreadPitch1
        '
        Me.txtThreadPitch1.AcceptsReturn = True
        Me.txtThreadPitch1.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreadPitch1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtThreadPitch1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtThreadPitch1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreadPitch1.Location = New System.Drawing.Point(114, 411)
        Me.txtThreadPitch1.MaxLength = 0
        Me.txtThreadPitch1.Name = "txtThreadPitch1"
        Me.txtThreadPitch1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreadPitch1.Size = New System.Drawing.Size(70, 20)
        Me.txtThreadPitch1.TabIndex = 47
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(5, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 49
        Me.Label1.Text = "Step"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep11
        '
        Me.lblStep11.AutoSize = True
        Me.lblStep11.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep11.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep11.Location = New System.Drawing.Point(13, 287)
        Me.lblStep11.Name = "lblStep11"
        Me.lblStep11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep11.Size = New System.Drawing.Size(19, 13)
        Me.lblStep11.TabIndex = 64
        Me.lblStep11.Text = "11"
        Me.lblStep11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label_19
        '
        Me._Label_19.AutoSize = True
        Me._Label_19.BackColor = System.Drawing.SystemColors.Control
        Me._Label_19.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_19.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_19.Location = New System.Drawing.Point(73, 356)
        Me._Label_19.Name = "_Label_19"
        Me._Label_19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_19.Size = New System.Drawing.Size(71, 13)
        Me._Label_19.TabIndex = 68
        Me._Label_19.Text = "Thread Detail"
        '
        '_Label_4
        '
        Me._Label_4.AutoSize = True
        Me._Label_4.BackColor = System.Drawing.SystemColors.Control
        Me._Label_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_4.Location = New System.Drawing.Point(102, 14)
        Me._Label_4.Name = "_Label_4"
        Me._Label_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_4.Size = New System.Drawing.Size(36, 13)
        Me._Label_4.TabIndex = 51
        Me._Label_4.Text = "Depth"
        '
        '_Label_18
        '
        Me._Label_18.AutoSize = True
        Me._Label_18.BackColor = System.Drawing.SystemColors.Control
        Me._Label_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_18.Location = New System.Drawing.Point(17, 309)
        Me._Label_18.Name = "_Label_18"
        Me._Label_18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_18.Size = New System.Drawing.Size(19, 13)
        Me._Label_18.TabIndex = 65
        Me._Label_18.Text = "12"
        Me._Label_18.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStep10
        '
        Me.lblStep10.AutoSize = True
        Me.lblStep10.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep10.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep10.Location = New System.Drawing.Point(13, 264)
        Me.lblStep10.Name = "lblStep10"
        Me.lblStep10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep10.Size = New System.Drawing.Size(19, 13)
        Me.lblStep10.TabIndex = 63
        Me.lblStep10.Text = "10"
        Me.lblStep10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep9
        '
        Me.lblStep9.AutoSize = True
        Me.lblStep9.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep9.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep9.Location = New System.Drawing.Point(19, 241)
        Me.lblStep9.Name = "lblStep9"
        Me.lblStep9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep9.Size = New System.Drawing.Size(13, 13)
        Me.lblStep9.TabIndex = 62
        Me.lblStep9.Text = "9"
        Me.lblStep9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep8
        '
        Me.lblStep8.AutoSize = True
        Me.lblStep8.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep8.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep8.Location = New System.Drawing.Point(19, 218)
        Me.lblStep8.Name = "lblStep8"
        Me.lblStep8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep8.Size = New System.Drawing.Size(13, 13)
        Me.lblStep8.TabIndex = 61
        Me.lblStep8.Text = "8"
        Me.lblStep8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep7
        '
        Me.lblStep7.AutoSize = True
        Me.lblStep7.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep7.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep7.Location = New System.Drawing.Point(19, 195)
        Me.lblStep7.Name = "lblStep7"
        Me.lblStep7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep7.Size = New System.Drawing.Size(13, 13)
        Me.lblStep7.TabIndex = 60
        Me.lblStep7.Text = "7"
        Me.lblStep7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep6
        '
        Me.lblStep6.AutoSize = True
        Me.lblStep6.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep6.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep6.Location = New System.Drawing.Point(19, 172)
        Me.lblStep6.Name = "lblStep6"
        Me.lblStep6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep6.Size = New System.Drawing.Size(13, 13)
        Me.lblStep6.TabIndex = 59
        Me.lblStep6.Text = "6"
        Me.lblStep6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep3
        '
        Me.lblStep3.AutoSize = True
        Me.lblStep3.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep3.Location = New System.Drawing.Point(19, 103)
        Me.lblStep3.Name = "lblStep3"
        Me.lblStep3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep3.Size = New System.Drawing.Size(13, 13)
        Me.lblStep3.TabIndex = 56
        Me.lblStep3.Text = "3"
        Me.lblStep3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep2
        '
        Me.lblStep2.AutoSize = True
        Me.lblStep2.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep2.Location = New System.Drawing.Point(19, 80)
        Me.lblStep2.Name = "lblStep2"
        Me.lblStep2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep2.Size = New System.Drawing.Size(13, 13)
        Me.lblStep2.TabIndex = 55
        Me.lblStep2.Text = "2"
        Me.lblStep2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep5
        '
        Me.lblStep5.AutoSize = True
        Me.lblStep5.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep5.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep5.Location = New System.Drawing.Point(19, 149)
        Me.lblStep5.Name = "lblStep5"
        Me.lblStep5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep5.Size = New System.Drawing.Size(13, 13)
        Me.lblStep5.TabIndex = 58
        Me.lblStep5.Text = "5"
        Me.lblStep5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep4
        '
        Me.lblStep4.AutoSize = True
        Me.lblStep4.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep4.Location = New System.Drawing.Point(19, 126)
        Me.lblStep4.Name = "lblStep4"
        Me.lblStep4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep4.Size = New System.Drawing.Size(13, 13)
        Me.lblStep4.TabIndex = 57
        Me.lblStep4.Text = "4"
        Me.lblStep4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStep1
        '
        Me.lblStep1.AutoSize = True
        Me.lblStep1.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStep1.Location = New System.Drawing.Point(19, 57)
        Me.lblStep1.Name = "lblStep1"
        Me.lblStep1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep1.Size = New System.Drawing.Size(13, 13)
        Me.lblStep1.TabIndex = 54
        Me.lblStep1.Text = "1"
        Me.lblStep1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label_3
        '
        Me._Label_3.AutoSize = True
        Me._Label_3.BackColor = System.Drawing.SystemColors.Control
        Me._Label_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_3.Location = New System.Drawing.Point(37, 14)
        Me._Label_3.Name = "_Label_3"
        Me._Label_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_3.Size = New System.Drawing.Size(49, 13)
        Me._Label_3.TabIndex = 50
        Me._Label_3.Text = "Diameter"
        '
        '_Label_5
        '
        Me._Label_5.AutoSize = True
        Me._Label_5.BackColor = System.Drawing.SystemColors.Control
        Me._Label_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_5.Location = New System.Drawing.Point(167, 14)
        Me._Label_5.Name = "_Label_5"
        Me._Label_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_5.Size = New System.Drawing.Size(34, 13)
        Me._Label_5.TabIndex = 52
        Me._Label_5.Text = "Angle"
        '
        '_Label_6
        '
        Me._Label_6.AutoSize = True
        Me._Label_6.BackColor = System.Drawing.SystemColors.Control
        Me._Label_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_6.Location = New System.Drawing.Point(17, 33)
        Me._Label_6.Name = "_Label_6"
        Me._Label_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_6.Size = New System.Drawing.Size(13, 13)
        Me._Label_6.TabIndex = 53
        Me._Label_6.Text = "0"
        Me._Label_6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMaxDrillDia
        '
        Me.lblMaxDrillDia.AutoSize = True
        Me.lblMaxDrillDia.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxDrillDia.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxDrillDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxDrillDia.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxDrillDia.Location = New System.Drawing.Point(8, 334)
        Me.lblMaxDrillDia.Name = "lblMaxDrillDia"
        Me.lblMaxDrillDia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxDrillDia.Size = New System.Drawing.Size(125, 13)
        Me.lblMaxDrillDia.TabIndex = 66
        Me.lblMaxDrillDia.Text = "Maximum Drill Diameter : "
        '
        '_Label_21
        '
        Me._Label_21.AutoSize = True
        Me._Label_21.BackColor = System.Drawing.SystemColors.Control
        Me._Label_21.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_21.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_21.Location = New System.Drawing.Point(60, 372)
        Me._Label_21.Name = "_Label_21"
        Me._Label_21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_21.Size = New System.Drawing.Size(27, 13)
        Me._Label_21.TabIndex = 70
        Me._Label_21.Text = "Size"
        '
        '_Label_23
        '
        Me._Label_23.AutoSize = True
        Me._Label_23.BackColor = System.Drawing.SystemColors.Control
        Me._Label_23.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_23.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_23.Location = New System.Drawing.Point(187, 372)
        Me._Label_23.Name = "_Label_23"
        Me._Label_23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_23.Size = New System.Drawing.Size(32, 13)
        Me._Label_23.TabIndex = 72
        Me._Label_23.Text = "Class"
        '
        '_Label_20
        '
        Me._Label_20.AutoSize = True
        Me._Label_20.BackColor = System.Drawing.SystemColors.Control
        Me._Label_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_20.Location = New System.Drawing.Point(15, 372)
        Me._Label_20.Name = "_Label_20"
        Me._Label_20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_20.Size = New System.Drawing.Size(36, 13)
        Me._Label_20.TabIndex = 69
        Me._Label_20.Text = "Step#"
        '
        '_Label_22
        '
        Me._Label_22.AutoSize = True
        Me._Label_22.BackColor = System.Drawing.SystemColors.Control
        Me._Label_22.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_22.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_22.Location = New System.Drawing.Point(114, 372)
        Me._Label_22.Name = "_Label_22"
        Me._Label_22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_22.Size = New System.Drawing.Size(31, 13)
        Me._Label_22.TabIndex = 71
        Me._Label_22.Text = "Pitch"
        '
        'frmMachiningSequence
        '
        Me.frmMachiningSequence.BackColor = System.Drawing.SystemColors.Control
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDepth_0)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineTool_0)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDia_1)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineOperation_6)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDia_6)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDepth_6)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineTool_6)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineOperation_5)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDia_5)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDepth_5)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineOperation_4)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDia_4)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineTool_5)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDepth_4)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineOperation_3)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDia_3)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDepth_3)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineOperation_2)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineTool_4)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDia_2)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDepth_2)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineOperation_1)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDepth_1)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineDia_0)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineTool_3)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineOperation_0)
        Me.frmMachiningSequence.Controls.Add(Me._Label_44)
        Me.frmMachiningSequence.Controls.Add(Me._Label_43)
        Me.frmMachiningSequence.Controls.Add(Me._Label_42)
        Me.frmMachiningSequence.Controls.Add(Me._Label_35)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineTool_2)
        Me.frmMachiningSequence.Controls.Add(Me._Label_41)
        Me.frmMachiningSequence.Controls.Add(Me._txtMachineTool_1)
        Me.frmMachiningSequence.Controls.Add(Me._Label_40)
        Me.frmMachiningSequence.Controls.Add(Me._Label_39)
        Me.frmMachiningSequence.Controls.Add(Me._Label_37)
        Me.frmMachiningSequence.Controls.Add(Me._Label_38)
        Me.frmMachiningSequence.Controls.Add(Me._Label_36)
        Me.frmMachiningSequence.Controls.Add(Me._Label_34)
        Me.frmMachiningSequence.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmMachiningSequence.Location = New System.Drawing.Point(255, 7)
        Me.frmMachiningSequence.Name = "frmMachiningSequence"
        Me.frmMachiningSequence.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmMachiningSequence.Size = New System.Drawing.Size(398, 197)
        Me.frmMachiningSequence.TabIndex = 3
        Me.frmMachiningSequence.TabStop = False
        Me.frmMachiningSequence.Text = "Machining Sequence"
        '
        '_txtMachineDepth_0
        '
        Me._txtMachineDepth_0.AcceptsReturn = True
        Me._txtMachineDepth_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDepth_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDepth_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDepth_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDepth_0.Location = New System.Drawing.Point(190, 32)
        Me._txtMachineDepth_0.MaxLength = 0
        Me._txtMachineDepth_0.Name = "_txtMachineDepth_0"
        Me._txtMachineDepth_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDepth_0.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDepth_0.TabIndex = 3
        '
        '_txtMachineTool_0
        '
        Me._txtMachineTool_0.AcceptsReturn = True
        Me._txtMachineTool_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineTool_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineTool_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineTool_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineTool_0.Location = New System.Drawing.Point(251, 32)
        Me._txtMachineTool_0.MaxLength = 0
        Me._txtMachineTool_0.Name = "_txtMachineTool_0"
        Me._txtMachineTool_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineTool_0.Size = New System.Drawing.Size(145, 20)
        Me._txtMachineTool_0.TabIndex = 1
        '
        '_txtMachineDia_1
        '
        Me._txtMachineDia_1.AcceptsReturn = True
        Me._txtMachineDia_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDia_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDia_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDia_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDia_1.Location = New System.Drawing.Point(129, 55)
        Me._txtMachineDia_1.MaxLength = 0
        Me._txtMachineDia_1.Name = "_txtMachineDia_1"
        Me._txtMachineDia_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDia_1.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDia_1.TabIndex = 6
        '
        '_txtMachineOperation_6
        '
        Me._txtMachineOperation_6.AcceptsReturn = True
        Me._txtMachineOperation_6.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineOperation_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineOperation_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineOperation_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineOperation_6.Location = New System.Drawing.Point(30, 170)
        Me._txtMachineOperation_6.MaxLength = 0
        Me._txtMachineOperation_6.Name = "_txtMachineOperation_6"
        Me._txtMachineOperation_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineOperation_6.Size = New System.Drawing.Size(98, 20)
        Me._txtMachineOperation_6.TabIndex = 24
        '
        '_txtMachineDia_6
        '
        Me._txtMachineDia_6.AcceptsReturn = True
        Me._txtMachineDia_6.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDia_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDia_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDia_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDia_6.Location = New System.Drawing.Point(129, 170)
        Me._txtMachineDia_6.MaxLength = 0
        Me._txtMachineDia_6.Name = "_txtMachineDia_6"
        Me._txtMachineDia_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDia_6.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDia_6.TabIndex = 26
        '
        '_txtMachineDepth_6
        '
        Me._txtMachineDepth_6.AcceptsReturn = True
        Me._txtMachineDepth_6.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDepth_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDepth_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDepth_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDepth_6.Location = New System.Drawing.Point(190, 170)
        Me._txtMachineDepth_6.MaxLength = 0
        Me._txtMachineDepth_6.Name = "_txtMachineDepth_6"
        Me._txtMachineDepth_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDepth_6.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDepth_6.TabIndex = 27
        '
        '_txtMachineTool_6
        '
        Me._txtMachineTool_6.AcceptsReturn = True
        Me._txtMachineTool_6.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineTool_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineTool_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineTool_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineTool_6.Location = New System.Drawing.Point(251, 170)
        Me._txtMachineTool_6.MaxLength = 0
        Me._txtMachineTool_6.Name = "_txtMachineTool_6"
        Me._txtMachineTool_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineTool_6.Size = New System.Drawing.Size(145, 20)
        Me._txtMachineTool_6.TabIndex = 25
        '
        '_txtMachineOperation_5
        '
        Me._txtMachineOperation_5.AcceptsReturn = True
        Me._txtMachineOperation_5.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineOperation_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineOperation_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineOperation_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineOperation_5.Location = New System.Drawing.Point(30, 147)
        Me._txtMachineOperation_5.MaxLength = 0
        Me._txtMachineOperation_5.Name = "_txtMachineOperation_5"
        Me._txtMachineOperation_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineOperation_5.Size = New System.Drawing.Size(98, 20)
        Me._txtMachineOperation_5.TabIndex = 20
        '
        '_txtMachineDia_5
        '
        Me._txtMachineDia_5.AcceptsReturn = True
        Me._txtMachineDia_5.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDia_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDia_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDia_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDia_5.Location = New System.Drawing.Point(129, 147)
        Me._txtMachineDia_5.MaxLength = 0
        Me._txtMachineDia_5.Name = "_txtMachineDia_5"
        Me._txtMachineDia_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDia_5.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDia_5.TabIndex = 22
        '
        '_txtMachineDepth_5
        '
        Me._txtMachineDepth_5.AcceptsReturn = True
        Me._txtMachineDepth_5.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDepth_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDepth_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDepth_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDepth_5.Location = New System.Drawing.Point(190, 147)
        Me._txtMachineDepth_5.MaxLength = 0
        Me._txtMachineDepth_5.Name = "_txtMachineDepth_5"
        Me._txtMachineDepth_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDepth_5.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDepth_5.TabIndex = 23
        '
        '_txtMachineOperation_4
        '
        Me._txtMachineOperation_4.AcceptsReturn = True
        Me._txtMachineOperation_4.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineOperation_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineOperation_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineOperation_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineOperation_4.Location = New System.Drawing.Point(30, 124)
        Me._txtMachineOperation_4.MaxLength = 0
        Me._txtMachineOperation_4.Name = "_txtMachineOperation_4"
        Me._txtMachineOperation_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineOperation_4.Size = New System.Drawing.Size(98, 20)
        Me._txtMachineOperation_4.TabIndex = 16
        '
        '_txtMachineDia_4
        '
        Me._txtMachineDia_4.AcceptsReturn = True
        Me._txtMachineDia_4.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDia_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDia_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDia_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDia_4.Location = New System.Drawing.Point(129, 124)
        Me._txtMachineDia_4.MaxLength = 0
        Me._txtMachineDia_4.Name = "_txtMachineDia_4"
        Me._txtMachineDia_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDia_4.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDia_4.TabIndex = 18
        '
        '_txtMachineTool_5
        '
        Me._txtMachineTool_5.AcceptsReturn = True
        Me._txtMachineTool_5.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineTool_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineTool_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineTool_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineTool_5.Location = New System.Drawing.Point(251, 147)
        Me._txtMachineTool_5.MaxLength = 0
        Me._txtMachineTool_5.Name = "_txtMachineTool_5"
        Me._txtMachineTool_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineTool_5.Size = New System.Drawing.Size(145, 20)
        Me._txtMachineTool_5.TabIndex = 21
        '
        '_txtMachineDepth_4
        '
        Me._txtMachineDepth_4.AcceptsReturn = True
        Me._txtMachineDepth_4.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDepth_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDepth_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDepth_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDepth_4.Location = New System.Drawing.Point(190, 124)
        Me._txtMachineDepth_4.MaxLength = 0
        Me._txtMachineDepth_4.Name = "_txtMachineDepth_4"
        Me._txtMachineDepth_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDepth_4.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDepth_4.TabIndex = 19
        '
        '_txtMachineOperation_3
        '
        Me._txtMachineOperation_3.AcceptsReturn = True
        Me._txtMachineOperation_3.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineOperation_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineOperation_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineOperation_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineOperation_3.Location = New System.Drawing.Point(30, 101)
        Me._txtMachineOperation_3.MaxLength = 0
        Me._txtMachineOperation_3.Name = "_txtMachineOperation_3"
        Me._txtMachineOperation_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineOperation_3.Size = New System.Drawing.Size(98, 20)
        Me._txtMachineOperation_3.TabIndex = 12
        '
        '_txtMachineDia_3
        '
        Me._txtMachineDia_3.AcceptsReturn = True
        Me._txtMachineDia_3.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDia_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDia_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDia_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDia_3.Location = New System.Drawing.Point(129, 101)
        Me._txtMachineDia_3.MaxLength = 0
        Me._txtMachineDia_3.Name = "_txtMachineDia_3"
        Me._txtMachineDia_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDia_3.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDia_3.TabIndex = 14
        '
        '_txtMachineDepth_3
        '
        Me._txtMachineDepth_3.AcceptsReturn = True
        Me._txtMachineDepth_3.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDepth_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDepth_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDepth_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDepth_3.Location = New System.Drawing.Point(190, 101)
        Me._txtMachineDepth_3.MaxLength = 0
        Me._txtMachineDepth_3.Name = "_txtMachineDepth_3"
        Me._txtMachineDepth_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDepth_3.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDepth_3.TabIndex = 15
        '
        '_txtMachineOperation_2
        '
        Me._txtMachineOperation_2.AcceptsReturn = True
        Me._txtMachineOperation_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineOperation_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineOperation_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineOperation_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineOperation_2.Location = New System.Drawing.Point(30, 78)
        Me._txtMachineOperation_2.MaxLength = 0
        Me._txtMachineOperation_2.Name = "_txtMachineOperation_2"
        Me._txtMachineOperation_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineOperation_2.Size = New System.Drawing.Size(98, 20)
        Me._txtMachineOperation_2.TabIndex = 8
        '
        '_txtMachineTool_4
        '
        Me._txtMachineTool_4.AcceptsReturn = True
        Me._txtMachineTool_4.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineTool_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineTool_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineTool_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineTool_4.Location = New System.Drawing.Point(251, 124)
        Me._txtMachineTool_4.MaxLength = 0
        Me._txtMachineTool_4.Name = "_txtMachineTool_4"
        Me._txtMachineTool_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineTool_4.Size = New System.Drawing.Size(145, 20)
        Me._txtMachineTool_4.TabIndex = 17
        '
        '_txtMachineDia_2
        '
        Me._txtMachineDia_2.AcceptsReturn = True
        Me._txtMachineDia_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDia_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDia_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDia_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDia_2.Location = New System.Drawing.Point(129, 78)
        Me._txtMachineDia_2.MaxLength = 0
        Me._txtMachineDia_2.Name = "_txtMachineDia_2"
        Me._txtMachineDia_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDia_2.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDia_2.TabIndex = 10
        '
        '_txtMachineDepth_2
        '
        Me._txtMachineDepth_2.AcceptsReturn = True
        Me._txtMachineDepth_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDepth_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDepth_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDepth_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDepth_2.Location = New System.Drawing.Point(190, 78)
        Me._txtMachineDepth_2.MaxLength = 0
        Me._txtMachineDepth_2.Name = "_txtMachineDepth_2"
        Me._txtMachineDepth_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDepth_2.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDepth_2.TabIndex = 11
        '
        '_txtMachineOperation_1
        '
        Me._txtMachineOperation_1.AcceptsReturn = True
        Me._txtMachineOperation_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineOperation_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineOperation_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineOperation_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineOperation_1.Location = New System.Drawing.Point(30, 55)
        Me._txtMachineOperation_1.MaxLength = 0
        Me._txtMachineOperation_1.Name = "_txtMachineOperation_1"
        Me._txtMachineOperation_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineOperation_1.Size = New System.Drawing.Size(98, 20)
        Me._txtMachineOperation_1.TabIndex = 4
        '
        '_txtMachineDepth_1
        '
        Me._txtMachineDepth_1.AcceptsReturn = True
        Me._txtMachineDepth_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDepth_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDepth_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDepth_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDepth_1.Location = New System.Drawing.Point(190, 55)
        Me._txtMachineDepth_1.MaxLength = 0
        Me._txtMachineDepth_1.Name = "_txtMachineDepth_1"
        Me._txtMachineDepth_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDepth_1.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDepth_1.TabIndex = 7
        '
        '_txtMachineDia_0
        '
        Me._txtMachineDia_0.AcceptsReturn = True
        Me._txtMachineDia_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineDia_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineDia_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineDia_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineDia_0.Location = New System.Drawing.Point(129, 32)
        Me._txtMachineDia_0.MaxLength = 0
        Me._txtMachineDia_0.Name = "_txtMachineDia_0"
        Me._txtMachineDia_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineDia_0.Size = New System.Drawing.Size(60, 20)
        Me._txtMachineDia_0.TabIndex = 2
        '
        '_txtMachineTool_3
        '
        Me._txtMachineTool_3.AcceptsReturn = True
        Me._txtMachineTool_3.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineTool_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineTool_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineTool_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineTool_3.Location = New System.Drawing.Point(251, 101)
        Me._txtMachineTool_3.MaxLength = 0
        Me._txtMachineTool_3.Name = "_txtMachineTool_3"
        Me._txtMachineTool_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineTool_3.Size = New System.Drawing.Size(145, 20)
        Me._txtMachineTool_3.TabIndex = 13
        '
        '_txtMachineOperation_0
        '
        Me._txtMachineOperation_0.AcceptsReturn = True
        Me._txtMachineOperation_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineOperation_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineOperation_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineOperation_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineOperation_0.Location = New System.Drawing.Point(30, 32)
        Me._txtMachineOperation_0.MaxLength = 0
        Me._txtMachineOperation_0.Name = "_txtMachineOperation_0"
        Me._txtMachineOperation_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineOperation_0.Size = New System.Drawing.Size(98, 20)
        Me._txtMachineOperation_0.TabIndex = 0
        '
        '_Label_44
        '
        Me._Label_44.AutoSize = True
        Me._Label_44.BackColor = System.Drawing.SystemColors.Control
        Me._Label_44.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_44.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_44.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_44.Location = New System.Drawing.Point(12, 174)
        Me._Label_44.Name = "_Label_44"
        Me._Label_44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_44.Size = New System.Drawing.Size(13, 13)
        Me._Label_44.TabIndex = 38
        Me._Label_44.Text = "6"
        Me._Label_44.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label_43
        '
        Me._Label_43.AutoSize = True
        Me._Label_43.BackColor = System.Drawing.SystemColors.Control
        Me._Label_43.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_43.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_43.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_43.Location = New System.Drawing.Point(12, 151)
        Me._Label_43.Name = "_Label_43"
        Me._Label_43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_43.Size = New System.Drawing.Size(13, 13)
        Me._Label_43.TabIndex = 37
        Me._Label_43.Text = "5"
        Me._Label_43.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label_42
        '
        Me._Label_42.AutoSize = True
        Me._Label_42.BackColor = System.Drawing.SystemColors.Control
        Me._Label_42.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_42.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_42.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_42.Location = New System.Drawing.Point(12, 128)
        Me._Label_42.Name = "_Label_42"
        Me._Label_42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_42.Size = New System.Drawing.Size(13, 13)
        Me._Label_42.TabIndex = 36
        Me._Label_42.Text = "4"
        Me._Label_42.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label_35
        '
        Me._Label_35.AutoSize = True
        Me._Label_35.BackColor = System.Drawing.SystemColors.Control
        Me._Label_35.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_35.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_35.Location = New System.Drawing.Point(284, 16)
        Me._Label_35.Name = "_Label_35"
        Me._Label_35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_35.Size = New System.Drawing.Size(49, 13)
        Me._Label_35.TabIndex = 29
        Me._Label_35.Text = "Remarks"
        '
        '_txtMachineTool_2
        '
        Me._txtMachineTool_2.AcceptsReturn = True
        Me._txtMachineTool_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineTool_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineTool_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineTool_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineTool_2.Location = New System.Drawing.Point(251, 78)
        Me._txtMachineTool_2.MaxLength = 0
        Me._txtMachineTool_2.Name = "_txtMachineTool_2"
        Me._txtMachineTool_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineTool_2.Size = New System.Drawing.Size(145, 20)
        Me._txtMachineTool_2.TabIndex = 9
        '
        '_Label_41
        '
        Me._Label_41.AutoSize = True
        Me._Label_41.BackColor = System.Drawing.SystemColors.Control
        Me._Label_41.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_41.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_41.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_41.Location = New System.Drawing.Point(12, 105)
        Me._Label_41.Name = "_Label_41"
        Me._Label_41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_41.Size = New System.Drawing.Size(13, 13)
        Me._Label_41.TabIndex = 35
        Me._Label_41.Text = "3"
        Me._Label_41.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_txtMachineTool_1
        '
        Me._txtMachineTool_1.AcceptsReturn = True
        Me._txtMachineTool_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtMachineTool_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtMachineTool_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtMachineTool_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txtMachineTool_1.Location = New System.Drawing.Point(251, 55)
        Me._txtMachineTool_1.MaxLength = 0
        Me._txtMachineTool_1.Name = "_txtMachineTool_1"
        Me._txtMachineTool_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtMachineTool_1.Size = New System.Drawing.Size(145, 20)
        Me._txtMachineTool_1.TabIndex = 5
        '
        '_Label_40
        '
        Me._Label_40.AutoSize = True
        Me._Label_40.BackColor = System.Drawing.SystemColors.Control
        Me._Label_40.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_40.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_40.Location = New System.Drawing.Point(12, 82)
        Me._Label_40.Name = "_Label_40"
        Me._Label_40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_40.Size = New System.Drawing.Size(13, 13)
        Me._Label_40.TabIndex = 34
        Me._Label_40.Text = "2"
        Me._Label_40.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label_39
        '
        Me._Label_39.AutoSize = True
        Me._Label_39.BackColor = System.Drawing.SystemColors.Control
        Me._Label_39.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_39.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_39.Location = New System.Drawing.Point(12, 59)
        Me._Label_39.Name = "_Label_39"
        Me._Label_39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_39.Size = New System.Drawing.Size(13, 13)
        Me._Label_39.TabIndex = 33
        Me._Label_39.Text = "1"
        Me._Label_39.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label_37
        '
        Me._Label_37.AutoSize = True
        Me._Label_37.BackColor = System.Drawing.SystemColors.Control
        Me._Label_37.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_37.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_37.Location = New System.Drawing.Point(198, 16)
        Me._Label_37.Name = "_Label_37"
        Me._Label_37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_37.Size = New System.Drawing.Size(36, 13)
        Me._Label_37.TabIndex = 31
        Me._Label_37.Text = "Depth"
        '
        '_Label_38
        '
        Me._Label_38.AutoSize = True
        Me._Label_38.BackColor = System.Drawing.SystemColors.Control
        Me._Label_38.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_38.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_38.Location = New System.Drawing.Point(12, 35)
        Me._Label_38.Name = "_Label_38"
        Me._Label_38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_38.Size = New System.Drawing.Size(13, 13)
        Me._Label_38.TabIndex = 32
        Me._Label_38.Text = "0"
        Me._Label_38.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label_36
        '
        Me._Label_36.AutoSize = True
        Me._Label_36.BackColor = System.Drawing.SystemColors.Control
        Me._Label_36.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_36.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_36.Location = New System.Drawing.Point(133, 16)
        Me._Label_36.Name = "_Label_36"
        Me._Label_36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_36.Size = New System.Drawing.Size(49, 13)
        Me._Label_36.TabIndex = 30
        Me._Label_36.Text = "Diameter"
        '
        '_Label_34
        '
        Me._Label_34.AutoSize = True
        Me._Label_34.BackColor = System.Drawing.SystemColors.Control
        Me._Label_34.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_34.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_34.Location = New System.Drawing.Point(30, 16)
        Me._Label_34.Name = "_Label_34"
        Me._Label_34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_34.Size = New System.Drawing.Size(53, 13)
        Me._Label_34.TabIndex = 28
        Me._Label_34.Text = "Operation"
        '
        'PortPlugDetailGroupBox
        '
        Me.PortPlugDetailGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PortPlugDetailGroupBox.BackColor = System.Drawing.SystemColors.Control
        Me.PortPlugDetailGroupBox.Controls.Add(Me.txtInsertionDepth)
        Me.PortPlugDetailGroupBox.Controls.Add(Me.txtMaxPressure)
        Me.PortPlugDetailGroupBox.Controls.Add(Me.txtPlugHeadHeight)
        Me.PortPlugDetailGroupBox.Controls.Add(Me._Label_33)
        Me.PortPlugDetailGroupBox.Controls.Add(Me._Label_32)
        Me.PortPlugDetailGroupBox.Controls.Add(Me._Label_30)
        Me.PortPlugDetailGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PortPlugDetailGroupBox.Location = New System.Drawing.Point(255, 394)
        Me.PortPlugDetailGroupBox.Name = "PortPlugDetailGroupBox"
        Me.PortPlugDetailGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PortPlugDetailGroupBox.Size = New System.Drawing.Size(308, 73)
        Me.PortPlugDetailGroupBox.TabIndex = 6
        Me.PortPlugDetailGroupBox.TabStop = False
        Me.PortPlugDetailGroupBox.Text = "Plug Detail"
        '
        'txtInsertionDepth
        '
        Me.txtInsertionDepth.AcceptsReturn = True
        Me.txtInsertionDepth.BackColor = System.Drawing.SystemColors.Window
        Me.txtInsertionDepth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInsertionDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInsertionDepth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInsertionDepth.Location = New System.Drawing.Point(96, 39)
        Me.txtInsertionDepth.MaxLength = 0
        Me.txtInsertionDepth.Name = "txtInsertionDepth"
        Me.txtInsertionDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInsertionDepth.Size = New System.Drawing.Size(80, 20)
        Me.txtInsertionDepth.TabIndex = 2
        '
        'txtMaxPressure
        '
        Me.txtMaxPressure.AcceptsReturn = True
        Me.txtMaxPressure.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxPressure.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxPressure.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxPressure.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxPressure.Location = New System.Drawing.Point(182, 39)
        Me.txtMaxPressure.MaxLength = 0
        Me.txtMaxPressure.Name = "txtMaxPressure"
        Me.txtMaxPressure.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxPressure.Size = New System.Drawing.Size(111, 20)
        Me.txtMaxPressure.TabIndex = 3
        '
        'txtPlugHeadHeight
        '
        Me.txtPlugHeadHeight.AcceptsReturn = True
        Me.txtPlugHeadHeight.BackColor = System.Drawing.SystemColors.Window
        Me.txtPlugHeadHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPlugHeadHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPlugHeadHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPlugHeadHeight.Location = New System.Drawing.Point(10, 39)
        Me.txtPlugHeadHeight.MaxLength = 0
        Me.txtPlugHeadHeight.Name = "txtPlugHeadHeight"
        Me.txtPlugHeadHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPlugHeadHeight.Size = New System.Drawing.Size(80, 20)
        Me.txtPlugHeadHeight.TabIndex = 5
        '
        '_Label_33
        '
        Me._Label_33.AutoSize = True
        Me._Label_33.BackColor = System.Drawing.SystemColors.Control
        Me._Label_33.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_33.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_33.Location = New System.Drawing.Point(182, 20)
        Me._Label_33.Name = "_Label_33"
        Me._Label_33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_33.Size = New System.Drawing.Size(74, 13)
        Me._Label_33.TabIndex = 1
        Me._Label_33.Text = "Max. Pressure"
        '
        '_Label_32
        '
        Me._Label_32.AutoSize = True
        Me._Label_32.BackColor = System.Drawing.SystemColors.Control
        Me._Label_32.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_32.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_32.Location = New System.Drawing.Point(96, 20)
        Me._Label_32.Name = "_Label_32"
        Me._Label_32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_32.Size = New System.Drawing.Size(56, 13)
        Me._Label_32.TabIndex = 0
        Me._Label_32.Text = "Ins. Depth"
        '
        '_Label_30
        '
        Me._Label_30.AutoSize = True
        Me._Label_30.BackColor = System.Drawing.SystemColors.Control
        Me._Label_30.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_30.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_30.Location = New System.Drawing.Point(10, 20)
        Me._Label_30.Name = "_Label_30"
        Me._Label_30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_30.Size = New System.Drawing.Size(67, 13)
        Me._Label_30.TabIndex = 4
        Me._Label_30.Text = "Head Height"
        '
        'txtCavityID
        '
        Me.txtCavityID.AcceptsReturn = True
        Me.txtCavityID.BackColor = System.Drawing.SystemColors.Window
        Me.txtCavityID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCavityID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCavityID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCavityID.Location = New System.Drawing.Point(124, 9)
        Me.txtCavityID.MaxLength = 0
        Me.txtCavityID.Name = "txtCavityID"
        Me.txtCavityID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCavityID.Size = New System.Drawing.Size(97, 20)
        Me.txtCavityID.TabIndex = 0
        '
        'CompoundAngle
        '
        Me.CompoundAngle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CompoundAngle.BackColor = System.Drawing.SystemColors.Control
        Me.CompoundAngle.Controls.Add(Me.txtAngleAlpha)
        Me.CompoundAngle.Controls.Add(Me.txtAngleBeta)
        Me.CompoundAngle.Controls.Add(Me._Label_29)
        Me.CompoundAngle.Controls.Add(Me._Label_28)
        Me.CompoundAngle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompoundAngle.Location = New System.Drawing.Point(255, 473)
        Me.CompoundAngle.Name = "CompoundAngle"
        Me.CompoundAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompoundAngle.Size = New System.Drawing.Size(308, 68)
        Me.CompoundAngle.TabIndex = 7
        Me.CompoundAngle.TabStop = False
        Me.CompoundAngle.Text = "Inclination"
        '
        'txtAngleAlpha
        '
        Me.txtAngleAlpha.AcceptsReturn = True
        Me.txtAngleAlpha.BackColor = System.Drawing.SystemColors.Window
        Me.txtAngleAlpha.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAngleAlpha.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAngleAlpha.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAngleAlpha.Location = New System.Drawing.Point(211, 28)
        Me.txtAngleAlpha.MaxLength = 0
        Me.txtAngleAlpha.Name = "txtAngleAlpha"
        Me.txtAngleAlpha.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAngleAlpha.Size = New System.Drawing.Size(82, 20)
        Me.txtAngleAlpha.TabIndex = 1
        Me.txtAngleAlpha.Text = "0"
        '
        'txtAngleBeta
        '
        Me.txtAngleBeta.AcceptsReturn = True
        Me.txtAngleBeta.BackColor = System.Drawing.SystemColors.Window
        Me.txtAngleBeta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAngleBeta.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAngleBeta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAngleBeta.Location = New System.Drawing.Point(44, 28)
        Me.txtAngleBeta.MaxLength = 0
        Me.txtAngleBeta.Name = "txtAngleBeta"
        Me.txtAngleBeta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAngleBeta.Size = New System.Drawing.Size(82, 20)
        Me.txtAngleBeta.TabIndex = 0
        Me.txtAngleBeta.Text = "0"
        '
        '_Label_29
        '
        Me._Label_29.AutoSize = True
        Me._Label_29.BackColor = System.Drawing.SystemColors.Control
        Me._Label_29.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_29.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_29.Location = New System.Drawing.Point(172, 32)
        Me._Label_29.Name = "_Label_29"
        Me._Label_29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_29.Size = New System.Drawing.Size(34, 13)
        Me._Label_29.TabIndex = 3
        Me._Label_29.Text = "Alpha"
        '
        '_Label_28
        '
        Me._Label_28.AutoSize = True
        Me._Label_28.BackColor = System.Drawing.SystemColors.Control
        Me._Label_28.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_28.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_28.Location = New System.Drawing.Point(9, 32)
        Me._Label_28.Name = "_Label_28"
        Me._Label_28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_28.Size = New System.Drawing.Size(29, 13)
        Me._Label_28.TabIndex = 2
        Me._Label_28.Text = "Beta"
        '
        '_Label_24
        '
        Me._Label_24.AutoSize = True
        Me._Label_24.BackColor = System.Drawing.SystemColors.Control
        Me._Label_24.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_24.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_24.Location = New System.Drawing.Point(11, 37)
        Me._Label_24.Name = "_Label_24"
        Me._Label_24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_24.Size = New System.Drawing.Size(102, 13)
        Me._Label_24.TabIndex = 13
        Me._Label_24.Text = "Cavity Machining ID"
        Me._Label_24.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label_0
        '
        Me._Label_0.AutoSize = True
        Me._Label_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_0.Location = New System.Drawing.Point(38, 12)
        Me._Label_0.Name = "_Label_0"
        Me._Label_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_0.Size = New System.Drawing.Size(75, 13)
        Me._Label_0.TabIndex = 12
        Me._Label_0.Text = "Component ID"
        Me._Label_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label_2
        '
        Me._Label_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._Label_2.AutoSize = True
        Me._Label_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_2.Location = New System.Drawing.Point(171, 62)
        Me._Label_2.Name = "_Label_2"
        Me._Label_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_2.Size = New System.Drawing.Size(72, 13)
        Me._Label_2.TabIndex = 15
        Me._Label_2.Text = "Cavity Type1 "
        '
        '_Label_1
        '
        Me._Label_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._Label_1.AutoSize = True
        Me._Label_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Label_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label_1.Location = New System.Drawing.Point(5, 62)
        Me._Label_1.Name = "_Label_1"
        Me._Label_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label_1.Size = New System.Drawing.Size(112, 13)
        Me._Label_1.TabIndex = 14
        Me._Label_1.Text = "Footprint OEM Name1"
        '
        'sunCavityGroupBox
        '
        Me.sunCavityGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sunCavityGroupBox.BackColor = System.Drawing.SystemColors.Control
        Me.sunCavityGroupBox.Controls.Add(Me.txtLSCircleNo)
        Me.sunCavityGroupBox.Controls.Add(Me.txtLSDepth)
        Me.sunCavityGroupBox.Controls.Add(Me.lblLSCircleNumber)
        Me.sunCavityGroupBox.Controls.Add(Me.lblLSDepth)
        Me.sunCavityGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sunCavityGroupBox.Location = New System.Drawing.Point(255, 394)
        Me.sunCavityGroupBox.Name = "sunCavityGroupBox"
        Me.sunCavityGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.sunCavityGroupBox.Size = New System.Drawing.Size(308, 73)
        Me.sunCavityGroupBox.TabIndex = 5
        Me.sunCavityGroupBox.TabStop = False
        Me.sunCavityGroupBox.Text = "Sun Cavity Details"
        Me.sunCavityGroupBox.Visible = False
        '
        'txtLSCircleNo
        '
        Me.txtLSCircleNo.AcceptsReturn = True
        Me.txtLSCircleNo.BackColor = System.Drawing.SystemColors.Window
        Me.txtLSCircleNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLSCircleNo.Enabled = False
        Me.txtLSCircleNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLSCircleNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLSCircleNo.Location = New System.Drawing.Point(243, 17)
        Me.txtLSCircleNo.MaxLength = 8
        Me.txtLSCircleNo.Name = "txtLSCircleNo"
        Me.txtLSCircleNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLSCircleNo.Size = New System.Drawing.Size(52, 20)
        Me.txtLSCircleNo.TabIndex = 0
        '
        'txtLSDepth
        '
        Me.txtLSDepth.AcceptsReturn = True
        Me.txtLSDepth.BackColor = System.Drawing.SystemColors.Window
        Me.txtLSDepth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLSDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLSDepth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLSDepth.Location = New System.Drawing.Point(243, 45)
        Me.txtLSDepth.MaxLength = 8
        Me.txtLSDepth.Name = "txtLSDepth"
        Me.txtLSDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLSDepth.Size = New System.Drawing.Size(52, 20)
        Me.txtLSDepth.TabIndex = 1
        '
        'lblLSCircleNumber
        '
        Me.lblLSCircleNumber.AutoSize = True
        Me.lblLSCircleNumber.BackColor = System.Drawing.SystemColors.Control
        Me.lblLSCircleNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLSCircleNumber.Enabled = False
        Me.lblLSCircleNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLSCircleNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLSCircleNumber.Location = New System.Drawing.Point(99, 20)
        Me.lblLSCircleNumber.Name = "lblLSCircleNumber"
        Me.lblLSCircleNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLSCircleNumber.Size = New System.Drawing.Size(138, 13)
        Me.lblLSCircleNumber.TabIndex = 2
        Me.lblLSCircleNumber.Text = "Locating Shoulder Step No."
        '
        'lblLSDepth
        '
        Me.lblLSDepth.AutoSize = True
        Me.lblLSDepth.BackColor = System.Drawing.SystemColors.Control
        Me.lblLSDepth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLSDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLSDepth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLSDepth.Location = New System.Drawing.Point(112, 49)
        Me.lblLSDepth.Name = "lblLSDepth"
        Me.lblLSDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLSDepth.Size = New System.Drawing.Size(125, 13)
        Me.lblLSDepth.TabIndex = 3
        Me.lblLSDepth.Text = "Locating Shoulder Depth"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.TxtComments)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(7, 548)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox3.Size = New System.Drawing.Size(646, 63)
        Me.GroupBox3.TabIndex = 183
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Note"
        '
        'TxtComments
        '
        Me.TxtComments.AcceptsReturn = True
        Me.TxtComments.BackColor = System.Drawing.SystemColors.Window
        Me.TxtComments.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtComments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtComments.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtComments.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TxtComments.Location = New System.Drawing.Point(3, 16)
        Me.TxtComments.MaxLength = 0
        Me.TxtComments.Multiline = True
        Me.TxtComments.Name = "TxtComments"
        Me.TxtComments.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TxtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtComments.Size = New System.Drawing.Size(640, 44)
        Me.TxtComments.TabIndex = 0
        '
        'framCartidgeValvePortDetail
        '
        Me.framCartidgeValvePortDetail.BackColor = System.Drawing.SystemColors.Control
        Me.framCartidgeValvePortDetail.Controls.Add(Me.dataGridNetInfo)
        Me.framCartidgeValvePortDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.framCartidgeValvePortDetail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.framCartidgeValvePortDetail.Location = New System.Drawing.Point(255, 211)
        Me.framCartidgeValvePortDetail.Name = "framCartidgeValvePortDetail"
        Me.framCartidgeValvePortDetail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.framCartidgeValvePortDetail.Size = New System.Drawing.Size(398, 176)
        Me.framCartidgeValvePortDetail.TabIndex = 4
        Me.framCartidgeValvePortDetail.TabStop = False
        Me.framCartidgeValvePortDetail.Text = "Port Information"
        '
        'dataGridNetInfo
        '
        Me.dataGridNetInfo.AllowUserToAddRows = False
        Me.dataGridNetInfo.AllowUserToDeleteRows = False
        Me.dataGridNetInfo.AllowUserToResizeRows = False
        Me.dataGridNetInfo.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dataGridNetInfo.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dataGridNetInfo.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dataGridNetInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGridNetInfo.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dataGridNetInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGridNetInfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmPort, Me.clmDia, Me.clmDepth, Me.clmFlow, Me.clmConnType, Me.Column2, Me.clmConnCvity})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGridNetInfo.DefaultCellStyle = DataGridViewCellStyle6
        Me.dataGridNetInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dataGridNetInfo.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dataGridNetInfo.Location = New System.Drawing.Point(3, 16)
        Me.dataGridNetInfo.MultiSelect = False
        Me.dataGridNetInfo.Name = "dataGridNetInfo"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGridNetInfo.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dataGridNetInfo.RowHeadersVisible = False
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGridNetInfo.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dataGridNetInfo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dataGridNetInfo.Size = New System.Drawing.Size(392, 157)
        Me.dataGridNetInfo.TabIndex = 7
        '
        'TextOEMName
        '
        Me.TextOEMName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextOEMName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TextOEMName.Location = New System.Drawing.Point(7, 80)
        Me.TextOEMName.Name = "TextOEMName"
        Me.TextOEMName.ReadOnly = True
        Me.TextOEMName.Size = New System.Drawing.Size(156, 20)
        Me.TextOEMName.TabIndex = 184
        '
        'TextCavityType
        '
        Me.TextCavityType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextCavityType.Location = New System.Drawing.Point(169, 80)
        Me.TextCavityType.Name = "TextCavityType"
        Me.TextCavityType.ReadOnly = True
        Me.TextCavityType.Size = New System.Drawing.Size(80, 20)
        Me.TextCavityType.TabIndex = 185
        '
        'lblPortAppName
        '
        Me.lblPortAppName.AutoSize = True
        Me.lblPortAppName.Location = New System.Drawing.Point(5, 62)
        Me.lblPortAppName.Name = "lblPortAppName"
        Me.lblPortAppName.Size = New System.Drawing.Size(124, 13)
        Me.lblPortAppName.TabIndex = 186
        Me.lblPortAppName.Text = "Port Application Name :  "
        Me.lblPortAppName.Visible = False
        '
        'clmPort
        '
        Me.clmPort.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmPort.DefaultCellStyle = DataGridViewCellStyle3
        Me.clmPort.FillWeight = 45.0!
        Me.clmPort.HeaderText = "Port"
        Me.clmPort.Name = "clmPort"
        Me.clmPort.ReadOnly = True
        Me.clmPort.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmPort.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'clmDia
        '
        Me.clmDia.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmDia.DefaultCellStyle = DataGridViewCellStyle4
        Me.clmDia.FillWeight = 60.0!
        Me.clmDia.HeaderText = "Dia"
        Me.clmDia.Name = "clmDia"
        Me.clmDia.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'clmDepth
        '
        Me.clmDepth.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmDepth.DefaultCellStyle = DataGridViewCellStyle7
        Me.clmDepth.FillWeight = 60.0!
        Me.clmDepth.HeaderText = "Depth"
        Me.clmDepth.Name = "clmDepth"
        Me.clmDepth.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'clmFlow
        '
        Me.clmFlow.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmFlow.DefaultCellStyle = DataGridViewCellStyle8
        Me.clmFlow.FillWeight = 53.0!
        Me.clmFlow.HeaderText = "Flow"
        Me.clmFlow.Name = "clmFlow"
        Me.clmFlow.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmFlow.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'clmConnType
        '
        Me.clmConnType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmConnType.DefaultCellStyle = DataGridViewCellStyle9
        Me.clmConnType.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
        Me.clmConnType.FillWeight = 60.0!
        Me.clmConnType.HeaderText = "Type"
        Me.clmConnType.Name = "clmConnType"
        Me.clmConnType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle10
        Me.Column2.FillWeight = 79.0!
        Me.Column2.HeaderText = "Net Name"
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'clmConnCvity
        '
        Me.clmConnCvity.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.clmConnCvity.DefaultCellStyle = DataGridViewCellStyle11
        Me.clmConnCvity.DividerWidth = 1
        Me.clmConnCvity.FillWeight = 97.0!
        Me.clmConnCvity.HeaderText = "Connecting Cavity"
        Me.clmConnCvity.Name = "clmConnCvity"
        Me.clmConnCvity.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmConnCvity.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'frmAddModifyCavity
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(944, 651)
        Me.Controls.Add(Me.lblPortAppName)
        Me.Controls.Add(Me.TextCavityType)
        Me.Controls.Add(Me.TextOEMName)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.sunCavityGroupBox)
        Me.Controls.Add(Me.grpPreview)
        Me.Controls.Add(Me.cmdPreview)
        Me.Controls.Add(Me.txtCavityMcID)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.CavityDimensions)
        Me.Controls.Add(Me.frmMachiningSequence)
        Me.Controls.Add(Me.framCartidgeValvePortDetail)
        Me.Controls.Add(Me.PortPlugDetailGroupBox)
        Me.Controls.Add(Me.txtCavityID)
        Me.Controls.Add(Me.CompoundAngle)
        Me.Controls.Add(Me._Label_24)
        Me.Controls.Add(Me._Label_0)
        Me.Controls.Add(Me._Label_2)
        Me.Controls.Add(Me._Label_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddModifyCavity"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Edit All Cavity Parameters"
        Me.grpPreview.ResumeLayout(False)
        Me.grpPreview.PerformLayout()
        Me.CavityDimensions.ResumeLayout(False)
        Me.CavityDimensions.PerformLayout()
        Me.frmMachiningSequence.ResumeLayout(False)
        Me.frmMachiningSequence.PerformLayout()
        Me.PortPlugDetailGroupBox.ResumeLayout(False)
        Me.PortPlugDetailGroupBox.PerformLayout()
        Me.CompoundAngle.ResumeLayout(False)
        Me.CompoundAngle.PerformLayout()
        Me.sunCavityGroupBox.ResumeLayout(False)
        Me.sunCavityGroupBox.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.framCartidgeValvePortDetail.ResumeLayout(False)
        CType(Me.dataGridNetInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class

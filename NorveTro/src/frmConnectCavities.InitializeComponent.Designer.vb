Partial Class frmConnectCavities
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnectCavities))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.optWithTip = New System.Windows.Forms.RadioButton
		Me.optWithSide = New System.Windows.Forms.RadioButton
		Me.ChkFlipSide = New System.Windows.Forms.CheckBox
		Me.chkQdFlip = New System.Windows.Forms.CheckBox
		Me.optQD = New System.Windows.Forms.RadioButton
		Me.optCC = New System.Windows.Forms.RadioButton
		Me.frmWallThicknesswith = New System.Windows.Forms.GroupBox
		Me.chkWallThciknessCavity1 = New System.Windows.Forms.CheckBox
		Me.txtWallThickness = New System.Windows.Forms.TextBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.frmConnectingCavities = New System.Windows.Forms.GroupBox
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.chkEEDiaOpt = New System.Windows.Forms.CheckBox
		Me.chkEEDepthOpt = New System.Windows.Forms.CheckBox
		Me.CheckBox1 = New System.Windows.Forms.CheckBox
		Me.txtDrillDiameter = New System.Windows.Forms.TextBox
		Me.ComboConnectingCavity1Port = New System.Windows.Forms.ComboBox
		Me.chkConnectingCavity2 = New System.Windows.Forms.CheckBox
		Me.ComboConnectingCavity2Port = New System.Windows.Forms.ComboBox
		Me.chkConnectingCavity1 = New System.Windows.Forms.CheckBox
		Me.Label21 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.frameLocation = New System.Windows.Forms.GroupBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.txtYVal = New System.Windows.Forms.TextBox
		Me.txtXVal = New System.Windows.Forms.TextBox
		Me.Picture1 = New System.Windows.Forms.PictureBox
		Me.scrY = New System.Windows.Forms.HScrollBar
		Me.scrX = New System.Windows.Forms.HScrollBar
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.chkSlectCavity = New System.Windows.Forms.CheckBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.frmWallThicknesswith.SuspendLayout()
		Me.frmConnectingCavities.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.frameLocation.SuspendLayout()
		Me.Frame1.SuspendLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'optWithTip
		'
		Me.optWithTip.Appearance = System.Windows.Forms.Appearance.Button
		Me.optWithTip.BackColor = System.Drawing.SystemColors.Control
		Me.optWithTip.Cursor = System.Windows.Forms.Cursors.Default
		Me.optWithTip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optWithTip.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optWithTip.Image = CType(resources.GetObject("optWithTip.Image"), System.Drawing.Image)
		Me.optWithTip.Location = New System.Drawing.Point(94, 20)
		Me.optWithTip.Name = "optWithTip"
		Me.optWithTip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optWithTip.Size = New System.Drawing.Size(34, 28)
		Me.optWithTip.TabIndex = 1
		Me.optWithTip.TabStop = True
		Me.optWithTip.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.optWithTip, "Locate below cavity tip")
		Me.optWithTip.UseVisualStyleBackColor = True
		'
		'optWithSide
		'
		Me.optWithSide.Appearance = System.Windows.Forms.Appearance.Button
		Me.optWithSide.BackColor = System.Drawing.SystemColors.Control
		Me.optWithSide.Cursor = System.Windows.Forms.Cursors.Default
		Me.optWithSide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optWithSide.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optWithSide.Image = CType(resources.GetObject("optWithSide.Image"), System.Drawing.Image)
		Me.optWithSide.Location = New System.Drawing.Point(129, 20)
		Me.optWithSide.Name = "optWithSide"
		Me.optWithSide.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optWithSide.Size = New System.Drawing.Size(34, 28)
		Me.optWithSide.TabIndex = 2
		Me.optWithSide.TabStop = True
		Me.optWithSide.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.optWithSide, "Move to side")
		Me.optWithSide.UseVisualStyleBackColor = True
		'
		'ChkFlipSide
		'
		Me.ChkFlipSide.Appearance = System.Windows.Forms.Appearance.Button
		Me.ChkFlipSide.BackColor = System.Drawing.SystemColors.Control
		Me.ChkFlipSide.Cursor = System.Windows.Forms.Cursors.Default
		Me.ChkFlipSide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ChkFlipSide.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ChkFlipSide.Image = CType(resources.GetObject("ChkFlipSide.Image"), System.Drawing.Image)
		Me.ChkFlipSide.Location = New System.Drawing.Point(164, 20)
		Me.ChkFlipSide.Name = "ChkFlipSide"
		Me.ChkFlipSide.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ChkFlipSide.Size = New System.Drawing.Size(34, 28)
		Me.ChkFlipSide.TabIndex = 3
		Me.ChkFlipSide.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.ChkFlipSide, "Flip side")
		Me.ChkFlipSide.UseVisualStyleBackColor = True
		'
		'chkQdFlip
		'
		Me.chkQdFlip.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkQdFlip.BackColor = System.Drawing.SystemColors.Control
		Me.chkQdFlip.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkQdFlip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkQdFlip.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkQdFlip.Image = CType(resources.GetObject("chkQdFlip.Image"), System.Drawing.Image)
		Me.chkQdFlip.Location = New System.Drawing.Point(262, 19)
		Me.chkQdFlip.Name = "chkQdFlip"
		Me.chkQdFlip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkQdFlip.Size = New System.Drawing.Size(34, 28)
		Me.chkQdFlip.TabIndex = 4
		Me.chkQdFlip.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.chkQdFlip, "Flip side")
		Me.chkQdFlip.UseVisualStyleBackColor = True
		'
		'optQD
		'
		Me.optQD.Appearance = System.Windows.Forms.Appearance.Button
		Me.optQD.BackColor = System.Drawing.SystemColors.Control
		Me.optQD.Cursor = System.Windows.Forms.Cursors.Default
		Me.optQD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optQD.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optQD.Image = CType(resources.GetObject("optQD.Image"), System.Drawing.Image)
		Me.optQD.Location = New System.Drawing.Point(227, 19)
		Me.optQD.Name = "optQD"
		Me.optQD.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optQD.Size = New System.Drawing.Size(34, 28)
		Me.optQD.TabIndex = 3
		Me.optQD.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.optQD, "Relocate to side")
		Me.optQD.UseVisualStyleBackColor = True
		'
		'optCC
		'
		Me.optCC.Appearance = System.Windows.Forms.Appearance.Button
		Me.optCC.BackColor = System.Drawing.SystemColors.Control
		Me.optCC.Cursor = System.Windows.Forms.Cursors.Default
		Me.optCC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optCC.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optCC.Image = CType(resources.GetObject("optCC.Image"), System.Drawing.Image)
		Me.optCC.Location = New System.Drawing.Point(192, 19)
		Me.optCC.Name = "optCC"
		Me.optCC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optCC.Size = New System.Drawing.Size(34, 28)
		Me.optCC.TabIndex = 2
		Me.optCC.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.optCC, "Relocate to center")
		Me.optCC.UseVisualStyleBackColor = True
		'
		'frmWallThicknesswith
		'
		Me.frmWallThicknesswith.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
		Me.frmWallThicknesswith.BackColor = System.Drawing.SystemColors.Control
		Me.frmWallThicknesswith.Controls.Add(Me.optWithTip)
		Me.frmWallThicknesswith.Controls.Add(Me.optWithSide)
		Me.frmWallThicknesswith.Controls.Add(Me.ChkFlipSide)
		Me.frmWallThicknesswith.Controls.Add(Me.chkWallThciknessCavity1)
		Me.frmWallThicknesswith.Controls.Add(Me.txtWallThickness)
		Me.frmWallThicknesswith.Controls.Add(Me.Label8)
		Me.frmWallThicknesswith.Controls.Add(Me.Label7)
		Me.frmWallThicknesswith.Enabled = False
		Me.frmWallThicknesswith.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmWallThicknesswith.Location = New System.Drawing.Point(7, 262)
		Me.frmWallThicknesswith.Name = "frmWallThicknesswith"
		Me.frmWallThicknesswith.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmWallThicknesswith.Size = New System.Drawing.Size(306, 59)
		Me.frmWallThicknesswith.TabIndex = 4
		Me.frmWallThicknesswith.TabStop = False
		Me.frmWallThicknesswith.Text = "With minimum wall thickness"
		'
		'chkWallThciknessCavity1
		'
		Me.chkWallThciknessCavity1.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkWallThciknessCavity1.BackColor = System.Drawing.SystemColors.Control
		Me.chkWallThciknessCavity1.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkWallThciknessCavity1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkWallThciknessCavity1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWallThciknessCavity1.Image = CType(resources.GetObject("chkWallThciknessCavity1.Image"), System.Drawing.Image)
		Me.chkWallThciknessCavity1.Location = New System.Drawing.Point(9, 20)
		Me.chkWallThciknessCavity1.Name = "chkWallThciknessCavity1"
		Me.chkWallThciknessCavity1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkWallThciknessCavity1.Size = New System.Drawing.Size(32, 28)
		Me.chkWallThciknessCavity1.TabIndex = 0
		Me.chkWallThciknessCavity1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkWallThciknessCavity1.UseVisualStyleBackColor = True
		'
		'txtWallThickness
		'
		Me.txtWallThickness.AcceptsReturn = True
		Me.txtWallThickness.AcceptsTab = True
		Me.txtWallThickness.BackColor = System.Drawing.SystemColors.Window
		Me.txtWallThickness.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtWallThickness.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtWallThickness.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtWallThickness.Location = New System.Drawing.Point(214, 28)
		Me.txtWallThickness.MaxLength = 0
		Me.txtWallThickness.Name = "txtWallThickness"
		Me.txtWallThickness.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtWallThickness.Size = New System.Drawing.Size(80, 20)
		Me.txtWallThickness.TabIndex = 4
		Me.txtWallThickness.Text = "0.25"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(46, 29)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(36, 13)
		Me.Label8.TabIndex = 26
		Me.Label8.Text = "Cavity"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(214, 15)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(80, 13)
		Me.Label7.TabIndex = 25
		Me.Label7.Text = "Wall Thickness"
		'
		'frmConnectingCavities
		'
		Me.frmConnectingCavities.BackColor = System.Drawing.SystemColors.Control
		Me.frmConnectingCavities.Controls.Add(Me.GroupBox1)
		Me.frmConnectingCavities.Controls.Add(Me.chkQdFlip)
		Me.frmConnectingCavities.Controls.Add(Me.CheckBox1)
		Me.frmConnectingCavities.Controls.Add(Me.optQD)
		Me.frmConnectingCavities.Controls.Add(Me.optCC)
		Me.frmConnectingCavities.Controls.Add(Me.txtDrillDiameter)
		Me.frmConnectingCavities.Controls.Add(Me.ComboConnectingCavity1Port)
		Me.frmConnectingCavities.Controls.Add(Me.chkConnectingCavity2)
		Me.frmConnectingCavities.Controls.Add(Me.ComboConnectingCavity2Port)
		Me.frmConnectingCavities.Controls.Add(Me.chkConnectingCavity1)
		Me.frmConnectingCavities.Controls.Add(Me.Label21)
		Me.frmConnectingCavities.Controls.Add(Me.Label11)
		Me.frmConnectingCavities.Controls.Add(Me.Label10)
		Me.frmConnectingCavities.Controls.Add(Me.Label2)
		Me.frmConnectingCavities.Controls.Add(Me.Label4)
		Me.frmConnectingCavities.Enabled = False
		Me.frmConnectingCavities.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frmConnectingCavities.Location = New System.Drawing.Point(7, 100)
		Me.frmConnectingCavities.Name = "frmConnectingCavities"
		Me.frmConnectingCavities.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frmConnectingCavities.Size = New System.Drawing.Size(306, 158)
		Me.frmConnectingCavities.TabIndex = 3
		Me.frmConnectingCavities.TabStop = False
		Me.frmConnectingCavities.Text = "Connect cavity to"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.chkEEDiaOpt)
		Me.GroupBox1.Controls.Add(Me.chkEEDepthOpt)
		Me.GroupBox1.Location = New System.Drawing.Point(9, 102)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(287, 46)
		Me.GroupBox1.TabIndex = 30
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Energy Efficiency"
		'
		'chkEEDiaOpt
		'
		Me.chkEEDiaOpt.AutoSize = True
		Me.chkEEDiaOpt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEEDiaOpt.Location = New System.Drawing.Point(15, 19)
		Me.chkEEDiaOpt.Name = "chkEEDiaOpt"
		Me.chkEEDiaOpt.Size = New System.Drawing.Size(112, 18)
		Me.chkEEDiaOpt.TabIndex = 14
		Me.chkEEDiaOpt.Text = "Optimize Diameter"
		Me.chkEEDiaOpt.UseVisualStyleBackColor = True
		'
		'chkEEDepthOpt
		'
		Me.chkEEDepthOpt.AutoSize = True
		Me.chkEEDepthOpt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEEDepthOpt.Location = New System.Drawing.Point(176, 19)
		Me.chkEEDepthOpt.Name = "chkEEDepthOpt"
		Me.chkEEDepthOpt.Size = New System.Drawing.Size(98, 18)
		Me.chkEEDepthOpt.TabIndex = 14
		Me.chkEEDepthOpt.Text = "Optimize Depth"
		Me.chkEEDepthOpt.UseVisualStyleBackColor = True
		'
		'CheckBox1
		'
		Me.CheckBox1.Appearance = System.Windows.Forms.Appearance.Button
		Me.CheckBox1.BackColor = System.Drawing.SystemColors.Control
		Me.CheckBox1.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CheckBox1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckBox1.Image = CType(resources.GetObject("CheckBox1.Image"), System.Drawing.Image)
		Me.CheckBox1.Location = New System.Drawing.Point(10, -33)
		Me.CheckBox1.Name = "CheckBox1"
		Me.CheckBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckBox1.Size = New System.Drawing.Size(32, 28)
		Me.CheckBox1.TabIndex = 1
		Me.CheckBox1.TabStop = False
		Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.CheckBox1.UseVisualStyleBackColor = True
		'
		'txtDrillDiameter
		'
		Me.txtDrillDiameter.AcceptsReturn = True
		Me.txtDrillDiameter.AcceptsTab = True
		Me.txtDrillDiameter.BackColor = System.Drawing.SystemColors.Window
		Me.txtDrillDiameter.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDrillDiameter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDrillDiameter.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDrillDiameter.Location = New System.Drawing.Point(217, 79)
		Me.txtDrillDiameter.MaxLength = 0
		Me.txtDrillDiameter.Name = "txtDrillDiameter"
		Me.txtDrillDiameter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDrillDiameter.Size = New System.Drawing.Size(78, 20)
		Me.txtDrillDiameter.TabIndex = 7
		Me.txtDrillDiameter.Text = "0"
		'
		'ComboConnectingCavity1Port
		'
		Me.ComboConnectingCavity1Port.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConnectingCavity1Port.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConnectingCavity1Port.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboConnectingCavity1Port.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ComboConnectingCavity1Port.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConnectingCavity1Port.Location = New System.Drawing.Point(126, 24)
		Me.ComboConnectingCavity1Port.Name = "ComboConnectingCavity1Port"
		Me.ComboConnectingCavity1Port.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConnectingCavity1Port.Size = New System.Drawing.Size(54, 21)
		Me.ComboConnectingCavity1Port.TabIndex = 1
		'
		'chkConnectingCavity2
		'
		Me.chkConnectingCavity2.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkConnectingCavity2.BackColor = System.Drawing.SystemColors.Control
		Me.chkConnectingCavity2.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkConnectingCavity2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkConnectingCavity2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkConnectingCavity2.Image = CType(resources.GetObject("chkConnectingCavity2.Image"), System.Drawing.Image)
		Me.chkConnectingCavity2.Location = New System.Drawing.Point(9, 58)
		Me.chkConnectingCavity2.Name = "chkConnectingCavity2"
		Me.chkConnectingCavity2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkConnectingCavity2.Size = New System.Drawing.Size(32, 28)
		Me.chkConnectingCavity2.TabIndex = 5
		Me.chkConnectingCavity2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkConnectingCavity2.UseVisualStyleBackColor = True
		'
		'ComboConnectingCavity2Port
		'
		Me.ComboConnectingCavity2Port.BackColor = System.Drawing.SystemColors.Window
		Me.ComboConnectingCavity2Port.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboConnectingCavity2Port.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboConnectingCavity2Port.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ComboConnectingCavity2Port.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboConnectingCavity2Port.Location = New System.Drawing.Point(126, 63)
		Me.ComboConnectingCavity2Port.Name = "ComboConnectingCavity2Port"
		Me.ComboConnectingCavity2Port.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboConnectingCavity2Port.Size = New System.Drawing.Size(54, 21)
		Me.ComboConnectingCavity2Port.TabIndex = 6
		'
		'chkConnectingCavity1
		'
		Me.chkConnectingCavity1.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkConnectingCavity1.BackColor = System.Drawing.SystemColors.Control
		Me.chkConnectingCavity1.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkConnectingCavity1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkConnectingCavity1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkConnectingCavity1.Image = CType(resources.GetObject("chkConnectingCavity1.Image"), System.Drawing.Image)
		Me.chkConnectingCavity1.Location = New System.Drawing.Point(9, 19)
		Me.chkConnectingCavity1.Name = "chkConnectingCavity1"
		Me.chkConnectingCavity1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkConnectingCavity1.Size = New System.Drawing.Size(32, 28)
		Me.chkConnectingCavity1.TabIndex = 0
		Me.chkConnectingCavity1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkConnectingCavity1.UseVisualStyleBackColor = True
		'
		'Label21
		'
		Me.Label21.AutoSize = True
		Me.Label21.BackColor = System.Drawing.SystemColors.Control
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label21.Location = New System.Drawing.Point(214, 63)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(69, 13)
		Me.Label21.TabIndex = 29
		Me.Label21.Text = "Drill Diameter"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(96, 28)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(26, 13)
		Me.Label11.TabIndex = 28
		Me.Label11.Text = "Port"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(45, 66)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(42, 13)
		Me.Label10.TabIndex = 27
		Me.Label10.Text = "Cavity2"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(96, 67)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(26, 13)
		Me.Label2.TabIndex = 23
		Me.Label2.Text = "Port"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(46, 27)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(42, 13)
		Me.Label4.TabIndex = 22
		Me.Label4.Text = "Cavity1"
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(187, 334)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(60, 25)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(252, 334)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(60, 25)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'frameLocation
		'
		Me.frameLocation.BackColor = System.Drawing.SystemColors.Control
		Me.frameLocation.Controls.Add(Me.Frame1)
		Me.frameLocation.Controls.Add(Me.chkSlectCavity)
		Me.frameLocation.Controls.Add(Me.Label5)
		Me.frameLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.frameLocation.Location = New System.Drawing.Point(7, 6)
		Me.frameLocation.Name = "frameLocation"
		Me.frameLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.frameLocation.Size = New System.Drawing.Size(306, 89)
		Me.frameLocation.TabIndex = 2
		Me.frameLocation.TabStop = False
		Me.frameLocation.Text = "Select"
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.txtYVal)
		Me.Frame1.Controls.Add(Me.txtXVal)
		Me.Frame1.Controls.Add(Me.Picture1)
		Me.Frame1.Controls.Add(Me.scrY)
		Me.Frame1.Controls.Add(Me.scrX)
		Me.Frame1.Controls.Add(Me.Label6)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(106, 7)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(193, 75)
		Me.Frame1.TabIndex = 30
		Me.Frame1.TabStop = False
		'
		'txtYVal
		'
		Me.txtYVal.AcceptsReturn = True
		Me.txtYVal.BackColor = System.Drawing.SystemColors.Window
		Me.txtYVal.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtYVal.Enabled = False
		Me.txtYVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtYVal.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtYVal.Location = New System.Drawing.Point(100, 48)
		Me.txtYVal.MaxLength = 0
		Me.txtYVal.Name = "txtYVal"
		Me.txtYVal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtYVal.Size = New System.Drawing.Size(71, 20)
		Me.txtYVal.TabIndex = 1
		Me.txtYVal.Text = "0"
		'
		'txtXVal
		'
		Me.txtXVal.AcceptsReturn = True
		Me.txtXVal.BackColor = System.Drawing.SystemColors.Window
		Me.txtXVal.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtXVal.Enabled = False
		Me.txtXVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtXVal.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtXVal.Location = New System.Drawing.Point(100, 19)
		Me.txtXVal.MaxLength = 0
		Me.txtXVal.Name = "txtXVal"
		Me.txtXVal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtXVal.Size = New System.Drawing.Size(71, 20)
		Me.txtXVal.TabIndex = 0
		Me.txtXVal.Text = "0"
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Window
		Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.Location = New System.Drawing.Point(7, 12)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(56, 58)
		Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.Picture1.TabIndex = 31
		Me.Picture1.TabStop = False
		'
		'scrY
		'
		Me.scrY.Cursor = System.Windows.Forms.Cursors.Default
		Me.scrY.Enabled = False
		Me.scrY.LargeChange = 1
		Me.scrY.Location = New System.Drawing.Point(84, 47)
		Me.scrY.Maximum = 30000
		Me.scrY.Minimum = -30000
		Me.scrY.Name = "scrY"
		Me.scrY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.scrY.Size = New System.Drawing.Size(101, 21)
		Me.scrY.TabIndex = 32
		'
		'scrX
		'
		Me.scrX.Cursor = System.Windows.Forms.Cursors.Default
		Me.scrX.Enabled = False
		Me.scrX.LargeChange = 1
		Me.scrX.Location = New System.Drawing.Point(84, 18)
		Me.scrX.Maximum = 30000
		Me.scrX.Minimum = -30000
		Me.scrX.Name = "scrX"
		Me.scrX.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.scrX.Size = New System.Drawing.Size(101, 21)
		Me.scrX.TabIndex = 33
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(72, 51)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(14, 13)
		Me.Label6.TabIndex = 35
		Me.Label6.Text = "Y"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(72, 21)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(17, 13)
		Me.Label1.TabIndex = 34
		Me.Label1.Text = "X "
		'
		'chkSlectCavity
		'
		Me.chkSlectCavity.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkSlectCavity.BackColor = System.Drawing.SystemColors.Control
		Me.chkSlectCavity.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkSlectCavity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSlectCavity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSlectCavity.Image = CType(resources.GetObject("chkSlectCavity.Image"), System.Drawing.Image)
		Me.chkSlectCavity.Location = New System.Drawing.Point(9, 31)
		Me.chkSlectCavity.Name = "chkSlectCavity"
		Me.chkSlectCavity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkSlectCavity.Size = New System.Drawing.Size(32, 28)
		Me.chkSlectCavity.TabIndex = 0
		Me.chkSlectCavity.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkSlectCavity.UseVisualStyleBackColor = True
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(46, 38)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(36, 13)
		Me.Label5.TabIndex = 19
		Me.Label5.Text = "Cavity"
		'
		'frmConnectCavities
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(320, 376)
		Me.Controls.Add(Me.frmWallThicknesswith)
		Me.Controls.Add(Me.frmConnectingCavities)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.frameLocation)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmConnectCavities"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Connect Cavities"
		Me.frmWallThicknesswith.ResumeLayout(False)
		Me.frmWallThicknesswith.PerformLayout()
		Me.frmConnectingCavities.ResumeLayout(False)
		Me.frmConnectingCavities.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.frameLocation.ResumeLayout(False)
		Me.frameLocation.PerformLayout()
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class

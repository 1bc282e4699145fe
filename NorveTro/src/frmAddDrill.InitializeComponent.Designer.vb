Partial Class frmAddDrill
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddDrill))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdDrillTool = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.optPosition1 = New System.Windows.Forms.RadioButton()
		Me.optPosition2 = New System.Windows.Forms.RadioButton()
		Me.optPosition3 = New System.Windows.Forms.RadioButton()
		Me.optPosition4 = New System.Windows.Forms.RadioButton()
		Me.optPosition5 = New System.Windows.Forms.RadioButton()
		Me.optPosition6 = New System.Windows.Forms.RadioButton()
		Me.optPosition7 = New System.Windows.Forms.RadioButton()
		Me.txtMachineOperation1 = New System.Windows.Forms.TextBox()
		Me.txtMachineDia1 = New System.Windows.Forms.TextBox()
		Me.txtMachineDepth2 = New System.Windows.Forms.TextBox()
		Me.txtMachineTool2 = New System.Windows.Forms.TextBox()
		Me.txtMachineOperation2 = New System.Windows.Forms.TextBox()
		Me.txtMachineDepth3 = New System.Windows.Forms.TextBox()
		Me.txtMachineDia3 = New System.Windows.Forms.TextBox()
		Me.txtMachineTool3 = New System.Windows.Forms.TextBox()
		Me.txtMachineOperation3 = New System.Windows.Forms.TextBox()
		Me.txtMachineDepth4 = New System.Windows.Forms.TextBox()
		Me.txtMachineDia4 = New System.Windows.Forms.TextBox()
		Me.txtMachineTool4 = New System.Windows.Forms.TextBox()
		Me.txtMachineOperation4 = New System.Windows.Forms.TextBox()
		Me.txtMachineDepth5 = New System.Windows.Forms.TextBox()
		Me.txtMachineDia5 = New System.Windows.Forms.TextBox()
		Me.txtMachineTool5 = New System.Windows.Forms.TextBox()
		Me.txtMachineOperation5 = New System.Windows.Forms.TextBox()
		Me.txtMachineDepth6 = New System.Windows.Forms.TextBox()
		Me.txtMachineDia6 = New System.Windows.Forms.TextBox()
		Me.txtMachineTool6 = New System.Windows.Forms.TextBox()
		Me.txtMachineOperation6 = New System.Windows.Forms.TextBox()
		Me.txtMachineDepth7 = New System.Windows.Forms.TextBox()
		Me.txtMachineDia7 = New System.Windows.Forms.TextBox()
		Me.txtMachineTool7 = New System.Windows.Forms.TextBox()
		Me.txtMachineOperation7 = New System.Windows.Forms.TextBox()
		Me.txtMachineDia2 = New System.Windows.Forms.TextBox()
		Me.txtMachineTool1 = New System.Windows.Forms.TextBox()
		Me.txtMachineDepth1 = New System.Windows.Forms.TextBox()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Label34 = New System.Windows.Forms.Label()
		Me.Label35 = New System.Windows.Forms.Label()
		Me.Label37 = New System.Windows.Forms.Label()
		Me.Label39 = New System.Windows.Forms.Label()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.fDrillSize = New System.Windows.Forms.GroupBox()
		Me.depthToTipCheckBox = New System.Windows.Forms.CheckBox()
		Me.TextMSOperation = New System.Windows.Forms.TextBox()
		Me.TextMSDia = New System.Windows.Forms.TextBox()
		Me.TextMSToolName = New System.Windows.Forms.TextBox()
		Me.TextMSDepth = New System.Windows.Forms.TextBox()
		Me.CheckFlatBottomDrill = New System.Windows.Forms.CheckBox()
		Me.TextDia = New System.Windows.Forms.TextBox()
		Me.TextDepth = New System.Windows.Forms.TextBox()
		Me.TextAngle = New System.Windows.Forms.TextBox()
		Me.lblCurrentDia = New System.Windows.Forms.Label()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.lblGr8Val = New System.Windows.Forms.Label()
		Me.lblLessValue = New System.Windows.Forms.Label()
		Me.lblMaxDia = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.lblDrillDepth = New System.Windows.Forms.Label()
		Me.ToolTipAngle = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.lblLess = New System.Windows.Forms.Label()
		Me.lblGr8 = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		Me.fDrillSize.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdDrillTool
		'
		Me.cmdDrillTool.BackgroundImage = CType(resources.GetObject("cmdDrillTool.BackgroundImage"), System.Drawing.Image)
		Me.cmdDrillTool.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
		Me.cmdDrillTool.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDrillTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDrillTool.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDrillTool.Location = New System.Drawing.Point(143, 45)
		Me.cmdDrillTool.Name = "cmdDrillTool"
		Me.cmdDrillTool.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDrillTool.Size = New System.Drawing.Size(20, 20)
		Me.cmdDrillTool.TabIndex = 2
		Me.cmdDrillTool.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.cmdDrillTool, "Available Tool Diameters")
		Me.cmdDrillTool.UseVisualStyleBackColor = True
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.optPosition1)
		Me.Frame1.Controls.Add(Me.optPosition2)
		Me.Frame1.Controls.Add(Me.optPosition3)
		Me.Frame1.Controls.Add(Me.optPosition4)
		Me.Frame1.Controls.Add(Me.txtMachineTool1)
		Me.Frame1.Controls.Add(Me.Label34)
		Me.Frame1.Controls.Add(Me.optPosition5)
		Me.Frame1.Controls.Add(Me.txtMachineTool7)
		Me.Frame1.Controls.Add(Me.optPosition6)
		Me.Frame1.Controls.Add(Me.txtMachineTool6)
		Me.Frame1.Controls.Add(Me.optPosition7)
		Me.Frame1.Controls.Add(Me.txtMachineTool5)
		Me.Frame1.Controls.Add(Me.txtMachineOperation1)
		Me.Frame1.Controls.Add(Me.txtMachineTool4)
		Me.Frame1.Controls.Add(Me.txtMachineDia1)
		Me.Frame1.Controls.Add(Me.txtMachineTool2)
		Me.Frame1.Controls.Add(Me.txtMachineDepth2)
		Me.Frame1.Controls.Add(Me.txtMachineTool3)
		Me.Frame1.Controls.Add(Me.txtMachineOperation2)
		Me.Frame1.Controls.Add(Me.txtMachineDepth3)
		Me.Frame1.Controls.Add(Me.txtMachineDia3)
		Me.Frame1.Controls.Add(Me.txtMachineOperation3)
		Me.Frame1.Controls.Add(Me.txtMachineDepth4)
		Me.Frame1.Controls.Add(Me.txtMachineDia4)
		Me.Frame1.Controls.Add(Me.txtMachineOperation4)
		Me.Frame1.Controls.Add(Me.txtMachineDepth5)
		Me.Frame1.Controls.Add(Me.txtMachineDia5)
		Me.Frame1.Controls.Add(Me.txtMachineOperation5)
		Me.Frame1.Controls.Add(Me.txtMachineDepth6)
		Me.Frame1.Controls.Add(Me.txtMachineDia6)
		Me.Frame1.Controls.Add(Me.txtMachineOperation6)
		Me.Frame1.Controls.Add(Me.txtMachineDepth7)
		Me.Frame1.Controls.Add(Me.txtMachineDia7)
		Me.Frame1.Controls.Add(Me.txtMachineOperation7)
		Me.Frame1.Controls.Add(Me.txtMachineDia2)
		Me.Frame1.Controls.Add(Me.txtMachineDepth1)
		Me.Frame1.Controls.Add(Me.Label13)
		Me.Frame1.Controls.Add(Me.Label35)
		Me.Frame1.Controls.Add(Me.Label37)
		Me.Frame1.Controls.Add(Me.Label39)
		Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.Location = New System.Drawing.Point(324, 7)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(360, 199)
		Me.Frame1.TabIndex = 3
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Machining Sequence"
		'
		'optPosition1
		'
		Me.optPosition1.BackColor = System.Drawing.SystemColors.Control
		Me.optPosition1.Cursor = System.Windows.Forms.Cursors.Default
		Me.optPosition1.Enabled = False
		Me.optPosition1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optPosition1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optPosition1.Location = New System.Drawing.Point(18, 39)
		Me.optPosition1.Name = "optPosition1"
		Me.optPosition1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optPosition1.Size = New System.Drawing.Size(37, 16)
		Me.optPosition1.TabIndex = 0
		Me.optPosition1.TabStop = True
		Me.optPosition1.Text = "0"
		Me.optPosition1.UseVisualStyleBackColor = False
		'
		'optPosition2
		'
		Me.optPosition2.BackColor = System.Drawing.SystemColors.Control
		Me.optPosition2.Cursor = System.Windows.Forms.Cursors.Default
		Me.optPosition2.Enabled = False
		Me.optPosition2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optPosition2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optPosition2.Location = New System.Drawing.Point(18, 61)
		Me.optPosition2.Name = "optPosition2"
		Me.optPosition2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optPosition2.Size = New System.Drawing.Size(37, 16)
		Me.optPosition2.TabIndex = 5
		Me.optPosition2.TabStop = True
		Me.optPosition2.Text = "1"
		Me.optPosition2.UseVisualStyleBackColor = False
		'
		'optPosition3
		'
		Me.optPosition3.BackColor = System.Drawing.SystemColors.Control
		Me.optPosition3.Cursor = System.Windows.Forms.Cursors.Default
		Me.optPosition3.Enabled = False
		Me.optPosition3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optPosition3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optPosition3.Location = New System.Drawing.Point(18, 84)
		Me.optPosition3.Name = "optPosition3"
		Me.optPosition3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optPosition3.Size = New System.Drawing.Size(37, 16)
		Me.optPosition3.TabIndex = 10
		Me.optPosition3.TabStop = True
		Me.optPosition3.Text = "2"
		Me.optPosition3.UseVisualStyleBackColor = False
		'
		'optPosition4
		'
		Me.optPosition4.BackColor = System.Drawing.SystemColors.Control
		Me.optPosition4.Cursor = System.Windows.Forms.Cursors.Default
		Me.optPosition4.Enabled = False
		Me.optPosition4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optPosition4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optPosition4.Location = New System.Drawing.Point(18, 107)
		Me.optPosition4.Name = "optPosition4"
		Me.optPosition4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optPosition4.Size = New System.Drawing.Size(37, 16)
		Me.optPosition4.TabIndex = 15
		Me.optPosition4.TabStop = True
		Me.optPosition4.Text = "3"
		Me.optPosition4.UseVisualStyleBackColor = False
		'
		'optPosition5
		'
		Me.optPosition5.BackColor = System.Drawing.SystemColors.Control
		Me.optPosition5.Cursor = System.Windows.Forms.Cursors.Default
		Me.optPosition5.Enabled = False
		Me.optPosition5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optPosition5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optPosition5.Location = New System.Drawing.Point(18, 129)
		Me.optPosition5.Name = "optPosition5"
		Me.optPosition5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optPosition5.Size = New System.Drawing.Size(37, 16)
		Me.optPosition5.TabIndex = 20
		Me.optPosition5.TabStop = True
		Me.optPosition5.Text = "4"
		Me.optPosition5.UseVisualStyleBackColor = False
		'
		'optPosition6
		'
		Me.optPosition6.BackColor = System.Drawing.SystemColors.Control
		Me.optPosition6.Cursor = System.Windows.Forms.Cursors.Default
		Me.optPosition6.Enabled = False
		Me.optPosition6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optPosition6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optPosition6.Location = New System.Drawing.Point(18, 151)
		Me.optPosition6.Name = "optPosition6"
		Me.optPosition6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optPosition6.Size = New System.Drawing.Size(37, 16)
		Me.optPosition6.TabIndex = 25
		Me.optPosition6.TabStop = True
		Me.optPosition6.Text = "5"
		Me.optPosition6.UseVisualStyleBackColor = False
		'
		'optPosition7
		'
		Me.optPosition7.BackColor = System.Drawing.SystemColors.Control
		Me.optPosition7.Cursor = System.Windows.Forms.Cursors.Default
		Me.optPosition7.Enabled = False
		Me.optPosition7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optPosition7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optPosition7.Location = New System.Drawing.Point(18, 173)
		Me.optPosition7.Name = "optPosition7"
		Me.optPosition7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optPosition7.Size = New System.Drawing.Size(37, 16)
		Me.optPosition7.TabIndex = 30
		Me.optPosition7.TabStop = True
		Me.optPosition7.Text = "6"
		Me.optPosition7.UseVisualStyleBackColor = False
		'
		'txtMachineOperation1
		'
		Me.txtMachineOperation1.AcceptsReturn = True
		Me.txtMachineOperation1.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineOperation1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineOperation1.Enabled = False
		Me.txtMachineOperation1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineOperation1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineOperation1.Location = New System.Drawing.Point(59, 37)
		Me.txtMachineOperation1.MaxLength = 30
		Me.txtMachineOperation1.Name = "txtMachineOperation1"
		Me.txtMachineOperation1.ReadOnly = True
		Me.txtMachineOperation1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineOperation1.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineOperation1.TabIndex = 1
		'
		'txtMachineDia1
		'
		Me.txtMachineDia1.AcceptsReturn = True
		Me.txtMachineDia1.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDia1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDia1.Enabled = False
		Me.txtMachineDia1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDia1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDia1.Location = New System.Drawing.Point(132, 37)
		Me.txtMachineDia1.MaxLength = 20
		Me.txtMachineDia1.Name = "txtMachineDia1"
		Me.txtMachineDia1.ReadOnly = True
		Me.txtMachineDia1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDia1.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDia1.TabIndex = 3
		'
		'txtMachineDepth2
		'
		Me.txtMachineDepth2.AcceptsReturn = True
		Me.txtMachineDepth2.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDepth2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDepth2.Enabled = False
		Me.txtMachineDepth2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDepth2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDepth2.Location = New System.Drawing.Point(205, 59)
		Me.txtMachineDepth2.MaxLength = 20
		Me.txtMachineDepth2.Name = "txtMachineDepth2"
		Me.txtMachineDepth2.ReadOnly = True
		Me.txtMachineDepth2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDepth2.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDepth2.TabIndex = 9
		'
		'txtMachineTool2
		'
		Me.txtMachineTool2.AcceptsReturn = True
		Me.txtMachineTool2.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineTool2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineTool2.Enabled = False
		Me.txtMachineTool2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineTool2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineTool2.Location = New System.Drawing.Point(278, 59)
		Me.txtMachineTool2.MaxLength = 50
		Me.txtMachineTool2.Name = "txtMachineTool2"
		Me.txtMachineTool2.ReadOnly = True
		Me.txtMachineTool2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineTool2.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineTool2.TabIndex = 7
		'
		'txtMachineOperation2
		'
		Me.txtMachineOperation2.AcceptsReturn = True
		Me.txtMachineOperation2.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineOperation2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineOperation2.Enabled = False
		Me.txtMachineOperation2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineOperation2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineOperation2.Location = New System.Drawing.Point(59, 59)
		Me.txtMachineOperation2.MaxLength = 30
		Me.txtMachineOperation2.Name = "txtMachineOperation2"
		Me.txtMachineOperation2.ReadOnly = True
		Me.txtMachineOperation2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineOperation2.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineOperation2.TabIndex = 6
		'
		'txtMachineDepth3
		'
		Me.txtMachineDepth3.AcceptsReturn = True
		Me.txtMachineDepth3.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDepth3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDepth3.Enabled = False
		Me.txtMachineDepth3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDepth3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDepth3.Location = New System.Drawing.Point(205, 82)
		Me.txtMachineDepth3.MaxLength = 20
		Me.txtMachineDepth3.Name = "txtMachineDepth3"
		Me.txtMachineDepth3.ReadOnly = True
		Me.txtMachineDepth3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDepth3.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDepth3.TabIndex = 14
		'
		'txtMachineDia3
		'
		Me.txtMachineDia3.AcceptsReturn = True
		Me.txtMachineDia3.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDia3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDia3.Enabled = False
		Me.txtMachineDia3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDia3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDia3.Location = New System.Drawing.Point(132, 82)
		Me.txtMachineDia3.MaxLength = 20
		Me.txtMachineDia3.Name = "txtMachineDia3"
		Me.txtMachineDia3.ReadOnly = True
		Me.txtMachineDia3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDia3.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDia3.TabIndex = 13
		'
		'txtMachineTool3
		'
		Me.txtMachineTool3.AcceptsReturn = True
		Me.txtMachineTool3.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineTool3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineTool3.Enabled = False
		Me.txtMachineTool3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineTool3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineTool3.Location = New System.Drawing.Point(278, 82)
		Me.txtMachineTool3.MaxLength = 50
		Me.txtMachineTool3.Name = "txtMachineTool3"
		Me.txtMachineTool3.ReadOnly = True
		Me.txtMachineTool3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineTool3.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineTool3.TabIndex = 12
		'
		'txtMachineOperation3
		'
		Me.txtMachineOperation3.AcceptsReturn = True
		Me.txtMachineOperation3.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineOperation3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineOperation3.Enabled = False
		Me.txtMachineOperation3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineOperation3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineOperation3.Location = New System.Drawing.Point(59, 82)
		Me.txtMachineOperation3.MaxLength = 30
		Me.txtMachineOperation3.Name = "txtMachineOperation3"
		Me.txtMachineOperation3.ReadOnly = True
		Me.txtMachineOperation3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineOperation3.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineOperation3.TabIndex = 11
		'
		'txtMachineDepth4
		'
		Me.txtMachineDepth4.AcceptsReturn = True
		Me.txtMachineDepth4.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDepth4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDepth4.Enabled = False
		Me.txtMachineDepth4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDepth4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDepth4.Location = New System.Drawing.Point(205, 105)
		Me.txtMachineDepth4.MaxLength = 20
		Me.txtMachineDepth4.Name = "txtMachineDepth4"
		Me.txtMachineDepth4.ReadOnly = True
		Me.txtMachineDepth4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDepth4.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDepth4.TabIndex = 19
		'
		'txtMachineDia4
		'
		Me.txtMachineDia4.AcceptsReturn = True
		Me.txtMachineDia4.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDia4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDia4.Enabled = False
		Me.txtMachineDia4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDia4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDia4.Location = New System.Drawing.Point(132, 105)
		Me.txtMachineDia4.MaxLength = 20
		Me.txtMachineDia4.Name = "txtMachineDia4"
		Me.txtMachineDia4.ReadOnly = True
		Me.txtMachineDia4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDia4.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDia4.TabIndex = 18
		'
		'txtMachineTool4
		'
		Me.txtMachineTool4.AcceptsReturn = True
		Me.txtMachineTool4.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineTool4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineTool4.Enabled = False
		Me.txtMachineTool4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineTool4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineTool4.Location = New System.Drawing.Point(278, 105)
		Me.txtMachineTool4.MaxLength = 50
		Me.txtMachineTool4.Name = "txtMachineTool4"
		Me.txtMachineTool4.ReadOnly = True
		Me.txtMachineTool4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineTool4.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineTool4.TabIndex = 17
		'
		'txtMachineOperation4
		'
		Me.txtMachineOperation4.AcceptsReturn = True
		Me.txtMachineOperation4.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineOperation4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineOperation4.Enabled = False
		Me.txtMachineOperation4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineOperation4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineOperation4.Location = New System.Drawing.Point(59, 105)
		Me.txtMachineOperation4.MaxLength = 30
		Me.txtMachineOperation4.Name = "txtMachineOperation4"
		Me.txtMachineOperation4.ReadOnly = True
		Me.txtMachineOperation4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineOperation4.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineOperation4.TabIndex = 16
		'
		'txtMachineDepth5
		'
		Me.txtMachineDepth5.AcceptsReturn = True
		Me.txtMachineDepth5.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDepth5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDepth5.Enabled = False
		Me.txtMachineDepth5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDepth5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDepth5.Location = New System.Drawing.Point(205, 127)
		Me.txtMachineDepth5.MaxLength = 20
		Me.txtMachineDepth5.Name = "txtMachineDepth5"
		Me.txtMachineDepth5.ReadOnly = True
		Me.txtMachineDepth5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDepth5.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDepth5.TabIndex = 24
		'
		'txtMachineDia5
		'
		Me.txtMachineDia5.AcceptsReturn = True
		Me.txtMachineDia5.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDia5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDia5.Enabled = False
		Me.txtMachineDia5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDia5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDia5.Location = New System.Drawing.Point(132, 127)
		Me.txtMachineDia5.MaxLength = 20
		Me.txtMachineDia5.Name = "txtMachineDia5"
		Me.txtMachineDia5.ReadOnly = True
		Me.txtMachineDia5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDia5.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDia5.TabIndex = 23
		'
		'txtMachineTool5
		'
		Me.txtMachineTool5.AcceptsReturn = True
		Me.txtMachineTool5.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineTool5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineTool5.Enabled = False
		Me.txtMachineTool5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineTool5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineTool5.Location = New System.Drawing.Point(278, 127)
		Me.txtMachineTool5.MaxLength = 50
		Me.txtMachineTool5.Name = "txtMachineTool5"
		Me.txtMachineTool5.ReadOnly = True
		Me.txtMachineTool5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineTool5.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineTool5.TabIndex = 22
		'
		'txtMachineOperation5
		'
		Me.txtMachineOperation5.AcceptsReturn = True
		Me.txtMachineOperation5.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineOperation5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineOperation5.Enabled = False
		Me.txtMachineOperation5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineOperation5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineOperation5.Location = New System.Drawing.Point(59, 127)
		Me.txtMachineOperation5.MaxLength = 30
		Me.txtMachineOperation5.Name = "txtMachineOperation5"
		Me.txtMachineOperation5.ReadOnly = True
		Me.txtMachineOperation5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineOperation5.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineOperation5.TabIndex = 21
		'
		'txtMachineDepth6
		'
		Me.txtMachineDepth6.AcceptsReturn = True
		Me.txtMachineDepth6.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDepth6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDepth6.Enabled = False
		Me.txtMachineDepth6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDepth6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDepth6.Location = New System.Drawing.Point(205, 149)
		Me.txtMachineDepth6.MaxLength = 20
		Me.txtMachineDepth6.Name = "txtMachineDepth6"
		Me.txtMachineDepth6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDepth6.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDepth6.TabIndex = 29
		'
		'txtMachineDia6
		'
		Me.txtMachineDia6.AcceptsReturn = True
		Me.txtMachineDia6.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDia6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDia6.Enabled = False
		Me.txtMachineDia6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDia6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDia6.Location = New System.Drawing.Point(132, 149)
		Me.txtMachineDia6.MaxLength = 20
		Me.txtMachineDia6.Name = "txtMachineDia6"
		Me.txtMachineDia6.ReadOnly = True
		Me.txtMachineDia6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDia6.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDia6.TabIndex = 28
		'
		'txtMachineTool6
		'
		Me.txtMachineTool6.AcceptsReturn = True
		Me.txtMachineTool6.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineTool6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineTool6.Enabled = False
		Me.txtMachineTool6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineTool6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineTool6.Location = New System.Drawing.Point(278, 149)
		Me.txtMachineTool6.MaxLength = 50
		Me.txtMachineTool6.Name = "txtMachineTool6"
		Me.txtMachineTool6.ReadOnly = True
		Me.txtMachineTool6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineTool6.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineTool6.TabIndex = 27
		'
		'txtMachineOperation6
		'
		Me.txtMachineOperation6.AcceptsReturn = True
		Me.txtMachineOperation6.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineOperation6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineOperation6.Enabled = False
		Me.txtMachineOperation6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineOperation6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineOperation6.Location = New System.Drawing.Point(59, 149)
		Me.txtMachineOperation6.MaxLength = 30
		Me.txtMachineOperation6.Name = "txtMachineOperation6"
		Me.txtMachineOperation6.ReadOnly = True
		Me.txtMachineOperation6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineOperation6.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineOperation6.TabIndex = 26
		'
		'txtMachineDepth7
		'
		Me.txtMachineDepth7.AcceptsReturn = True
		Me.txtMachineDepth7.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDepth7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDepth7.Enabled = False
		Me.txtMachineDepth7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDepth7.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDepth7.Location = New System.Drawing.Point(205, 171)
		Me.txtMachineDepth7.MaxLength = 20
		Me.txtMachineDepth7.Name = "txtMachineDepth7"
		Me.txtMachineDepth7.ReadOnly = True
		Me.txtMachineDepth7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDepth7.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDepth7.TabIndex = 34
		'
		'txtMachineDia7
		'
		Me.txtMachineDia7.AcceptsReturn = True
		Me.txtMachineDia7.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDia7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDia7.Enabled = False
		Me.txtMachineDia7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDia7.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDia7.Location = New System.Drawing.Point(132, 171)
		Me.txtMachineDia7.MaxLength = 20
		Me.txtMachineDia7.Name = "txtMachineDia7"
		Me.txtMachineDia7.ReadOnly = True
		Me.txtMachineDia7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDia7.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDia7.TabIndex = 33
		'
		'txtMachineTool7
		'
		Me.txtMachineTool7.AcceptsReturn = True
		Me.txtMachineTool7.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineTool7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineTool7.Enabled = False
		Me.txtMachineTool7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineTool7.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineTool7.Location = New System.Drawing.Point(278, 171)
		Me.txtMachineTool7.MaxLength = 50
		Me.txtMachineTool7.Name = "txtMachineTool7"
		Me.txtMachineTool7.ReadOnly = True
		Me.txtMachineTool7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineTool7.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineTool7.TabIndex = 32
		'
		'txtMachineOperation7
		'
		Me.txtMachineOperation7.AcceptsReturn = True
		Me.txtMachineOperation7.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineOperation7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineOperation7.Enabled = False
		Me.txtMachineOperation7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineOperation7.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineOperation7.Location = New System.Drawing.Point(59, 171)
		Me.txtMachineOperation7.MaxLength = 30
		Me.txtMachineOperation7.Name = "txtMachineOperation7"
		Me.txtMachineOperation7.ReadOnly = True
		Me.txtMachineOperation7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineOperation7.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineOperation7.TabIndex = 31
		'
		'txtMachineDia2
		'
		Me.txtMachineDia2.AcceptsReturn = True
		Me.txtMachineDia2.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDia2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDia2.Enabled = False
		Me.txtMachineDia2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDia2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDia2.Location = New System.Drawing.Point(132, 59)
		Me.txtMachineDia2.MaxLength = 20
		Me.txtMachineDia2.Name = "txtMachineDia2"
		Me.txtMachineDia2.ReadOnly = True
		Me.txtMachineDia2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDia2.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDia2.TabIndex = 8
		'
		'txtMachineTool1
		'
		Me.txtMachineTool1.AcceptsReturn = True
		Me.txtMachineTool1.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineTool1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineTool1.Enabled = False
		Me.txtMachineTool1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineTool1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineTool1.Location = New System.Drawing.Point(278, 37)
		Me.txtMachineTool1.MaxLength = 50
		Me.txtMachineTool1.Name = "txtMachineTool1"
		Me.txtMachineTool1.ReadOnly = True
		Me.txtMachineTool1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineTool1.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineTool1.TabIndex = 2
		'
		'txtMachineDepth1
		'
		Me.txtMachineDepth1.AcceptsReturn = True
		Me.txtMachineDepth1.BackColor = System.Drawing.SystemColors.Control
		Me.txtMachineDepth1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMachineDepth1.Enabled = False
		Me.txtMachineDepth1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMachineDepth1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMachineDepth1.Location = New System.Drawing.Point(205, 37)
		Me.txtMachineDepth1.MaxLength = 20
		Me.txtMachineDepth1.Name = "txtMachineDepth1"
		Me.txtMachineDepth1.ReadOnly = True
		Me.txtMachineDepth1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMachineDepth1.Size = New System.Drawing.Size(74, 20)
		Me.txtMachineDepth1.TabIndex = 4
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(5, 20)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(48, 13)
		Me.Label13.TabIndex = 68
		Me.Label13.Text = "Location"
		'
		'Label34
		'
		Me.Label34.AutoSize = True
		Me.Label34.BackColor = System.Drawing.SystemColors.Control
		Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label34.Location = New System.Drawing.Point(278, 20)
		Me.Label34.Name = "Label34"
		Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label34.Size = New System.Drawing.Size(49, 13)
		Me.Label34.TabIndex = 67
		Me.Label34.Text = "Remarks"
		'
		'Label35
		'
		Me.Label35.AutoSize = True
		Me.Label35.BackColor = System.Drawing.SystemColors.Control
		Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label35.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label35.Location = New System.Drawing.Point(59, 20)
		Me.Label35.Name = "Label35"
		Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label35.Size = New System.Drawing.Size(53, 13)
		Me.Label35.TabIndex = 66
		Me.Label35.Text = "Operation"
		'
		'Label37
		'
		Me.Label37.AutoSize = True
		Me.Label37.BackColor = System.Drawing.SystemColors.Control
		Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label37.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label37.Location = New System.Drawing.Point(132, 20)
		Me.Label37.Name = "Label37"
		Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label37.Size = New System.Drawing.Size(49, 13)
		Me.Label37.TabIndex = 65
		Me.Label37.Text = "Diameter"
		'
		'Label39
		'
		Me.Label39.AutoSize = True
		Me.Label39.BackColor = System.Drawing.SystemColors.Control
		Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label39.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label39.Location = New System.Drawing.Point(205, 20)
		Me.Label39.Name = "Label39"
		Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label39.Size = New System.Drawing.Size(36, 13)
		Me.Label39.TabIndex = 64
		Me.Label39.Text = "Depth"
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(558, 216)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(60, 25)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(624, 216)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(60, 25)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'fDrillSize
		'
		Me.fDrillSize.BackColor = System.Drawing.SystemColors.Control
		Me.fDrillSize.Controls.Add(Me.depthToTipCheckBox)
		Me.fDrillSize.Controls.Add(Me.TextMSOperation)
		Me.fDrillSize.Controls.Add(Me.TextMSDia)
		Me.fDrillSize.Controls.Add(Me.TextMSToolName)
		Me.fDrillSize.Controls.Add(Me.TextMSDepth)
		Me.fDrillSize.Controls.Add(Me.Label4)
		Me.fDrillSize.Controls.Add(Me.CheckFlatBottomDrill)
		Me.fDrillSize.Controls.Add(Me.TextDia)
		Me.fDrillSize.Controls.Add(Me.TextDepth)
		Me.fDrillSize.Controls.Add(Me.TextAngle)
		Me.fDrillSize.Controls.Add(Me.cmdDrillTool)
		Me.fDrillSize.Controls.Add(Me.lblCurrentDia)
		Me.fDrillSize.Controls.Add(Me.Label14)
		Me.fDrillSize.Controls.Add(Me.lblGr8Val)
		Me.fDrillSize.Controls.Add(Me.lblLessValue)
		Me.fDrillSize.Controls.Add(Me.lblMaxDia)
		Me.fDrillSize.Controls.Add(Me.Label10)
		Me.fDrillSize.Controls.Add(Me.Label11)
		Me.fDrillSize.Controls.Add(Me.Label12)
		Me.fDrillSize.Controls.Add(Me.Label2)
		Me.fDrillSize.Controls.Add(Me.lblDrillDepth)
		Me.fDrillSize.Controls.Add(Me.ToolTipAngle)
		Me.fDrillSize.Controls.Add(Me.Label5)
		Me.fDrillSize.Controls.Add(Me.Label6)
		Me.fDrillSize.Controls.Add(Me.lblLess)
		Me.fDrillSize.Controls.Add(Me.lblGr8)
		Me.fDrillSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fDrillSize.Location = New System.Drawing.Point(6, 7)
		Me.fDrillSize.Name = "fDrillSize"
		Me.fDrillSize.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fDrillSize.Size = New System.Drawing.Size(310, 200)
		Me.fDrillSize.TabIndex = 2
		Me.fDrillSize.TabStop = False
		Me.fDrillSize.Text = "Drill Size"
		'
		'depthToTipCheckBox
		'
		Me.depthToTipCheckBox.AutoSize = True
		Me.depthToTipCheckBox.Location = New System.Drawing.Point(87, 103)
		Me.depthToTipCheckBox.Name = "depthToTipCheckBox"
		Me.depthToTipCheckBox.Size = New System.Drawing.Size(85, 17)
		Me.depthToTipCheckBox.TabIndex = 70
		Me.depthToTipCheckBox.Text = "Depth to Tip"
		Me.depthToTipCheckBox.UseVisualStyleBackColor = True
		'
		'TextMSOperation
		'
		Me.TextMSOperation.AcceptsReturn = True
		Me.TextMSOperation.BackColor = System.Drawing.SystemColors.Window
		Me.TextMSOperation.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextMSOperation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TextMSOperation.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextMSOperation.Location = New System.Drawing.Point(14, 172)
		Me.TextMSOperation.MaxLength = 30
		Me.TextMSOperation.Name = "TextMSOperation"
		Me.TextMSOperation.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextMSOperation.Size = New System.Drawing.Size(74, 20)
		Me.TextMSOperation.TabIndex = 5
		Me.TextMSOperation.Text = "DRILL"
		'
		'TextMSDia
		'
		Me.TextMSDia.AcceptsReturn = True
		Me.TextMSDia.BackColor = System.Drawing.SystemColors.Window
		Me.TextMSDia.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextMSDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TextMSDia.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextMSDia.Location = New System.Drawing.Point(87, 172)
		Me.TextMSDia.MaxLength = 20
		Me.TextMSDia.Name = "TextMSDia"
		Me.TextMSDia.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextMSDia.Size = New System.Drawing.Size(74, 20)
		Me.TextMSDia.TabIndex = 7
		'
		'TextMSToolName
		'
		Me.TextMSToolName.AcceptsReturn = True
		Me.TextMSToolName.BackColor = System.Drawing.SystemColors.Window
		Me.TextMSToolName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextMSToolName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TextMSToolName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextMSToolName.Location = New System.Drawing.Point(232, 172)
		Me.TextMSToolName.MaxLength = 50
		Me.TextMSToolName.Name = "TextMSToolName"
		Me.TextMSToolName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextMSToolName.Size = New System.Drawing.Size(74, 20)
		Me.TextMSToolName.TabIndex = 6
		'
		'TextMSDepth
		'
		Me.TextMSDepth.AcceptsReturn = True
		Me.TextMSDepth.BackColor = System.Drawing.SystemColors.Window
		Me.TextMSDepth.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextMSDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TextMSDepth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextMSDepth.Location = New System.Drawing.Point(159, 172)
		Me.TextMSDepth.MaxLength = 20
		Me.TextMSDepth.Name = "TextMSDepth"
		Me.TextMSDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextMSDepth.Size = New System.Drawing.Size(74, 20)
		Me.TextMSDepth.TabIndex = 8
		'
		'CheckFlatBottomDrill
		'
		Me.CheckFlatBottomDrill.AutoSize = True
		Me.CheckFlatBottomDrill.BackColor = System.Drawing.SystemColors.Control
		Me.CheckFlatBottomDrill.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckFlatBottomDrill.Enabled = False
		Me.CheckFlatBottomDrill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CheckFlatBottomDrill.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckFlatBottomDrill.Location = New System.Drawing.Point(204, 131)
		Me.CheckFlatBottomDrill.Name = "CheckFlatBottomDrill"
		Me.CheckFlatBottomDrill.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckFlatBottomDrill.Size = New System.Drawing.Size(99, 17)
		Me.CheckFlatBottomDrill.TabIndex = 9
		Me.CheckFlatBottomDrill.Text = "Flat Bottom Drill"
		Me.CheckFlatBottomDrill.UseVisualStyleBackColor = False
		'
		'TextDia
		'
		Me.TextDia.AcceptsReturn = True
		Me.TextDia.BackColor = System.Drawing.SystemColors.Window
		Me.TextDia.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TextDia.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextDia.Location = New System.Drawing.Point(87, 45)
		Me.TextDia.MaxLength = 7
		Me.TextDia.Name = "TextDia"
		Me.TextDia.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextDia.Size = New System.Drawing.Size(55, 20)
		Me.TextDia.TabIndex = 1
		'
		'TextDepth
		'
		Me.TextDepth.AcceptsReturn = True
		Me.TextDepth.BackColor = System.Drawing.SystemColors.Control
		Me.TextDepth.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextDepth.Enabled = False
		Me.TextDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TextDepth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextDepth.Location = New System.Drawing.Point(87, 77)
		Me.TextDepth.MaxLength = 7
		Me.TextDepth.Name = "TextDepth"
		Me.TextDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextDepth.Size = New System.Drawing.Size(55, 20)
		Me.TextDepth.TabIndex = 3
		'
		'TextAngle
		'
		Me.TextAngle.AcceptsReturn = True
		Me.TextAngle.BackColor = System.Drawing.SystemColors.Control
		Me.TextAngle.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TextAngle.Enabled = False
		Me.TextAngle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TextAngle.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TextAngle.Location = New System.Drawing.Point(87, 129)
		Me.TextAngle.MaxLength = 5
		Me.TextAngle.Name = "TextAngle"
		Me.TextAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TextAngle.Size = New System.Drawing.Size(55, 20)
		Me.TextAngle.TabIndex = 4
		Me.TextAngle.Tag = "59"
		Me.TextAngle.Text = "59"
		'
		'lblCurrentDia
		'
		Me.lblCurrentDia.AutoSize = True
		Me.lblCurrentDia.BackColor = System.Drawing.SystemColors.Control
		Me.lblCurrentDia.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCurrentDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCurrentDia.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCurrentDia.Location = New System.Drawing.Point(137, 20)
		Me.lblCurrentDia.Name = "lblCurrentDia"
		Me.lblCurrentDia.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCurrentDia.Size = New System.Drawing.Size(0, 13)
		Me.lblCurrentDia.TabIndex = 0
		'
		'Label14
		'
		Me.Label14.AutoSize = True
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label14.Location = New System.Drawing.Point(12, 19)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(118, 13)
		Me.Label14.TabIndex = 69
		Me.Label14.Text = "Current Drill Diameter = "
		'
		'lblGr8Val
		'
		Me.lblGr8Val.AutoSize = True
		Me.lblGr8Val.BackColor = System.Drawing.SystemColors.Control
		Me.lblGr8Val.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblGr8Val.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblGr8Val.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblGr8Val.Location = New System.Drawing.Point(167, 88)
		Me.lblGr8Val.Name = "lblGr8Val"
		Me.lblGr8Val.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblGr8Val.Size = New System.Drawing.Size(34, 13)
		Me.lblGr8Val.TabIndex = 62
		Me.lblGr8Val.Text = "0.000"
		Me.lblGr8Val.Visible = False
		'
		'lblLessValue
		'
		Me.lblLessValue.AutoSize = True
		Me.lblLessValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblLessValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLessValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLessValue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLessValue.Location = New System.Drawing.Point(167, 71)
		Me.lblLessValue.Name = "lblLessValue"
		Me.lblLessValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLessValue.Size = New System.Drawing.Size(34, 13)
		Me.lblLessValue.TabIndex = 61
		Me.lblLessValue.Text = "0.000"
		Me.lblLessValue.Visible = False
		'
		'lblMaxDia
		'
		Me.lblMaxDia.AutoSize = True
		Me.lblMaxDia.BackColor = System.Drawing.SystemColors.Control
		Me.lblMaxDia.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMaxDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMaxDia.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMaxDia.Location = New System.Drawing.Point(184, 48)
		Me.lblMaxDia.Name = "lblMaxDia"
		Me.lblMaxDia.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMaxDia.Size = New System.Drawing.Size(34, 13)
		Me.lblMaxDia.TabIndex = 59
		Me.lblMaxDia.Text = "0.000"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(241, 158)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(49, 13)
		Me.Label4.TabIndex = 58
		Me.Label4.Text = "Remarks"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(23, 158)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(53, 13)
		Me.Label10.TabIndex = 57
		Me.Label10.Text = "Operation"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(100, 158)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(49, 13)
		Me.Label11.TabIndex = 56
		Me.Label11.Text = "Diameter"
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label12.Location = New System.Drawing.Point(180, 158)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(36, 13)
		Me.Label12.TabIndex = 55
		Me.Label12.Text = "Depth"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(12, 48)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(69, 13)
		Me.Label2.TabIndex = 54
		Me.Label2.Text = "Drill Diameter"
		'
		'lblDrillDepth
		'
		Me.lblDrillDepth.AutoSize = True
		Me.lblDrillDepth.BackColor = System.Drawing.SystemColors.Control
		Me.lblDrillDepth.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDrillDepth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDrillDepth.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDrillDepth.Location = New System.Drawing.Point(12, 80)
		Me.lblDrillDepth.Name = "lblDrillDepth"
		Me.lblDrillDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDrillDepth.Size = New System.Drawing.Size(56, 13)
		Me.lblDrillDepth.TabIndex = 53
		Me.lblDrillDepth.Text = "Drill Depth"
		'
		'ToolTipAngle
		'
		Me.ToolTipAngle.AutoSize = True
		Me.ToolTipAngle.BackColor = System.Drawing.SystemColors.Control
		Me.ToolTipAngle.Cursor = System.Windows.Forms.Cursors.Default
		Me.ToolTipAngle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ToolTipAngle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ToolTipAngle.Location = New System.Drawing.Point(12, 131)
		Me.ToolTipAngle.Name = "ToolTipAngle"
		Me.ToolTipAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ToolTipAngle.Size = New System.Drawing.Size(34, 13)
		Me.ToolTipAngle.TabIndex = 52
		Me.ToolTipAngle.Text = "Angle"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(146, 132)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(47, 13)
		Me.Label5.TabIndex = 51
		Me.Label5.Text = "Degrees"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(166, 48)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(13, 13)
		Me.Label6.TabIndex = 50
		Me.Label6.Text = "<"
		'
		'lblLess
		'
		Me.lblLess.AutoSize = True
		Me.lblLess.BackColor = System.Drawing.SystemColors.Control
		Me.lblLess.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLess.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLess.Location = New System.Drawing.Point(149, 71)
		Me.lblLess.Name = "lblLess"
		Me.lblLess.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLess.Size = New System.Drawing.Size(13, 13)
		Me.lblLess.TabIndex = 48
		Me.lblLess.Text = "<"
		Me.lblLess.Visible = False
		'
		'lblGr8
		'
		Me.lblGr8.AutoSize = True
		Me.lblGr8.BackColor = System.Drawing.SystemColors.Control
		Me.lblGr8.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblGr8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblGr8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblGr8.Location = New System.Drawing.Point(149, 88)
		Me.lblGr8.Name = "lblGr8"
		Me.lblGr8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblGr8.Size = New System.Drawing.Size(13, 13)
		Me.lblGr8.TabIndex = 47
		Me.lblGr8.Text = ">"
		Me.lblGr8.Visible = False
		'
		'frmAddDrill
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(690, 254)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.fDrillSize)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAddDrill"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Add Drill"
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.fDrillSize.ResumeLayout(False)
		Me.fDrillSize.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

End Class

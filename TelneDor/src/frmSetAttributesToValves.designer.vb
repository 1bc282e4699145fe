Partial Class frmSetAttributesToValves
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetAttributesToValves))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.TabValveTypes = New System.Windows.Forms.TabControl
        Me.TabValvesType = New System.Windows.Forms.TabPage
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.PictCVAxis = New System.Windows.Forms.PictureBox
        Me.PictCVBottomFace = New System.Windows.Forms.PictureBox
        Me.PictCVTopFace = New System.Windows.Forms.PictureBox
        Me.Option1 = New System.Windows.Forms.RadioButton
        Me.cmdCVAxis = New System.Windows.Forms.RadioButton
        Me.cmdCVBottomFace = New System.Windows.Forms.RadioButton
        Me.cmdCVTopFace = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Option2 = New System.Windows.Forms.RadioButton
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.PictPatSecondAxis = New System.Windows.Forms.PictureBox
        Me.PictPatFirstAxis = New System.Windows.Forms.PictureBox
        Me.PictPatBottomFace = New System.Windows.Forms.PictureBox
        Me.PictPatTopFace = New System.Windows.Forms.PictureBox
        Me.cmdPatSecondAxis = New System.Windows.Forms.RadioButton
        Me.cmdPatTopFace = New System.Windows.Forms.RadioButton
        Me.cmdPatBottomFace = New System.Windows.Forms.RadioButton
        Me.cmdPatFirstAxis = New System.Windows.Forms.RadioButton
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Button3 = New System.Windows.Forms.Button
        Me.Option3 = New System.Windows.Forms.RadioButton
        Me.Button4 = New System.Windows.Forms.Button
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me.PickPBottamFace = New System.Windows.Forms.PictureBox
        Me.PictKPEdge = New System.Windows.Forms.PictureBox
        Me.cmdPlugBottomFace = New System.Windows.Forms.RadioButton
        Me.cmdKPBottomEdge = New System.Windows.Forms.RadioButton
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblBottomEdge = New System.Windows.Forms.Label
        Me.TabOrificePlug = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.RbISOrifice = New System.Windows.Forms.RadioButton
        Me.PctOrificeDisc = New System.Windows.Forms.PictureBox
        Me.PctOrificePlug = New System.Windows.Forms.PictureBox
        Me.RbIsOrificeDisc = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PickOrificeBottamFace = New System.Windows.Forms.PictureBox
        Me.PictOrificeEdge = New System.Windows.Forms.PictureBox
        Me.cmdOrificeBottomFace = New System.Windows.Forms.RadioButton
        Me.cmdOrificeBottomEdge = New System.Windows.Forms.RadioButton
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdSetAttributes = New System.Windows.Forms.Button
        Me.TabValveTypes.SuspendLayout()
        Me.TabValvesType.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.PictCVAxis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictCVBottomFace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictCVTopFace, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        CType(Me.PictPatSecondAxis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictPatFirstAxis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictPatBottomFace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictPatTopFace, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.Frame4.SuspendLayout()
        CType(Me.PickPBottamFace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictKPEdge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabOrificePlug.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PctOrificeDisc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PctOrificePlug, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PickOrificeBottamFace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictOrificeEdge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(189, 245)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(60, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(255, 245)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(60, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'TabValveTypes
        '
        Me.TabValveTypes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabValveTypes.Controls.Add(Me.TabValvesType)
        Me.TabValveTypes.Controls.Add(Me.TabPage2)
        Me.TabValveTypes.Controls.Add(Me.TabPage1)
        Me.TabValveTypes.Controls.Add(Me.TabOrificePlug)
        Me.TabValveTypes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabValveTypes.Location = New System.Drawing.Point(8, 8)
        Me.TabValveTypes.Name = "TabValveTypes"
        Me.TabValveTypes.SelectedIndex = 0
        Me.TabValveTypes.Size = New System.Drawing.Size(307, 189)
        Me.TabValveTypes.TabIndex = 0
        '
        'TabValvesType
        '
        Me.TabValvesType.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.TabValvesType.Controls.Add(Me.Frame2)
        Me.TabValvesType.Location = New System.Drawing.Point(4, 22)
        Me.TabValvesType.Name = "TabValvesType"
        Me.TabValvesType.Padding = New System.Windows.Forms.Padding(3)
        Me.TabValvesType.Size = New System.Drawing.Size(299, 163)
        Me.TabValvesType.TabIndex = 0
        Me.TabValvesType.Text = "Cartridge Valve"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Frame2.Controls.Add(Me.PictCVAxis)
        Me.Frame2.Controls.Add(Me.PictCVBottomFace)
        Me.Frame2.Controls.Add(Me.PictCVTopFace)
        Me.Frame2.Controls.Add(Me.Option1)
        Me.Frame2.Controls.Add(Me.cmdCVAxis)
        Me.Frame2.Controls.Add(Me.cmdCVBottomFace)
        Me.Frame2.Controls.Add(Me.cmdCVTopFace)
        Me.Frame2.Controls.Add(Me.Label3)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.Location = New System.Drawing.Point(5, 5)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(174, 136)
        Me.Frame2.TabIndex = 0
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Select"
        '
        'PictCVAxis
        '
        Me.PictCVAxis.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictCVAxis.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictCVAxis.Location = New System.Drawing.Point(143, 98)
        Me.PictCVAxis.Name = "PictCVAxis"
        Me.PictCVAxis.Size = New System.Drawing.Size(16, 16)
        Me.PictCVAxis.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictCVAxis.TabIndex = 26
        Me.PictCVAxis.TabStop = False
        Me.PictCVAxis.Visible = False
        '
        'PictCVBottomFace
        '
        Me.PictCVBottomFace.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictCVBottomFace.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictCVBottomFace.Location = New System.Drawing.Point(143, 65)
        Me.PictCVBottomFace.Name = "PictCVBottomFace"
        Me.PictCVBottomFace.Size = New System.Drawing.Size(16, 16)
        Me.PictCVBottomFace.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictCVBottomFace.TabIndex = 25
        Me.PictCVBottomFace.TabStop = False
        Me.PictCVBottomFace.Visible = False
        '
        'PictCVTopFace
        '
        Me.PictCVTopFace.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictCVTopFace.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictCVTopFace.Location = New System.Drawing.Point(143, 29)
        Me.PictCVTopFace.Name = "PictCVTopFace"
        Me.PictCVTopFace.Size = New System.Drawing.Size(16, 16)
        Me.PictCVTopFace.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictCVTopFace.TabIndex = 24
        Me.PictCVTopFace.TabStop = False
        Me.PictCVTopFace.Visible = False
        '
        'Option1
        '
        Me.Option1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option1.Location = New System.Drawing.Point(196, 113)
        Me.Option1.Name = "Option1"
        Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option1.Size = New System.Drawing.Size(41, 17)
        Me.Option1.TabIndex = 23
        Me.Option1.TabStop = True
        Me.Option1.UseVisualStyleBackColor = False
        Me.Option1.Visible = False
        '
        'cmdCVAxis
        '
        Me.cmdCVAxis.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdCVAxis.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCVAxis.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCVAxis.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCVAxis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCVAxis.Image = CType(resources.GetObject("cmdCVAxis.Image"), System.Drawing.Image)
        Me.cmdCVAxis.Location = New System.Drawing.Point(8, 94)
        Me.cmdCVAxis.Name = "cmdCVAxis"
        Me.cmdCVAxis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCVAxis.Size = New System.Drawing.Size(28, 27)
        Me.cmdCVAxis.TabIndex = 2
        Me.cmdCVAxis.TabStop = True
        Me.cmdCVAxis.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCVAxis.UseVisualStyleBackColor = True
        '
        'cmdCVBottomFace
        '
        Me.cmdCVBottomFace.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdCVBottomFace.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCVBottomFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCVBottomFace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCVBottomFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCVBottomFace.Image = CType(resources.GetObject("cmdCVBottomFace.Image"), System.Drawing.Image)
        Me.cmdCVBottomFace.Location = New System.Drawing.Point(8, 58)
        Me.cmdCVBottomFace.Name = "cmdCVBottomFace"
        Me.cmdCVBottomFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCVBottomFace.Size = New System.Drawing.Size(28, 27)
        Me.cmdCVBottomFace.TabIndex = 1
        Me.cmdCVBottomFace.TabStop = True
        Me.cmdCVBottomFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCVBottomFace.UseVisualStyleBackColor = True
        '
        'cmdCVTopFace
        '
        Me.cmdCVTopFace.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdCVTopFace.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCVTopFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCVTopFace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCVTopFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCVTopFace.Image = CType(resources.GetObject("cmdCVTopFace.Image"), System.Drawing.Image)
        Me.cmdCVTopFace.Location = New System.Drawing.Point(8, 22)
        Me.cmdCVTopFace.Name = "cmdCVTopFace"
        Me.cmdCVTopFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCVTopFace.Size = New System.Drawing.Size(28, 27)
        Me.cmdCVTopFace.TabIndex = 0
        Me.cmdCVTopFace.TabStop = True
        Me.cmdCVTopFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCVTopFace.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(42, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(29, 14)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Axis"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(42, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(67, 14)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Bottom Face"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(42, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(51, 14)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Top Face"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.TabPage2.Controls.Add(Me.Option2)
        Me.TabPage2.Controls.Add(Me.Button1)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Controls.Add(Me.Frame3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(299, 163)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Valve Pattern"
        '
        'Option2
        '
        Me.Option2.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Option2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option2.Location = New System.Drawing.Point(201, 125)
        Me.Option2.Name = "Option2"
        Me.Option2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option2.Size = New System.Drawing.Size(17, 17)
        Me.Option2.TabIndex = 24
        Me.Option2.TabStop = True
        Me.Option2.UseVisualStyleBackColor = False
        Me.Option2.Visible = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(5, 165)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(120, 25)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Delete Constraints"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Location = New System.Drawing.Point(130, 165)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(120, 25)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Set Constraints"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Frame3.Controls.Add(Me.PictPatSecondAxis)
        Me.Frame3.Controls.Add(Me.PictPatFirstAxis)
        Me.Frame3.Controls.Add(Me.PictPatBottomFace)
        Me.Frame3.Controls.Add(Me.PictPatTopFace)
        Me.Frame3.Controls.Add(Me.cmdPatSecondAxis)
        Me.Frame3.Controls.Add(Me.cmdPatTopFace)
        Me.Frame3.Controls.Add(Me.cmdPatBottomFace)
        Me.Frame3.Controls.Add(Me.cmdPatFirstAxis)
        Me.Frame3.Controls.Add(Me.Label7)
        Me.Frame3.Controls.Add(Me.Label6)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.Location = New System.Drawing.Point(5, 5)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(174, 151)
        Me.Frame3.TabIndex = 0
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Select "
        '
        'PictPatSecondAxis
        '
        Me.PictPatSecondAxis.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictPatSecondAxis.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictPatSecondAxis.Location = New System.Drawing.Point(143, 119)
        Me.PictPatSecondAxis.Name = "PictPatSecondAxis"
        Me.PictPatSecondAxis.Size = New System.Drawing.Size(16, 16)
        Me.PictPatSecondAxis.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictPatSecondAxis.TabIndex = 24
        Me.PictPatSecondAxis.TabStop = False
        Me.PictPatSecondAxis.Visible = False
        '
        'PictPatFirstAxis
        '
        Me.PictPatFirstAxis.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictPatFirstAxis.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictPatFirstAxis.Location = New System.Drawing.Point(143, 85)
        Me.PictPatFirstAxis.Name = "PictPatFirstAxis"
        Me.PictPatFirstAxis.Size = New System.Drawing.Size(16, 16)
        Me.PictPatFirstAxis.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictPatFirstAxis.TabIndex = 23
        Me.PictPatFirstAxis.TabStop = False
        Me.PictPatFirstAxis.Visible = False
        '
        'PictPatBottomFace
        '
        Me.PictPatBottomFace.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictPatBottomFace.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictPatBottomFace.Location = New System.Drawing.Point(143, 55)
        Me.PictPatBottomFace.Name = "PictPatBottomFace"
        Me.PictPatBottomFace.Size = New System.Drawing.Size(16, 16)
        Me.PictPatBottomFace.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictPatBottomFace.TabIndex = 22
        Me.PictPatBottomFace.TabStop = False
        Me.PictPatBottomFace.Visible = False
        '
        'PictPatTopFace
        '
        Me.PictPatTopFace.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictPatTopFace.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictPatTopFace.Location = New System.Drawing.Point(143, 22)
        Me.PictPatTopFace.Name = "PictPatTopFace"
        Me.PictPatTopFace.Size = New System.Drawing.Size(16, 16)
        Me.PictPatTopFace.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictPatTopFace.TabIndex = 20
        Me.PictPatTopFace.TabStop = False
        Me.PictPatTopFace.Visible = False
        '
        'cmdPatSecondAxis
        '
        Me.cmdPatSecondAxis.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdPatSecondAxis.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPatSecondAxis.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPatSecondAxis.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPatSecondAxis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPatSecondAxis.Image = CType(resources.GetObject("cmdPatSecondAxis.Image"), System.Drawing.Image)
        Me.cmdPatSecondAxis.Location = New System.Drawing.Point(8, 113)
        Me.cmdPatSecondAxis.Name = "cmdPatSecondAxis"
        Me.cmdPatSecondAxis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPatSecondAxis.Size = New System.Drawing.Size(28, 27)
        Me.cmdPatSecondAxis.TabIndex = 3
        Me.cmdPatSecondAxis.TabStop = True
        Me.cmdPatSecondAxis.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPatSecondAxis.UseVisualStyleBackColor = True
        '
        'cmdPatTopFace
        '
        Me.cmdPatTopFace.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdPatTopFace.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPatTopFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPatTopFace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPatTopFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPatTopFace.Image = CType(resources.GetObject("cmdPatTopFace.Image"), System.Drawing.Image)
        Me.cmdPatTopFace.Location = New System.Drawing.Point(8, 18)
        Me.cmdPatTopFace.Name = "cmdPatTopFace"
        Me.cmdPatTopFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPatTopFace.Size = New System.Drawing.Size(28, 27)
        Me.cmdPatTopFace.TabIndex = 0
        Me.cmdPatTopFace.TabStop = True
        Me.cmdPatTopFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPatTopFace.UseVisualStyleBackColor = True
        '
        'cmdPatBottomFace
        '
        Me.cmdPatBottomFace.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdPatBottomFace.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPatBottomFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPatBottomFace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPatBottomFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPatBottomFace.Image = CType(resources.GetObject("cmdPatBottomFace.Image"), System.Drawing.Image)
        Me.cmdPatBottomFace.Location = New System.Drawing.Point(8, 49)
        Me.cmdPatBottomFace.Name = "cmdPatBottomFace"
        Me.cmdPatBottomFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPatBottomFace.Size = New System.Drawing.Size(28, 27)
        Me.cmdPatBottomFace.TabIndex = 1
        Me.cmdPatBottomFace.TabStop = True
        Me.cmdPatBottomFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPatBottomFace.UseVisualStyleBackColor = True
        '
        'cmdPatFirstAxis
        '
        Me.cmdPatFirstAxis.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdPatFirstAxis.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPatFirstAxis.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPatFirstAxis.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPatFirstAxis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPatFirstAxis.Image = CType(resources.GetObject("cmdPatFirstAxis.Image"), System.Drawing.Image)
        Me.cmdPatFirstAxis.Location = New System.Drawing.Point(8, 81)
        Me.cmdPatFirstAxis.Name = "cmdPatFirstAxis"
        Me.cmdPatFirstAxis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPatFirstAxis.Size = New System.Drawing.Size(28, 27)
        Me.cmdPatFirstAxis.TabIndex = 2
        Me.cmdPatFirstAxis.TabStop = True
        Me.cmdPatFirstAxis.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPatFirstAxis.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(40, 119)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(68, 14)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Second Axis"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(40, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(51, 14)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Top Face"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(40, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(67, 14)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Bottom Face"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(40, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(52, 14)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "First Axis"
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.Option3)
        Me.TabPage1.Controls.Add(Me.Button4)
        Me.TabPage1.Controls.Add(Me.Frame4)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(299, 163)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "Expander Plug"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Location = New System.Drawing.Point(5, 165)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(120, 25)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = "Delete Constraints"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Option3
        '
        Me.Option3.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Option3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option3.Location = New System.Drawing.Point(183, 118)
        Me.Option3.Name = "Option3"
        Me.Option3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option3.Size = New System.Drawing.Size(41, 17)
        Me.Option3.TabIndex = 25
        Me.Option3.TabStop = True
        Me.Option3.UseVisualStyleBackColor = False
        Me.Option3.Visible = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Location = New System.Drawing.Point(130, 165)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button4.Size = New System.Drawing.Size(120, 25)
        Me.Button4.TabIndex = 2
        Me.Button4.Text = "Set Constraints"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Frame4.Controls.Add(Me.PickPBottamFace)
        Me.Frame4.Controls.Add(Me.PictKPEdge)
        Me.Frame4.Controls.Add(Me.cmdPlugBottomFace)
        Me.Frame4.Controls.Add(Me.cmdKPBottomEdge)
        Me.Frame4.Controls.Add(Me.Label8)
        Me.Frame4.Controls.Add(Me.lblBottomEdge)
        Me.Frame4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame4.Location = New System.Drawing.Point(5, 5)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(174, 97)
        Me.Frame4.TabIndex = 0
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Select "
        '
        'PickPBottamFace
        '
        Me.PickPBottamFace.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PickPBottamFace.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PickPBottamFace.Location = New System.Drawing.Point(143, 64)
        Me.PickPBottamFace.Name = "PickPBottamFace"
        Me.PickPBottamFace.Size = New System.Drawing.Size(16, 16)
        Me.PickPBottamFace.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PickPBottamFace.TabIndex = 33
        Me.PickPBottamFace.TabStop = False
        Me.PickPBottamFace.Visible = False
        '
        'PictKPEdge
        '
        Me.PictKPEdge.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictKPEdge.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictKPEdge.Location = New System.Drawing.Point(143, 28)
        Me.PictKPEdge.Name = "PictKPEdge"
        Me.PictKPEdge.Size = New System.Drawing.Size(16, 16)
        Me.PictKPEdge.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictKPEdge.TabIndex = 32
        Me.PictKPEdge.TabStop = False
        Me.PictKPEdge.Visible = False
        '
        'cmdPlugBottomFace
        '
        Me.cmdPlugBottomFace.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdPlugBottomFace.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPlugBottomFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPlugBottomFace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPlugBottomFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPlugBottomFace.Image = CType(resources.GetObject("cmdPlugBottomFace.Image"), System.Drawing.Image)
        Me.cmdPlugBottomFace.Location = New System.Drawing.Point(8, 58)
        Me.cmdPlugBottomFace.Name = "cmdPlugBottomFace"
        Me.cmdPlugBottomFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPlugBottomFace.Size = New System.Drawing.Size(28, 27)
        Me.cmdPlugBottomFace.TabIndex = 1
        Me.cmdPlugBottomFace.TabStop = True
        Me.cmdPlugBottomFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdPlugBottomFace.UseVisualStyleBackColor = True
        '
        'cmdKPBottomEdge
        '
        Me.cmdKPBottomEdge.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdKPBottomEdge.BackColor = System.Drawing.SystemColors.Control
        Me.cmdKPBottomEdge.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdKPBottomEdge.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKPBottomEdge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdKPBottomEdge.Image = CType(resources.GetObject("cmdKPBottomEdge.Image"), System.Drawing.Image)
        Me.cmdKPBottomEdge.Location = New System.Drawing.Point(8, 22)
        Me.cmdKPBottomEdge.Name = "cmdKPBottomEdge"
        Me.cmdKPBottomEdge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdKPBottomEdge.Size = New System.Drawing.Size(28, 27)
        Me.cmdKPBottomEdge.TabIndex = 0
        Me.cmdKPBottomEdge.TabStop = True
        Me.cmdKPBottomEdge.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdKPBottomEdge.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(44, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(67, 14)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "Bottom Face"
        '
        'lblBottomEdge
        '
        Me.lblBottomEdge.AutoSize = True
        Me.lblBottomEdge.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblBottomEdge.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBottomEdge.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBottomEdge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBottomEdge.Location = New System.Drawing.Point(44, 28)
        Me.lblBottomEdge.Name = "lblBottomEdge"
        Me.lblBottomEdge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBottomEdge.Size = New System.Drawing.Size(67, 14)
        Me.lblBottomEdge.TabIndex = 22
        Me.lblBottomEdge.Text = "Bottom Edge"
        '
        'TabOrificePlug
        '
        Me.TabOrificePlug.Controls.Add(Me.GroupBox2)
        Me.TabOrificePlug.Controls.Add(Me.GroupBox1)
        Me.TabOrificePlug.Location = New System.Drawing.Point(4, 22)
        Me.TabOrificePlug.Name = "TabOrificePlug"
        Me.TabOrificePlug.Padding = New System.Windows.Forms.Padding(3)
        Me.TabOrificePlug.Size = New System.Drawing.Size(299, 163)
        Me.TabOrificePlug.TabIndex = 3
        Me.TabOrificePlug.Text = "Orifice "
        Me.TabOrificePlug.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Panel1)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(234, 50)
        Me.GroupBox2.TabIndex = 37
        Me.GroupBox2.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.RbISOrifice)
        Me.Panel1.Controls.Add(Me.PctOrificeDisc)
        Me.Panel1.Controls.Add(Me.PctOrificePlug)
        Me.Panel1.Controls.Add(Me.RbIsOrificeDisc)
        Me.Panel1.Location = New System.Drawing.Point(6, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(223, 42)
        Me.Panel1.TabIndex = 36
        '
        'RbISOrifice
        '
        Me.RbISOrifice.AutoSize = True
        Me.RbISOrifice.Checked = True
        Me.RbISOrifice.Location = New System.Drawing.Point(3, 12)
        Me.RbISOrifice.Name = "RbISOrifice"
        Me.RbISOrifice.Size = New System.Drawing.Size(46, 17)
        Me.RbISOrifice.TabIndex = 34
        Me.RbISOrifice.TabStop = True
        Me.RbISOrifice.Text = "Plug"
        Me.RbISOrifice.UseVisualStyleBackColor = True
        '
        'PctOrificeDisc
        '
        Me.PctOrificeDisc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PctOrificeDisc.BackgroundImage = CType(resources.GetObject("PctOrificeDisc.BackgroundImage"), System.Drawing.Image)
        Me.PctOrificeDisc.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PctOrificeDisc.Location = New System.Drawing.Point(172, 6)
        Me.PctOrificeDisc.Name = "PctOrificeDisc"
        Me.PctOrificeDisc.Size = New System.Drawing.Size(32, 32)
        Me.PctOrificeDisc.TabIndex = 37
        Me.PctOrificeDisc.TabStop = False
        '
        'PctOrificePlug
        '
        Me.PctOrificePlug.BackgroundImage = CType(resources.GetObject("PctOrificePlug.BackgroundImage"), System.Drawing.Image)
        Me.PctOrificePlug.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PctOrificePlug.Location = New System.Drawing.Point(48, 5)
        Me.PctOrificePlug.Name = "PctOrificePlug"
        Me.PctOrificePlug.Size = New System.Drawing.Size(32, 32)
        Me.PctOrificePlug.TabIndex = 36
        Me.PctOrificePlug.TabStop = False
        '
        'RbIsOrificeDisc
        '
        Me.RbIsOrificeDisc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RbIsOrificeDisc.AutoSize = True
        Me.RbIsOrificeDisc.Location = New System.Drawing.Point(123, 12)
        Me.RbIsOrificeDisc.Name = "RbIsOrificeDisc"
        Me.RbIsOrificeDisc.Size = New System.Drawing.Size(46, 17)
        Me.RbIsOrificeDisc.TabIndex = 35
        Me.RbIsOrificeDisc.Text = "Disc"
        Me.RbIsOrificeDisc.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.GroupBox1.Controls.Add(Me.PickOrificeBottamFace)
        Me.GroupBox1.Controls.Add(Me.PictOrificeEdge)
        Me.GroupBox1.Controls.Add(Me.cmdOrificeBottomFace)
        Me.GroupBox1.Controls.Add(Me.cmdOrificeBottomEdge)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(5, 58)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(234, 97)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select "
        '
        'PickOrificeBottamFace
        '
        Me.PickOrificeBottamFace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PickOrificeBottamFace.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PickOrificeBottamFace.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PickOrificeBottamFace.Location = New System.Drawing.Point(192, 62)
        Me.PickOrificeBottamFace.Name = "PickOrificeBottamFace"
        Me.PickOrificeBottamFace.Size = New System.Drawing.Size(16, 16)
        Me.PickOrificeBottamFace.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PickOrificeBottamFace.TabIndex = 33
        Me.PickOrificeBottamFace.TabStop = False
        Me.PickOrificeBottamFace.Visible = False
        '
        'PictOrificeEdge
        '
        Me.PictOrificeEdge.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictOrificeEdge.Image = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictOrificeEdge.InitialImage = Global.TelneDor.My.Resources.Resources.GreenTick
        Me.PictOrificeEdge.Location = New System.Drawing.Point(192, 26)
        Me.PictOrificeEdge.Name = "PictOrificeEdge"
        Me.PictOrificeEdge.Size = New System.Drawing.Size(16, 16)
        Me.PictOrificeEdge.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictOrificeEdge.TabIndex = 32
        Me.PictOrificeEdge.TabStop = False
        Me.PictOrificeEdge.Visible = False
        '
        'cmdOrificeBottomFace
        '
        Me.cmdOrificeBottomFace.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdOrificeBottomFace.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOrificeBottomFace.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrificeBottomFace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOrificeBottomFace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrificeBottomFace.Image = CType(resources.GetObject("cmdOrificeBottomFace.Image"), System.Drawing.Image)
        Me.cmdOrificeBottomFace.Location = New System.Drawing.Point(8, 55)
        Me.cmdOrificeBottomFace.Name = "cmdOrificeBottomFace"
        Me.cmdOrificeBottomFace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrificeBottomFace.Size = New System.Drawing.Size(28, 27)
        Me.cmdOrificeBottomFace.TabIndex = 1
        Me.cmdOrificeBottomFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOrificeBottomFace.UseVisualStyleBackColor = True
        '
        'cmdOrificeBottomEdge
        '
        Me.cmdOrificeBottomEdge.Appearance = System.Windows.Forms.Appearance.Button
        Me.cmdOrificeBottomEdge.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOrificeBottomEdge.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrificeBottomEdge.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOrificeBottomEdge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrificeBottomEdge.Image = CType(resources.GetObject("cmdOrificeBottomEdge.Image"), System.Drawing.Image)
        Me.cmdOrificeBottomEdge.Location = New System.Drawing.Point(8, 19)
        Me.cmdOrificeBottomEdge.Name = "cmdOrificeBottomEdge"
        Me.cmdOrificeBottomEdge.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrificeBottomEdge.Size = New System.Drawing.Size(28, 27)
        Me.cmdOrificeBottomEdge.TabIndex = 0
        Me.cmdOrificeBottomEdge.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOrificeBottomEdge.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(44, 62)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(67, 14)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "Bottom Face"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(44, 26)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(67, 14)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Bottom Edge"
        '
        'cmdClear
        '
        Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClear.Location = New System.Drawing.Point(64, 204)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClear.Size = New System.Drawing.Size(120, 25)
        Me.cmdClear.TabIndex = 1
        Me.cmdClear.Text = "Delete Constraints"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdSetAttributes
        '
        Me.cmdSetAttributes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSetAttributes.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSetAttributes.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSetAttributes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSetAttributes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSetAttributes.Location = New System.Drawing.Point(190, 204)
        Me.cmdSetAttributes.Name = "cmdSetAttributes"
        Me.cmdSetAttributes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSetAttributes.Size = New System.Drawing.Size(120, 25)
        Me.cmdSetAttributes.TabIndex = 2
        Me.cmdSetAttributes.Text = "Set Constraints"
        Me.cmdSetAttributes.UseVisualStyleBackColor = True
        '
        'frmSetAttributesToValves
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(323, 284)
        Me.Controls.Add(Me.cmdSetAttributes)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.TabValveTypes)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(339, 323)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(339, 323)
        Me.Name = "frmSetAttributesToValves"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Set Constraints"
        Me.TabValveTypes.ResumeLayout(False)
        Me.TabValvesType.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.PictCVAxis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictCVBottomFace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictCVTopFace, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        CType(Me.PictPatSecondAxis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictPatFirstAxis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictPatBottomFace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictPatTopFace, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        CType(Me.PickPBottamFace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictKPEdge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabOrificePlug.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PctOrificeDisc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PctOrificePlug, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PickOrificeBottamFace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictOrificeEdge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class

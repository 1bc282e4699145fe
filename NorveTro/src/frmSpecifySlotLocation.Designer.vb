Partial Class frmSpecifySlotLocation
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSpecifySlotLocation))
        Me.chkSlectface = New System.Windows.Forms.CheckBox()
        Me.grpConnectSlotTo = New System.Windows.Forms.GroupBox()
        Me.ComboConnectingCavity1Port = New System.Windows.Forms.ComboBox()
        Me.chkConnectSlotTo = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.frameLocation = New System.Windows.Forms.GroupBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.txtYVal = New System.Windows.Forms.TextBox()
        Me.txtXVal = New System.Windows.Forms.TextBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.scrY = New System.Windows.Forms.HScrollBar()
        Me.scrX = New System.Windows.Forms.HScrollBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtSlDepth = New System.Windows.Forms.TextBox()
        Me.TxtSlDia = New System.Windows.Forms.TextBox()
        Me.TxtSlwidth = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.FrRotation = New System.Windows.Forms.GroupBox()
        Me.PictureR0 = New System.Windows.Forms.PictureBox()
        Me.Option90 = New System.Windows.Forms.RadioButton()
        Me.Option0 = New System.Windows.Forms.RadioButton()
        Me.PictureR90 = New System.Windows.Forms.PictureBox()
        Me.grpConnectSlotTo.SuspendLayout()
        Me.frameLocation.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrRotation.SuspendLayout()
        CType(Me.PictureR0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureR90, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkSlectface
        '
        Me.chkSlectface.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkSlectface.BackColor = System.Drawing.SystemColors.Control
        Me.chkSlectface.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSlectface.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSlectface.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSlectface.Image = CType(resources.GetObject("chkSlectface.Image"), System.Drawing.Image)
        Me.chkSlectface.Location = New System.Drawing.Point(10, 38)
        Me.chkSlectface.Name = "chkSlectface"
        Me.chkSlectface.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSlectface.Size = New System.Drawing.Size(32, 32)
        Me.chkSlectface.TabIndex = 0
        Me.chkSlectface.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkSlectface.UseVisualStyleBackColor = True
        '
        'grpConnectSlotTo
        '
        Me.grpConnectSlotTo.BackColor = System.Drawing.SystemColors.Control
        Me.grpConnectSlotTo.Controls.Add(Me.ComboConnectingCavity1Port)
        Me.grpConnectSlotTo.Controls.Add(Me.chkConnectSlotTo)
        Me.grpConnectSlotTo.Controls.Add(Me.Label11)
        Me.grpConnectSlotTo.Controls.Add(Me.Label4)
        Me.grpConnectSlotTo.Enabled = False
        Me.grpConnectSlotTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpConnectSlotTo.Location = New System.Drawing.Point(7, 110)
        Me.grpConnectSlotTo.Name = "grpConnectSlotTo"
        Me.grpConnectSlotTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grpConnectSlotTo.Size = New System.Drawing.Size(301, 59)
        Me.grpConnectSlotTo.TabIndex = 3
        Me.grpConnectSlotTo.TabStop = False
        Me.grpConnectSlotTo.Text = "Connect Slot to"
        '
        'ComboConnectingCavity1Port
        '
        Me.ComboConnectingCavity1Port.BackColor = System.Drawing.SystemColors.Window
        Me.ComboConnectingCavity1Port.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboConnectingCavity1Port.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboConnectingCavity1Port.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboConnectingCavity1Port.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboConnectingCavity1Port.Location = New System.Drawing.Point(173, 23)
        Me.ComboConnectingCavity1Port.Name = "ComboConnectingCavity1Port"
        Me.ComboConnectingCavity1Port.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboConnectingCavity1Port.Size = New System.Drawing.Size(42, 21)
        Me.ComboConnectingCavity1Port.TabIndex = 7
        '
        'chkConnectSlotTo
        '
        Me.chkConnectSlotTo.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkConnectSlotTo.BackColor = System.Drawing.SystemColors.Control
        Me.chkConnectSlotTo.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkConnectSlotTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkConnectSlotTo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkConnectSlotTo.Image = CType(resources.GetObject("chkConnectSlotTo.Image"), System.Drawing.Image)
        Me.chkConnectSlotTo.Location = New System.Drawing.Point(8, 18)
        Me.chkConnectSlotTo.Name = "chkConnectSlotTo"
        Me.chkConnectSlotTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkConnectSlotTo.Size = New System.Drawing.Size(32, 32)
        Me.chkConnectSlotTo.TabIndex = 0
        Me.chkConnectSlotTo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkConnectSlotTo.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(145, 26)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(26, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Port"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(41, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(36, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Cavity"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Enabled = False
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(162, 319)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(70, 25)
        Me.cmdOK.TabIndex = 0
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
        Me.cmdCancel.Location = New System.Drawing.Point(239, 319)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(70, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frameLocation
        '
        Me.frameLocation.BackColor = System.Drawing.SystemColors.Control
        Me.frameLocation.Controls.Add(Me.Frame1)
        Me.frameLocation.Controls.Add(Me.chkSlectface)
        Me.frameLocation.Controls.Add(Me.Label5)
        Me.frameLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameLocation.Location = New System.Drawing.Point(7, 7)
        Me.frameLocation.Name = "frameLocation"
        Me.frameLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameLocation.Size = New System.Drawing.Size(301, 100)
        Me.frameLocation.TabIndex = 2
        Me.frameLocation.TabStop = False
        Me.frameLocation.Text = "Face And Location"
        '
        'Frame1
        '
        Me.Frame1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txtYVal)
        Me.Frame1.Controls.Add(Me.txtXVal)
        Me.Frame1.Controls.Add(Me.Picture1)
        Me.Frame1.Controls.Add(Me.scrY)
        Me.Frame1.Controls.Add(Me.scrX)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(108, 10)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(185, 81)
        Me.Frame1.TabIndex = 6
        Me.Frame1.TabStop = False
        '
        'txtYVal
        '
        Me.txtYVal.AcceptsReturn = True
        Me.txtYVal.BackColor = System.Drawing.SystemColors.Window
        Me.txtYVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtYVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtYVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtYVal.Location = New System.Drawing.Point(98, 48)
        Me.txtYVal.MaxLength = 10
        Me.txtYVal.Name = "txtYVal"
        Me.txtYVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtYVal.Size = New System.Drawing.Size(65, 20)
        Me.txtYVal.TabIndex = 1
        Me.txtYVal.Text = "0"
        '
        'txtXVal
        '
        Me.txtXVal.AcceptsReturn = True
        Me.txtXVal.BackColor = System.Drawing.SystemColors.Window
        Me.txtXVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtXVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtXVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtXVal.Location = New System.Drawing.Point(98, 19)
        Me.txtXVal.MaxLength = 10
        Me.txtXVal.Name = "txtXVal"
        Me.txtXVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtXVal.Size = New System.Drawing.Size(65, 20)
        Me.txtXVal.TabIndex = 0
        Me.txtXVal.Text = "0"
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(6, 12)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(56, 58)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Picture1.TabIndex = 42
        Me.Picture1.TabStop = False
        '
        'scrY
        '
        Me.scrY.Cursor = System.Windows.Forms.Cursors.Default
        Me.scrY.LargeChange = 1
        Me.scrY.Location = New System.Drawing.Point(82, 47)
        Me.scrY.Maximum = 30000
        Me.scrY.Minimum = -30000
        Me.scrY.Name = "scrY"
        Me.scrY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.scrY.Size = New System.Drawing.Size(95, 21)
        Me.scrY.TabIndex = 5
        '
        'scrX
        '
        Me.scrX.Cursor = System.Windows.Forms.Cursors.Default
        Me.scrX.LargeChange = 1
        Me.scrX.Location = New System.Drawing.Point(82, 18)
        Me.scrX.Maximum = 30000
        Me.scrX.Minimum = -30000
        Me.scrX.Name = "scrX"
        Me.scrX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.scrX.Size = New System.Drawing.Size(95, 21)
        Me.scrX.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(70, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(17, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "X "
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(70, 51)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(14, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Y"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(45, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(31, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Face"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TxtSlDepth)
        Me.GroupBox1.Controls.Add(Me.TxtSlDia)
        Me.GroupBox1.Controls.Add(Me.TxtSlwidth)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 173)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(172, 136)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dimensions"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 109)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Depth"
        '
        'TxtSlDepth
        '
        Me.TxtSlDepth.Location = New System.Drawing.Point(48, 105)
        Me.TxtSlDepth.MaxLength = 0
        Me.TxtSlDepth.Name = "TxtSlDepth"
        Me.TxtSlDepth.Size = New System.Drawing.Size(45, 20)
        Me.TxtSlDepth.TabIndex = 3
        '
        'TxtSlDia
        '
        Me.TxtSlDia.AcceptsReturn = True
        Me.TxtSlDia.Location = New System.Drawing.Point(112, 63)
        Me.TxtSlDia.MaxLength = 10
        Me.TxtSlDia.Name = "TxtSlDia"
        Me.TxtSlDia.Size = New System.Drawing.Size(45, 20)
        Me.TxtSlDia.TabIndex = 2
        '
        'TxtSlwidth
        '
        Me.TxtSlwidth.AcceptsReturn = True
        Me.TxtSlwidth.Location = New System.Drawing.Point(38, 27)
        Me.TxtSlwidth.MaxLength = 10
        Me.TxtSlwidth.Name = "TxtSlwidth"
        Me.TxtSlwidth.Size = New System.Drawing.Size(45, 20)
        Me.TxtSlwidth.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Slot
        Me.PictureBox1.Location = New System.Drawing.Point(3, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(164, 102)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'FrRotation
        '
        Me.FrRotation.Controls.Add(Me.PictureR0)
        Me.FrRotation.Controls.Add(Me.Option90)
        Me.FrRotation.Controls.Add(Me.Option0)
        Me.FrRotation.Controls.Add(Me.PictureR90)
        Me.FrRotation.Location = New System.Drawing.Point(187, 173)
        Me.FrRotation.Name = "FrRotation"
        Me.FrRotation.Size = New System.Drawing.Size(121, 136)
        Me.FrRotation.TabIndex = 1
        Me.FrRotation.TabStop = False
        Me.FrRotation.Text = "Orientation"
        '
        'PictureR0
        '
        Me.PictureR0.Image = My.Resources.Resources.SlotPictureR0
        Me.PictureR0.Location = New System.Drawing.Point(21, 34)
        Me.PictureR0.Name = "PictureR0"
        Me.PictureR0.Size = New System.Drawing.Size(66, 66)
        Me.PictureR0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureR0.TabIndex = 3
        Me.PictureR0.TabStop = False
        '
        'Option90
        '
        Me.Option90.AutoSize = True
        Me.Option90.Location = New System.Drawing.Point(47, 109)
        Me.Option90.Name = "Option90"
        Me.Option90.Size = New System.Drawing.Size(14, 13)
        Me.Option90.TabIndex = 1
        Me.Option90.UseVisualStyleBackColor = True
        '
        'Option0
        '
        Me.Option0.AutoSize = True
        Me.Option0.Checked = True
        Me.Option0.Location = New System.Drawing.Point(101, 61)
        Me.Option0.Name = "Option0"
        Me.Option0.Size = New System.Drawing.Size(14, 13)
        Me.Option0.TabIndex = 0
        Me.Option0.TabStop = True
        Me.Option0.UseVisualStyleBackColor = False
        '
        'PictureR90
        '
        Me.PictureR90.Image = My.Resources.Resources.SlotPictureR90
        Me.PictureR90.Location = New System.Drawing.Point(21, 34)
        Me.PictureR90.Name = "PictureR90"
        Me.PictureR90.Size = New System.Drawing.Size(66, 66)
        Me.PictureR90.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureR90.TabIndex = 0
        Me.PictureR90.TabStop = False
        '
        'frmSpecifySlotLocation
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(316, 353)
        Me.Controls.Add(Me.FrRotation)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpConnectSlotTo)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.frameLocation)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 50)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSpecifySlotLocation"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Specify Slot Location"
        Me.grpConnectSlotTo.ResumeLayout(False)
        Me.grpConnectSlotTo.PerformLayout()
        Me.frameLocation.ResumeLayout(False)
        Me.frameLocation.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrRotation.ResumeLayout(False)
        Me.FrRotation.PerformLayout()
        CType(Me.PictureR0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureR90, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FrRotation As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
#End Region
End Class

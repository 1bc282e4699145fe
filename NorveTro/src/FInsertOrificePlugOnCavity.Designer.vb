<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FInsertOrificePlugOnCavity
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
    Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents optMergeCavities As System.Windows.Forms.CheckBox
    Public WithEvents LabelUnit As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents lstLibraryName As System.Windows.Forms.ListBox
    Public WithEvents txtComponentID As System.Windows.Forms.TextBox
    Public WithEvents lstCavityName As System.Windows.Forms.ListBox
    Public WithEvents cmdBrowse As System.Windows.Forms.Button
    Public WithEvents txtLibraryPath As System.Windows.Forms.TextBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optMergeCavities = New System.Windows.Forms.CheckBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.LabelUnit = New System.Windows.Forms.Label()
        Me.lstLibraryName = New System.Windows.Forms.ListBox()
        Me.txtComponentID = New System.Windows.Forms.TextBox()
        Me.lstCavityName = New System.Windows.Forms.ListBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.txtLibraryPath = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.folderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblNet4 = New System.Windows.Forms.Label()
        Me.txtNet4 = New System.Windows.Forms.TextBox()
        Me.txtNet3 = New System.Windows.Forms.TextBox()
        Me.lblNet3 = New System.Windows.Forms.Label()
        Me.lblNet2 = New System.Windows.Forms.Label()
        Me.txtNet2 = New System.Windows.Forms.TextBox()
        Me.lblNet1 = New System.Windows.Forms.Label()
        Me.txtNet1 = New System.Windows.Forms.TextBox()
        Me.lblNet5 = New System.Windows.Forms.Label()
        Me.txtNet5 = New System.Windows.Forms.TextBox()
        Me.lblColumnHeader = New System.Windows.Forms.Label()
        Me.lblNet6 = New System.Windows.Forms.Label()
        Me.txtNet6 = New System.Windows.Forms.TextBox()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optMergeCavities
        '
        Me.optMergeCavities.AutoSize = True
        Me.optMergeCavities.BackColor = System.Drawing.SystemColors.Control
        Me.optMergeCavities.Checked = True
        Me.optMergeCavities.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optMergeCavities.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMergeCavities.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMergeCavities.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMergeCavities.Location = New System.Drawing.Point(8, 249)
        Me.optMergeCavities.Name = "optMergeCavities"
        Me.optMergeCavities.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMergeCavities.Size = New System.Drawing.Size(110, 17)
        Me.optMergeCavities.TabIndex = 17
        Me.optMergeCavities.Text = "Merge with Cavity"
        Me.optMergeCavities.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.LabelUnit)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(10, 355)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(103, 34)
        Me.Frame1.TabIndex = 13
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Unit"
        '
        'LabelUnit
        '
        Me.LabelUnit.BackColor = System.Drawing.SystemColors.Control
        Me.LabelUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelUnit.Location = New System.Drawing.Point(32, 15)
        Me.LabelUnit.Name = "LabelUnit"
        Me.LabelUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelUnit.Size = New System.Drawing.Size(57, 16)
        Me.LabelUnit.TabIndex = 14
        Me.LabelUnit.Text = "A"
        '
        'lstLibraryName
        '
        Me.lstLibraryName.BackColor = System.Drawing.SystemColors.Window
        Me.lstLibraryName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLibraryName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLibraryName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLibraryName.HorizontalScrollbar = True
        Me.lstLibraryName.Location = New System.Drawing.Point(9, 27)
        Me.lstLibraryName.Name = "lstLibraryName"
        Me.lstLibraryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLibraryName.Size = New System.Drawing.Size(161, 212)
        Me.lstLibraryName.Sorted = True
        Me.lstLibraryName.TabIndex = 1
        '
        'txtComponentID
        '
        Me.txtComponentID.AcceptsReturn = True
        Me.txtComponentID.BackColor = System.Drawing.SystemColors.Window
        Me.txtComponentID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtComponentID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComponentID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtComponentID.Location = New System.Drawing.Point(232, 247)
        Me.txtComponentID.MaxLength = 0
        Me.txtComponentID.Name = "txtComponentID"
        Me.txtComponentID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtComponentID.Size = New System.Drawing.Size(110, 20)
        Me.txtComponentID.TabIndex = 19
        '
        'lstCavityName
        '
        Me.lstCavityName.BackColor = System.Drawing.SystemColors.Window
        Me.lstCavityName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCavityName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCavityName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCavityName.Location = New System.Drawing.Point(181, 27)
        Me.lstCavityName.Name = "lstCavityName"
        Me.lstCavityName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCavityName.Size = New System.Drawing.Size(161, 212)
        Me.lstCavityName.Sorted = True
        Me.lstCavityName.TabIndex = 3
        '
        'cmdBrowse
        '
        Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBrowse.Location = New System.Drawing.Point(409, 388)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBrowse.Size = New System.Drawing.Size(63, 22)
        Me.cmdBrowse.TabIndex = 1
        Me.cmdBrowse.TabStop = False
        Me.cmdBrowse.Text = "Browse..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        Me.cmdBrowse.Visible = False
        '
        'txtLibraryPath
        '
        Me.txtLibraryPath.AcceptsReturn = True
        Me.txtLibraryPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtLibraryPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLibraryPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLibraryPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLibraryPath.Location = New System.Drawing.Point(219, 440)
        Me.txtLibraryPath.MaxLength = 0
        Me.txtLibraryPath.Name = "txtLibraryPath"
        Me.txtLibraryPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLibraryPath.Size = New System.Drawing.Size(197, 20)
        Me.txtLibraryPath.TabIndex = 0
        Me.txtLibraryPath.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(405, 277)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(60, 25)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(339, 277)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(60, 25)
        Me.cmdOK.TabIndex = 20
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(7, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Library Name"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(151, 251)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(75, 13)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Component ID"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(179, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Footprint/Cavity Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(150, 443)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Library Path"
        '
        'lblNet4
        '
        Me.lblNet4.AutoSize = True
        Me.lblNet4.Location = New System.Drawing.Point(350, 109)
        Me.lblNet4.Name = "lblNet4"
        Me.lblNet4.Size = New System.Drawing.Size(35, 13)
        Me.lblNet4.TabIndex = 10
        Me.lblNet4.Text = "Port 4"
        Me.lblNet4.Visible = False
        '
        'txtNet4
        '
        Me.txtNet4.Location = New System.Drawing.Point(398, 105)
        Me.txtNet4.Name = "txtNet4"
        Me.txtNet4.Size = New System.Drawing.Size(65, 20)
        Me.txtNet4.TabIndex = 11
        Me.txtNet4.Visible = False
        '
        'txtNet3
        '
        Me.txtNet3.Location = New System.Drawing.Point(398, 79)
        Me.txtNet3.Name = "txtNet3"
        Me.txtNet3.Size = New System.Drawing.Size(65, 20)
        Me.txtNet3.TabIndex = 9
        Me.txtNet3.Visible = False
        '
        'lblNet3
        '
        Me.lblNet3.AutoSize = True
        Me.lblNet3.Location = New System.Drawing.Point(350, 83)
        Me.lblNet3.Name = "lblNet3"
        Me.lblNet3.Size = New System.Drawing.Size(35, 13)
        Me.lblNet3.TabIndex = 8
        Me.lblNet3.Text = "Port 3"
        Me.lblNet3.Visible = False
        '
        'lblNet2
        '
        Me.lblNet2.AutoSize = True
        Me.lblNet2.Location = New System.Drawing.Point(350, 57)
        Me.lblNet2.Name = "lblNet2"
        Me.lblNet2.Size = New System.Drawing.Size(35, 13)
        Me.lblNet2.TabIndex = 6
        Me.lblNet2.Text = "Port 2"
        Me.lblNet2.Visible = False
        '
        'txtNet2
        '
        Me.txtNet2.Location = New System.Drawing.Point(398, 53)
        Me.txtNet2.Name = "txtNet2"
        Me.txtNet2.Size = New System.Drawing.Size(65, 20)
        Me.txtNet2.TabIndex = 7
        Me.txtNet2.Visible = False
        '
        'lblNet1
        '
        Me.lblNet1.AutoSize = True
        Me.lblNet1.Location = New System.Drawing.Point(350, 31)
        Me.lblNet1.Name = "lblNet1"
        Me.lblNet1.Size = New System.Drawing.Size(35, 13)
        Me.lblNet1.TabIndex = 4
        Me.lblNet1.Text = "Port 1"
        '
        'txtNet1
        '
        Me.txtNet1.Location = New System.Drawing.Point(398, 27)
        Me.txtNet1.Name = "txtNet1"
        Me.txtNet1.Size = New System.Drawing.Size(65, 20)
        Me.txtNet1.TabIndex = 5
        '
        'lblNet5
        '
        Me.lblNet5.AutoSize = True
        Me.lblNet5.Location = New System.Drawing.Point(350, 135)
        Me.lblNet5.Name = "lblNet5"
        Me.lblNet5.Size = New System.Drawing.Size(35, 13)
        Me.lblNet5.TabIndex = 12
        Me.lblNet5.Text = "Port 5"
        Me.lblNet5.Visible = False
        '
        'txtNet5
        '
        Me.txtNet5.Location = New System.Drawing.Point(398, 131)
        Me.txtNet5.Name = "txtNet5"
        Me.txtNet5.Size = New System.Drawing.Size(65, 20)
        Me.txtNet5.TabIndex = 13
        Me.txtNet5.Visible = False
        '
        'lblColumnHeader
        '
        Me.lblColumnHeader.AutoSize = True
        Me.lblColumnHeader.Location = New System.Drawing.Point(398, 8)
        Me.lblColumnHeader.Name = "lblColumnHeader"
        Me.lblColumnHeader.Size = New System.Drawing.Size(55, 13)
        Me.lblColumnHeader.TabIndex = 16
        Me.lblColumnHeader.Text = "Net Name"
        '
        'lblNet6
        '
        Me.lblNet6.AutoSize = True
        Me.lblNet6.Location = New System.Drawing.Point(350, 161)
        Me.lblNet6.Name = "lblNet6"
        Me.lblNet6.Size = New System.Drawing.Size(35, 13)
        Me.lblNet6.TabIndex = 14
        Me.lblNet6.Text = "Port 6"
        Me.lblNet6.Visible = False
        '
        'txtNet6
        '
        Me.txtNet6.Location = New System.Drawing.Point(398, 157)
        Me.txtNet6.Name = "txtNet6"
        Me.txtNet6.Size = New System.Drawing.Size(65, 20)
        Me.txtNet6.TabIndex = 15
        Me.txtNet6.Visible = False
        '
        'FInsertOrificePlugOnCavity
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(472, 314)
        Me.Controls.Add(Me.txtNet1)
        Me.Controls.Add(Me.txtNet2)
        Me.Controls.Add(Me.lblNet1)
        Me.Controls.Add(Me.txtNet3)
        Me.Controls.Add(Me.lblNet2)
        Me.Controls.Add(Me.txtNet6)
        Me.Controls.Add(Me.txtNet5)
        Me.Controls.Add(Me.txtNet4)
        Me.Controls.Add(Me.lblNet6)
        Me.Controls.Add(Me.lblColumnHeader)
        Me.Controls.Add(Me.lblNet5)
        Me.Controls.Add(Me.lblNet3)
        Me.Controls.Add(Me.lblNet4)
        Me.Controls.Add(Me.optMergeCavities)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.lstLibraryName)
        Me.Controls.Add(Me.txtComponentID)
        Me.Controls.Add(Me.lstCavityName)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtLibraryPath)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FInsertOrificePlugOnCavity"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Insert Orifice Plug"
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents folderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblNet4 As System.Windows.Forms.Label
    Friend WithEvents txtNet4 As System.Windows.Forms.TextBox
    Friend WithEvents txtNet3 As System.Windows.Forms.TextBox
    Friend WithEvents lblNet3 As System.Windows.Forms.Label
    Friend WithEvents lblNet2 As System.Windows.Forms.Label
    Friend WithEvents txtNet2 As System.Windows.Forms.TextBox
    Friend WithEvents lblNet1 As System.Windows.Forms.Label
    Friend WithEvents txtNet1 As System.Windows.Forms.TextBox
    Friend WithEvents lblNet5 As System.Windows.Forms.Label
    Friend WithEvents txtNet5 As System.Windows.Forms.TextBox
    Friend WithEvents lblColumnHeader As System.Windows.Forms.Label
    Friend WithEvents lblNet6 As System.Windows.Forms.Label
    Friend WithEvents txtNet6 As System.Windows.Forms.TextBox
#End Region
End Class

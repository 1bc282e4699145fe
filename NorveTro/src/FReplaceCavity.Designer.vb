<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FReplaceCavity
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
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
	Public WithEvents ChkWholeFootprint As System.Windows.Forms.CheckBox
	Public WithEvents optMM As System.Windows.Forms.RadioButton
	Public WithEvents optInches As System.Windows.Forms.RadioButton
	Public WithEvents unitGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents lstLibraryName As System.Windows.Forms.ListBox
    Public WithEvents txtComponentID As System.Windows.Forms.TextBox
    Public WithEvents lstCavityName As System.Windows.Forms.ListBox
    Public WithEvents txtLibraryPath As System.Windows.Forms.TextBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents componentIDLabel As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChkWholeFootprint = New System.Windows.Forms.CheckBox()
        Me.unitGroupBox = New System.Windows.Forms.GroupBox()
        Me.optMM = New System.Windows.Forms.RadioButton()
        Me.optInches = New System.Windows.Forms.RadioButton()
        Me.lstLibraryName = New System.Windows.Forms.ListBox()
        Me.txtComponentID = New System.Windows.Forms.TextBox()
        Me.lstCavityName = New System.Windows.Forms.ListBox()
        Me.txtLibraryPath = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.componentIDLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.updateOptionsGroupBox = New System.Windows.Forms.GroupBox()
        Me.drillDepthCheckBox = New System.Windows.Forms.CheckBox()
        Me.drillDiaCheckBox = New System.Windows.Forms.CheckBox()
        Me.spotFaceDepthCheckBox = New System.Windows.Forms.CheckBox()
        Me.chkReplaceAll = New System.Windows.Forms.CheckBox()
        Me.unitGroupBox.SuspendLayout()
        Me.updateOptionsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChkWholeFootprint
        '
        Me.ChkWholeFootprint.AutoSize = True
        Me.ChkWholeFootprint.BackColor = System.Drawing.SystemColors.Control
        Me.ChkWholeFootprint.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkWholeFootprint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkWholeFootprint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkWholeFootprint.Location = New System.Drawing.Point(240, 323)
        Me.ChkWholeFootprint.Name = "ChkWholeFootprint"
        Me.ChkWholeFootprint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkWholeFootprint.Size = New System.Drawing.Size(101, 17)
        Me.ChkWholeFootprint.TabIndex = 6
        Me.ChkWholeFootprint.Text = "Whole Footprint"
        Me.ToolTip1.SetToolTip(Me.ChkWholeFootprint, "Replace whole footprint")
        Me.ChkWholeFootprint.UseVisualStyleBackColor = True
        '
        'unitGroupBox
        '
        Me.unitGroupBox.BackColor = System.Drawing.SystemColors.Control
        Me.unitGroupBox.Controls.Add(Me.optMM)
        Me.unitGroupBox.Controls.Add(Me.optInches)
        Me.unitGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.unitGroupBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.unitGroupBox.Location = New System.Drawing.Point(-3, 437)
        Me.unitGroupBox.Name = "unitGroupBox"
        Me.unitGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.unitGroupBox.Size = New System.Drawing.Size(111, 44)
        Me.unitGroupBox.TabIndex = 15
        Me.unitGroupBox.TabStop = False
        Me.unitGroupBox.Text = "Units"
        '
        'optMM
        '
        Me.optMM.BackColor = System.Drawing.SystemColors.Control
        Me.optMM.Cursor = System.Windows.Forms.Cursors.Default
        Me.optMM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optMM.Location = New System.Drawing.Point(64, 15)
        Me.optMM.Name = "optMM"
        Me.optMM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optMM.Size = New System.Drawing.Size(41, 22)
        Me.optMM.TabIndex = 17
        Me.optMM.TabStop = True
        Me.optMM.Text = "MM"
        Me.optMM.UseVisualStyleBackColor = False
        '
        'optInches
        '
        Me.optInches.BackColor = System.Drawing.SystemColors.Control
        Me.optInches.Checked = True
        Me.optInches.Cursor = System.Windows.Forms.Cursors.Default
        Me.optInches.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optInches.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optInches.Location = New System.Drawing.Point(12, 15)
        Me.optInches.Name = "optInches"
        Me.optInches.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optInches.Size = New System.Drawing.Size(57, 22)
        Me.optInches.TabIndex = 16
        Me.optInches.TabStop = True
        Me.optInches.Text = "Inches"
        Me.optInches.UseVisualStyleBackColor = False
        '
        'lstLibraryName
        '
        Me.lstLibraryName.BackColor = System.Drawing.SystemColors.Window
        Me.lstLibraryName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLibraryName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLibraryName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLibraryName.HorizontalScrollbar = True
        Me.lstLibraryName.Location = New System.Drawing.Point(8, 29)
        Me.lstLibraryName.Name = "lstLibraryName"
        Me.lstLibraryName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLibraryName.Size = New System.Drawing.Size(170, 212)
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
        Me.txtComponentID.Location = New System.Drawing.Point(88, 353)
        Me.txtComponentID.MaxLength = 0
        Me.txtComponentID.Name = "txtComponentID"
        Me.txtComponentID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtComponentID.Size = New System.Drawing.Size(125, 20)
        Me.txtComponentID.TabIndex = 8
        '
        'lstCavityName
        '
        Me.lstCavityName.BackColor = System.Drawing.SystemColors.Window
        Me.lstCavityName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCavityName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCavityName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCavityName.Location = New System.Drawing.Point(187, 29)
        Me.lstCavityName.Name = "lstCavityName"
        Me.lstCavityName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCavityName.Size = New System.Drawing.Size(170, 212)
        Me.lstCavityName.Sorted = True
        Me.lstCavityName.TabIndex = 3
        '
        'txtLibraryPath
        '
        Me.txtLibraryPath.AcceptsReturn = True
        Me.txtLibraryPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtLibraryPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLibraryPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLibraryPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLibraryPath.Location = New System.Drawing.Point(441, 24)
        Me.txtLibraryPath.MaxLength = 0
        Me.txtLibraryPath.Name = "txtLibraryPath"
        Me.txtLibraryPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLibraryPath.Size = New System.Drawing.Size(197, 20)
        Me.txtLibraryPath.TabIndex = 2
        Me.txtLibraryPath.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(231, 383)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(60, 25)
        Me.cmdOK.TabIndex = 9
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
        Me.cmdCancel.Location = New System.Drawing.Point(297, 383)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(60, 25)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Library Name"
        '
        'componentIDLabel
        '
        Me.componentIDLabel.AutoSize = True
        Me.componentIDLabel.BackColor = System.Drawing.SystemColors.Control
        Me.componentIDLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.componentIDLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.componentIDLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.componentIDLabel.Location = New System.Drawing.Point(7, 357)
        Me.componentIDLabel.Name = "componentIDLabel"
        Me.componentIDLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.componentIDLabel.Size = New System.Drawing.Size(75, 13)
        Me.componentIDLabel.TabIndex = 7
        Me.componentIDLabel.Text = "Component ID"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(185, 11)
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
        Me.Label3.Location = New System.Drawing.Point(371, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Library Path"
        '
        'updateOptionsGroupBox
        '
        Me.updateOptionsGroupBox.Controls.Add(Me.drillDepthCheckBox)
        Me.updateOptionsGroupBox.Controls.Add(Me.drillDiaCheckBox)
        Me.updateOptionsGroupBox.Controls.Add(Me.spotFaceDepthCheckBox)
        Me.updateOptionsGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.updateOptionsGroupBox.Location = New System.Drawing.Point(8, 248)
        Me.updateOptionsGroupBox.Name = "updateOptionsGroupBox"
        Me.updateOptionsGroupBox.Size = New System.Drawing.Size(349, 65)
        Me.updateOptionsGroupBox.TabIndex = 4
        Me.updateOptionsGroupBox.TabStop = False
        Me.updateOptionsGroupBox.Text = "Retain"
        '
        'drillDepthCheckBox
        '
        Me.drillDepthCheckBox.AutoSize = True
        Me.drillDepthCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.drillDepthCheckBox.Location = New System.Drawing.Point(19, 41)
        Me.drillDepthCheckBox.Name = "drillDepthCheckBox"
        Me.drillDepthCheckBox.Size = New System.Drawing.Size(75, 17)
        Me.drillDepthCheckBox.TabIndex = 2
        Me.drillDepthCheckBox.Text = "Drill Depth"
        Me.drillDepthCheckBox.UseVisualStyleBackColor = True
        '
        'drillDiaCheckBox
        '
        Me.drillDiaCheckBox.AutoSize = True
        Me.drillDiaCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.drillDiaCheckBox.Location = New System.Drawing.Point(232, 19)
        Me.drillDiaCheckBox.Name = "drillDiaCheckBox"
        Me.drillDiaCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.drillDiaCheckBox.TabIndex = 1
        Me.drillDiaCheckBox.Text = "Drill Diameter"
        Me.drillDiaCheckBox.UseVisualStyleBackColor = True
        '
        'spotFaceDepthCheckBox
        '
        Me.spotFaceDepthCheckBox.AutoSize = True
        Me.spotFaceDepthCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spotFaceDepthCheckBox.Location = New System.Drawing.Point(19, 19)
        Me.spotFaceDepthCheckBox.Name = "spotFaceDepthCheckBox"
        Me.spotFaceDepthCheckBox.Size = New System.Drawing.Size(170, 17)
        Me.spotFaceDepthCheckBox.TabIndex = 0
        Me.spotFaceDepthCheckBox.Text = "Spot Face/Counterbore Depth"
        Me.spotFaceDepthCheckBox.UseVisualStyleBackColor = True
        '
        'chkReplaceAll
        '
        Me.chkReplaceAll.AutoSize = True
        Me.chkReplaceAll.Location = New System.Drawing.Point(8, 323)
        Me.chkReplaceAll.Name = "chkReplaceAll"
        Me.chkReplaceAll.Size = New System.Drawing.Size(153, 17)
        Me.chkReplaceAll.TabIndex = 5
        Me.chkReplaceAll.Text = "Replace All Similar Cavities"
        Me.chkReplaceAll.UseVisualStyleBackColor = True
        '
        'FReplaceCavity
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(366, 416)
        Me.Controls.Add(Me.chkReplaceAll)
        Me.Controls.Add(Me.updateOptionsGroupBox)
        Me.Controls.Add(Me.ChkWholeFootprint)
        Me.Controls.Add(Me.unitGroupBox)
        Me.Controls.Add(Me.lstLibraryName)
        Me.Controls.Add(Me.txtComponentID)
        Me.Controls.Add(Me.lstCavityName)
        Me.Controls.Add(Me.txtLibraryPath)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.componentIDLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FReplaceCavity"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Replace Cavity"
        Me.unitGroupBox.ResumeLayout(False)
        Me.updateOptionsGroupBox.ResumeLayout(False)
        Me.updateOptionsGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents updateOptionsGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents drillDepthCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents drillDiaCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents spotFaceDepthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents chkReplaceAll As System.Windows.Forms.CheckBox
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmTool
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
	Public WithEvents optFlatBottom As System.Windows.Forms.RadioButton
	Public WithEvents optStandard As System.Windows.Forms.RadioButton
	Public WithEvents chkFltBtmDrill As System.Windows.Forms.CheckBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents List1 As System.Windows.Forms.ListBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.optFlatBottom = New System.Windows.Forms.RadioButton
		Me.optStandard = New System.Windows.Forms.RadioButton
		Me.chkFltBtmDrill = New System.Windows.Forms.CheckBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.List1 = New System.Windows.Forms.ListBox
		Me.dataGridView = New System.Windows.Forms.DataGridView
		Me.sNo = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.toolDia = New System.Windows.Forms.DataGridViewTextBoxColumn
		Me.toolDepth = New System.Windows.Forms.DataGridViewTextBoxColumn
		CType(Me.dataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'optFlatBottom
		'
		Me.optFlatBottom.Appearance = System.Windows.Forms.Appearance.Button
		Me.optFlatBottom.BackColor = System.Drawing.SystemColors.Control
		Me.optFlatBottom.Cursor = System.Windows.Forms.Cursors.Default
		Me.optFlatBottom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optFlatBottom.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optFlatBottom.Location = New System.Drawing.Point(115, 158)
		Me.optFlatBottom.Name = "optFlatBottom"
		Me.optFlatBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optFlatBottom.Size = New System.Drawing.Size(109, 23)
		Me.optFlatBottom.TabIndex = 1
		Me.optFlatBottom.TabStop = True
		Me.optFlatBottom.Text = "Flat Bottom Drill"
		Me.optFlatBottom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.optFlatBottom.UseVisualStyleBackColor = True
		'
		'optStandard
		'
		Me.optStandard.Appearance = System.Windows.Forms.Appearance.Button
		Me.optStandard.BackColor = System.Drawing.SystemColors.Control
		Me.optStandard.Cursor = System.Windows.Forms.Cursors.Default
		Me.optStandard.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optStandard.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optStandard.Location = New System.Drawing.Point(3, 158)
		Me.optStandard.Name = "optStandard"
		Me.optStandard.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optStandard.Size = New System.Drawing.Size(109, 23)
		Me.optStandard.TabIndex = 0
		Me.optStandard.TabStop = True
		Me.optStandard.Text = "Standard Drill"
		Me.optStandard.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.optStandard.UseVisualStyleBackColor = True
		'
		'chkFltBtmDrill
		'
		Me.chkFltBtmDrill.BackColor = System.Drawing.SystemColors.Control
		Me.chkFltBtmDrill.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFltBtmDrill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkFltBtmDrill.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkFltBtmDrill.Location = New System.Drawing.Point(216, 254)
		Me.chkFltBtmDrill.Name = "chkFltBtmDrill"
		Me.chkFltBtmDrill.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFltBtmDrill.Size = New System.Drawing.Size(129, 16)
		Me.chkFltBtmDrill.TabIndex = 6
		Me.chkFltBtmDrill.Text = "Flat Bottom Drill"
		Me.chkFltBtmDrill.UseVisualStyleBackColor = False
		Me.chkFltBtmDrill.Visible = False
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(164, 190)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(60, 25)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(98, 190)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(60, 25)
		Me.cmdOK.TabIndex = 2
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'List1
		'
		Me.List1.BackColor = System.Drawing.SystemColors.Window
		Me.List1.Cursor = System.Windows.Forms.Cursors.Default
		Me.List1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.List1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.List1.Location = New System.Drawing.Point(48, 253)
		Me.List1.Name = "List1"
		Me.List1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.List1.Size = New System.Drawing.Size(137, 56)
		Me.List1.TabIndex = 4
		'
		'dataGridView
		'
		Me.dataGridView.AllowUserToAddRows = False
		Me.dataGridView.AllowUserToDeleteRows = False
		Me.dataGridView.AllowUserToResizeColumns = False
		Me.dataGridView.AllowUserToResizeRows = False
		Me.dataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
		Me.dataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
		DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.dataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
		Me.dataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.sNo, Me.toolDia, Me.toolDepth})
		Me.dataGridView.Location = New System.Drawing.Point(5, 3)
		Me.dataGridView.Name = "dataGridView"
		Me.dataGridView.ReadOnly = True
		Me.dataGridView.RowHeadersVisible = False
		Me.dataGridView.RowTemplate.Height = 18
		Me.dataGridView.RowTemplate.ReadOnly = True
		Me.dataGridView.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.dataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dataGridView.Size = New System.Drawing.Size(219, 150)
		Me.dataGridView.StandardTab = True
		Me.dataGridView.TabIndex = 5
		Me.dataGridView.TabStop = False
		'
		'sNo
		'
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.sNo.DefaultCellStyle = DataGridViewCellStyle1
		Me.sNo.HeaderText = "S No."
		Me.sNo.Name = "sNo"
		Me.sNo.ReadOnly = True
		Me.sNo.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.sNo.Visible = False
		Me.sNo.Width = 40
		'
		'toolDia
		'
		Me.toolDia.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.toolDia.DefaultCellStyle = DataGridViewCellStyle2
		Me.toolDia.HeaderText = "Diameter"
		Me.toolDia.Name = "toolDia"
		Me.toolDia.ReadOnly = True
		Me.toolDia.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.toolDia.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'toolDepth
		'
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.toolDepth.DefaultCellStyle = DataGridViewCellStyle3
		Me.toolDepth.HeaderText = "Max Length"
		Me.toolDepth.Name = "toolDepth"
		Me.toolDepth.ReadOnly = True
		Me.toolDepth.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.toolDepth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.toolDepth.Width = 69
		'
		'frmTool
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(231, 227)
		Me.Controls.Add(Me.dataGridView)
		Me.Controls.Add(Me.optFlatBottom)
		Me.Controls.Add(Me.optStandard)
		Me.Controls.Add(Me.chkFltBtmDrill)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.List1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmTool"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Select Tool"
		CType(Me.dataGridView, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents dataGridView As System.Windows.Forms.DataGridView
	Friend WithEvents sNo As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents toolDia As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents toolDepth As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region
End Class

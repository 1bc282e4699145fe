<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInsetMHnew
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInsetMHnew))
        Me.chkSlectface = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.grpMHCount = New System.Windows.Forms.GroupBox()
        Me.btnFlipMH = New System.Windows.Forms.Button()
        Me.rdMHcount4 = New System.Windows.Forms.RadioButton()
        Me.rdMHcount2 = New System.Windows.Forms.RadioButton()
        Me.txtDist = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpFaceLocation = New System.Windows.Forms.GroupBox()
        Me.lblUnit = New System.Windows.Forms.Label()
        Me.txtComponentID = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpCavity = New System.Windows.Forms.GroupBox()
        Me.chkThrough = New System.Windows.Forms.CheckBox()
        Me.cmbCavity = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbLibrary = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpMHCount.SuspendLayout()
        Me.grpFaceLocation.SuspendLayout()
        Me.grpCavity.SuspendLayout()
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
        Me.chkSlectface.Location = New System.Drawing.Point(11, 20)
        Me.chkSlectface.Name = "chkSlectface"
        Me.chkSlectface.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSlectface.Size = New System.Drawing.Size(30, 30)
        Me.chkSlectface.TabIndex = 0
        Me.chkSlectface.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.chkSlectface.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(48, 28)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Face "
        '
        'grpMHCount
        '
        Me.grpMHCount.Controls.Add(Me.btnFlipMH)
        Me.grpMHCount.Controls.Add(Me.rdMHcount4)
        Me.grpMHCount.Controls.Add(Me.rdMHcount2)
        Me.grpMHCount.Location = New System.Drawing.Point(8, 152)
        Me.grpMHCount.Name = "grpMHCount"
        Me.grpMHCount.Size = New System.Drawing.Size(218, 59)
        Me.grpMHCount.TabIndex = 1
        Me.grpMHCount.TabStop = False
        Me.grpMHCount.Text = "Number of Holes"
        '
        'btnFlipMH
        '
        Me.btnFlipMH.AutoSize = True
        Me.btnFlipMH.Image = CType(resources.GetObject("btnFlipMH.Image"), System.Drawing.Image)
        Me.btnFlipMH.Location = New System.Drawing.Point(48, 20)
        Me.btnFlipMH.Name = "btnFlipMH"
        Me.btnFlipMH.Size = New System.Drawing.Size(30, 30)
        Me.btnFlipMH.TabIndex = 1
        Me.btnFlipMH.Tag = "0"
        Me.ToolTip1.SetToolTip(Me.btnFlipMH, "Flip Hole Positions")
        Me.btnFlipMH.UseVisualStyleBackColor = True
        '
        'rdMHcount4
        '
        Me.rdMHcount4.AutoSize = True
        Me.rdMHcount4.Location = New System.Drawing.Point(122, 27)
        Me.rdMHcount4.Name = "rdMHcount4"
        Me.rdMHcount4.Size = New System.Drawing.Size(31, 17)
        Me.rdMHcount4.TabIndex = 2
        Me.rdMHcount4.Text = "4"
        Me.rdMHcount4.UseVisualStyleBackColor = True
        '
        'rdMHcount2
        '
        Me.rdMHcount2.AutoSize = True
        Me.rdMHcount2.Checked = True
        Me.rdMHcount2.Location = New System.Drawing.Point(12, 27)
        Me.rdMHcount2.Name = "rdMHcount2"
        Me.rdMHcount2.Size = New System.Drawing.Size(31, 17)
        Me.rdMHcount2.TabIndex = 0
        Me.rdMHcount2.TabStop = True
        Me.rdMHcount2.Text = "2"
        Me.rdMHcount2.UseVisualStyleBackColor = True
        '
        'txtDist
        '
        Me.txtDist.AcceptsReturn = True
        Me.txtDist.BackColor = System.Drawing.SystemColors.Window
        Me.txtDist.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDist.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDist.Location = New System.Drawing.Point(122, 55)
        Me.txtDist.MaxLength = 7
        Me.txtDist.Name = "txtDist"
        Me.txtDist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDist.Size = New System.Drawing.Size(47, 20)
        Me.txtDist.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(9, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Distance from Edges"
        '
        'grpFaceLocation
        '
        Me.grpFaceLocation.Controls.Add(Me.chkSlectface)
        Me.grpFaceLocation.Controls.Add(Me.Label5)
        Me.grpFaceLocation.Controls.Add(Me.Label1)
        Me.grpFaceLocation.Controls.Add(Me.txtDist)
        Me.grpFaceLocation.Controls.Add(Me.lblUnit)
        Me.grpFaceLocation.Location = New System.Drawing.Point(8, 216)
        Me.grpFaceLocation.Name = "grpFaceLocation"
        Me.grpFaceLocation.Size = New System.Drawing.Size(218, 84)
        Me.grpFaceLocation.TabIndex = 2
        Me.grpFaceLocation.TabStop = False
        Me.grpFaceLocation.Text = "Face and Location"
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.Location = New System.Drawing.Point(176, 59)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.Size = New System.Drawing.Size(15, 13)
        Me.lblUnit.TabIndex = 4
        Me.lblUnit.Text = "in"
        '
        'txtComponentID
        '
        Me.txtComponentID.AcceptsReturn = True
        Me.txtComponentID.BackColor = System.Drawing.SystemColors.Window
        Me.txtComponentID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtComponentID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComponentID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtComponentID.Location = New System.Drawing.Point(80, 110)
        Me.txtComponentID.MaxLength = 0
        Me.txtComponentID.Name = "txtComponentID"
        Me.txtComponentID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtComponentID.Size = New System.Drawing.Size(128, 20)
        Me.txtComponentID.TabIndex = 6
        Me.txtComponentID.Text = "MBolt"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(7, 113)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Cavity ID"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(167, 313)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(60, 25)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(101, 313)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(60, 25)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpCavity
        '
        Me.grpCavity.Controls.Add(Me.chkThrough)
        Me.grpCavity.Controls.Add(Me.cmbCavity)
        Me.grpCavity.Controls.Add(Me.Label3)
        Me.grpCavity.Controls.Add(Me.cmbLibrary)
        Me.grpCavity.Controls.Add(Me.txtComponentID)
        Me.grpCavity.Controls.Add(Me.Label4)
        Me.grpCavity.Controls.Add(Me.Label6)
        Me.grpCavity.Location = New System.Drawing.Point(8, 5)
        Me.grpCavity.Name = "grpCavity"
        Me.grpCavity.Size = New System.Drawing.Size(218, 141)
        Me.grpCavity.TabIndex = 0
        Me.grpCavity.TabStop = False
        Me.grpCavity.Text = "Mounting Hole"
        '
        'chkThrough
        '
        Me.chkThrough.AutoSize = True
        Me.chkThrough.Location = New System.Drawing.Point(82, 85)
        Me.chkThrough.Name = "chkThrough"
        Me.chkThrough.Size = New System.Drawing.Size(91, 17)
        Me.chkThrough.TabIndex = 4
        Me.chkThrough.Text = "Through Hole"
        Me.chkThrough.UseVisualStyleBackColor = True
        '
        'cmbCavity
        '
        Me.cmbCavity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCavity.FormattingEnabled = True
        Me.cmbCavity.Location = New System.Drawing.Point(82, 54)
        Me.cmbCavity.Name = "cmbCavity"
        Me.cmbCavity.Size = New System.Drawing.Size(126, 21)
        Me.cmbCavity.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Cavity"
        '
        'cmbLibrary
        '
        Me.cmbLibrary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLibrary.FormattingEnabled = True
        Me.cmbLibrary.Location = New System.Drawing.Point(82, 22)
        Me.cmbLibrary.Name = "cmbLibrary"
        Me.cmbLibrary.Size = New System.Drawing.Size(126, 21)
        Me.cmbLibrary.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Library"
        '
        'frmInsetMHnew
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(234, 351)
        Me.Controls.Add(Me.grpCavity)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpFaceLocation)
        Me.Controls.Add(Me.grpMHCount)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInsetMHnew"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Insert Mounting Holes"
        Me.grpMHCount.ResumeLayout(False)
        Me.grpMHCount.PerformLayout()
        Me.grpFaceLocation.ResumeLayout(False)
        Me.grpFaceLocation.PerformLayout()
        Me.grpCavity.ResumeLayout(False)
        Me.grpCavity.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents chkSlectface As System.Windows.Forms.CheckBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents grpMHCount As System.Windows.Forms.GroupBox
    Friend WithEvents btnFlipMH As System.Windows.Forms.Button
    Friend WithEvents rdMHcount4 As System.Windows.Forms.RadioButton
    Friend WithEvents rdMHcount2 As System.Windows.Forms.RadioButton
    Public WithEvents txtDist As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpFaceLocation As System.Windows.Forms.GroupBox
    Friend WithEvents lblUnit As System.Windows.Forms.Label
    Public WithEvents txtComponentID As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents grpCavity As System.Windows.Forms.GroupBox
    Friend WithEvents cmbCavity As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbLibrary As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkThrough As System.Windows.Forms.CheckBox
End Class

Partial Class frmConnectCavities
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents scrY As System.Windows.Forms.HScrollBar
	Public WithEvents scrX As System.Windows.Forms.HScrollBar
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents chkSlectCavity As System.Windows.Forms.CheckBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents frameLocation As System.Windows.Forms.GroupBox
#End Region 
End Class

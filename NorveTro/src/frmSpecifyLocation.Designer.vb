Partial Class frmSpecifyLocation
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents txtYVal As System.Windows.Forms.TextBox
	Public WithEvents scrY As System.Windows.Forms.HScrollBar
	Public WithEvents scrX As System.Windows.Forms.HScrollBar
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents FrmScroll As System.Windows.Forms.GroupBox
	Public WithEvents chkRef2Direction As System.Windows.Forms.CheckBox
	Public WithEvents chkSelectReferenceY As System.Windows.Forms.CheckBox
	Public WithEvents chkRef1Direction As System.Windows.Forms.CheckBox
	Public WithEvents chkSelectReferenceX As System.Windows.Forms.CheckBox
	Public WithEvents chkSlectface As System.Windows.Forms.CheckBox
	Public WithEvents cmdRotate As System.Windows.Forms.Button
	Public WithEvents frmRotate As System.Windows.Forms.GroupBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents frameLocation As System.Windows.Forms.GroupBox
#End Region 
End Class

Partial Class frmAddDrill
    Inherits System.Windows.Forms.Form

    Public WithEvents TextMSDia As System.Windows.Forms.TextBox
    Public WithEvents TextMSToolName As System.Windows.Forms.TextBox
    Public WithEvents TextMSDepth As System.Windows.Forms.TextBox
    Public WithEvents CheckFlatBottomDrill As System.Windows.Forms.CheckBox
    Public WithEvents TextDia As System.Windows.Forms.TextBox
    Public WithEvents TextDepth As System.Windows.Forms.TextBox
    Public WithEvents TextAngle As System.Windows.Forms.TextBox
    Public WithEvents cmdDrillTool As System.Windows.Forms.Button
    Public WithEvents lblCurrentDia As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents lblGr8Val As System.Windows.Forms.Label
    Public WithEvents lblLessValue As System.Windows.Forms.Label
    Public WithEvents lblMaxDia As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblDrillDepth As System.Windows.Forms.Label
    Public WithEvents ToolTipAngle As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents lblLess As System.Windows.Forms.Label
    Public WithEvents lblGr8 As System.Windows.Forms.Label
    Public WithEvents fDrillSize As System.Windows.Forms.GroupBox
End Class

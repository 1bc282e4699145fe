Partial Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdDrillTool As System.Windows.Forms.Button
    Public WithEvents cmdSpotTool As System.Windows.Forms.Button
    Public WithEvents _txtCircleAngle_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_3 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_4 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_5 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_6 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_7 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_8 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_9 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_10 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_11 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleAngle_12 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_0 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_3 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_4 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_5 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_6 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_7 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_8 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_9 As System.Windows.Forms.TextBox
    Public WithEvents _txtCircleDia_10 As System.Windows.Forms.TextBox

End Class

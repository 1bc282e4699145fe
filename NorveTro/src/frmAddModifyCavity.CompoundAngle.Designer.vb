Partial Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents CompoundAngle As System.Windows.Forms.GroupBox
#End Region
End Class

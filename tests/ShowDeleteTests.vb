Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports Xunit

Public Class ShowDeleteTests
    Private Shared ReadOnly Res As New VestLocalization.ResManager()

    ''' <summary>The open form of that type name.</summary>
    Private Shared Function OpenForm(ByVal typeName As String) As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = typeName)
    End Function

    <Fact>
    Public Sub RotatePickerRefusesANonNumericAngleThenHandsBackTheTypedOne()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim angle As String = ""
        Dim util As New SysaVo.Utility(app, doc, swLengthUnit_e.swMM)
        Later(Sub()
                  Dim frm As Object = OpenForm("frmSelectCavity")
                  frm.TxtRotationAngle.Text = "abc"
                  frm.cmdOK.PerformClick()
                  frm.TxtRotationAngle.Text = "45"
                  frm.cmdOK.PerformClick()
              End Sub)
        Dim shown As List(Of String) = Messages(Sub() util.SelectObject(SysaVo.Utility.SelectionObject.Cavity, Nothing, False, False, False, angle, 4, Nothing, Nothing))
        Assert.Equal({Res.GetString("PleaseEnterANumericValue")}, shown)
        Assert.Equal("45", angle)
    End Sub
End Class

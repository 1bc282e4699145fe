Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports NorveTro
Imports Xunit

Public Class MoveTests
    Private Shared Function Part(ByRef app As SldWorksClass, ByVal unit As swLengthUnit_e) As ModelDoc2
        Dim doc As ModelDoc2 = NewPart(app)
        CType(app.Frame(), FrameClass).Handle = New Form().Handle
        If unit = swLengthUnit_e.swINCHES Then
            Dim def As AttributeDef = app.DefineAttribute("VESTSWMDTOOLSBLOCKATTRIBUTESET")
            def.AddParameter("UnitOfMeasurement", swParamType_e.swParamTypeString, 0, 0)
            def.Register()
            Dim att As SolidWorks.Interop.sldworks.Attribute = def.CreateInstance5(doc, Nothing, "VESTSWMDTOOLSBLOCKATTRIBUTESET", 0, swInConfigurationOpts_e.swAllConfiguration)
            CType(att.GetParameter("UnitOfMeasurement"), Parameter).SetStringValue2("INCH", swInConfigurationOpts_e.swAllConfiguration, "")
        End If
        Return doc
    End Function

    Private Shared Function Hole(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal unit As swLengthUnit_e, ByVal id As String, ByVal x As Double, ByVal y As Double) As Feature
        Dim mm As Boolean = unit = swLengthUnit_e.swMM
        Dim clib As New VESTDatabaseutility975.CavityLibrary(VESTReadCavityData975.Extensions.classes.LayoutVariables.LibraryPath, If(mm, "MM", "Inch"))
        Dim cav As VESTManifold975.Cavity = clib.GetSelectedCavity(If(mm, "Bolt Holes (Metric)", "Bolt Holes (UNC)"), If(mm, "M8 Clearance", "5/16 Clearance"), Nothing)
        Dim pt As MathPoint = app.GetMathUtility().CreatePoint(New Double() {x, y, 0})
        Dim eng As New CavityByRevolution(app, doc, unit)
        Dim shown = Messages(Sub() eng.CreateMountingHole(cav, FaceWithNormal(doc, 0, 0, 1), pt, id, 0, 0))
        For Each s In shown : Console.WriteLine("MSGH " & s) : Next
        Return CObj(doc).FindFeature(id & "-BH")
    End Function

    Private Shared Function Centre(ByVal app As SldWorksClass, ByVal doc As ModelDoc2, ByVal name As String, ByVal unit As swLengthUnit_e) As Double()
        Dim cd As New VESTReadCavityData975.Extensions.classes.CavityData(app, CObj(doc).FindFeature(name), doc, unit)
        Dim ok As Boolean = cd.PrepareCavityForRead
        Dim c As MathPoint = Nothing
        cd.CavityCenterModelCord(c)
        Return c.ArrayData
    End Function

    <Fact>
    Public Sub Explore2()
        Dim unit = swLengthUnit_e.swMM
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = Part(app, unit)
        Dim feat As Feature = Hole(app, doc, unit, "H1", 0.03, -0.02)
        Dim face As Face2 = CObj(feat).Faces(0)
        Dim frm As frmMove = Nothing
        Dim shown = Messages(Sub()
                                 frm = New frmMove(CType(app, SldWorks), doc, face, unit)
                                 frm.ShowForm()
                             End Sub)
        For Each s In shown : Console.WriteLine("MSG1 " & s) : Next
        Console.WriteLine("x " & frm.txtDistX.Text & " y " & frm.txtDistY.Text)
        Later(Sub()
                  For Each f In Application.OpenForms.OfType(Of frmChangeOrigin)().ToList()
                      f.txtX.Text = "10" : f.txtY.Text = "-5"
                      f.cmdOK.PerformClick()
                  Next
              End Sub)
        shown = Messages(Sub() frm.cmdChangeOrigin.PerformClick())
        For Each s In shown : Console.WriteLine("MSG2 " & s) : Next
        Console.WriteLine("after origin x " & frm.txtDistX.Text & " y " & frm.txtDistY.Text & " vis " & frm.Visible)
        frm.txtDistX.Text = "abc"
        shown = Messages(Sub() frm.cmdOk.PerformClick())
        For Each s In shown : Console.WriteLine("MSG3 " & s) : Next
        frm.txtDistX.Text = "30" : frm.txtDistY.Text = "-30"
        shown = Messages(Sub() frm.cmdOk.PerformClick())
        For Each s In shown : Console.WriteLine("MSG4 " & s) : Next
        Console.WriteLine("centre " & String.Join(",", Centre(app, doc, "H1-BH", unit)))
    End Sub

    <Fact>
    Public Sub Explore()
        For Each unit In {swLengthUnit_e.swMM, swLengthUnit_e.swINCHES}
            Dim app As SldWorksClass = Nothing
            Dim doc As ModelDoc2 = Part(app, unit)
            Dim feat As Feature = Hole(app, doc, unit, "H1", 0.03, -0.02)
            Hole(app, doc, unit, "H2", 0.07, -0.05)
            Console.WriteLine("feat " & (feat IsNot Nothing) & " unit " & unit & " doc unit " & New VESTReadCavityData975.Extensions.classes.LayoutVariables(app, doc).getMDToolsUnitOfMeasurement(app, doc) & " prec " & New VESTReadCavityData975.Extensions.classes.LayoutVariables(app, doc).GetCurrentPrecision(app, doc, 0))
            Dim frm As frmMove = Nothing
            Dim shown = Messages(Sub()
                                     frm = New frmMove(CType(app, SldWorks), doc, feat, unit)
                                     frm.ShowForm()
                                 End Sub)
            For Each s In shown : Console.WriteLine("MSG1 " & s) : Next
            Console.WriteLine("x " & frm.txtDistX.Text & " y " & frm.txtDistY.Text & " ix " & frm.txtIncDistX.Text & " iy " & frm.txtIncDistY.Text & " vis " & frm.Visible)
            Dim m = CObj(doc).ViewManager.Manipulators
            Console.WriteLine("manips " & m.Count)
            For Each mm In m : Console.WriteLine("manip " & If(mm.Handler Is Nothing, "-", mm.Handler.GetType().Name) & " removed " & mm.Removed) : Next
            If m.Count > 0 Then
                shown = Messages(Sub() m(m.Count - 1).HostDrag(1, 0.05, -0.03, 0))
                For Each s In shown : Console.WriteLine("MSGD " & s) : Next
                Console.WriteLine("after drag x " & frm.txtDistX.Text & " y " & frm.txtDistY.Text)
            End If
            If unit = swLengthUnit_e.swMM Then
                frm.txtDistX.Text = "40" : frm.txtIncDistX.Text = "5"
                frm.txtDistY.Text = "-25" : frm.txtIncDistY.Text = "-5"
            Else
                frm.txtDistX.Text = "1.5" : frm.txtIncDistX.Text = "0.25"
                frm.txtDistY.Text = "-1" : frm.txtIncDistY.Text = "-0.5"
            End If
            shown = Messages(Sub() frm.cmdOk.PerformClick())
            For Each s In shown : Console.WriteLine("MSG2 " & s) : Next
            Console.WriteLine("centre " & String.Join(",", Centre(app, doc, "H1-BH", unit)) & " other " & String.Join(",", Centre(app, doc, "H2-BH", unit)))
            Console.WriteLine("undo " & String.Join("|", CObj(doc).UndoRecords) & " notes " & CObj(doc).Notes.Count)
        Next
    End Sub
End Class

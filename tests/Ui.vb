Imports System.Reflection
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports NorveTro
Imports Xunit

''' <summary>What a user does around the code under test: picks in the part and answers message boxes.</summary>
Friend Module Ui
    ''' <summary>A new block part, 100 x 80 x 60 mm.</summary>
    Friend Function NewPart(ByRef app As SldWorksClass) As ModelDoc2
        app = New SldWorksClass()
        Return app.NewBlockPart(0.1, 0.08, 0.06)
    End Function

    ''' <summary>The block face whose normal is the given one.</summary>
    Friend Function FaceWithNormal(ByVal doc As ModelDoc2, ByVal x As Double, ByVal y As Double, ByVal z As Double) As Face2
        Dim face As Face2 = CType(CType(doc, PartDoc).GetBodies2(0, True)(0), Body2).GetFirstFace()
        While face IsNot Nothing
            Dim n As Object = face.Normal
            If n(0) = x And n(1) = y And n(2) = z Then Return face
            face = face.GetNextFace()
        End While
        Return Nothing
    End Function

    ''' <summary>Runs the action once the code under test waits in its message loop.</summary>
    Friend Sub Later(ByVal action As Action)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   timer.Dispose()
                                   action()
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Runs the code, closing every message box it shows (or giving it the answer); returns their texts.</summary>
    Friend Function Messages(ByVal code As Action, Optional ByVal answer As DialogResult = DialogResult.None) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If frm.GetType().Name = "MessageBoxForm" Then
                                           Dim field As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           texts.Add(CStr(field.GetValue(frm)))
                                           If answer = DialogResult.None Then frm.Close() Else frm.DialogResult = answer
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            code()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>A user's insert: the dialog's library, cavity, ID and nets (in its shown rows), OK, the face pick, then the location dialog's OK.
    ''' Returns the texts of the message boxes shown.</summary>
    Friend Function InsertCavity(app As SldWorksClass, doc As ModelDoc2, unit As swLengthUnit_e, libName As String, cavName As String, id As String,
                                        face As Face2, x As Double, y As Double, z As Double, ParamArray nets() As String) As List(Of String)
        Dim frm As New frmInsertCavity(app, doc, unit)
        Dim shown As List(Of String) = Messages(Sub() frm.ShowForm())
        frm.lstLibraryName.SelectedItem = libName
        frm.lstCavityName.SelectedItem = cavName
        frm.txtComponentID.Text = id
        For i As Integer = 0 To nets.Length - 1
            Dim box As Control = frm.Controls.Find("_txtNetName_" & i, True)(0)
            Assert.True(box.Visible, "Net row " & (i + 1) & " is not shown.")
            box.Text = nets(i)
        Next
        shown.AddRange(Messages(Sub() frm.cmdOK.PerformClick()))
        Dim loc As frmSpecifyLocation = Application.OpenForms.OfType(Of frmSpecifyLocation)().FirstOrDefault()
        If loc Is Nothing Then
            frm.Close()
            Return shown
        End If
        shown.AddRange(Messages(Sub() CObj(doc).HostSelect(face, x, y, z)))
        shown.AddRange(Messages(Sub() loc.cmdOK.PerformClick()))
        Return shown
    End Function

    ''' <summary>A cavity read back from the part (Nothing when no feature has that name).</summary>
    Friend Function Read(app As SldWorksClass, doc As ModelDoc2, name As String, Optional unit As swLengthUnit_e = swLengthUnit_e.swMM) As VESTReadCavityData975.Extensions.classes.CavityData
        Dim feat As Object = CObj(doc).FindFeature(name)
        If feat Is Nothing Then Return Nothing
        Dim cd As New VESTReadCavityData975.Extensions.classes.CavityData(app, feat, doc, unit)
        Assert.True(cd.PrepareCavityForRead)
        Return cd
    End Function

    ''' <summary>The cavity's centre in model coordinates (metres, 6 places).</summary>
    Friend Function Centre(cd As VESTReadCavityData975.Extensions.classes.CavityData) As Double()
        Dim p As MathPoint = Nothing
        cd.CavityCenterModelCord(p)
        Return CType(p.ArrayData, Double()).Select(Function(v) Math.Round(v, 6)).ToArray()
    End Function
End Module

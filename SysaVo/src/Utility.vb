''' <summary>
''' The pickers' public entry: lets the user pick cavities or a face in the given document through
''' the SysaVo forms and hands back what was picked.
''' </summary>
Public Class Utility
    Public Enum SelectionObject
        Cavity = 0
        Face = 1
    End Enum

    Private oSelect As clsSelectCavity

    Public Sub New(ByRef value As SolidWorks.Interop.sldworks.SldWorks, ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
        oSelect = New clsSelectCavity(value, oDocument, nLengthUnit)
    End Sub

    ''' <summary>
    ''' Picks cavities (the form chosen by nCommandIndex, as clsSelectCavity.PickCavity) or a face
    ''' with its point (PickedPoint). For the rotate-footprint command the typed angle comes back in
    ''' strRotationAngleValue. The two structures are the cavity and footprint previewed on a face.
    ''' </summary>
    Public Function SelectObject(ByVal ObjectType As SelectionObject, ByRef PickedPoint As SolidWorks.Interop.sldworks.MathPoint, _
                                 ByVal bSelectFootprint As Boolean, ByVal bShowTextBox As Boolean, ByVal bReserved As Boolean, _
                                 ByRef strRotationAngleValue As String, ByVal nCommandIndex As Integer, _
                                 ByVal oCavityStructure As Object, ByVal oFootprintStructures As Object) As Collection
        CommandIndex = nCommandIndex
        CheckBoxChecked = bSelectFootprint
        showTextBox = bShowTextBox
        oCavityS = oCavityStructure
        oFPS = oFootprintStructures
        If ObjectType = SelectionObject.Face Then
            SelectObject = oSelect.PickFace()
            PickedPoint = oSelect.PickedPoint
        Else
            SelectObject = oSelect.PickCavity()
            If nCommandIndex = 4 And strRotationAngle <> "" Then strRotationAngleValue = strRotationAngle
        End If
    End Function
End Class

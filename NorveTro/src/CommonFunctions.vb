' Holds shared SolidWorks add-in helpers: attribute and name constants, unit-label lookups, a
' check for cavity dimensions in drawing views, and routines that switch the application's
' selection filters and edge highlighting. The selection-filter routines share module-level
' fields. The fuller ones save the current filters, the apply status and preference toggle 204
' before installing their own filter list, and ResetSelectionFilters writes those saved values
' back, so a Set call must come before Reset. IsDimensionExistsInDrawing relies on
' GetMDToolsViewName1 to work out a view's direction from its transform. Highlighting paints or
' clears face edges through Edge.Display, with GetRGB splitting a packed color into bytes.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Module CommonFunctions
#Region "Constants"
    Public Const ATTB_SET_VESTMDTOOLSVIRTUAL As String = "VESTVIRTUALFEATRUE"
    Public Const ATTB_SET_VESTMDTOOLSVIRTUALPART As String = "VESTVIRTUALPART"
    Public Const VESTMDTOOLSBLOCKATTRIBUTESET_1 As String = "VESTSWMDTOOLSBLOCKATTRIBUTESET_1"

    Public Const ATTB_VIRTUALCAVITYSTRUCTURE As String = "VirtualCavityStructure"
    Public Const ATTB_CAVITYNORMAL As String = "VirtualCavityNormal"
    Public Const ATTB_CHILDFEATUREID As String = "VirtualChildFeatureID"
    Public Const ATTB_CENTERPOINT As String = "VirtualCenterPoint"
    Public Const ATTB_PARENTFEATUREID As String = "VirtualParentFeatureID"
    Public Const ATTB_ENTITYTYPE As String = "VirtualEntityType"
    Public Const ATTB_ROTATION As String = "VirtualCavityRotation"

    Public Const ATTB_VESTVIRTUALCAVITIES As String = "VESTVirtualCavities"
    Public Const ATTB_VESTVIRTUALENVELOPES As String = "VESTVirtualEnvelopes"
    Public Const ATTB_VESTVIRTUALSLOTS As String = "VESTVirtualSlots"
    Public Const ATTB_VESTVIRTUALUNDERCUTS As String = "VESTVirtualUCs"
    Public Const ATTB_VESTVIRTUALORING As String = "VESTVirtualOrings"

    ''' <summary>
    ''' ATTB_VESTDESIGNMODE and strVirtualMode hold the same text, so comparisons against either
    ''' give the same result.
    ''' </summary>
    Public Const ATTB_VESTDESIGNMODE As String = "Virtual"
    Public Const strVirtualMode As String = "Virtual"
    Public Const strFeatureMode As String = "Feature"

    Public Const EMBOSSATTRIBUTENAME As String = "VESTATTRIBUTEEMBOSS"
    Public Const EMBOSSATTRIBUTEPARAMNAME1 As String = "VESTPARAM_1"
    Public Const EMBOSSATTRIBUTEPARAMNAME2 As String = "VESTPARAM_2"
    Public Const EMBOSSATTRIBUTEPARAMNAME3 As String = "VESTPARAM_3"
    Public Const EMBOSSATTRIBUTECOUNTDEF As String = "VESTEMBOSSATTRIBUTECOUNT1"
    Public Const EMBOSSPRTATTRIBUTENO As String = "VESTEMBOSSATTRIBUTECOUNTNUMBER"
    Public Const EMBOSSEMPOSSVALUEPARAM As String = "VESTEMPOSSVALUEPARAM_1"

    Public Const ATTB_VESTSUUPPRESSEDCIRCLE As String = "VESTSuppressCircle"

    Public Const CalloutBodyName As String = "MDToolsCalloutBody"
    Public Const AdvHoleFeatName As String = "AdvHoleWzd"

    Public Const ATTB_FEATURECAVITYSTRUCTURE As String = "FeatureCavityStructure"
    Public Const ATTB_ADVCAVITYNORMAL As String = "AdvanceHoleCavityNormal"

    Public Const ATTSET_CREATECAVITY As String = "MDToolsS / WCCavityAttributes5_1"
    Public Const ATTSET_GROUPBH As String = "MDToolsGroupBH"
    Public Const ATTSET_GROUPBHNew As String = "MDToolsGroupBH1"

    Public Const GROUPBHNAME As String = "BHGroup"

    Public KeyPressKeyCode As Keys 'used to store the key code
    Public swAppFrameHwnd As IntPtr

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As IntPtr

    Public Declare Function GetWindowRect Lib "user32" (ByVal HWND As Integer, ByRef lpRect As RECT) As Integer

    ''' <summary>
    ''' These three fields are one shared save slot, not a stack. A second saving Set call made
    ''' before Reset overwrites them with the already-changed filter state, and Reset then restores
    ''' that state instead.
    ''' </summary>
    Public vCurrentSelectionFilter As Object 'Variable to store the current Selection filter
    Public bCurrentSelectionFilterStatus As Boolean
    Public bEnableSelectionThruTransparency As Boolean
#End Region

#Region " Work Flow Methods"
    Public FaceLocation, AprentFaceLocation As String


    Public Sub Main()
    End Sub
    Public Function EEUnitFlow(ByVal ImperialUnit As Boolean) As String
        If ImperialUnit = True Then
            Return "gpm"
        Else
            Return "lpm"
        End If
    End Function
    Public notShift As Boolean = True

#End Region
#Region " Global variables"

    Public IsEqualIncluded As Boolean = False
    ''' <summary>
    ''' Returns True as soon as one view holds a selectable annotation on the CavityDimension layer,
    ''' and False otherwise. PartDocumentObj is only used to clear its selection first.
    ''' </summary>
    Public Function IsDimensionExistsInDrawing(ByVal SWAppObj As SldWorks, ByVal oDDoc As DrawingDoc, ByVal PartDocumentObj As ModelDoc2) As Boolean
        PartDocumentObj.ClearSelection2(True)
        Dim bRetVal As Boolean
        Dim swView As SolidWorks.Interop.sldworks.View
        ' The walk starts at the view after the one GetFirstView returns, so that first object is
        ' never checked.
        swView = oDDoc.GetFirstView.GetNextView
        Do While Not swView Is Nothing
            ' Only views whose names match A to F after UCaseN on both sides are examined, and
            ' every other view is skipped.
            If UCaseN(swView.Name) = UCaseN("A") Or UCaseN(swView.Name) = UCaseN("B") Or UCaseN(swView.Name) = UCaseN("C") _
                Or UCaseN(swView.Name) = UCaseN("D") Or UCaseN(swView.Name) = UCaseN("E") Or UCaseN(swView.Name) = UCaseN("F") Then
                Dim strViewName As String
                strViewName = GetMDToolsViewName1(SWAppObj, swView)
                ' A view whose direction name comes back empty is skipped. The next view is
                ' fetched here because Continue Do bypasses the advance at the bottom of the loop.
                If strViewName Is String.Empty Then swView = swView.GetNextView() : Continue Do
                Try
                    If swView.GetAnnotationCount > 0 Then
                        Dim vRet As Object
                        Dim anAnnotation As Annotation
                        Dim bRetBool As Boolean
                        Dim bDimFound As Boolean = False
                        bRetBool = False
                        ' The view is activated before its annotations are read and selected. The
                        ' result is kept in bRetBool, which the annotation loop then overwrites.
                        bRetBool = oDDoc.ActivateView(swView.GetName2)
                        vRet = swView.GetAnnotations
                        oDDoc.ClearSelection2(True)
                        Dim s As Integer = LBound(vRet)
                        Dim iCnt As Integer = UBound(vRet)
                        For k = s To iCnt
                            anAnnotation = vRet(k)
                            ' The layer match ignores case, so "cavitydimension" also counts. An
                            ' annotation only counts if Select3 succeeds, and the loop stops at
                            ' the first success.
                            If anAnnotation.Layer.ToUpperInvariant = "CavityDimension".ToUpperInvariant Then
                                bRetBool = anAnnotation.Select3(False, Nothing)
                                If bRetBool = True Then
                                    bDimFound = True
                                End If
                            End If
                            If bDimFound Then Exit For
                        Next
                        If bDimFound Then
                            ' The selection made to test the annotation is cleared before
                            ' returning, so the drawing is left with nothing selected.
                            oDDoc.ClearSelection2(True)
                            bRetVal = True
                            Exit Do
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
            swView = swView.GetNextView()
        Loop
        Return bRetVal
    End Function
    ''' <summary>
    ''' Names a view by its viewing direction in model space. If the direction does not lie along a
    ''' model axis, it returns the view's own name, and it returns an empty string only if reading
    ''' that name failed.
    ''' </summary>
    Public Function GetMDToolsViewName1(ByVal SWApp As SldWorks, ByVal oView As SolidWorks.Interop.sldworks.View) As String
        Dim strViewName As String
        Try
            strViewName = oView.Name
        Catch ex As Exception
            strViewName = String.Empty
        End Try
        Try
            ' Unit X and unit Y in view space are carried through the inverse model-to-view
            ' transform, which gives the view's horizontal and vertical directions in model
            ' coordinates.
            Dim modelToViewTransform As MathTransform = oView.ModelToViewTransform
            Dim dataArray(2) As Double
            dataArray(0) = 1
            Dim mathUtils As MathUtility = SWApp.GetMathUtility
            Dim mV1, mV2, mVCrs As MathVector
            mV1 = mathUtils.CreateVector(dataArray)
            mV1 = mV1.MultiplyTransform(modelToViewTransform.IInverse())
            mV1 = mV1.Normalise()
            dataArray = Nothing
            dataArray = New Double(2) {}
            dataArray(1) = 1.0
            mV2 = mathUtils.CreateVector(dataArray)
            mV2 = mV2.MultiplyTransform(modelToViewTransform.IInverse())
            mV2 = mV2.Normalise()
            dataArray = Nothing
            dataArray = New Double(2) {}
            dataArray(2) = 1.0
            ' The cross product of the view's X and Y directions is the view normal in model
            ' space. For a view looking along model +X it is (1, 0, 0), which gives "E".
            mVCrs = mV1.Cross(mV2)
            mVCrs = mVCrs.Normalise
            dataArray = Nothing
            Dim dNVecorVCRSi, dNVectorVcrsj, dNVectorVCrsk As Double
            ' Rounding to five places lets a normal such as (0.9999999, 0, 0) still equal 1
            ' exactly. An oblique normal such as (0.7071, 0.7071, 0) matches no branch and keeps
            ' the original name.
            dNVecorVCRSi = System.Math.Round(mVCrs.ArrayData(0), 5)
            dNVectorVcrsj = System.Math.Round(mVCrs.ArrayData(1), 5)
            dNVectorVCrsk = System.Math.Round(mVCrs.ArrayData(2), 5)
            ' The X component is tested first, then Y, then Z: +X gives E, -X gives D, +Y gives A,
            ' -Y gives C, +Z gives B and -Z gives F.
            If dNVecorVCRSi = 1 Then
                strViewName = "E"
            ElseIf dNVecorVCRSi = -1 Then
                strViewName = "D"
            ElseIf dNVectorVcrsj = 1 Then
                strViewName = "A"
            ElseIf dNVectorVcrsj = -1 Then
                strViewName = "C"
            ElseIf dNVectorVCrsk = 1 Then
                strViewName = "B"
            ElseIf dNVectorVCrsk = -1 Then
                strViewName = "F"
            End If
            modelToViewTransform = Nothing
            mV1 = Nothing
            mV2 = Nothing
            mVCrs = Nothing
        Catch ex As Exception
            ' On failure a message box is shown, and the name read before the failure is still
            ' returned.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GetMDToolsViewName")
        End Try
        Return strViewName
    End Function

    Public Function EEUnitVelocity(ByVal ImperialUnit As Boolean) As String
        If ImperialUnit = True Then
            Return "ft/s"
        Else
            Return "m/s"
        End If
    End Function
    ''' <summary>
    ''' Numeric text is rounded to five decimals, so "12.3456789" becomes "12.34568". Text that is
    ''' not numeric, including blank text, comes back unchanged. A Nothing input throws at Trim.
    ''' </summary>
    Public Function GetRoundedOffDia(ByVal input As String) As String
        If IsNumeric(input.Trim) Then
            Return System.Math.Round(CDbl(input), 5).ToString
        End If
        Return input
    End Function


    ''' <summary>
    ''' Saves the toggle, the filter list and the apply status, then limits selection to faces with
    ''' toggle 204 on. ResetSelectionFilters restores the saved values.
    ''' </summary>
    Public Sub SetCavitySelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj Is Nothing Then Exit Sub
        bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(204)
        vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
        bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
        ' The saved filter types are switched off before the new list is switched on, so only the
        ' new types stay active.
        swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)

        Dim aSelectFilter(0) As Integer
        aSelectFilter(0) = swSelectType_e.swSelFACES
        swAppObj.SetUserPreferenceToggle(204, True)
        swAppObj.SetSelectionFilters(aSelectFilter, True)
        swAppObj.SetApplySelectionFilter(True)
    End Sub
    ''' <summary>
    ''' Works like SetCavitySelectionFilters, but allows vertices only.
    ''' </summary>
    Public Sub SetVertexSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj Is Nothing Then Exit Sub
        bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(204)
        vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
        bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
        swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)

        Dim aSelectFilter(0) As Integer
        aSelectFilter(0) = swSelectType_e.swSelVERTICES
        swAppObj.SetUserPreferenceToggle(204, True)
        swAppObj.SetSelectionFilters(aSelectFilter, True)
        swAppObj.SetApplySelectionFilter(True)
    End Sub

    ''' <summary>
    ''' Saves the full state, then allows faces and body features together with toggle 204 on.
    ''' </summary>
    Public Sub SetFeatureSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj Is Nothing Then Exit Sub
        bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(204)
        vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
        bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
        swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)
        Dim aSelectFilter(1) As Integer
        aSelectFilter(0) = swSelectType_e.swSelFACES
        aSelectFilter(1) = swSelectType_e.swSelBODYFEATURES
        swAppObj.SetUserPreferenceToggle(204, True)
        swAppObj.SetSelectionFilters(aSelectFilter, True)
        swAppObj.SetApplySelectionFilter(True)
    End Sub

    ''' <summary>
    ''' Saves nothing, so a later ResetSelectionFilters restores whatever an earlier saving call
    ''' stored.
    ''' </summary>
    Public Sub SetTempCavitySelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj Is Nothing Then Exit Sub
        swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
        Dim aSelectFilter(0) As Integer
        aSelectFilter(0) = swSelectType_e.swSelFACES
        swAppObj.SetUserPreferenceToggle(204, True)
        swAppObj.SetSelectionFilters(aSelectFilter, True)
        swAppObj.SetApplySelectionFilter(True)
    End Sub
    ''' <summary>
    ''' Only toggle 204 is saved, not the filter list or apply status. The toggle is turned off
    ''' while edges alone are allowed.
    ''' </summary>
    Public Sub SetEdgeSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj Is Nothing Then Exit Sub
        bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(204)
        swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
        Dim aSelectFilter(0) As Integer
        aSelectFilter(0) = swSelectType_e.swSelEDGES
        swAppObj.SetUserPreferenceToggle(204, False)
        swAppObj.SetSelectionFilters(aSelectFilter, True)
        swAppObj.SetApplySelectionFilter(True)
    End Sub

    ''' <summary>
    ''' Saves only the toggle, then allows edges and faces with toggle 204 on.
    ''' </summary>
    Public Sub SetFaceEdgeSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj Is Nothing Then Exit Sub
        bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(204)
        swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
        Dim aSelectFilter(1) As Integer
        aSelectFilter(0) = swSelectType_e.swSelEDGES
        aSelectFilter(1) = swSelectType_e.swSelFACES
        swAppObj.SetUserPreferenceToggle(204, True)
        swAppObj.SetSelectionFilters(aSelectFilter, True)
        swAppObj.SetApplySelectionFilter(True)
    End Sub

    ''' <summary>
    ''' Saves the full state. The toggle is turned off here, unlike the cavity and feature variants,
    ''' which turn it on.
    ''' </summary>
    Public Sub SetFaceSelectionFilters(ByVal swAppObj As SldWorks, Optional ByVal AllowSketch As Boolean = False)
        If swAppObj Is Nothing = False Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(204)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)
            Dim arrSelectFilter(0) As Integer
            arrSelectFilter(0) = swSelectType_e.swSelFACES
            If AllowSketch Then
                ' Grows the array from one to two entries, so sketches are added next to faces.
                ReDim Preserve arrSelectFilter(arrSelectFilter.Length)
                arrSelectFilter(1) = swSelectType_e.swSelSKETCHES
            End If
            swAppObj.SetUserPreferenceToggle(204, False)
            swAppObj.SetSelectionFilters(arrSelectFilter, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Saves only the toggle, then allows sketches alone with toggle 204 on.
    ''' </summary>
    Public Sub SetSketchSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj Is Nothing Then Exit Sub
        bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(204)
        swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
        Dim aSelectFilter(0) As Integer
        aSelectFilter(0) = swSelectType_e.swSelSKETCHES
        swAppObj.SetUserPreferenceToggle(204, True)
        swAppObj.SetSelectionFilters(aSelectFilter, True)
        swAppObj.SetApplySelectionFilter(True)
    End Sub

    ''' <summary>
    ''' Saves only the toggle, then allows sketches and faces with toggle 204 on.
    ''' </summary>
    Public Sub SetCavityAndSketchSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj Is Nothing Then Exit Sub
        bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(204)
        swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
        Dim aSelectFilter(1) As Integer
        aSelectFilter(0) = swSelectType_e.swSelSKETCHES
        aSelectFilter(1) = swSelectType_e.swSelFACES
        swAppObj.SetUserPreferenceToggle(204, True)
        swAppObj.SetSelectionFilters(aSelectFilter, True)
        swAppObj.SetApplySelectionFilter(True)
    End Sub

    ''' <summary>
    ''' Writes back the saved toggle, filter list and apply status. It assumes a saving Set call ran
    ''' first, or the fields still hold their defaults.
    ''' </summary>
    Public Sub ResetSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj Is Nothing Then Exit Sub
        swAppObj.SetUserPreferenceToggle(204, bEnableSelectionThruTransparency)
        ' The saved filter list is re-enabled only if filtering was applied when it was saved.
        swAppObj.SetSelectionFilters(vCurrentSelectionFilter, bCurrentSelectionFilterStatus)
        swAppObj.SetApplySelectionFilter(bCurrentSelectionFilterStatus)
    End Sub
    ''' <summary>
    ''' The collection is read from index 1 to Count, as a VB Collection is 1-based. An item that is
    ''' not a Feature, or that fails, is skipped without stopping the rest.
    ''' </summary>
    Public Sub RemoveHighLightFromCavities(ByVal oSelectedCavities As Collection)
        If oSelectedCavities Is Nothing Then Exit Sub
        For ik As Integer = 1 To oSelectedCavities.Count
            Try
                Dim oFeature As Feature = oSelectedCavities(ik)
                RemoveHighLightFromCavity(oFeature)
                oFeature = Nothing
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Clears the custom display on every edge of every face of the feature. Edges shared by two
    ''' faces are cleared twice, which has no further effect. Any error ends the walk silently.
    ''' </summary>
    Public Sub RemoveHighLightFromCavity(ByVal oFeature As Feature)
        Try
            Dim oEdge As Edge
            Dim oFace As Face2
            Dim oEdges As Object
            Dim oFaces As Object
            oFaces = oFeature.GetFaces
            For iK As Int16 = LBound(oFaces) To UBound(oFaces)
                oFace = oFaces(iK)
                oEdges = oFace.GetEdges
                For iJ As Int16 = LBound(oEdges) To UBound(oEdges)
                    oEdge = oEdges(iJ)
                    oEdge.Display(0, 0, 0, 0, False)
                    oEdge = Nothing
                Next iJ
                oFace = Nothing
            Next iK
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Graphics updates are paused while the edges are changed and resumed afterwards, followed by
    ''' a redraw. After an error, updates are resumed but no redraw is done.
    ''' </summary>
    Public Sub HighLightFace(ByVal oApp As SldWorks, ByVal oFace As Face2, Optional ByVal RemoveHighlight As Boolean = False)
        Try
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = False
            Dim oEdge As Edge
            Dim oEdges As Object = oFace.GetEdges
            ' The color is read from integer preference 104 as a packed value, and each byte is
            ' scaled to the 0 to 1 range that Display expects.
            Dim Color As Integer = oApp.GetUserPreferenceIntegerValue(104)
            For iJ As Int16 = LBound(oEdges) To UBound(oEdges)
                oEdge = oEdges(iJ)
                If RemoveHighlight Then
                    oEdge.Display(0, 0, 0, 0, False)
                Else
                    ' The lowest byte goes to the first color argument, the next byte to the
                    ' second and the third byte to the third.
                    oEdge.Display(1, GetRGB(Color, CType(1, Int16)) / 255, GetRGB(Color, CType(2, Int16)) / 255, GetRGB(Color, CType(3, Int16)) / 255, True)
                End If
                oEdge = Nothing
            Next iJ
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = True
            oApp.ActiveDoc.GraphicsRedraw2()
        Catch ex As Exception
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = True
        End Try
    End Sub
    ''' <summary>
    ''' Returns byte Num (1 to 3, counting from the low end) of RGBval. For 65280, Num 1 gives 65280
    ''' And 255 = 0, and Num 2 gives (65280 \ 256) And 255 = 255. Values outside 0 to 16777215, or
    ''' Num outside 1 to 3, return 0.
    ''' </summary>
    Private Function GetRGB(ByRef RGBval As Integer, ByRef Num As Int16) As Byte
        If (Num > 0 And Num < 4) And (RGBval > -1 And RGBval < 256 ^ 3) Then
            Return CByte(RGBval \ CLng(256 ^ (Num - 1)) And 255)
        End If
        Return 0
    End Function


#End Region

End Module

' This code turns a sketch line into a unit axis direction and rebuilds an earlier cavity in the
' part, either as a virtual footprint or through the standard creation routine. GetCavityAxis maps
' both ends of the line through a transform and normalises their difference. UpgradePrvCavity puts
' the part document, feature tree and view into a batch state, creates the cavity, and then
' restores those settings on both the success path and the failure path. The class fields
' strComponentFootprintID and Attname are set from the incoming ID and passed to the creation
' calls.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports VESTCavityStructure975
Imports VESTCavityGraphics975
Imports VESTOrthoBlock975
Imports VESTCreatePlane975
Imports VESTManagePlane975
Imports VESTCSys975
Imports VESTCreateSlot975
Imports VESTCreateSTDThread975
Imports VESTGrooveThread975
Imports VESTOGroove975
Imports VESTOScrewGroove975
Imports VESTOHoles975
Imports VESTPatterns975
Imports VESTCreateHole975
Imports VESTHole975
Imports VESTEmbossText975
Imports VESTOHoleOrGroove975
Imports VESTORingGroove975
Imports VESTCreateORingGroove975
Imports CavityXSectionControl975
Imports VESTConst975
Imports VESTCavityTransform975
Imports VESTVirtualFeature975
Imports VESTDRC975
Imports VESTCheckDatabaseLock975
Imports VESTColorCavity975
Imports VESTViewExplode975
Imports VESTSearchItems975
Imports VESTWindowsAPI975
Imports VESTApp
Imports VESTMessageBox975
Imports VESTCavityChange975
Imports VESTCavityBodyBrowser975
Imports VESTLocalization
Imports VESTCavityBrowser975
Imports VESTCreateOring975
Imports VESTEditDBString975
Imports VESTCavityProperty975
Imports VESTCreateTaperedThread975
Imports VESTLockCheck975
Imports VESTCavityEnvelope975

Partial Public Class CavityByRevolution

#Region "Public Variables"

#End Region

#Region "Overloaded Methods for Subclasses"

    ''' <summary>
    ''' Returns the result through oAxis, pointing from the line's start to its end in the frame
    ''' that Transform maps into; for example, transformed ends (0.01,0,0) and (0.01,0,0.03) give a
    ''' difference of (0,0,0.03), which normalises to (0,0,1).
    ''' </summary>
    Public Sub GetCavityAxis(ByRef oAxisLine As SketchSegment, _
                                 ByRef oAxis As MathVector, _
                                 ByRef Transform As MathTransform)

        Dim pts(2) As Double
        Dim oStartPoint As MathPoint
        Dim oEndPoint As MathPoint

        ' Each endpoint is copied into a MathPoint so that Transform can be applied to it, because
        ' the sketch segment only gives raw coordinates.
        pts(0) = oAxisLine.GetStartPoint2.X
        pts(1) = oAxisLine.GetStartPoint2.Y
        pts(2) = oAxisLine.GetStartPoint2.Z
        oStartPoint = swMathUtil.CreatePoint(pts)

        pts(0) = oAxisLine.GetEndPoint2.X
        pts(1) = oAxisLine.GetEndPoint2.Y
        pts(2) = oAxisLine.GetEndPoint2.Z
        oEndPoint = swMathUtil.CreatePoint(pts)

        oStartPoint = oStartPoint.MultiplyTransform(Transform)
        oEndPoint = oEndPoint.MultiplyTransform(Transform)

        ' The points are turned into vectors only so they can be subtracted; the axis is the end
        ' vector minus the start vector.
        Dim oStartPt As MathVector = oStartPoint.ConvertToVector
        Dim oEndPt As MathVector = oEndPoint.ConvertToVector

        oAxis = (oEndPt.Subtract(oStartPt))
        oAxis = oAxis.Normalise

        oStartPoint = Nothing
        oEndPoint = Nothing
        oStartPt = Nothing
        oEndPt = Nothing

    End Sub

    ''' <summary>
    ''' This function is for upgrading the previous version cavities
    ''' </summary>
    Public Function UpgradePrvCavity(ByRef oCaviyCompID As String, _
                                     ByRef oface As Face2, _
                                     ByRef oPoint As MathPoint, _
                                     ByRef oCavityStruct As CCavityStructure, _
                                     Optional ByRef oCavityStructColl As CCavityStructs = Nothing, _
                                     Optional ByRef oParentCavCPoint As MathPoint = Nothing, _
                                     Optional ByRef FPRotation As Double = 0, _
                                     Optional ByVal IsVirtualDesignMode As Boolean = False) As Boolean

        ' Stays Nothing unless the virtual footprint branch gathers child structures, and it is
        ' passed to the VirtualFootprint constructor either way.
        Dim oCavityStructarray() As CCavityStructure = Nothing

        ' The attribute name is the component ID with "ATT" added, so an ID of "C12" gives
        ' "C12ATT".
        strComponentFootprintID = oCaviyCompID
        Attname = strComponentFootprintID + "ATT"
        oModelView.SuppressWaitCursorDuringRedraw = False
        ' New entities are added directly to the database and kept hidden while the tree and
        ' graphics are frozen; every exit path undoes these settings.
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)

        swfeatmngr.EnableFeatureTree = False
        swfeatmngr.EnableFeatureTreeWindow = False

        oModelView.EnableGraphicsUpdate = False

        If IsVirtualDesignMode Then
            ' Child structures are gathered only when a collection is supplied and the main
            ' structure is a footprint.
            If oCavityStructColl IsNot Nothing And oCavityStruct.IsFootPrint Then
                Dim iLoop As Integer
                ' The collection is indexed from 1 and the array from 0, and the array grows by
                ' one slot on each pass, so a Count of 3 fills slots 0 to 2.
                For iLoop = 1 To oCavityStructColl.Count
                    Dim oTempCavStruct As New CCavityStructure
                    oTempCavStruct = oCavityStructColl.Item(iLoop)
                    ReDim Preserve oCavityStructarray(iLoop - 1)
                    ' Each child is tied to the parent by setting its FootPrintID to the parent's
                    ' CavityID before its port information is changed.
                    oTempCavStruct.FootPrintID = oCavityStruct.CavityID
                    mdlCutOrCopyAndPasteCavity.changePortInformation(oTempCavStruct)
                    oCavityStructarray(iLoop - 1) = oTempCavStruct
                Next

            End If

            ' The main structure is handled after its children, which already hold its CavityID,
            ' and it becomes its own footprint under the current component ID.
            mdlCutOrCopyAndPasteCavity.changePortInformation(oCavityStruct)
            oCavityStruct.FootPrintID = oCavityStruct.CavityID
            oCavityStruct.ComponentID = strComponentFootprintID


            Dim oVirtualFootprint As VESTVirtualFeature975.VirtualFootprint

            oVirtualFootprint = New VESTVirtualFeature975.VirtualFootprint(swApp, _
                                                                           partDoc, _
                                                                           LengthUnit, _
                                                                           oCavityStruct, _
                                                                           oCavityStructarray)

            If oVirtualFootprint IsNot Nothing Then
                oVirtualFootprint.ComponetID = strComponentFootprintID
                ' The rotation passed here is taken from mdlInsertCavity.FootPrintRotation.
                oVirtualFootprint.InsertCavity(oface, oPoint, mdlInsertCavity.FootPrintRotation, True, True)
            End If
            oVirtualFootprint = Nothing


        Else
            ' Axis planes are created before the cavity is built from its structure data.
            CreateAxisPlanes()
            ' On failure, this path restores the same document, tree and view settings as the
            ' normal exit and returns False.
            If CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, oCavityStructColl, True, Nothing, "", False) = False Then
                UpgradePrvCavity = False
                swfeatmngr.EnableFeatureTree = True
                swfeatmngr.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                Exit Function
            End If
        End If

        ' Restores the batch settings for both branches; the virtual branch has no failure check,
        ' so it always reaches this point and returns True.
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        swfeatmngr.EnableFeatureTree = True
        swfeatmngr.EnableFeatureTreeWindow = True

        oModelView.EnableGraphicsUpdate = True

        oModelView.SuppressWaitCursorDuringRedraw = True


        UpgradePrvCavity = True

    End Function

#End Region

End Class

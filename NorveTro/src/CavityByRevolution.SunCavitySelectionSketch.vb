Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished

Imports VESTReadCavityData975
Imports VESTCavityStructure975


Imports VESTVirtualFeature975
Imports VESTCreateSlot975
Imports VESTAssyEnvelope975
Imports VESTColorCavity975
Imports VESTMDToolsSettings975
Imports VESTNetColor975
Imports VESTORingGroove975
Imports SysaVo
Imports VESTManifold975
Imports CavityXSectionControl975
Imports VESTLockCheck975


Partial Public Class CavityByRevolution

#Region "FILE NAME: CavityByRevolution.vb    TYPE: (part of) Class Module (NET)"
    '==================================================================================================================
    ' FILE NAME: CavityByRevolution.vb                 TYPE: (part of) Class Module
    '
    ' Defines CavityByRevolution class.
    '
    '==================================================================================================================

    '
    ' CavityByRevolution class
    '
    ' Defines a cavity by revolution given a tapered hole with revolution axis.
    '


#End Region

#Region "FILE NAME: CavityByRevolution.vb    TYPE: (part of) procedures"

    '+++
    ' Finds rev cut profile. If it is on a perpendicular face to the selected cavity face,
    ' returns the profile so other code can swap the selected face and sketch, if necessary.
    ' Only applicable if we're revolving to the sun, i.e., the part has to be rotated to line
    ' up the Rv axis with the part's Z axis so it's easier to create the coordinate parts for
    ' the cavity. In this case the face selected for the cavity and the profile sketch used
    ' for the revolution are on perpendicular planes.
    '+++
    Private Function GetSunCavitySelectionSketch(ByVal oFeat As Feature) As Sketch

        Dim nI As Short
        Dim oSketch As Sketch
        Dim oSketchFeat As Feature

        ' Reassigning the ByVal parameter leaves the caller's feature reference unchanged. From
        ' here on, oFeat is the cut's first sub-feature.
        oFeat = oFeat.GetFirstSubFeature
        oSketch = TryCast(oFeat.GetSpecificFeature2, Sketch)
        
        ' If the cut's first sub-feature is not a profile sketch, the function falls through and
        ' returns Nothing.
        If oFeat.GetTypeName = "ProfileFeature" Then
            ' Sometimes cavity created with "flow feature from curve" instead of a sketched line,
            ' so get child sketch and check feature type name:
            Dim vChildFeats As Object = oFeat.GetChildren
            ' GetChildren gives Nothing when the sketch has no children, so the loop is skipped
            ' and the function returns Nothing.
            If Not IsNothing(vChildFeats) Then
                ' The bounds are read from the returned array rather than assumed to start at
                ' zero.
                For nI = LBound(vChildFeats) To UBound(vChildFeats)
                    oSketchFeat = vChildFeats(nI)
                    ' Only the first child that is itself a profile sketch is returned. Any later
                    ' matches are ignored.
                    If oSketchFeat.GetTypeName = "ProfileFeature" Then
                        GetSunCavitySelectionSketch = oSketchFeat.GetSpecificFeature2
                        Exit Function
                    End If
                Next nI
                oSketchFeat = Nothing
            End If
        End If
       
    End Function

#End Region

End Class

' Gives the partial class helper routines for cavity features: it joins array values into a
' colon-delimited string, finds sketch entities inside a feature, flips a reference plane through
' a command, and builds a rotation transform. Both sketch searches read the sketch of the second
' sub-feature under the parent feature and hand the match back through a ByRef argument. Three
' thin wrappers forward to cavity copy, data population and hole creation routines. Before
' copying, the copy module's failure flag is set from this class's IsFeatureFailedCCR.
Imports System.Math
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swdocumentmgr
Imports SolidWorks.Interop.swpublished
Imports VESTColorCavity975
Imports VESTReadCavityData975
Imports VESTCavityStructure975
Imports System.Windows.Forms
Imports VESTDRC975
Imports VESTManifold975
Imports Microsoft.VisualBasic
Imports VESTLockCheck975
Imports VESTCavityStructure975.CCavityStructures
Imports VESTCavityStructure975.CCavityStructure
Imports VESTCavityStructure975.CCavityStructs

Partial Public Class CavityByRevolution

    'The main job of this function is to take a Variant holding an array of
    '''''values and then turn that value into a delimited string that can be saved and read back later.
    Public Function StorePersistantIDObjectValuesToString(ByRef Val As Object) As String

        Dim i As Integer

        Dim locatr_string As String = ""

        ' Walks indexes 0 to UBound, so an array with no elements skips the loop, and a non-array
        ' argument raises an error from UBound. For {12, 7, 3} the result is "12:7:3".
        For i = 0 To UBound(Val)

            ' The separator is only added after something has already been appended, so the string
            ' never starts with a colon.
            If locatr_string = "" Then

                locatr_string = locatr_string & Val(i)
            Else
                locatr_string = locatr_string + ":" & Val(i)
            End If

        Next i

        Return locatr_string

    End Function

    Public Function GetCavityAxisForAdvHole(ByRef oApp As SldWorks, ByVal oParentFeat As SolidWorks.Interop.sldworks.Feature, ByRef oCylinderAxis As Object) As Boolean

        Dim oSubFeat As Feature
        Dim oSketch As Sketch
        Dim objSketchSegmentCircle As SketchSegment
        Dim oSketchSegment As SketchSegment

        ' The sketch is taken from the sub-feature after the first one, so the parent must have at
        ' least two sub-features.
        oSubFeat = oParentFeat.GetFirstSubFeature().GetNextSubFeature()

        oSketch = oSubFeat.GetSpecificFeature()

        Try

            For Each oSketchSegment In oSketch.GetSketchSegments

                Try

                    ' The first construction-geometry segment wins. Errors on one segment are
                    ' ignored so the scan can go on to the next.
                    If oSketchSegment.ConstructionGeometry Then
                        oCylinderAxis = oSketchSegment
                        Exit For
                    End If
                Catch ex As Exception

                End Try


            Next

        Catch ex As Exception

        End Try

        ' The function stays False unless oCylinderAxis holds an object after the search.
        If oCylinderAxis IsNot Nothing Then
            GetCavityAxisForAdvHole = True
        End If


    End Function
    Public Function FlipPlaneNormal(swApp As SldWorks, ByVal RefPlane As SolidWorks.Interop.sldworks.Feature) As Boolean

        Dim bRet As Boolean

        ' Passing False replaces the current selection, so the command that follows acts on this
        ' plane alone.
        bRet = RefPlane.Select2(False, 0)

        'This function will flip the normal to the refplane!
        bRet = swApp.RunCommand(3113, "")

        ' Only the command's result is returned, because it overwrites the result of the
        ' selection.
        Return bRet

    End Function

    Public Sub ReCreateCavityForInclination(swapp As SldWorks, partDoc As ModelDoc2, oCav As Object, oPointToInsert As MathPoint, oFaceToInsert As Face2, LengthUnit As swLengthUnit_e, oCavityStruct As CCavityStructure, oCavityStructureColl As CCavityStructs)


        ' The flag is copied before the call so it is already set when the copy runs.
        mdlCutOrCopyAndPasteCavity.IsFeatureFailedCutOrCopy = IsFeatureFailedCCR

        Call mdlCutOrCopyAndPasteCavity.CopyCavity(swapp, partDoc, oCav, oPointToInsert, oFaceToInsert, LengthUnit, "", True, oCavityStruct, oCavityStructureColl, False)


    End Sub

    Public Sub PopulateFPDataNewForInclination(swApp As SldWorks, partDoc As ModelDoc2, oCavity As Object, ByRef oCavityStructColl As CCavityStructs, LengthUnit As swLengthUnit_e,
                                               Optional IncludeParent As Boolean = True, Optional IsChangeGuid As Boolean = False)


        ' Forwards every argument unchanged, including both optional flags.
        PopulateFPDataNew(swApp, partDoc, oCavity, oCavityStructColl, LengthUnit, IncludeParent, IsChangeGuid)

    End Sub

    Public Function GetCavityCenterPoint(ByRef oApp As SldWorks, ByVal oParentFeat As SolidWorks.Interop.sldworks.Feature, ByRef oCenterLine As Object) As Boolean

        Dim oSubFeat As Feature
        Dim oSketch As Sketch
        Dim oSketchSegment As SketchSegment
        Dim oSketchRelation As SketchRelation
        Dim oSketchLine As SketchPoint
        Dim oSketchPoint As SketchPoint
        Dim oSketchSegmentCircle As SketchSegment
        Dim bIsFound As Boolean
        Dim oFace As Face2
        Dim oEdge As Edge
        Dim oModelEnt As ModelEntity

        ' Reads the sketch from the same sub-feature position as GetCavityAxisForAdvHole.
        oSubFeat = oParentFeat.GetFirstSubFeature().GetNextSubFeature()

        oSketch = oSubFeat.GetSpecificFeature()

        Dim oCutSketchSegment As SketchLine

        bIsFound = False
        oSketchSegmentCircle = Nothing
        oSketchLine = Nothing
        oCutSketchSegment = Nothing

        Try
            For Each oSketchSegment In oSketch.GetSketchSegments

                For Each oSketchRelation In oSketchSegment.GetRelations
                    ' Picks the first segment that has any relation of type 5. The Exit For leaves
                    ' only the relation loop.
                    If oSketchRelation.GetRelationType = 5 Then
                        oSketchSegmentCircle = oSketchSegment
                        bIsFound = True
                        Exit For
                    End If
                Next

                ' Stops the outer segment loop once a match has been found.
                If Not oSketchSegmentCircle Is Nothing Then Exit For

            Next

        Catch ex As Exception

        End Try

        ' Any exception leaves whatever was found so far, which may be Nothing. In that case the
        ' function returns False.
        oCenterLine = oSketchSegmentCircle

        If Not oCenterLine Is Nothing Then
            GetCavityCenterPoint = True

        End If

    End Function
    Public Function EditCreateCavityWithParamHole(ByRef FeatureCavityStructure As CCavityStructure, Optional ByVal foredit As Boolean = False, Optional ByRef newNearArr As SolidWorks.Interop.sldworks.AdvancedHoleElementData() = Nothing) As Boolean

        ' Passes the structure and newNearArr on, with the other inputs as Nothing, True in the
        ' seventh position and 0 last.
        Return CreateCavityWithParamHole(FeatureCavityStructure, Nothing, Nothing, Nothing, Nothing, Nothing, True, newNearArr, 0)

    End Function
    Public Function GetRotationTransformMatrix(oPoint As MathPoint, RotationAngle As Double, MathUtil As MathUtility, FaceNormal As SolidWorks.Interop.sldworks.MathVector) As SolidWorks.Interop.sldworks.MathTransform

        Dim oTransform As SolidWorks.Interop.sldworks.MathTransform

        ' The transform rotates about the axis through oPoint along FaceNormal by RotationAngle.
        oTransform = MathUtil.CreateTransformRotateAxis(oPoint, FaceNormal, RotationAngle)

        Return (oTransform)

    End Function

End Class

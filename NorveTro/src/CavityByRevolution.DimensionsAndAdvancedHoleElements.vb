' Builds dimensions and advanced-hole elements for a cavity formed by revolution. Dimensions are
' added to the active document by selecting two entities, mapping a sketch-space location into
' model space and resizing the label text. Hole element builders return configured straight or
' countersink element data for the caller to assemble. They share the class-level selection data,
' math utility and application object. A helper wraps COM objects so they can be passed as
' dispatch arrays.
Option Strict Off
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTManifold975.VESTFunctionsTreatCommonFeatures
Imports SolidWorks.Interop.dmsportsolidworks

Imports System.Runtime.InteropServices
Imports System.Math
Imports VestLocalization975.VESTLocalization

Partial Public Class CavityByRevolution


    ''' <summary>
    ''' Dimensions two sketch segments and returns the new display dimension, or Nothing if creation
    ''' fails or any exception is swallowed. X, Y and Z are sketch coordinates for the text position
    ''' and are converted to model space before placing. IsHorizontal picks a horizontal-only
    ''' dimension instead of a smart one.
    ''' </summary>
    Public Function CreateDimensionNew(ByVal oObj1 As SketchSegment, ByVal oObj2 As SketchSegment, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal sketchToModeltransform As MathTransform, Optional ByRef IsHorizontal As Boolean = False) As DisplayDimension
        ' create a smart dimension once selection entities and location
        Dim myPoint() As Double
        Dim status As Boolean
        Dim swAnnot As Annotation
        Dim swDispDim As SolidWorks.Interop.sldworks.DisplayDimension
        Dim swMathPnt As MathPoint
        Dim textFormat As TextFormat


        Try


            ReDim myPoint(2)

            ' The first Select4 with False replaces any existing selection and the second with
            ' True appends to it, so exactly these two entities are selected when the dimension is
            ' added.
            status = oObj1.Select4(False, swSelData)
            status = oObj2.Select4(True, swSelData)

            myPoint(0) = X
            myPoint(1) = Y
            myPoint(2) = Z

            swMathPnt = swMathUtil.CreatePoint(myPoint)
            ' The add-dimension calls take a model-space location, so the sketch point is mapped
            ' through the sketch-to-model transform first; without this the text lands in the
            ' wrong place for any sketch not on the model's default plane.
            swMathPnt = swMathPnt.MultiplyTransform(sketchToModeltransform)

            If IsHorizontal = False Then

                swDispDim = swApp.ActiveDoc.AddDimension2(swMathPnt.ArrayData(0), swMathPnt.ArrayData(1), swMathPnt.ArrayData(2))

            Else

                swDispDim = swApp.ActiveDoc.AddHorizontalDimension2(swMathPnt.ArrayData(0), swMathPnt.ArrayData(1), swMathPnt.ArrayData(2))

            End If

            ' The message queue is pumped twice so the UI can process the new dimension before its
            ' annotation is read.
            Application.DoEvents()
            Application.DoEvents()

            If Not swDispDim Is Nothing Then

                swAnnot = swDispDim.GetAnnotation
                ' The last text format index is GetTextFormatCount minus one; its character height
                ' is set to 10 points and written back to the annotation.
                textFormat = swAnnot.GetTextFormat(swAnnot.GetTextFormatCount - 1)
                textFormat.CharHeightInPts = 10
                status = swAnnot.SetTextFormat(swAnnot.GetTextFormatCount - 1, False, textFormat)

                CreateDimensionNew = swDispDim

            End If

            ' Both entities are deselected so the next dimension call starts from a clean
            ' selection.
            oObj1.DeSelect()
            oObj2.DeSelect()
            swDispDim = Nothing
            swAnnot = Nothing
            textFormat = Nothing
            swMathPnt = Nothing
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Late-bound overload of the segment version with identical steps, for callers holding
    ''' entities typed as Object, such as points or edges; it relies on Option Strict Off to resolve
    ''' Select4 and DeSelect at run time.
    ''' </summary>
    Public Function CreateDimensionNew(ByVal oObj1 As Object, ByVal oObj2 As Object, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal sketchToModeltransform As MathTransform, Optional ByRef IsHorizontal As Boolean = False) As DisplayDimension
        ' create a smart dimension once selection entities and location
        Dim myPoint() As Double
        Dim status As Boolean
        Dim swAnnot As Annotation
        Dim swDispDim As SolidWorks.Interop.sldworks.DisplayDimension
        Dim swMathPnt As MathPoint
        Dim textFormat As TextFormat


        Try


            ReDim myPoint(2)

            status = oObj1.Select4(False, swSelData)
            status = oObj2.Select4(True, swSelData)

            myPoint(0) = X
            myPoint(1) = Y
            myPoint(2) = Z

            swMathPnt = swMathUtil.CreatePoint(myPoint)
            swMathPnt = swMathPnt.MultiplyTransform(sketchToModeltransform)

            If IsHorizontal = False Then

                swDispDim = swApp.ActiveDoc.AddDimension2(swMathPnt.ArrayData(0), swMathPnt.ArrayData(1), swMathPnt.ArrayData(2))

            Else

                swDispDim = swApp.ActiveDoc.AddHorizontalDimension2(swMathPnt.ArrayData(0), swMathPnt.ArrayData(1), swMathPnt.ArrayData(2))

            End If

            Application.DoEvents()
            Application.DoEvents()

            If Not swDispDim Is Nothing Then

                swAnnot = swDispDim.GetAnnotation
                textFormat = swAnnot.GetTextFormat(swAnnot.GetTextFormatCount - 1)
                textFormat.CharHeightInPts = 10
                status = swAnnot.SetTextFormat(swAnnot.GetTextFormatCount - 1, False, textFormat)

                CreateDimensionNew = swDispDim

            End If


            oObj1.DeSelect()
            oObj2.DeSelect()
            swDispDim = Nothing
            swAnnot = Nothing
            textFormat = Nothing
            swMathPnt = Nothing
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Dimensions two sketch points using a smart dimension only, with no horizontal option. Its
    ''' label is 14 points and bold, larger than the 10-point labels of CreateDimensionNew.
    ''' </summary>
    Public Function CreateDimensionBold(ByVal oObj1 As SketchPoint, ByVal oObj2 As SketchPoint, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal sketchToModeltransform As MathTransform) As DisplayDimension
        ' create a smart dimension once selection entities and location
        Dim myPoint() As Double
        Dim status As Boolean
        Dim swAnnot As Annotation
        Dim swDispDim As SolidWorks.Interop.sldworks.DisplayDimension
        Dim swMathPnt As MathPoint
        Dim textFormat As TextFormat


        Try


            ReDim myPoint(2)

            status = oObj1.Select4(False, swSelData)
            status = oObj2.Select4(True, swSelData)

            myPoint(0) = X
            myPoint(1) = Y
            myPoint(2) = Z

            swMathPnt = swMathUtil.CreatePoint(myPoint)
            swMathPnt = swMathPnt.MultiplyTransform(sketchToModeltransform)


            swDispDim = swApp.ActiveDoc.AddDimension2(swMathPnt.ArrayData(0), swMathPnt.ArrayData(1), swMathPnt.ArrayData(2))

            Application.DoEvents()
            Application.DoEvents()


            If Not swDispDim Is Nothing Then
                swAnnot = swDispDim.GetAnnotation
                textFormat = swAnnot.GetTextFormat(swAnnot.GetTextFormatCount - 1)
                textFormat.CharHeightInPts = 14
                textFormat.Bold = True
                status = swAnnot.SetTextFormat(swAnnot.GetTextFormatCount - 1, False, textFormat)

                CreateDimensionBold = swDispDim
            End If

            oObj1.DeSelect()
            oObj2.DeSelect()
            swDispDim = Nothing
            swAnnot = Nothing
            textFormat = Nothing
            swMathPnt = Nothing
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Returns straight element data for a blind hole of the given diameter and depth, or Nothing
    ''' on any exception. The element is only configured here; adding it to a feature is up to the
    ''' caller.
    ''' </summary>
    Public Function CreateCylinderUsingAdvancedHole(ByVal swModel As ModelDoc2, ByRef diameter As Double, ByRef depth As Double, ByVal angle As Double, ByVal IsFlatBottom As Boolean, LengthUnit As swLengthUnit_e) As StraightElementData
        Dim swAdvHoleDataXInchStraight As AdvancedHoleElementData
        Dim swHoleDataStraight As StraightElementData

        Try
            'use angular measures of angle, not doubles of it!!!!

            swAdvHoleDataXInchStraight = swModel.Extension.CreateAdvancedHoleElementData(swAdvancedHoleElementTypes_e.swAdvancedHoleElementType_Straight)

            ' Inch models get Standard 0 and an inch size string, all others get Standard 1 and a
            ' metric size string. The real size comes from DiameterOverride with the caller's
            ' diameter, not from the size string.
            swAdvHoleDataXInchStraight.Orientation = 0
            If LengthUnit = swLengthUnit_e.swINCHES Then
                swAdvHoleDataXInchStraight.Standard = 0
                swAdvHoleDataXInchStraight.FastenerType = 18
                swAdvHoleDataXInchStraight.Size = "1/4"
            Else
                swAdvHoleDataXInchStraight.Standard = 1
                swAdvHoleDataXInchStraight.FastenerType = 39
                swAdvHoleDataXInchStraight.Size = "Ø5.0"
            End If

            swAdvHoleDataXInchStraight.Diameter = diameter

            swAdvHoleDataXInchStraight.BlindDepth = depth
            swAdvHoleDataXInchStraight.EndCondition = swEndConditions_e.swEndCondBlind
            swAdvHoleDataXInchStraight.DiameterOverride = True


            'define if hole end is flat or tip
            swHoleDataStraight = swAdvHoleDataXInchStraight
            ' EndShape is 0 in both branches, so only the drill point angle differs. With a
            ' pointed end, the caller's half-angle is doubled into the included angle, for example
            ' 0.6 becomes 1.2; with a flat bottom, the fixed value 3.141593 is used instead.
            If IsFlatBottom = False Then
                swHoleDataStraight.EndShape = 0
                swHoleDataStraight.DrillPointAngle = 2 * angle
                swHoleDataStraight.DrillPointAngleOverride = True
            Else
                swHoleDataStraight.EndShape = 0
                swHoleDataStraight.DrillPointAngle = 3.141593
                swHoleDataStraight.DrillPointAngleOverride = True
            End If


            CreateCylinderUsingAdvancedHole = swHoleDataStraight

        Catch ex As Exception
            CreateCylinderUsingAdvancedHole = Nothing

        End Try
    End Function


    ''' <summary>
    ''' Returns countersink element data for a blind cone frustum on the near side, with Orientation
    ''' 0. If any exception occurs, the local is cleared and the function returns its default of
    ''' Nothing.
    ''' </summary>
    Public Function CreateConeFrustumUsingAdvancedHole(ByVal swModel As ModelDoc2, ByRef diameter As Double, ByRef depth As Double, ByRef angle As Double, LengthUnit As swLengthUnit_e) As CountersinkElementData
        Dim swAdvHoleDataXInchCountersink As AdvancedHoleElementData

        Try
            'use angular measures of angle, not doubles of it!!!!

            swAdvHoleDataXInchCountersink = swModel.Extension.CreateAdvancedHoleElementData(swAdvancedHoleElementTypes_e.swAdvancedHoleElementType_Countersink)

            swAdvHoleDataXInchCountersink.Orientation = 0
            If LengthUnit = swLengthUnit_e.swINCHES Then
                swAdvHoleDataXInchCountersink.Standard = 0
                swAdvHoleDataXInchCountersink.FastenerType = 16
                swAdvHoleDataXInchCountersink.Size = "1/4"
            Else
                swAdvHoleDataXInchCountersink.Standard = 1
                swAdvHoleDataXInchCountersink.FastenerType = 37
                swAdvHoleDataXInchCountersink.Size = "M5"
            End If

            swAdvHoleDataXInchCountersink.Diameter = diameter

            swAdvHoleDataXInchCountersink.BlindDepth = depth
            swAdvHoleDataXInchCountersink.EndCondition = swEndConditions_e.swEndCondBlind
            swAdvHoleDataXInchCountersink.DiameterOverride = True


            ' Casting to the countersink interface exposes the angle and end-condition override
            ' flags. Without EndConditionOverride the blind depth set above is not applied.
            Dim swHoleDataCountersink As CountersinkElementData = swAdvHoleDataXInchCountersink

            swHoleDataCountersink.EndConditionOverride = True 'this is realy important!!
            swHoleDataCountersink.AngleOverride = True
            ' angle is the half-angle measured from the hole axis, and the element takes the full
            ' included angle. A half-angle of 0.5 rad yields a 1.0 rad countersink.
            swHoleDataCountersink.Angle = 2 * angle 'cause angle origin started in top not in side regarding horizon


            CreateConeFrustumUsingAdvancedHole = swHoleDataCountersink

        Catch ex As Exception

            swAdvHoleDataXInchCountersink = Nothing

        End Try
    End Function


    ''' <summary>
    ''' Identical to CreateConeFrustumUsingAdvancedHole except that Orientation is 1, so the frustum
    ''' is built from the far side. The same unit branch, overrides and doubling of the half-angle
    ''' apply.
    ''' </summary>
    Public Function CreateConeFrustumFarSideUsingAdvancedHole(ByVal swModel As ModelDoc2, ByRef diameter As Double, ByRef depth As Double, ByRef angle As Double, LengthUnit As swLengthUnit_e) As CountersinkElementData
        Dim swAdvHoleDataXInchCountersink As AdvancedHoleElementData

        Try
            'use angular measures of angle, not doubles of it!!!!

            swAdvHoleDataXInchCountersink = swModel.Extension.CreateAdvancedHoleElementData(swAdvancedHoleElementTypes_e.swAdvancedHoleElementType_Countersink)

            swAdvHoleDataXInchCountersink.Orientation = 1
            If LengthUnit = swLengthUnit_e.swINCHES Then
                swAdvHoleDataXInchCountersink.Standard = 0
                swAdvHoleDataXInchCountersink.FastenerType = 16
                swAdvHoleDataXInchCountersink.Size = "1/4"
            Else
                swAdvHoleDataXInchCountersink.Standard = 1
                swAdvHoleDataXInchCountersink.FastenerType = 37
                swAdvHoleDataXInchCountersink.Size = "M5"
            End If


            swAdvHoleDataXInchCountersink.Diameter = diameter

            swAdvHoleDataXInchCountersink.BlindDepth = depth
            swAdvHoleDataXInchCountersink.EndCondition = swEndConditions_e.swEndCondBlind
            swAdvHoleDataXInchCountersink.DiameterOverride = True


            Dim swHoleDataCountersink As CountersinkElementData = swAdvHoleDataXInchCountersink

            swHoleDataCountersink.EndConditionOverride = True 'this is realy important!!
            swHoleDataCountersink.AngleOverride = True
            swHoleDataCountersink.Angle = 2 * angle 'cause angle origin started in top not in side regarding horizon


            CreateConeFrustumFarSideUsingAdvancedHole = swHoleDataCountersink

        Catch ex As Exception

            swAdvHoleDataXInchCountersink = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Wraps each object in a DispatchWrapper so a COM method receives them as an array of
    ''' IDispatch rather than VARIANTs. The result has the same length and order as the input.
    ''' </summary>
    Public Function ObjectArrayToDispatchWrapperArray(ByVal Objects() As Object) As DispatchWrapper()
        Dim i As Integer

        Dim nSize As Integer = 0

        ' The output is dimensioned with upper bound (nSize + 1) - 1, which equals the input's
        ' upper bound. Three objects give nSize 2 and slots 0 through 2. An empty input gives -1,
        ' so an empty array is returned and the loop never runs. A Nothing input throws on
        ' GetUpperBound.
        nSize = Objects.GetUpperBound(0)

        Dim oDispArr(((nSize + 1) - 1)) As DispatchWrapper

        i = 0
        For i = 0 To nSize Step 1

            oDispArr(i) = New DispatchWrapper(Objects(i))

        Next i

        ObjectArrayToDispatchWrapperArray = oDispArr
    End Function


End Class

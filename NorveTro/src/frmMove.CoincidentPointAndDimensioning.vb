' Edits a slot sketch in the part held by the form's shared partDoc field. It finds the sketch
' point that sits on a parent cavity's center, removes that point's coincident relation, and
' deletes named dimensions. GetCoIncidentPoint returns the constrained point that
' DeleteCoIncedentConstraint expects as input. Both delete routines first select the sketch
' feature and enter sketch editing through partDoc, so partDoc must be the part that owns the
' sketch.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VESTReadCavityData975
Imports VESTCavityStructure975
Imports VESTCavityGraphics975
Imports System.Xml.XPath
Imports VESTDatabaseUtility975
Imports VESTVirtualFeature975
Imports VESTLockCheck975
Imports SysaVo
Imports VESTEmbossText975
Imports VESTNetColor975
Imports VESTORingGroove975
Imports VESTDRC975

Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

#Region "Slot Feature Sketch Co Incident Point"

    ''' <summary>
    ''' Returns Nothing when no point matches or no matching point has a coincident relation;
    ''' otherwise the first qualifying point in GetSketchPoints order is returned.
    ''' </summary>
    Public Function GetCoIncidentPoint(ByVal SlotSketch As Sketch, ByVal oParentCavCenterPoint As MathPoint) As SketchPoint


        Dim oSkPoint As SketchPoint
        Dim oCoIncidentPoint As SketchPoint

        Dim oMathTransform As MathTransform
        Dim oModelParentCavCenterPoint As MathPoint
        Dim relations As Object

        ' This transform maps model coordinates into the sketch's local space, so the center can
        ' be compared directly with sketch point X, Y and Z.
        oMathTransform = SlotSketch.ModelToSketchTransform
        oModelParentCavCenterPoint = oParentCavCenterPoint.MultiplyTransform(oMathTransform)

        For Each oSkPoint In SlotSketch.GetSketchPoints

            If Not oSkPoint Is Nothing Then
                ' Rounding each coordinate to 6 decimals absorbs floating noise from the
                ' transform; for example 0.0123456 and 0.01234561 both round to 0.012346 and
                ' match.
                If Math.Round(oModelParentCavCenterPoint.ArrayData(0), 6) = Math.Round(oSkPoint.X, 6) And Math.Round(oModelParentCavCenterPoint.ArrayData(1), 6) = Math.Round(oSkPoint.Y, 6) And Math.Round(oModelParentCavCenterPoint.ArrayData(2), 6) = Math.Round(oSkPoint.Z, 6) Then
                    ' An exception while reading relations is swallowed, and the scan continues
                    ' with the next point.
                    Try
                        relations = oSkPoint.GetRelations

                        If Not relations Is Nothing Then
                            Dim Relation As SketchRelation
                            For Each Relation In relations
                                If Relation.GetRelationType = swSketchRelations_e.swSketchRel_COINCIDENT Then
                                    oCoIncidentPoint = oSkPoint
                                    ' GoTo leaves both loops at once, keeping the first match.
                                    GoTo ext1
                                End If
                            Next

                        End If

                    Catch ex As Exception

                    End Try

                End If
            End If
        Next

ext1:

        Return oCoIncidentPoint


    End Function
    Private Sub DeleteCoIncedentConstraint(ByVal oSlotSketch As Sketch, ByVal SlotSketchPoint As SketchPoint)

        Dim SketchFeat As Feature
        Dim bRet As Boolean
        Dim SelMgr As SelectionMgr = CType(partDoc, PartDoc).SelectionManager

        Dim SelPoint As SelectData
        SelPoint = SelMgr.CreateSelectData()

        SketchFeat = oSlotSketch
        ' The sketch must be selected and opened with EditSketch before its point can be selected
        ' and its constraints deleted.
        SketchFeat.Select2(False, 0)
        partDoc.EditSketch()

        bRet = SlotSketchPoint.Select4(False, SelPoint)
        ' Deletes the coincident relations on the selected point; clearing the selection and
        ' rebuilding then update the model.
        partDoc.SketchConstraintsDel(0, "sgCOINCIDENT")
        partDoc.ClearSelection2(True)
        partDoc.EditRebuild3()


    End Sub
    Private Sub DeleteDimensioning(ByRef SlotSketch As Sketch, ByVal CavData As VESTReadCavityData975.Extensions.classes.CavityData)

        Dim sDim() As String
        ' Free8 holds dimension names separated by semicolons, the extension name first and the
        ' location name second; "D1;D2" gives "D1" and "D2", while "D1" leaves sDimLocation as a
        ' single space.
        sDim = CavData.Free8.Split(";")

        Dim sDimExt As String = " "
        Dim sDimLocation As String = " "


        If UBound(sDim) = 0 Then
            sDimExt = sDim(0)
        ElseIf UBound(sDim) >= 1 Then
            sDimExt = sDim(0)
            sDimLocation = sDim(1)
        End If

        Dim bStatus As Boolean
        Dim SketchFeat As Feature

        SketchFeat = SlotSketch
        SketchFeat.Select2(False, 0)
        partDoc.EditSketch()

        partDoc.ClearSelection2(True)

        Dim SketchDim As DisplayDimension
        SketchDim = SlotSketch.GetFirstDisplayDimension


        While Not SketchDim Is Nothing
            Dim dimAnnot As Annotation
            dimAnnot = SketchDim.GetAnnotation
            ' Names are compared case-insensitively.
            If SketchDim.GetDimension().Name.ToString().ToUpperInvariant = sDimExt.ToUpperInvariant Or SketchDim.GetDimension().Name.ToString().ToUpperInvariant = sDimLocation.ToUpperInvariant Then
                bStatus = dimAnnot.Select3(False, Nothing)
                partDoc.EditDelete()

            End If
            SketchDim = SlotSketch.GetNextDisplayDimension(SketchDim)

        End While

        ' The same scan runs again from the first dimension, so a matching dimension still in the
        ' sketch after the first pass is also deleted.
        SketchDim = SlotSketch.GetFirstDisplayDimension
        While Not SketchDim Is Nothing

            Dim dimAnnot As Annotation
            dimAnnot = SketchDim.GetAnnotation
            If SketchDim.GetDimension().Name.ToString().ToUpperInvariant = sDimExt.ToUpperInvariant Or SketchDim.GetDimension().Name.ToString().ToUpperInvariant = sDimLocation.ToUpperInvariant Then
                bStatus = dimAnnot.Select3(False, Nothing)
                partDoc.EditDelete()
            End If

            SketchDim = SlotSketch.GetNextDisplayDimension(SketchDim)

        End While

    End Sub

#End Region


End Class

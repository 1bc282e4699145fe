' Moves a SolidWorks triad manipulator to a cavity center and measures the overall extent of the
' part's solid bodies. On load the form sets vertex selection filters and its position. If
' CopyActivate returns True, it then folds every solid body's box into the shared BoxMin/BoxMax
' fields. UpdateManipulatorPosition either rebuilds the manipulator through CreateManipulator or
' moves the existing one to oNewCavityCenter. CreateManipulator drops any earlier handler,
' manipulator and triad before building new ones.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices
Imports NorveTro.CommonFunctions
Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

#Region "Variable"

#End Region

    Friend Sub UpdateManipulatorPosition(Optional ByVal CreateNew As Boolean = False)
        Dim oPoint As MathPoint
        Dim tempArray(2) As Double
        Dim bUpdated As Boolean

        ' The new center's three coordinates are copied element by element into a Double array,
        ' which CreatePoint turns into a fresh MathPoint.
        tempArray(0) = oNewCavityCenter.ArrayData(0)
        tempArray(1) = oNewCavityCenter.ArrayData(1)
        tempArray(2) = oNewCavityCenter.ArrayData(2)

        oPoint = swMathUtil.CreatePoint(tempArray)

        ' When CreateNew is True the whole manipulator is rebuilt, with oCavityCenter handed over
        ' alongside the new origin. Otherwise the existing swManip must already exist: only its
        ' Origin moves, and UpdatePosition redraws it.
        If CreateNew = True Then
            CreateManipulator(swApp, partDoc, oCavityCenter, oPoint, LengthUnit)
        Else
            swManip.Origin = oPoint
            bUpdated = swManip.UpdatePosition()
        End If

        oPoint = Nothing
    End Sub

    Public Sub CreateManipulator(oApp As SldWorks, oPartDoc As ModelDoc2, ByRef oCavityCenterPoint As MathPoint, oOrigin As MathPoint, LengthUnit As swLengthUnit_e)
        ' With On Error Resume Next a failing step does not stop the routine, because later lines
        ' still run. For example, the Cursor assignment runs even when no triad was obtained. The
        ' error is cleared at the end, so callers never see an exception.
        On Error Resume Next

        If Not swDragHdlr Is Nothing Then
            swDragHdlr = Nothing

        End If

        ' The old manipulator is removed from the view before its reference is released, so a
        ' rebuild does not leave a stale triad on screen.
        If Not swManip Is Nothing Then
            swManip.Remove()
            swManip = Nothing
        End If

        If Not swTriad Is Nothing Then
            swTriad = Nothing
        End If

        Dim modelView As ModelViewManager = oPartDoc.ModelViewManager
        ' The handler gets the application, the document, the cavity center by reference and the
        ' length unit. It also gets this form, the manifold face and a transform built from the
        ' same axes given to the triad below.
        swDragHdlr = New swTriadManipHdlrMoveCavity(oApp, oPartDoc, oCavityCenterPoint, LengthUnit)
        swDragHdlr.objFrm = Me
        swDragHdlr.ManifoldFace = oface
        swDragHdlr.oTransformation = GetTransformation()
        swManip = modelView.CreateManipulator(0, swDragHdlr)
        If Not swManip Is Nothing Then
            swTriad = swManip.GetSpecificManipulator()

            If Not swTriad Is Nothing Then
                swTriad.Origin = oOrigin
                ' X and Y come from oCoordSystem while Z is faceNormal, matching the axes
                ' GetTransformation composes.
                swTriad.XAxis = oCoordSystem.XAxis
                swTriad.YAxis = oCoordSystem.YAxis
                swTriad.ZAxis = faceNormal
            End If

            swManip.DoNotShow(1016) = True

            swTriad.Cursor = 1
            swManip.Show(oPartDoc)
        Else

        End If

        modelView = Nothing ' Release memory for variable

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub


    Private Function GetTransformation() As MathTransform
        ' ComposeTransform takes X, Y and Z axis vectors, a translation (the coordinate system
        ' origin as a vector) and a scale of 1.
        GetTransformation = swApp.GetMathUtility.ComposeTransform( _
                            oCoordSystem.XAxis, _
                            oCoordSystem.YAxis, _
                            faceNormal, _
                            oCoordSystem.Origin.ConvertToVector, _
                            1)
    End Function


    Private Sub frmMove_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Turning off cross-thread checks lets code on other threads touch this form's controls
        ' without raising an exception.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

        SetVertexSelectionFilters(swApp)

        ' A failure to place the dialog is ignored so loading continues.
        Try
            SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception

        End Try

        SkipUpdate = False

        If CopyActivate() = True Then

            GetManifoldBoundingBlock(partDoc)

        End If

    End Sub

    ''' <summary>
    ''' GetBodyBox returns two opposite corners as six values (x1,y1,z1,x2,y2,z2). For example,
    ''' boxes (0,0,0,10,5,2) and (-3,1,0,4,8,1) give X -3..10, Y 0..8 and Z 0..2. If the model has
    ''' no solid bodies or any call fails, the error is swallowed and the Box fields keep their
    ''' earlier values.
    ''' </summary>
    Public Sub GetManifoldBoundingBlock(swModel As ModelDoc2)
        Dim Bodies As Object
        Dim i As Short
        Dim swBody As Body2
        Dim boxObj As Object
        Try

            Bodies = swModel.GetBodies2(swBodyType_e.swSolidBody, False)
            For i = LBound(Bodies) To UBound(Bodies)

                swBody = Bodies(i)

                boxObj = swBody.GetBodyBox()

                ' The first body seeds each axis by ordering its two corner values. Later bodies
                ' only widen the range.
                If i = LBound(Bodies) Then

                    If boxObj(0) >= boxObj(3) Then
                        BoxMinX = boxObj(3)
                        BoxMaxX = boxObj(0)
                    Else
                        BoxMinX = boxObj(0)
                        BoxMaxX = boxObj(3)
                    End If

                    If boxObj(1) >= boxObj(4) Then
                        BoxMinY = boxObj(4)
                        BoxMaxY = boxObj(1)
                    Else
                        BoxMinY = boxObj(1)
                        BoxMaxY = boxObj(4)
                    End If

                    If boxObj(2) >= boxObj(5) Then
                        BoxMinZ = boxObj(5)
                        BoxMaxZ = boxObj(2)
                    Else
                        BoxMinZ = boxObj(2)
                        BoxMaxZ = boxObj(5)
                    End If

                Else

                    If boxObj(0) > BoxMaxX Then BoxMaxX = boxObj(0)
                    If boxObj(3) > BoxMaxX Then BoxMaxX = boxObj(3)

                    If boxObj(0) < BoxMinX Then BoxMinX = boxObj(0)
                    If boxObj(3) < BoxMinX Then BoxMinX = boxObj(3)


                    If boxObj(1) > BoxMaxY Then BoxMaxY = boxObj(1)
                    If boxObj(4) > BoxMaxY Then BoxMaxY = boxObj(4)

                    If boxObj(1) < BoxMinY Then BoxMinY = boxObj(1)
                    If boxObj(4) < BoxMinY Then BoxMinY = boxObj(4)


                    If boxObj(2) > BoxMaxZ Then BoxMaxZ = boxObj(2)
                    If boxObj(5) > BoxMaxZ Then BoxMaxZ = boxObj(5)

                    If boxObj(2) < BoxMinZ Then BoxMinZ = boxObj(2)
                    If boxObj(5) < BoxMinZ Then BoxMinZ = boxObj(5)

                End If

                swBody = Nothing

            Next
        Catch ex As Exception

        End Try


    End Sub


    Private Sub txtDistX_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistX.TextChanged
        ValidateNumericData(txtDistX, True)

    End Sub

    Private Sub txtDistX_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistX.Enter
        SelectText(txtDistX)

    End Sub

    Private Sub txtDistX_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDistX.KeyPress
        ProcessTextBoxForNumericValueNew(txtDistX, eventArgs, nDecimalLocation, True)
    End Sub

    Private Sub txtDistX_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistX.Leave
        ' Moving focus to Cancel skips validation so the user can leave without a forced
        ' correction.
        If Me.ActiveControl Is cmdCancel Then
            Exit Sub
        End If

        ' The cavity is moved only when bFlag is set and the text is numeric. If
        ' changeCavityLocation reports failure, focus returns to the box, but bRequiredUpdate is
        ' still set.
        If bFlag = True Then
            If IsNumeric(txtDistX.Text) = True Then
                If changeCavityLocation(True, False, False, True) = False Then
                    txtDistX.Focus()
                End If

            End If
        End If
        bRequiredUpdate = True
    End Sub


    Private Sub txtDistY_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistY.TextChanged
        ValidateNumericData(txtDistY, True)

    End Sub

    Private Sub txtDistY_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistY.Enter
        SelectText(txtDistY)

    End Sub

    Private Sub txtDistY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDistY.KeyPress
        ProcessTextBoxForNumericValueNew(txtDistY, eventArgs, nDecimalLocation, True)

    End Sub

End Class

Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityGraphics975

''' <summary>
''' Moves the origin of frmMove's coordinate system on the face: the new origin is the old one
''' shifted by X and Y (in the part's length unit) along the frame's own axes; the axes stay.
''' frmMove waits until IsOK or isCancel is set and then reads oCoordinateSystem.
''' </summary>
Public Class frmChangeOrigin
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Public IsOK As Boolean = False
    Public isCancel As Boolean = False
    Public oCoordinateSystem As CoordinateSystem
    Private swApp As SldWorks
    Private partDoc As ModelDoc2
    Private oFace As Face2
    Private LengthUnit As swLengthUnit_e
    ''' <summary>
    ''' Copies of the caller's axes and origin, read with indexes 0 to 2, so each array must hold at
    ''' least three values.
    ''' </summary>
    Private dXAxis(), dYAxis(), dZAxis(), dOrigin() As Double
    Private Shared resManager As VestLocalization.ResManager

    Public Sub New(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal oCoordSystem As CoordinateSystem, ByVal oSelFace As Face2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()
        swApp = Value
        partDoc = oDocument
        oFace = oSelFace
        LengthUnit = nLengthUnit
        ' The manager is shared by every instance and is created here only if SetResourceManager
        ' has not already supplied one.
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        ' The caller cleans its frame up at once, so the numbers are kept here.
        dXAxis = oCoordSystem.XAxis.ArrayData
        dYAxis = oCoordSystem.YAxis.ArrayData
        dZAxis = oCoordSystem.ZAxis.ArrayData
        dOrigin = oCoordSystem.Origin.ArrayData
        Text = "Change Origin"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(220, 100)
        Dim lblX As New Label With {.Text = "X", .Left = 12, .Top = 15, .Width = 20}
        Dim lblY As New Label With {.Text = "Y", .Left = 12, .Top = 41, .Width = 20}
        txtX = New TextBox With {.Text = "0", .Left = 40, .Top = 12, .Width = 100}
        txtY = New TextBox With {.Text = "0", .Left = 40, .Top = 38, .Width = 100}
        cmdOK = New Button With {.Text = "OK", .Left = 50, .Top = 68, .Width = 75}
        cmdCancel = New Button With {.Text = "Cancel", .Left = 135, .Top = 68, .Width = 75}
        Controls.AddRange(New Control() {lblX, lblY, txtX, txtY, cmdOK, cmdCancel})
        ' Enter clicks OK and Esc clicks Cancel, so the keyboard follows the same paths as the
        ' buttons.
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' Checking IsNumeric first keeps CDbl from throwing on bad text; focus returns to the bad
        ' box and IsOK stays False, so the caller keeps waiting.
        If Not IsNumeric(txtX.Text) Then
            MsgBox("Enter a numeric value.", MsgBoxStyle.Information, "MDTools")
            txtX.Focus()
            Exit Sub
        End If
        If Not IsNumeric(txtY.Text) Then
            MsgBox("Enter a numeric value.", MsgBoxStyle.Information, "MDTools")
            txtY.Focus()
            Exit Sub
        End If
        ' Input is scaled to metres, the unit used for the frame's numbers: inches use 0.0254 and
        ' every other unit is taken as millimetres, so 10 typed in a millimetre part becomes 0.01.
        Dim dUnit As Double = IIf(LengthUnit = swLengthUnit_e.swINCHES, 0.0254, 0.001)
        Dim dX As Double = CDbl(txtX.Text) * dUnit
        Dim dY As Double = CDbl(txtY.Text) * dUnit
        Dim dNewOrigin(2) As Double
        For i As Integer = 0 To 2
            ' With origin (0,0,0), X axis (1,0,0), Y axis (0,1,0), X=10 and Y=5 in millimetres,
            ' the new origin is (0.01, 0.005, 0); the shift equals the typed distance only if the
            ' axes are unit length.
            dNewOrigin(i) = dOrigin(i) + dX * dXAxis(i) + dY * dYAxis(i)
        Next
        Dim swMathUtil As MathUtility = swApp.GetMathUtility
        ' A new frame is built from the stored copies, so the axes match the caller's and only the
        ' origin differs.
        oCoordinateSystem = New CoordinateSystem(swApp, partDoc)
        oCoordinateSystem.XAxis = swMathUtil.CreateVector(dXAxis)
        oCoordinateSystem.YAxis = swMathUtil.CreateVector(dYAxis)
        oCoordinateSystem.ZAxis = swMathUtil.CreateVector(dZAxis)
        oCoordinateSystem.Origin = swMathUtil.CreatePoint(dNewOrigin)
        IsOK = True
        ' IsOK is set before hiding; Hide keeps the form alive so the caller can still read
        ' oCoordinateSystem.
        Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        isCancel = True
        Close()
    End Sub

    Private Sub frmChangeOrigin_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing from the title bar without OK counts as a cancel, so the caller stops waiting
        ' either way.
        If Not IsOK Then isCancel = True
    End Sub

    ''' <summary>
    ''' Replaces the shared manager for all current and later instances.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
End Class

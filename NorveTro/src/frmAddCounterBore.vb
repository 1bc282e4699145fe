Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTReadCavityData975.Extensions.classes

''' <summary>
''' Adds a counterbore to the cavity picked by frmSelectCavity (MOrificePlug.selectedCavityData):
''' a new flat-bottomed top step of the given diameter and depth; the cavity's steps move one step
''' down, the counterbore is written into the first free machining row, and the cavity is rebuilt
''' in place as the add-drill command does.
''' </summary>
Public Class frmAddCounterBore
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtDia As System.Windows.Forms.TextBox
    Friend WithEvents txtDepth As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Private swApp As SldWorks
    Private partDoc As ModelDoc2
    Private LengthUnit As swLengthUnit_e
    ''' <summary>
    ''' Shared by every instance of the form. SetResourceManager can replace it, and the constructor
    ''' creates one only when none has been set yet.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    Public Sub New(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, ByVal oCavity As Object)
        MyBase.New()
        swApp = Value
        partDoc = oDocument
        LengthUnit = nLengthUnit
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        Text = resManager.GetString("AddCounterbore")
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(240, 100)
        Dim lblDia As New Label With {.Text = "Diameter", .Left = 12, .Top = 15, .Width = 70}
        Dim lblDepth As New Label With {.Text = "Depth", .Left = 12, .Top = 41, .Width = 70}
        txtDia = New TextBox With {.Left = 90, .Top = 12, .Width = 100}
        txtDepth = New TextBox With {.Left = 90, .Top = 38, .Width = 100}
        cmdOK = New Button With {.Text = "OK", .Left = 70, .Top = 68, .Width = 75}
        cmdCancel = New Button With {.Text = "Cancel", .Left = 155, .Top = 68, .Width = 75}
        Controls.AddRange(New Control() {lblDia, lblDepth, txtDia, txtDepth, cmdOK, cmdCancel})
        ' Enter triggers OK and Escape triggers Cancel through the form's accept and cancel
        ' buttons.
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Public Sub ShowForm()
        ' Shows the dialog modeless, owned by a window built from the SolidWorks frame handle.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    ''' <summary>
    ''' Puts the counterbore into the structure: steps 0..n move to 1..n+1 (depths of steps 1-11
    ''' are kept relative to step 0), step 0 becomes the counterbore (angle 90: flat bottom), and the
    ''' first free machining row of 1..7 gets the operation. Returns an empty string or the reason
    ''' it cannot be done.
    ''' </summary>
    Friend Shared Function AddCounterBoreToStructure(ByVal oStruct As CCavityStructure, ByVal dDia As Double, ByVal dDepth As Double) As String
        ' nLast ends as the highest index in 0..11 with a non-blank diameter. A blank lower index
        ' does not stop the scan.
        Dim nLast As Integer = -1
        For k As Integer = 0 To 11
            If Trim(CStr(oStruct.GetCircleDia(k))) <> "" Then nLast = k
        Next
        If nLast < 0 Then Return "The cavity has no step."
        ' Every step moves up by one index, so index 11 must still be empty.
        If nLast + 1 > 11 Then Return "No step is free to add a counterbore."
        Dim dTop As Double = MOrificePlug.evaluateCircleDia(oStruct.GetCircleDepth(0))
        ' Both checks read the step 0 values before the shift. For example, with a top step of
        ' diameter 10 and depth 20, the counterbore needs a diameter above 10 and a depth strictly
        ' between 0 and 20.
        If dDia <= MOrificePlug.evaluateCircleDia(oStruct.GetCircleDia(0)) Then Return "The counterbore diameter must be greater than " & CStr(oStruct.GetCircleDia(0)) & "."
        If dDepth <= 0 Or dDepth >= dTop Then Return "The counterbore depth must be greater than 0 and less than " & CStr(dTop) & "."
        Dim nRow As Integer = 0
        ' A row counts as free only when its operation, tool, diameter and depth are all blank.
        ' The lowest such row is taken.
        For r As Integer = 1 To 7
            If Trim(CStr(oStruct.GetMachineDepth(r))) = "" And Trim(CStr(oStruct.GetMachineDia(r))) = "" And _
               Trim(CStr(oStruct.GetMachineOperation(r))) = "" And Trim(CStr(oStruct.GetMachineTool(r))) = "" Then
                nRow = r
                Exit For
            End If
        Next
        If nRow = 0 Then Return "No free machining sequence field."
        ' Walking downward writes k+1 only after the previous pass has already moved it, so no
        ' step is overwritten before it is copied. An upward walk would lose steps.
        For k As Integer = nLast To 0 Step -1
            Dim dNewDepth As Double
            ' For example, with step 0 depth 20, step 1 depth 5 and a counterbore depth of 4, old
            ' step 0 lands at index 1 with depth 16, and old step 1 lands at index 2 with depth 5
            ' + 20 - 4 = 21.
            If k = 0 Then
                dNewDepth = dTop - dDepth
            Else
                dNewDepth = MOrificePlug.evaluateCircleDia(oStruct.GetCircleDepth(k)) + dTop - dDepth
            End If
            oStruct.SetCircleDia(k + 1, oStruct.GetCircleDia(k))
            oStruct.SetCircleAngle(k + 1, oStruct.GetCircleAngle(k))
            oStruct.SetCircleDepth(k + 1, CStr(dNewDepth))
        Next
        oStruct.SetCircleDia(0, CStr(dDia))
        oStruct.SetCircleDepth(0, CStr(dDepth))
        oStruct.SetCircleAngle(0, "90")
        ' The tool is cleared, and the row carries the counterbore's own diameter and depth.
        oStruct.SetMachineOperation(nRow, "Counterbore")
        oStruct.SetMachineTool(nRow, "")
        oStruct.SetMachineDia(nRow, CStr(dDia))
        oStruct.SetMachineDepth(nRow, CStr(dDepth))
        Return String.Empty
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' Both fields are checked first because CDbl below throws on non-numeric text.
        If Not IsNumeric(txtDia.Text) Then
            MsgBox("Enter a numeric diameter.", MsgBoxStyle.Information, "MDTools")
            txtDia.Focus()
            Exit Sub
        End If
        If Not IsNumeric(txtDepth.Text) Then
            MsgBox("Enter a numeric depth.", MsgBoxStyle.Information, "MDTools")
            txtDepth.Focus()
            Exit Sub
        End If
        Dim oCavData As CavityData = MOrificePlug.selectedCavityData
        ' With no cavity picked, the dialog closes instead of waiting for input.
        If oCavData Is Nothing Then
            MsgBox(resManager.GetString("InvalidCavity"), MsgBoxStyle.Critical, "MDTools")
            Close()
            Exit Sub
        End If
        Dim oStruct As New CCavityStructure
        ' Only this fresh structure is changed. The picked cavity data is still read below for its
        ' point, face and feature.
        CopyDataInStructureFromCavity(oCavData, oStruct, False, False)
        Dim sProblem As String = AddCounterBoreToStructure(oStruct, CDbl(txtDia.Text), CDbl(txtDepth.Text))
        ' A rejected entry leaves the dialog open with its values, so they can be corrected.
        If sProblem <> "" Then
            MsgBox(sProblem, MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If
        Dim oPoint As MathPoint = Nothing
        Dim oFace As Face2 = Nothing
        oCavData.CavityCenterModelCord(oPoint)
        oCavData.GetCavityFace(oFace)
        ' OK is disabled before the rebuild, so the rebuild cannot be started a second time.
        cmdOK.Enabled = False
        CopyCavity(swApp, partDoc, oCavData.swFeature, oPoint, oFace, LengthUnit, "", True, oStruct, New CCavityStructs, True)
        ' The shared selection is cleared only after the rebuild call. On the earlier exits it
        ' stays set.
        MOrificePlug.selectedCavityData = Nothing
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' The manager must be set before a form is constructed for the title to come from it.
    ''' Otherwise the constructor's own manager is used.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub
End Class

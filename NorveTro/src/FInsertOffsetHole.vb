' Runs a SolidWorks dialog that places an offset drill hole beside the cavity already held in
' MOrificePlug.selectedCavityData. On load it opens the cavity library, fills the library list,
' proposes a free component ID and builds a coordinate system on the cavity's face. Picking a
' library fills the cavity list, picking a cavity sets the hole diameter, and the X/Y boxes set
' the offset. Each of these changes rebuilds a yellow temporary body through CreatePreviewBody,
' which also stores the insertion point that OK passes to CavityByRevolution.InsertOffsetHole.
' GetInstance allows one live form at a time, and closing the form releases the preview, the
' library connection, the coordinate system and the shared selection.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VESTReadCavityData975
Imports VESTCavityGraphics975
Imports VESTCavityBrowser975
Imports VESTDatabaseutility975
Imports VESTLockCheck975
Imports VESTManifold975
Imports SysaVo
Imports Microsoft.VisualBasic.FileIO
Imports VestLocalization
Imports System.Text


Partial Public Class FInsertOffsetHole
    Dim unhookRequired As Boolean = True
    Dim isKeyPressed As Boolean = False
    Dim LengthUnit As swLengthUnit_e
    ''' <summary>
    ''' Offsets along the face coordinate system's X and Y axes, kept in metres after the
    ''' TextChanged handlers convert the typed value.
    ''' </summary>
    Dim XDimension As Double = 0.0
    Dim YDimension As Double = 0.0
    ''' <summary>
    ''' Hole diameter in metres; CreatePreviewBody draws nothing while it is 0.
    ''' </summary>
    Dim cavityDia As Double = 0.0

    '--------------- object variables -------------------

    Private swApp As SldWorks
    Private model As ModelDoc2
    Private mathUtility As MathUtility
    ''' <summary>
    ''' Temporary body shown as the preview; it is hidden before each rebuild and again when the
    ''' form closes.
    ''' </summary>
    Private previewBody As Body2

    ''' <summary>
    ''' Centre of the selected cavity in model coordinates, read on load and used to find the
    ''' nearest point on the cavity face.
    ''' </summary>
    Dim origine As MathPoint
    Dim face As Face2
    ''' <summary>
    ''' Model-space point of the offset hole, set by CreatePreviewBody and passed on by OK, so it
    ''' already includes the X and Y offsets.
    ''' </summary>
    Dim insertionPoint As MathPoint
    Dim cavityAxis As MathVector


    Dim cavityLibrary As CavityLibrary
    Private offsetHoleCavity As Cavity

    ''' <summary>
    ''' Holds the single live form; FormClosed sets it back to Nothing so a later GetInstance can
    ''' create a new one.
    ''' </summary>
    Private Shared myInstance As FInsertOffsetHole
    Dim libName As String

    '--------------Constructor--------------

    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, nLengthUnit As swLengthUnit_e)
        ' Loads localized control texts and tooltips, then reads the location, depth and angle
        ' precisions used by the numeric text boxes.
        MyBase.New()
        InitializeComponent()
        resManager.UpdateFromResourceFile(Controls, [Text])
        resManager.UpdateToolTipFromResourseFile(Controls, ToolTip1)
        swApp = value
        model = oDocument
        mathUtility = swApp.GetMathUtility
        LengthUnit = nLengthUnit
        coordinateSystem = New CoordinateSystem(swApp, model)
        layoutVariable = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, model)
        nDecimalLocation = layoutVariable.GetCurrentPrecision(swApp, model, PrecisionType.Location)
        nDecimalDepth = layoutVariable.GetCurrentPrecision(swApp, model, PrecisionType.Depth)
        nDecimalAngle = layoutVariable.GetCurrentPrecision(swApp, model, PrecisionType.Angle)
    End Sub

    '------ showing the form ----------
    'Now only one instance can be live.
    ' One can change it if required.
    'Most applications are designed with only one instance

    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, nLengthUnit As swLengthUnit_e) As FInsertOffsetHole
        ' A second call while a form is open returns Nothing, so callers must check the result
        ' before calling showForm.
        If (myInstance Is Nothing) Then
            SetResourceManager(resManager)
            myInstance = New FInsertOffsetHole(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If

    End Function

    '------ show the form makes it visible -----

    Public Sub showForm()
        ' Shows the form as a modeless window owned by the SolidWorks main frame.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    Private Sub FInsertOffsetHole_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try

        Catch ex As Exception

        End Try
    End Sub

#Region "Form Events------------------"

    Private Sub FInsertOffsetHole_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try
            Try
                ' A failure to position the dialog is ignored so loading still goes on.
                SetDialogPosition(Me, swApp, True, False)

            Catch ex As Exception

            End Try


            Dim LibraryList() As String
            Dim LibPath, LibraryUnit As String

            Dim iCount As Integer

            LibraryUnit = ""
            ' Any unit other than millimetres opens the library in inches.
            If LengthUnit = swLengthUnit_e.swMM Then
                LibraryUnit = "MM"
            Else
                LibraryUnit = "Inch"
            End If

            Try

                LibPath = UnqualifyPath(layoutVariable.LibraryPath)
                ' An empty library path stops loading, leaving both lists empty.
                If LibPath = "" Then
                    MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If

                cavityLibrary = New CavityLibrary(LibPath, LibraryUnit)

            Catch ex As Exception
                Dim sMessage As String = resManager.GetString("InvalidLibraryPath") & vbCr & vbLf & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath")
                MsgBox(sMessage, MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try

            cavityLibrary.PopulateLibraryName(LibraryList)
            If Not (LibraryList Is Nothing) Then
                For iCount = 0 To UBound(LibraryList)
                    lstLibraryName.Items.Add(LibraryList(iCount))
                Next
            End If

            libName = layoutVariable.GetActiveLibraryName(swApp, model)

            ' Prefers the library saved by the last successful OK; if it is not in the list, the
            ' model's active library is used, and failing that the first entry.
            lstLibraryName.SelectedIndex = lstLibraryName.Items.IndexOf(My.Settings.OffsetHoleLibrary.Trim())

            If lstLibraryName.SelectedIndex < 0 Then
                If libName <> "" Then
                    SetActiveLibrary(lstLibraryName, libName)
                Else
                    lstLibraryName.SetSelected(0, True)
                End If
            End If

            ' Gives the preview a 1.6 mm (0.0016 m) diameter before any cavity is picked.
            cavityDia = 0.0016

            layoutVariable.Application = swApp
            ' The ID suffix starts one past the last stored index and goes up until
            ' CheckDuplicateCompID finds no clash; for example, with a last index of 3 it tries 4,
            ' then 5 if the ID ending in 4 is already used.
            XDrillIndex = CInt(layoutVariable.LastXDrillIndex) + 1
            Dim tempCompID As String = layoutVariable.XDrillDefaultID

            Do While CheckDuplicateCompID(swApp, tempCompID & XDrillIndex)
                XDrillIndex = XDrillIndex + 1
            Loop

            txtComponentID.Text = tempCompID & XDrillIndex

            ' If the cavity cannot be read, loading stops before face, axis and origin are set, so
            ' CreatePreviewBody draws nothing.
            If MOrificePlug.selectedCavityData.PrepareCavityForRead = True Then
                MOrificePlug.selectedCavityData.CavityCenterModelCord(origine)

                MOrificePlug.selectedCavityData.GetCavityFace(face)
                MOrificePlug.selectedCavityData.CavityAxis(cavityAxis)
                '--------------------------- get coord sys from a given face -------
                If MOrificePlug.selectedCavityData.FaceLocation = "" Then
                    ' With no stored face name, the coordinate system is built from the face
                    ' itself at the point nearest the cavity centre; otherwise it is built from
                    ' the stored face name.
                    coordinateSystem.GetCoordinateSystemFromFace _
                    (face, GetNearestPointOnFace _
                         (mathUtility, face, origine.ArrayData(0), origine.ArrayData(1), origine.ArrayData(2)), True)
                Else
                    coordinateSystem.GetCoordinateSystemFromFaceName _
                    (MOrificePlug.selectedCavityData.FaceLocation, _
                    GetNearestPointOnFace(mathUtility, face, origine.ArrayData(0), origine.ArrayData(1), origine.ArrayData(2)))
                End If
                coordinateSystem.DoNotShow(1017)
                coordinateSystem.showTriad()

                '-------------------------- create the preview body ----
                CreatePreviewBody()
            Else
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a cylinder of diameter cavityDia along the cavity axis, starting at the offset point,
    ''' and adds a cone tip at its far end. The two are merged into one body and displayed in
    ''' yellow. It needs cavityDia, cavityAxis, coordinateSystem and origine set; otherwise it only
    ''' removes the old preview. Errors are swallowed so that typing in the text boxes never raises
    ''' a message.
    ''' </summary>
    Private Sub CreatePreviewBody()

        Dim vBodyResult As Object
        Dim nStatus As Integer
        Dim modeler As Modeler
        Dim origine1 As MathPoint
        Dim cylinderBody As Body2

        Dim cavityOverallDepth As Double
        Dim tempUtility As VESTReadCavityData975.Extensions.classes.Utility

        Try

            If Not swApp Is Nothing Then

                Dim previewBodyData(0 To 7) As Double
                Dim previewBodyData1(0 To 8) As Double

                ' Removes the previous preview first so that only one temporary body is ever
                ' shown.
                If Not previewBody Is Nothing Then
                    previewBody.Hide(model)
                    previewBody = Nothing
                End If

                modeler = swApp.GetModeler

                If cavityDia <> 0 And Not cavityAxis Is Nothing And Not coordinateSystem Is Nothing And Not origine Is Nothing Then

                    If MOrificePlug.selectedCavityData.IsSunCavity Then
                        origine1 = CreatePoint(mathUtility, XDimension, YDimension, 0.0)
                    Else
                        origine1 = CreatePoint(mathUtility, XDimension, YDimension, 0.0)
                    End If

                    If Not origine1 Is Nothing Then
                        ' Maps the local X/Y offset on the face plane into model space through the
                        ' face coordinate system's transform.
                        origine1 = origine1.MultiplyTransform(coordinateSystem.GetTransformation)
                        insertionPoint = origine1

                    End If

                    previewBodyData(0) = origine1.ArrayData(0)
                    previewBodyData(1) = origine1.ArrayData(1)
                    previewBodyData(2) = origine1.ArrayData(2)
                    previewBodyData(3) = cavityAxis.ArrayData(0)
                    previewBodyData(4) = cavityAxis.ArrayData(1)
                    previewBodyData(5) = cavityAxis.ArrayData(2)

                    ' CreateBodyFromCyl reads centre (0 to 2), axis (3 to 5), radius (6) and
                    ' length (7).
                    previewBodyData(6) = cavityDia / 2.0

                    tempUtility = New VESTReadCavityData975.Extensions.classes.Utility

                    ' Depth comes from circle 12 when that entry is filled, otherwise from circle
                    ' 0, and is 0 until a cavity is picked; converted to internal units, it is
                    ' then lengthened by the drill depth minus the evaluated offset distance.
                    If offsetHoleCavity Is Nothing Then
                        cavityOverallDepth = 0.0
                    ElseIf offsetHoleCavity.GetCircleDepth(12).Trim() = "" Then
                        cavityOverallDepth = tempUtility.ChangeValueInInternalUnit(offsetHoleCavity.Circle0Depth, LengthUnit)
                    Else
                        cavityOverallDepth = tempUtility.ChangeValueInInternalUnit(offsetHoleCavity.Circle12Depth, LengthUnit)
                    End If

                    previewBodyData(7) = cavityOverallDepth + tempUtility.ChangeValueInInternalUnit((MOrificePlug.selectedCavityData.GetDrillDepth) - MOrificePlug.evaluateCircleDia(MOrificePlug.selectedCavityData.OffsetDistance), LengthUnit)
                    tempUtility = Nothing

                    cylinderBody = modeler.CreateBodyFromCyl(previewBodyData)

                    ' The cone's base centre is the cylinder's far end: the start point moved
                    ' along the axis by the cylinder length.
                    previewBodyData1(0) = origine1.ArrayData(0) + cavityAxis.ArrayData(0) * previewBodyData(7)
                    previewBodyData1(1) = origine1.ArrayData(1) + cavityAxis.ArrayData(1) * previewBodyData(7)
                    previewBodyData1(2) = origine1.ArrayData(2) + cavityAxis.ArrayData(2) * previewBodyData(7)
                    previewBodyData1(3) = cavityAxis.ArrayData(0)
                    previewBodyData1(4) = cavityAxis.ArrayData(1)
                    previewBodyData1(5) = cavityAxis.ArrayData(2)

                    previewBodyData1(6) = cavityDia / 2
                    ' Top radius 0 gives a pointed tip; for the 0.0016 m default, the base radius
                    ' is 0.0008 and the height is about 0.0008 / tan(59°) ≈ 0.00048 m, an included
                    ' tip angle of 118°.
                    previewBodyData1(7) = 0

                    ' 59 degrees in radians
                    previewBodyData1(8) = cavityDia / (2 * Math.Tan(1.0297442586766534))

                    previewBody = modeler.CreateBodyFromCone(previewBodyData1)

                    vBodyResult = cylinderBody.Operations2(swBodyOperationType_e.SWBODYADD, previewBody, nStatus)

                    ' Only a union that returns exactly one body replaces the preview; otherwise
                    ' previewBody stays as the cone alone.
                    If nStatus = 0 And UBound(vBodyResult) = 0 Then
                        Me.previewBody = vBodyResult(0)
                    End If

                    If Not previewBody Is Nothing Then
                        previewBody.Display2(CType(model, PartDoc), RGB(255, 255, 0), swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    End If
                End If

                modeler = Nothing
                origine1 = Nothing
                cylinderBody = Nothing

            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub lstLibraryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLibraryName.SelectedIndexChanged

        Dim CavityList() As String
        Dim nCount As Integer

        Try
            '-----------------{ Loading cavity list }-----------------

            lstCavityName.Items.Clear()
            ' Refills the cavity list whenever the library changes; errors, such as no selected
            ' library, leave the list empty.
            cavityLibrary.PopulateCavityList(lstLibraryName.SelectedItem.ToString, CavityList)

            For nCount = LBound(CavityList) To UBound(CavityList)
                lstCavityName.Items.Add(CavityList(nCount))
            Next nCount

        Catch ex As Exception

        End Try

    End Sub
    Private Sub lstCavityName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCavityName.SelectedIndexChanged
        Dim CavityArray() As Cavity

        ' Clearing the selection also fires this handler, so an index below zero is ignored.
        If lstCavityName.SelectedIndex < 0 Then Exit Sub

        offsetHoleCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString, CStr(lstCavityName.SelectedItem), CavityArray)

        If Not offsetHoleCavity Is Nothing Then
            ' Footprint entries are rejected and the selection is cleared, so OK then stops with
            ' the no-cavity message.
            If (Not offsetHoleCavity.IsFootPrint) Then
                cavityDia = GetSelectedHoleDia()
            Else
                MsgBox(resManager.GetString("CannotInsertAFootprintAsOffsetHole"), MsgBoxStyle.Information, "MDTools")
                offsetHoleCavity = Nothing
                lstCavityName.ClearSelected()
                Exit Sub
            End If
        Else
            MsgBox(resManager.GetString("CavityDataDoestExist"), MsgBoxStyle.Critical, "MDTools")
            Exit Sub
        End If

        CreatePreviewBody()

    End Sub

    ''' <summary>
    ''' Converts the evaluated circle 0 diameter to metres; for example, 3 mm gives 0.003 and 0.125
    ''' inch gives 0.003175. For any other unit it returns the default 0.
    ''' </summary>
    Private Function GetSelectedHoleDia() As Double

        If LengthUnit = swLengthUnit_e.swMM Then
            GetSelectedHoleDia = MOrificePlug.evaluateCircleDia(offsetHoleCavity.Circle0Dia) * 0.001
        ElseIf LengthUnit = swLengthUnit_e.swINCHES Then
            GetSelectedHoleDia = MOrificePlug.evaluateCircleDia(offsetHoleCavity.Circle0Dia) * 0.0254
        Else

        End If

    End Function
    Private Sub txtComponentID_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles txtComponentID.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar
        ' IntFeild_onkeyPress returns True for characters to reject, and the key is then
        ' swallowed.
        If IntFeild_onkeyPress(KeyAscii, txtComponentID) = True Then eventArgs.Handled = True
    End Sub

    Private Sub txtXVal_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtXVal.KeyPress
        ProcessTextBoxForNumericValueNew(txtXVal, e, nDecimalLocation, True)
    End Sub

    Private Sub txtXVal_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtXVal.TextChanged
        If IsNumeric(txtXVal.Text) Then
            txtXVal.ForeColor = Color.Black

            If LengthUnit = swLengthUnit_e.swMM Then
                ' Converts to metres, for example 5 mm gives 0.005 and 0.5 inch gives 0.0127. Text
                ' that is not numeric turns red and counts as 0, and the preview is rebuilt either
                ' way.
                XDimension = CDbl(txtXVal.Text) * 0.001
            Else
                XDimension = CDbl(txtXVal.Text) * 0.0254
            End If

        Else
            txtXVal.ForeColor = Color.Red
            XDimension = 0
        End If

        CreatePreviewBody()
    End Sub

    Private Sub txtXVal_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtXVal.Enter
        txtXVal.SelectionStart = 0
        ' Selects all text on entry so a new value replaces the old one.
        txtXVal.SelectionLength = Len(txtXVal.Text)
    End Sub

    Private Sub txtYVal_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtYVal.KeyPress
        ProcessTextBoxForNumericValueNew(txtYVal, e, nDecimalLocation, True)
    End Sub

    Private Sub txtYVal_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtYVal.TextChanged
        If IsNumeric(txtYVal.Text) Then
            txtYVal.ForeColor = Color.Black

            If LengthUnit = swLengthUnit_e.swMM Then
                ' Same conversion to metres as for X, followed by a preview rebuild.
                YDimension = CDbl(txtYVal.Text) * 0.001
            Else
                YDimension = CDbl(txtYVal.Text) * 0.0254
            End If

        Else
            txtYVal.ForeColor = Color.Red
            YDimension = 0
        End If
        CreatePreviewBody()
    End Sub

    Private Sub txtYVal_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtYVal.Enter
        txtYVal.SelectionStart = 0
        txtYVal.SelectionLength = Len(txtYVal.Text)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    '------------ ok button ----------

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim cavityByRevolutionInstance As CavityByRevolution
        Try

            ' Checks run in order: component ID, library and cavity selection, X and Y numbers,
            ' then diameter; the first failure shows a message and keeps the form open.
            If Trim(txtComponentID.Text) = "" Then
                MsgBox(resManager.GetString("PleaseEnterTheCavityId"), MsgBoxStyle.Information, "MDTools")
                txtComponentID.Focus()
                Exit Sub
            End If

            If lstCavityName.SelectedItems.Count < 1 Or lstLibraryName.SelectedItems.Count < 1 Then
                MsgBox(resManager.GetString("NoCavitySelected") & " " & resManager.GetString("PleaseSelectACavityToInsert"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                Exit Sub
            End If

            If IsNumeric(txtXVal.Text) = False And (Not Trim(txtXVal.Text) = "") Then
                MsgBox(resManager.GetString("PleaseEnterAValidNumberForXOffset"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                Exit Sub
            ElseIf Trim(txtXVal.Text) = "" Then
                ' A blank offset becomes 0; setting the text fires TextChanged, which rebuilds the
                ' preview and the insertion point.
                txtXVal.Text = CStr(0)
            End If

            If IsNumeric(txtYVal.Text) = False And (Not Trim(txtYVal.Text) = "") Then
                MsgBox(resManager.GetString("PleaseEnterAValidNumberForYOffset"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                Exit Sub
            ElseIf Trim(txtYVal.Text) = "" Then
                txtYVal.Text = CStr(0)
            End If

            ' The existing cavity's largest diameter must be strictly larger than the offset
            ' hole's circle 0 diameter.
            If GetMaxDiaExistingCavity(MOrificePlug.selectedCavityData) <= MOrificePlug.evaluateCircleDia(offsetHoleCavity.Circle0Dia) Then
                MsgBox(resManager.GetString("OffsetHoleDiaIsGreaterThanMaxDiaOfTheFirstCavity"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                Exit Sub
            End If

            Try
                ' Remembers the library so the next load preselects it; a failure to save does not
                ' block the insertion.
                My.Settings.OffsetHoleLibrary = Trim(lstLibraryName.Text)
                My.Settings.Save()
            Catch ex1 As Exception

            End Try

            cavityByRevolutionInstance = New CavityByRevolution(swApp, model, LengthUnit)

            cavityByRevolutionInstance.IsOffsetHole = True

            ' Offsets are passed as zero because insertionPoint already holds the offset position
            ' computed by CreatePreviewBody.
            If cavityByRevolutionInstance.InsertOffsetHole(Me, offsetHoleCavity, 0.0, 0.0, face, insertionPoint) Then
                DrawingAnnotations.StoreChangeIdentifier(swApp, model, DrawingAnnotations.eChangeInPart.ModifyCavity, False, False, False, False, False, False, False, False)
                Dim SwAddin As Object
                Try

                    ' Uses late binding to ask the add-in to activate its browser; any failure
                    ' here is ignored so the form still closes.
                    SwAddin = swApp.GetAddInObject("VESTMDTools975.SwAddin")
                    SwAddin.ActivateBrowser()

                Catch ex2 As Exception


                End Try

                Me.Close()
            Else

            End If


        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try

    End Sub

    Private Sub FInsertOffsetHole_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try

            '-----------------------------------------------------------

            Try

                ' Closes the library connection first; its failure is ignored so the remaining
                ' cleanup still runs.
                cavityLibrary.CloseConn()
                cavityLibrary = Nothing

            Catch ex As Exception


            End Try

            SetForegroundWindow(swApp.Frame.GetHwnd)
            layoutVariable = Nothing

            ' Hides the temporary body and redraws so the preview does not stay on screen.
            If Not previewBody Is Nothing Then
                previewBody.Hide(model)
                previewBody = Nothing
                model.GraphicsRedraw2()
            End If


            If Not coordinateSystem Is Nothing Then
                coordinateSystem.CleanUP()
            End If

            coordinateSystem = Nothing
            origine = Nothing
            face = Nothing
            cavityAxis = Nothing

            ' Clears the shared selection in MOrificePlug so a later dialog must select a cavity
            ' again.
            MOrificePlug.selectedCavityData = Nothing
            MOrificePlug.selectedFeature = Nothing
            insertionPoint = Nothing
            swApp = Nothing
            model = Nothing
            previewBody = Nothing
            mathUtility = Nothing

            myInstance.Dispose()
            ' Resetting the instance here is what lets GetInstance create a new form; the catch
            ' does the same so a failed cleanup does not block reopening.
            myInstance = Nothing
            resManager = Nothing
            Me.Dispose()
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            Me.Dispose()
            GC.Collect()
        End Try
    End Sub

#End Region

#Region "from key press and from key down for avoiding bell sound"

    Private Sub FInsertOffsetHole_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    End Sub

    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        ' Acts on the key recorded by From_KeyDown: Enter runs OK, Escape runs Cancel, and Tab
        ' moves focus forward unless Shift was held. Marking the key handled stops the default
        ' beep.
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()


        ElseIf KeyPressKeyCode = Keys.Tab Then

            ProcessTabKey(notShift)
            e.Handled = True

        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()

        End If

    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Records the key and Shift state for From_KeyPress, which runs after this event.
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub


    Private Sub FInsertOffsetHole_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Gives the form focus when the pointer enters it so its key handlers receive input.
        Me.Focus()
    End Sub

#End Region




    Private Shared resManager As VestLocalization.ResManager
    ''' <summary>
    ''' Sets the shared localization manager used for every message and control text; GetInstance
    ''' calls it before creating the form.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub


End Class

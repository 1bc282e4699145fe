' Builds the add/modify cavity dialog for a SolidWorks part and fills it from an existing feature.
' The shared factory creates the form only while no instance is stored. The constructor localises
' the controls. When an application and a document are given, it stores them, reads the cavity
' data into a Cavity object and hosts a cross-section control that draws it. It then reads the
' decimal precisions from the document's settings and replaces the grid column at index 4 with a
' localised connection-type combo column.
Imports VESTManifold975
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports CavityXSectionControl975
Imports VestLocalization
Imports VESTReadCavityData975.Extensions.classes

Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    Public WithEvents sunCavityGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents txtLSCircleNo As System.Windows.Forms.TextBox
    Public WithEvents txtLSDepth As System.Windows.Forms.TextBox
    Public WithEvents lblLSCircleNumber As System.Windows.Forms.Label
    Public WithEvents lblLSDepth As System.Windows.Forms.Label
    Public WithEvents btnSinkStep1 As System.Windows.Forms.Button
    Public WithEvents btnSinkStep11 As System.Windows.Forms.Button
    Public WithEvents btnSinkStep10 As System.Windows.Forms.Button
    Public WithEvents btnSinkStep9 As System.Windows.Forms.Button
    Public WithEvents btnSinkStep8 As System.Windows.Forms.Button
    Public WithEvents btnSinkStep7 As System.Windows.Forms.Button
    Public WithEvents btnSinkStep6 As System.Windows.Forms.Button
    Public WithEvents btnSinkStep5 As System.Windows.Forms.Button
    Public WithEvents btnSinkStep4 As System.Windows.Forms.Button
    Public WithEvents btnSinkStep3 As System.Windows.Forms.Button
    Public WithEvents btnSinkStep2 As System.Windows.Forms.Button
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents TxtComments As System.Windows.Forms.TextBox
    Public WithEvents framCartidgeValvePortDetail As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Set to True only when the supplied document is a part.
    ''' </summary>
    Dim isInitialised As Boolean = False
    Dim isfocused As Boolean = False
    Dim currentStepNo As Integer = 0
    Dim IsFormLoaded As Boolean = False
    Dim CavityNetInfoColl As Collection = New Collection

    Private WithEvents cavityXSectionControl As CavityXSectionControl

    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oPartDocument As ModelDoc2, ByRef feature_ As Feature, _
               ByVal nLengthUnit As swLengthUnit_e) As frmAddModifyCavity

        ' While an instance is stored, callers get Nothing, so they must check the result before
        ' showing the form.
        If (myInstance Is Nothing) Then
            myInstance = New frmAddModifyCavity(value, oPartDocument, feature_, nLengthUnit)
            Return myInstance
        Else
            Return Nothing 'give out only one instance of the form
        End If

    End Function

    Public Sub New(ByRef value As SldWorks, ByRef oPartDocument As ModelDoc2, ByRef feature_ As Feature,
ByVal nLengthUnit As swLengthUnit_e, Optional ByVal oFace As Face2 = Nothing)
        MyBase.New()
        InitializeComponent()

        ' The resource manager is created only if none exists yet, and is then reused to translate
        ' control texts and tooltips.
        If resManager Is Nothing Then resManager = New ResManager
        'for change in language
        resManager.UpdateFromResourceFile(Me.Controls, Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

        Dim l_LayoutVars As LayoutVariables
            Dim clmCombo As DataGridViewComboBoxColumn


        'Reinitialise the form if swApp Varibale passed is not nothing 
        If ((Not value Is Nothing) And (Not oPartDocument Is Nothing)) Then
            ' The application, document, feature, face and unit are stored only for part
            ' documents.
            If oPartDocument.GetType = swDocumentTypes_e.swDocPART Then
                swApp = value
                partDoc = oPartDocument
                oScreenGraphics = Me.CreateGraphics
                feature = feature_
                oBoltHoleFace = oFace
                LengthUnit = nLengthUnit
                oUtility = New VESTReadCavityData975.Extensions.classes.Utility
                isInitialised = True
            End If

            Dim LenUnit As String

            ' Only millimetres map to "MM". Every other length unit is labelled "INCH" for the
            ' cross-section control.
            If LengthUnit = swLengthUnit_e.swMM Then
                LenUnit = "MM"
            Else
                LenUnit = "INCH"
            End If

            feature = feature_
            'Replace Master fetaure editing by fillet feature editing
            If feature.Name.Contains("BHGroup") Then
                CavityDataToEdit = New VESTReadCavityData975.Extensions.classes.CavityData(oBoltHoleFace, swApp, LengthUnit, swApp.ActiveDoc)
            Else
                CavityDataToEdit = New VESTReadCavityData975.Extensions.classes.CavityData(swApp, feature, swApp.ActiveDoc, LengthUnit)
            End If

            cavity = New Cavity()
            ' The cavity is filled before the control is built, so its first drawing already shows
            ' the feature's data.
            CavityDataToEdit.PopulateCavityObject(cavity)

            ' The control's size comes from the ElementHost after ChangeValueToBaseDPI, so the
            ' drawing fits its host.
            cavityXSectionControl = New CavityXSectionControl(ChangeValueToBaseDPI(ElementHost1.Width), ChangeValueToBaseDPI(ElementHost1.Height), cavity, LenUnit)
            ElementHost1.Child = cavityXSectionControl

            cavityXSectionControl.CavityToDraw = cavity

            l_LayoutVars = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
            ' Set the decimal places based on systemoptions
            nDecimalLocation = l_LayoutVars.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.swLinearDimLocationPrecision)
            nDecimalDepth = l_LayoutVars.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.swLinearDimDepthPrecision)
            nDecimalAngle = l_LayoutVars.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.swAngularDimPrecision)
            l_LayoutVars = Nothing
        End If

        ' The new column copies its width, sizing, resizing and display style from clmConnType so
        ' it matches the designer layout. The empty first item allows "no type".
        clmCombo = New DataGridViewComboBoxColumn
        clmCombo.HeaderText =  resManager.GetString("Type")
        clmCombo.Width = clmConnType.Width
        clmCombo.AutoSizeMode = clmConnType.AutoSizeMode
        clmCombo.Resizable = clmConnType.Resizable
        clmCombo.DisplayStyle = clmConnType.DisplayStyle
        clmCombo.Items.AddRange("",  resManager.GetString("Pressure"), resManager.GetString("Tank"), resManager.GetString("Pilot"), resManager.GetString("Drain"), resManager.GetString("Suction"))
        ' The column is removed and inserted at the same index, which keeps the column order. The
        ' grid needs at least five columns here, or RemoveAt throws.
        dataGridNetInfo.Columns.RemoveAt(4)
        dataGridNetInfo.Columns.Insert(4, clmCombo)


    End Sub

End Class

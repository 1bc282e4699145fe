' Holds the control and state fields of a form for moving a cavity feature in a SolidWorks part,
' along with its two constructors and its Dispose override. Both constructors run the same
' sequence: build the controls, localize their text and tooltips, and store the application and
' document. They then take the document's math utility and selection manager and create the
' utility, layout, coordinate-system and graphics helpers. Last, they read the document's current
' length precision. The two constructors differ only in whether the cavity arrives as a feature or
' as one of its faces.
#Region "Options "

Option Explicit On
Option Strict Off

#End Region

#Region "Imports"

Imports VestLocalization
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure975
Imports VESTCavityGraphics975
Imports VESTCavityBrowser975.NativeMethods

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' The constructors pass this tooltip to the resource manager, which fills in localized tooltip
    ''' text for every control.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdChangeOrigin As System.Windows.Forms.Button
    Public WithEvents txtIncDistY As System.Windows.Forms.TextBox
    Public WithEvents ScrY As System.Windows.Forms.HScrollBar
    Public WithEvents ScrX As System.Windows.Forms.HScrollBar
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents txtIncDistX As System.Windows.Forms.TextBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtDistX As System.Windows.Forms.TextBox
    Public WithEvents txtDistY As System.Windows.Forms.TextBox
    Public WithEvents imgUCS As System.Windows.Forms.PictureBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
#End Region

    Private unhookRequired As Boolean = True

#Region "Declaration"

#Region "Constants "

    Private isKeyPressed As Boolean = False
    Private isKeyDown As Boolean = True

#End Region

#Region "Objects "

    Private LengthUnit As swLengthUnit_e
    Dim oCav As Feature
    Dim oCavface As Face2
    Dim oCavityCenter As MathPoint
    Dim oNewCavityCenter As MathPoint

    Dim oTranslationVect As MathVector
    Dim otrans As MathTransform

    Private oface As Face2
    Private oMinPointOnFace As MathPoint
    Private oMaxPointOnFace As MathPoint
    ''' <summary>
    ''' In VB, field initializers run before the constructor body, so this instance is replaced by
    ''' the one each constructor creates.
    ''' </summary>
    Private oUtil As New VESTReadCavityData975.Extensions.classes.Utility
    Private swApp As SldWorks
    Private partDoc As ModelDoc2
    Private swMathUtil As MathUtility
    Private swSelMgr As SelectionMgr
#End Region

#Region "Variables "
    ''' <summary>
    ''' Both names are typed Boolean by the single As clause, and both start False.
    ''' </summary>
    Dim bFlag, bInvalidFootprint As Boolean
    Private vMaterialProp As Object
    Private minY As Double
    Private minX As Double
    Private maxX As Double
    Private maxY As Double
    Private bRequiredUpdate As Boolean


    Private FAccessCode As String
    Private fX As Boolean
    Private fY As Boolean

    ''' <summary>
    ''' The drag handler, manipulator, triad and face normal are not touched by either constructor,
    ''' so they stay Nothing after construction.
    ''' </summary>
    Private swDragHdlr As swTriadManipHdlrMoveCavity
    Private swManip As Manipulator
    Private swTriad As TriadManipulator
    Private faceNormal As MathVector
#End Region

#End Region

    Friend SkipUpdate As Boolean = False
    Private offsetZfromFace As Double
    Private SuupressErrorMsg As Boolean = False
    ''' <summary>
    ''' The manager is Shared: the first form constructed creates it, and every later instance
    ''' reuses it.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager
    Private OffsetX As Double = 0
    Private offsetY As Double = 0
    Private IsSlotSelected As Boolean = False
    Private ZeroTolrenceValue As Double = Math.Round(0.000001, 5)
    ''' <summary>
    ''' The collection starts empty for each new form.
    ''' </summary>
    Private oSuppressedCavColl As New Collection

#Region "Default Constructor "
    ''' <summary>
    ''' This is the feature overload, which leaves oCavface as Nothing. The face overload sets both
    ''' the face and its feature.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, Optional ByRef oCavity As Feature = Nothing, Optional ByVal nLengthUnit As swLengthUnit_e = swLengthUnit_e.swMM)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Code for Localization
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager
        End If
        ' Localization walks Me.Controls, so it must run after InitializeComponent has created and
        ' added the controls.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' End Of Code for Localization
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        swApp = Value
        partDoc = oDocument

        ' GetMathUtility and SelectionManager are read through swApp and partDoc, so the two
        ' assignments above must come first.
        swMathUtil = swApp.GetMathUtility
        swSelMgr = partDoc.SelectionManager

        LengthUnit = nLengthUnit
        oCav = oCavity

        ' This replaces the instance created by the field initializer.
        oUtil = New VESTReadCavityData975.Extensions.classes.Utility
        oLayoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
        oCoordSystem = New VESTCavityGraphics975.CoordinateSystem(swApp, partDoc)
        oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, partDoc, LengthUnit)
        '**** Get currently precision 
        nDecimalLocation = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.Length)
        ' Clears any face to insert, so a new form starts with no target face.
        oFaceToInsert = Nothing


    End Sub
    ''' <summary>
    ''' The Optional face is dereferenced by GetFeature, so callers must pass a real face. Passing
    ''' Nothing would throw before the form finishes building.
    ''' </summary>
    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, Optional ByRef oCavityFace As Face2 = Nothing, Optional ByVal nLengthUnit As swLengthUnit_e = swLengthUnit_e.swMM)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Code for Localization
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager
        End If
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' End Of Code for Localization
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        swApp = Value
        partDoc = oDocument

        swMathUtil = swApp.GetMathUtility
        swSelMgr = partDoc.SelectionManager

        LengthUnit = nLengthUnit
        oCavface = oCavityFace
        ' The owning feature is taken from the face, so oCav and oCavface always refer to the same
        ' cavity in this overload.
        oCav = oCavityFace.GetFeature
        oUtil = New VESTReadCavityData975.Extensions.classes.Utility
        oLayoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)
        oCoordSystem = New VESTCavityGraphics975.CoordinateSystem(swApp, partDoc)
        oGraphics = New VESTCavityGraphics975.CreateGraphics(swApp, partDoc, LengthUnit)
        '**** Get currently precision 
        nDecimalLocation = oLayoutVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData975.PrecisionType.Length)
        oFaceToInsert = Nothing


    End Sub



    ' Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on an explicit Dispose, when Disposing is True. The base
        ' form is disposed on both paths.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

#End Region

End Class 'frmMove

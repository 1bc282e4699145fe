' Makes sure a SolidWorks part has three reference axes named VESTXAXIS, VESTYAXIS and VESTZAXIS,
' hidden in the FeatureManager tree, and keeps the session objects needed to work on that part.
' The constructor stores the application and document and takes the math utility, selection
' manager, feature manager and active view from them. CreateAxisPlanes uses those stored objects,
' so it only works after the constructor has run. It fills the public XAxis, YAxis and ZAxis
' fields and turns off sketch automatic relations and inference in the document.
Imports SldWorks = SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<System.Runtime.InteropServices.ProgId("CavityByRevolution_NET.CavityByRevolution")> _
Partial Public Class CavityByRevolution
    Inherits Object


    Private LengthUnit As swLengthUnit_e
    Private featureColl() As SldWorks.Feature
    Public parentFeature As SldWorks.Feature
    Private swApp As SldWorks.SldWorks
    Private oModeler As SldWorks.Modeler
    Private partDoc As SldWorks.ModelDoc2
    Private swMathUtil As SldWorks.MathUtility
    Private swSelMgr As SldWorks.SelectionMgr
    Public oModelView As SldWorks.ModelView
    Private oCavityFeatColl As Collection
    Private XYPlane As SldWorks.Feature
    Private YZPlane As SldWorks.Feature
    Private ZXPlane As SldWorks.Feature
    Public XAxis As SldWorks.RefAxis
    Public YAxis As SldWorks.RefAxis
    Public ZAxis As SldWorks.RefAxis
    Private swSketch As SldWorks.Sketch
    Private CenterSketch As SldWorks.Sketch
    Private Transform As SldWorks.MathTransform
    Private InvTransform As SldWorks.MathTransform
    Public swSketchRelMan As SldWorks.SketchRelationManager
    Private swsketchrel As SldWorks.SketchRelation
    Private swSelData As SldWorks.SelectData
    Private swDisplayDimension As SldWorks.DisplayDimension

    Private oSkAttSets As SldWorks.AttributeDef
    Private oSkAtt As SldWorks.Attribute
    Private oSkParam As SldWorks.Parameter
    Private otempFeat As SldWorks.Feature
    Private oWorkPlaneFeature As SldWorks.Feature
    Private swfeatmngr As SldWorks.FeatureManager
    Private oRevfeature As SldWorks.Feature
    Private oAdvHolefeature As SldWorks.Feature
    Private FPConLn As SldWorks.SketchSegment
    Private FPAngParam As SldWorks.Dimension
    Private AngBetaDimension As SldWorks.Dimension
    Private AngAlphaParameter As SldWorks.Dimension

    Private cavityLibrary As VESTDatabaseutility975.CavityLibrary
    Private strFootPID As String
    Private bIsFootprint As Boolean
    Private Attname As String
    Private CavityTableName As String
    Private CavityTableName1 As String
    Public oParametersName As Collection
    Public oPortDimParametersName(,) As String
    Private strCavName As String
    Private strCavName1 As String
    Private FPEnvelopeID As String
    Private strCavID As String
    Private SOFTWAREVERSION As String
    Private strAngBetaParamName As String
    Private strAngAlphaParamName As String
    Private strCircle0ParamName As String
    Private strFPConLn As String
    Private strComponentFootprintID As String
    Private AttachedStampings As Dictionary(Of String, String)

    Private strP1Name As String
    Private strP1NetName As String
    Private strP2Name As String
    Private strP2NetName As String
    Private strP3Name As String
    Private strP3NetName As String
    Private strP4Name As String
    Private strP4NetName As String
    Private strP5Name As String
    Private strP5Netname As String
    Private strP6Name As String
    Private strP6NetName As String
    Private resManager As VestLocalization.ResManager
    Private mvrIsOffsetHole As Boolean = False
    Private mvarIsFeatureFailedCCR As Boolean = False
    Property IsOffsetHole() As Boolean
        Get
            Return mvrIsOffsetHole
        End Get
        Set(ByVal Value As Boolean)
            mvrIsOffsetHole = Value
        End Set
    End Property

    Property IsFeatureFailedCCR() As Boolean
        Get
            IsFeatureFailedCCR = mvarIsFeatureFailedCCR
        End Get
        Set(ByVal value As Boolean)
            mvarIsFeatureFailedCCR = value
        End Set
    End Property

    Private oSuppressedCavColl As New Collection
    Private vSuppressionState As Object
    Private IsCallFromConvert As Boolean = False
    Private oringColl() As CavityByRevolution.ORing
    Private SkipColoringOnInsert As Boolean = False
    ''' <summary>
    ''' Value and oDocument are passed ByRef but never reassigned here. Every stored object comes
    ''' from oDocument, so later calls on this instance act on that one document.
    ''' </summary>
    Sub New(ByRef Value As SldWorks.SldWorks, ByRef oDocument As SldWorks.ModelDoc2, ByVal eLengthUnit As swLengthUnit_e)
        If resManager Is Nothing Then
            resManager = New VestLocalization.ResManager()
        End If
        ' Holds the running assembly's version as major.minor, so major 3 and minor 1 give "3.1";
        ' build and revision are dropped.
        SOFTWAREVERSION = My.Application.Info.Version.Major.ToString & "." & _
            My.Application.Info.Version.Minor.ToString
        swApp = Value
        partDoc = oDocument
        swMathUtil = swApp.GetMathUtility
        swSelMgr = partDoc.SelectionManager
        swfeatmngr = partDoc.FeatureManager
        ' The view is read once here, so a later change of the document's active view does not
        ' reach oModelView.
        oModelView = partDoc.ActiveView

        'To initialize the interface objects for mdlInterface module
        utility = New VESTReadCavityData975.Extensions.classes.Utility
        layoutVariables = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, partDoc)

        'Initialize CavityLengthUnit
        LengthUnit = eLengthUnit
        ' Resets the new-cavity values to zero and empty strings each time an instance is built,
        ' so values from an earlier instance do not carry over.
        NewCavityDepth = 0
        NewCavityDia = ""
        NewCavityNetname = ""
    End Sub

    Public Sub CreateAxisPlanes()
        Dim status As Boolean
        Dim Axes As SldWorks.Feature

        ' Check for presence of axes
        If partDoc.FeatureByName("VESTXAXIS") Is Nothing Or _
            partDoc.FeatureByName("VESTYAXIS") Is Nothing Or _
            partDoc.FeatureByName("VESTZAXIS") Is Nothing Then

            ' The check above joins the lookups with Or, so all three run, and if even one name is
            ' missing all three axes are inserted again.
            Axes = partDoc.FirstFeature

            ' Find first ref plane
            Do Until Axes.GetTypeName = "RefPlane"
                ' Walks the feature tree from the first feature until it meets a feature whose
                ' type name is RefPlane; the code expects the part to have one.
                Axes = Axes.GetNextFeature
            Loop
            ' The first plane and the two features right after it are taken as XY, ZX and YZ in
            ' that order, so this relies on those three planes being next to each other in the
            ' tree.
            XYPlane = Axes
            Axes = Axes.GetNextFeature
            ZXPlane = Axes
            Axes = Axes.GetNextFeature
            YZPlane = Axes
            Axes = Nothing
            ' Creates Ref Axis in X
            status = XYPlane.Select2(False, 0)
            status = ZXPlane.Select2(True, 0)
            partDoc.InsertAxis2((True))
            ' GetLastFeatureAdded returns the axis just inserted, and GetSpecificFeature2 gives
            ' its RefAxis object for the public field.
            Axes = partDoc.Extension.GetLastFeatureAdded()
            XAxis = Axes.GetSpecificFeature2
            Axes.Name = "VESTXAXIS"
            ' Hides the new axis in the FeatureManager tree; it can still be found by its new
            ' name.
            Axes.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)


            ' Creates Ref Axis in Y
            status = XYPlane.Select2(False, 0)
            ' XY meets YZ along Y.
            status = YZPlane.Select2(True, 0)
            partDoc.InsertAxis2((True))
            Axes = partDoc.Extension.GetLastFeatureAdded()

            YAxis = Axes.GetSpecificFeature2
            Axes.Name = "VESTYAXIS"
            Axes.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

            ' Creates Ref Axis in Z
            status = YZPlane.Select2(False, 0)
            ' YZ meets ZX along Z.
            status = ZXPlane.Select2(True, 0)
            partDoc.InsertAxis2((True))
            Axes = partDoc.Extension.GetLastFeatureAdded()

            ZAxis = Axes.GetSpecificFeature2
            Axes.Name = "VESTZAXIS"
            Axes.SetUIState(swUIStates_e.swIsHiddenInFeatureMgr, True)

        Else
            ' All three named axes exist, so they are reused and only the RefAxis fields are
            ' filled.
            Axes = partDoc.FeatureByName("VESTXAXIS")
            XAxis = Axes.GetSpecificFeature2
            Axes = partDoc.FeatureByName("VESTYAXIS")
            YAxis = Axes.GetSpecificFeature2
            Axes = partDoc.FeatureByName("VESTZAXIS")
            ZAxis = Axes.GetSpecificFeature2
        End If
        ' These two document preferences are switched off on both paths and are not restored in
        ' this method.
        partDoc.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchAutomaticRelations, False)
        partDoc.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSketchInference, False)
        Axes = Nothing
    End Sub

End Class

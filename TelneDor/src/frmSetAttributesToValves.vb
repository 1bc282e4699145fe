Imports VestLocalization
Imports VESTReadCavityData975
Imports SolidWorks.Interop.sldworks

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSetAttributesToValves
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This stays Nothing unless the designer creates components that need disposal.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' The fields from here down to the last picture box are the dialog's controls. Those declared
    ''' WithEvents can be named in Handles clauses, and that is how the click handlers further down
    ''' are bound to the buttons.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    ''' <summary>
    ''' cmdSetAttributes_Click finds the active tab by comparing TabValveTypes.SelectedTab by
    ''' reference against TabValvesType, TabPage2 and TabPage1. Any other tab, such as
    ''' TabOrificePlug, falls through to the orifice branch.
    ''' </summary>
    Friend WithEvents TabValveTypes As System.Windows.Forms.TabControl
    Friend WithEvents TabValvesType As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdSetAttributes As System.Windows.Forms.Button
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents Option1 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCVAxis As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCVBottomFace As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCVTopFace As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Button1 shares cmdClear's handler and Button2 shares cmdSetAttributes' handler, so these
    ''' buttons clear or tag exactly as the named buttons do.
    ''' </summary>
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents Option2 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdPatSecondAxis As System.Windows.Forms.RadioButton
    Friend WithEvents cmdPatTopFace As System.Windows.Forms.RadioButton
    Friend WithEvents cmdPatBottomFace As System.Windows.Forms.RadioButton
    Friend WithEvents cmdPatFirstAxis As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Button3 and Button4 are wired the same way as Button1 and Button2, through the Handles lists
    ''' of cmdClear_Click and cmdSetAttributes_Click.
    ''' </summary>
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPlugBottomFace As System.Windows.Forms.RadioButton
    Friend WithEvents Option3 As System.Windows.Forms.RadioButton
    Friend WithEvents cmdKPBottomEdge As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblBottomEdge As System.Windows.Forms.Label
    ''' <summary>
    ''' Each of these picture boxes acts as a tick for one pick. Its pick handler shows it only
    ''' while the matching field holds a non-Nothing reference, and cmdClear_Click hides all of
    ''' them.
    ''' </summary>
    Friend WithEvents PictCVTopFace As System.Windows.Forms.PictureBox
    Friend WithEvents PictCVAxis As System.Windows.Forms.PictureBox
    Friend WithEvents PictCVBottomFace As System.Windows.Forms.PictureBox
    Friend WithEvents PictPatSecondAxis As System.Windows.Forms.PictureBox
    Friend WithEvents PictPatFirstAxis As System.Windows.Forms.PictureBox
    Friend WithEvents PictPatBottomFace As System.Windows.Forms.PictureBox
    Friend WithEvents PictPatTopFace As System.Windows.Forms.PictureBox
    Friend WithEvents PickPBottamFace As System.Windows.Forms.PictureBox
    Friend WithEvents PictKPEdge As System.Windows.Forms.PictureBox
    Friend WithEvents TabOrificePlug As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PickOrificeBottamFace As System.Windows.Forms.PictureBox
    Friend WithEvents PictOrificeEdge As System.Windows.Forms.PictureBox
    Friend WithEvents cmdOrificeBottomFace As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOrificeBottomEdge As System.Windows.Forms.RadioButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    ''' <summary>
    ''' Only the Checked state of RbIsOrificeDisc is read. When it is checked the document gets
    ''' "OrificeDisc"; otherwise it gets "OrificePlug", even if neither button is checked.
    ''' </summary>
    Friend WithEvents RbIsOrificeDisc As System.Windows.Forms.RadioButton
    Friend WithEvents RbISOrifice As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents PctOrificeDisc As System.Windows.Forms.PictureBox
    Friend WithEvents PctOrificePlug As System.Windows.Forms.PictureBox

    Dim mintCurFrame As Short
    ''' <summary>
    ''' With WithEvents, assigning a new application object unhooks this form's handlers from the
    ''' old one and attaches them to the new one.
    ''' </summary>
    Friend WithEvents oApp As SldWorks

    ''' <summary>
    ''' Picks are held as live SolidWorks interface references, not copies. Each reference plane and
    ''' axis has a matching Body2 field.
    ''' </summary>
    Dim oDoc As ModelDoc2
    ''' <summary>
    ''' These three picks and their bodies belong to the TabValvesType page.
    ''' </summary>
    Dim oCVBottomFace As RefPlane
    Dim oCVTopFace As RefPlane
    Dim oCVAxis As RefAxis
    Dim oCVBottomBody As Body2
    Dim oCVTopBody As Body2
    Dim oCVAxisBody As Body2
    ''' <summary>
    ''' These four picks are used only on TabPage2, the only tab that tags a second axis.
    ''' </summary>
    Dim oPatBottomFace As RefPlane
    Dim oPatTopFace As RefPlane
    Dim oPatFirstAxis As RefAxis
    Dim oPatSecondAxis As RefAxis
    Dim oPatBottomBody As Body2
    Dim oPatTopBody As Body2
    Dim oPatFirstAxisBody As Body2
    Dim oPatSecondAxisBody As Body2
    ''' <summary>
    ''' The plug plane and oKPEdge belong to TabPage1. The oOrifice fields belong to the remaining
    ''' tab.
    ''' </summary>
    Dim oPlugBottomFace As RefPlane
    Dim oPlugBottomBody As Body2
    ''' <summary>
    ''' The two Edge picks have no Body2 field of their own.
    ''' </summary>
    Dim oKPEdge As Edge
    Dim oOrificeEdge As Edge
    Dim oOrificeBottomBody As Body2
    Dim oOrificeBottomFace As RefPlane

    ''' <summary>
    ''' Only the constructor sets this flag. When it is False, oApp and oDoc were never assigned,
    ''' and ShowForm does nothing.
    ''' </summary>
    Private IsFormInitialised As Boolean
    ''' <summary>
    ''' IsOK and IsCancel are public, so code outside the form can read the outcome after the dialog
    ''' closes.
    ''' </summary>
    Public IsOK As Boolean
    ''' <summary>
    ''' Closing the form from its title bar reaches neither button handler, so IsOK and IsCancel
    ''' both stay False after Load reset them.
    ''' </summary>
    Public IsCancel As Boolean
    ''' <summary>
    ''' This is Shared, so one resource manager serves every instance of this dialog.
    ''' </summary>
    Private Shared resManager As ResManager

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only when Disposing is True. When it is False, the call
        ' comes from the finalizer, and other managed objects may already have been collected.
        If Disposing Then
            ' components is Nothing when nothing was ever added to it, so this check keeps Dispose
            ' from throwing.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Base disposal runs on both paths and after the components, so the form's own resources
        ' are always released.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>Opens the dialog on a part document; other documents leave it uninitialised.</summary>
    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2)
        MyBase.New()
        InitializeComponent()
        ' The plain And evaluates both tests, which does no harm here because neither test can
        ' throw.
        If value IsNot Nothing And oDocument IsNot Nothing Then
            ' The document's own type query is compared with the part constant, so an assembly or
            ' drawing fails the test and leaves the flag False.
            If oDocument.GetType = SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART Then
                oApp = value
                oDoc = oDocument
                IsFormInitialised = True
            End If
        End If
    End Sub

    Public Sub ShowForm()
        ' Show opens the form modeless and returns at once. The caller learns the outcome only
        ' later, when OK or Cancel sets the flags.
        If IsFormInitialised Then Show()
    End Sub

    Private Sub frmSetAttributesToValves_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The form flags and MainModule's copies are reset on every load, so values left over from
        ' an earlier dialog are not read as this dialog's result.
        IsOK = False
        IsCancel = False
        MainModule.IsOK = False
        MainModule.IsCancel = False
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        IsOK = True
        ' MainModule.IsOK is set as well as the form's own field, so code that holds no reference
        ' to this form can still see the result.
        MainModule.IsOK = True
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        IsCancel = True
        ' Cancel does not undo tags already written by Set Attributes. It only records the choice
        ' and closes.
        MainModule.IsCancel = True
        Close()
    End Sub

    Private Sub cmdCVBottomFace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCVBottomFace.Click
        ' Whatever CreatePlane returns replaces the earlier pick. If it returns Nothing, a plane
        ' picked before is dropped and its tick is hidden.
        oCVBottomFace = CreatePlane(oApp, oDoc, oCVBottomBody)
        PictCVBottomFace.Visible = oCVBottomFace IsNot Nothing
    End Sub

    Private Sub cmdCVTopFace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCVTopFace.Click
        oCVTopFace = CreatePlane(oApp, oDoc, oCVTopBody)
        PictCVTopFace.Visible = oCVTopFace IsNot Nothing
    End Sub

    Private Sub cmdCVAxis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCVAxis.Click
        ' Axis picks follow the same pattern as plane picks, with CreateAxis returning the
        ' reference and oCVAxisBody passed along with it.
        oCVAxis = CreateAxis(oApp, oDoc, oCVAxisBody)
        PictCVAxis.Visible = oCVAxis IsNot Nothing
    End Sub

    Private Sub cmdPatBottomFace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPatBottomFace.Click
        oPatBottomFace = CreatePlane(oApp, oDoc, oPatBottomBody)
        PictPatBottomFace.Visible = oPatBottomFace IsNot Nothing
    End Sub

    Private Sub cmdPatTopFace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPatTopFace.Click
        oPatTopFace = CreatePlane(oApp, oDoc, oPatTopBody)
        PictPatTopFace.Visible = oPatTopFace IsNot Nothing
    End Sub

    Private Sub cmdPatFirstAxis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPatFirstAxis.Click
        oPatFirstAxis = CreateAxis(oApp, oDoc, oPatFirstAxisBody)
        PictPatFirstAxis.Visible = oPatFirstAxis IsNot Nothing
    End Sub

    Private Sub cmdPatSecondAxis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPatSecondAxis.Click
        oPatSecondAxis = CreateAxis(oApp, oDoc, oPatSecondAxisBody)
        PictPatSecondAxis.Visible = oPatSecondAxis IsNot Nothing
    End Sub

    Private Sub cmdPlugBottomFace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPlugBottomFace.Click
        oPlugBottomFace = CreatePlane(oApp, oDoc, oPlugBottomBody)
        PickPBottamFace.Visible = oPlugBottomFace IsNot Nothing
    End Sub

    Private Sub cmdKPBottomEdge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdKPBottomEdge.Click
        ' CreateEdge is given no body field, so an edge pick records only the Edge reference.
        oKPEdge = CreateEdge(oApp, oDoc)
        PictKPEdge.Visible = oKPEdge IsNot Nothing
    End Sub

    Private Sub cmdOrificeBottomFace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOrificeBottomFace.Click
        oOrificeBottomFace = CreatePlane(oApp, oDoc, oOrificeBottomBody)
        PickOrificeBottamFace.Visible = oOrificeBottomFace IsNot Nothing
    End Sub

    Private Sub cmdOrificeBottomEdge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOrificeBottomEdge.Click
        ' The orifice edge uses the same CreateEdge call as the plug edge, and it is tagged under
        ' the same "PLUGEDGE" ID.
        oOrificeEdge = CreateEdge(oApp, oDoc)
        PictOrificeEdge.Visible = oOrificeEdge IsNot Nothing
    End Sub

    ''' <summary>Tags one kept pick after removing the earlier tag of that ID.</summary>
    Private Sub SetRefID(ByVal oPick As Object, ByVal FeatName As String, ByVal IDName As String)
        ' A pick that was never made, or was cleared, is skipped entirely, so any tag it left in
        ' the document earlier stays in place.
        If oPick Is Nothing Then Exit Sub
        ' The old tag is removed before the new one is added. Reversing the order would hand
        ' DeletePreviousFeature a document that already holds the new tag.
        DeletePreviousFeature(oDoc, FeatName, IDName)
        AddRefIDToFeature(oApp, oDoc, oPick, FeatName, IDName)
    End Sub

    ''' <summary>Tags the picks of the open tab: planes, axes, the plug edge and the orifice type.</summary>
    Private Sub cmdSetAttributes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSetAttributes.Click, Button2.Click, Button4.Click
        ' The feature names and IDs are shared across tabs. For example, tagging a bottom plane
        ' here as "VESTMDToolBottomFace"/"BOTTOMPLANE" replaces a bottom-plane tag set earlier
        ' from any other tab.
        If TabValveTypes.SelectedTab Is TabValvesType Then
            SetRefID(oCVBottomFace, "VESTMDToolBottomFace", "BOTTOMPLANE")
            SetRefID(oCVTopFace, "VESTMDToolTopFace", "TOPPLANE")
            SetRefID(oCVAxis, "VESTMDToolFirstAxis", "FIRSTREFAXIS")
        ElseIf TabValveTypes.SelectedTab Is TabPage2 Then
            SetRefID(oPatBottomFace, "VESTMDToolBottomFace", "BOTTOMPLANE")
            SetRefID(oPatTopFace, "VESTMDToolTopFace", "TOPPLANE")
            SetRefID(oPatFirstAxis, "VESTMDToolFirstAxis", "FIRSTREFAXIS")
            SetRefID(oPatSecondAxis, "VESTMDToolSecondAxis", "SECONDREFAXIS")
        ElseIf TabValveTypes.SelectedTab Is TabPage1 Then
            SetRefID(oPlugBottomFace, "VESTMDToolBottomFace", "BOTTOMPLANE")
            ' Old edge tags are removed only when a new edge is about to be tagged. Setting
            ' without an edge pick keeps the previous edge tag.
            If oKPEdge IsNot Nothing Then DeletePreviousEdge(oDoc, Nothing)
            SetRefID(oKPEdge, "VESTMDToolPLugEdge", "PLUGEDGE")
        Else
            SetRefID(oOrificeBottomFace, "VESTMDToolBottomFace", "BOTTOMPLANE")
            If oOrificeEdge IsNot Nothing Then DeletePreviousEdge(oDoc, Nothing)
            SetRefID(oOrificeEdge, "VESTMDToolPLugEdge", "PLUGEDGE")
            ' The orifice type is rewritten on every Set from this tab, whether or not any plane
            ' or edge was picked.
            DeletePreviousOrificeTypeAttb(oDoc)
            ' IIf evaluates both strings and returns an Object, and the radio button decides which
            ' string goes to the document.
            AddRefIDToDoc(oApp, oDoc, "VESTMDToolOrificeType", IIf(RbIsOrificeDisc.Checked, "OrificeDisc", "OrificePlug"))
        End If
        ' The selection left behind by the picks and tagging is cleared on every branch, so it
        ' does not carry over into the next pick.
        oDoc.ClearSelection2(True)
    End Sub

    ''' <summary>Forgets the picks of every tab and hides their ticks and edge displays.</summary>
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click, Button1.Click, Button3.Click
        ' The edge displays are reset before the fields are set to Nothing, because afterwards no
        ' reference remains to reach those edges.
        If oKPEdge IsNot Nothing Then oKPEdge.Display(2, 1, 1, 0, False)
        If oOrificeEdge IsNot Nothing Then oOrificeEdge.Display(2, 1, 1, 0, False)
        ' Only the in-memory picks are forgotten. Tags already written to the document remain, and
        ' the Body2 fields keep their values until the next pick overwrites them.
        oCVBottomFace = Nothing : oCVTopFace = Nothing : oCVAxis = Nothing
        oPatBottomFace = Nothing : oPatTopFace = Nothing : oPatFirstAxis = Nothing : oPatSecondAxis = Nothing
        oPlugBottomFace = Nothing : oKPEdge = Nothing : oOrificeBottomFace = Nothing : oOrificeEdge = Nothing
        ' The array holds all eleven tick boxes, one per pick field cleared above. PctOrificeDisc
        ' and PctOrificePlug are not in it and keep their visibility.
        For Each oTick As PictureBox In New PictureBox() {PictCVBottomFace, PictCVTopFace, PictCVAxis, PictPatBottomFace, PictPatTopFace, _
                PictPatFirstAxis, PictPatSecondAxis, PickPBottamFace, PictKPEdge, PickOrificeBottamFace, PictOrificeEdge}
            oTick.Visible = False
        Next
    End Sub

End Class

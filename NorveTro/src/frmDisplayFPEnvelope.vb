' Shows or hides envelope geometry for the cavities of the active SolidWorks part, using two
' mechanisms. Virtual features, whose IDs are kept in semicolon-separated attribute strings, are
' suppressed or unsuppressed. Envelope sketches are blanked or unblanked. cmdOK_Click wraps the
' whole edit in one undo record. In virtual mode it calls ShowHideVirtualEnvelopes; otherwise it
' calls the footprint and/or assembly routine, depending on the ticked boxes. Option1 means show
' and Option2 means hide. GetInstance hands out at most one instance at a time, and FormClosed
' releases it together with the shared ResManager.
Option Strict Off
Option Explicit On


Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports VestLocalization
Imports System

Imports VESTReadCavityData975

Partial Friend Class frmDisplayFPEnvelope
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Unit passed on to each CavityData built in GetEnvelopeSketch.
    ''' </summary>
    Private LengthUnit As swLengthUnit_e
	Private swApp As SldWorks
    Private partDoc As ModelDoc2
	''' <summary>
	''' Set only by GetInstance and cleared in FormClosed, so it marks whether a dialog is currently
	''' open.
	''' </summary>
	Private Shared myInstance As frmDisplayFPEnvelope
	Private FAccessCode As string
    ''' <summary>
    ''' Shared by every instance. It can be injected through SetResourceManager before construction;
    ''' otherwise the constructor creates it, and closing the form sets it back to Nothing.
    ''' </summary>
    Private Shared resManager As ResManager

	
	''' <summary>
	''' Returns a new form only when none is open. A second call while one is open returns Nothing,
	''' so callers must test the result instead of expecting the existing form back.
	''' </summary>
	Public Shared Function GetInstance(ByRef Value As SldWorks , ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmDisplayFPEnvelope
      
	   If myInstance Is Nothing Then
          myInstance = new  frmDisplayFPEnvelope(Value, oDocument, nLengthUnit)
		   return myInstance
	   Else
          Return Nothing
       End If
    End Function      
	
    Public Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()
        '  This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Creates a ResManager only if SetResourceManager has not already supplied one.
        If resManager Is Nothing Then
            resManager = New ResManager
        End If
        ' Localizes control captions and tooltips after InitializeComponent has created the
        ' controls they walk.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        swApp = Value
        partDoc = oDocument
        LengthUnit = nLengthUnit
         ' Layout helper used by every routine that fetches the cavity collection.
         olayoutVariable = New VESTReadCavityData975.Extensions.classes.LayoutVariables(swApp, Nothing)
    End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' Records whether an undo object is open, so the Catch block closes it exactly once when
        ' an exception occurs after StartRecordingUndoObject.
        Dim bUndoRecording As Boolean = False
        Try
            Label1.Text = resManager.GetString("PleaseWait")
            ' Disables the dialog while the model is being edited, so it cannot be clicked twice.
            Me.Enabled = False
            partDoc.Extension.StartRecordingUndoObject()
            bUndoRecording = True
            ' Virtual parts go through the stored feature list, with Option1 as the show flag.
            ' Non-virtual parts handle footprint and assembly envelopes separately, one call per
            ' ticked box.
            If VESTReadCavityData975.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, partDoc, False) Then
                ShowHideVirtualEnvelopes(Option1.Checked, chkFootprintEnv.Checked, chkAssyEnv.Checked)
            Else
                If chkFootprintEnv.CheckState = CheckState.Checked Then
                    ShowHideFootprintEnvelope()
                End If
                If chkAssyEnv.CheckState = CheckState.Checked Then
                    ShowHideAssyEnvelope()
                End If
            End If
            partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ShowHideEnvelope"))
            bUndoRecording = False
            Me.Enabled = True
        Catch ex As Exception
            If bUndoRecording Then
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("ShowHideEnvelope"))
            End If
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            Me.Enabled = True
        End Try
        ' Closes the dialog whether the edit succeeded or failed.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Collects every matching virtual feature into one selection, then issues a single suppress or
    ''' unsuppress for the whole selection. When showing, each parent's child features are added as
    ''' well, so they come back together with it.
    ''' </summary>
    Private Sub ShowHideVirtualEnvelopes(ByVal ShowEnvelopes As Boolean, ByVal IncludeFPEnvelopes As Boolean, ByVal IncludeCompOutlines As Boolean)

        Dim sFeatureIDArray() As String
        Dim sFeatureID As String
        Dim Feature As SolidWorks.Interop.sldworks.Feature
        Dim objType As String
        Dim strVirtualEnvelopes As String
        strVirtualEnvelopes = GetStoredVirtualPartAttribute(swApp, partDoc, "VESTVirtualEnvelopes")
        If Trim(strVirtualEnvelopes) <> "" Then
            ' Clears any selection the user already had, so the final suppress or unsuppress
            ' touches only the features gathered here.
            partDoc.ClearSelection2(True)
            sFeatureIDArray = Split(strVirtualEnvelopes, ";")
            For Each sFeatureID In sFeatureIDArray
                ' Split keeps empty entries; for example "12;15;" yields "12", "15" and "", so
                ' blanks are skipped here.
                If sFeatureID Is Nothing Then Continue For
                If Trim(sFeatureID) = "" Then Continue For
                Feature = CType(partDoc, SolidWorks.Interop.sldworks.PartDoc).FeatureById(sFeatureID)
                If Feature IsNot Nothing Then
                    objType = GetStoredVirtualCavAttribute(swApp, partDoc, Feature, "VirtualEntityType")
                    ' The stored type is compared case-insensitively with the enum name. Envelopes
                    ' are included only when the footprint box is ticked, and component outlines
                    ' only when the assembly box is ticked.
                    If objType.ToLowerInvariant = VirtualEntityType.Envelope.ToString.ToLowerInvariant And IncludeFPEnvelopes Then
                        Feature.Select(True)
                        If ShowEnvelopes Then
                            SelectChildFeatures(swApp, partDoc, Feature)
                        End If
                    ElseIf objType.ToLowerInvariant = VirtualEntityType.ComponentOutline.ToString.ToLowerInvariant And IncludeCompOutlines Then
                        Feature.Select(True)
                        If ShowEnvelopes Then
                            SelectChildFeatures(swApp, partDoc, Feature)
                        End If
                    End If
                End If
            Next
            If ShowEnvelopes Then
                partDoc.EditUnsuppress2()
            Else
                partDoc.EditSuppress2()
            End If
            ' Leaves no selection behind for later commands.
            partDoc.ClearSelection2(True)
        
        End If

    End Sub

    ''' <summary>
    ''' Appends to the current selection every feature listed in the parent's VirtualChildFeatureID
    ''' attribute. GetFeature silently drops blank or non-numeric IDs.
    ''' </summary>
    Private Sub SelectChildFeatures(ByVal oApp As SldWorks, ByRef oPart As ModelDoc2, ByVal oParent As Feature)

        Dim sFeatureIDArray() As String
        Dim sFeatureID As String = GetStoredVirtualCavAttribute(oApp, oPart, oParent, "VirtualChildFeatureID")
        Dim i As Short
        Dim oFeature As Feature
        sFeatureIDArray = sFeatureID.Split(New Char() {";"c})
        For i = LBound(sFeatureIDArray) To UBound(sFeatureIDArray)
            oFeature = GetFeature(sFeatureIDArray(i), oPart)
            If oFeature IsNot Nothing Then
                oFeature.Select(True)

            End If
        Next




    End Sub


	Private Sub frmDisplayFPEnvelope_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' Positioning errors are swallowed so that the dialog still opens.
            SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception

        End Try
       
    End Sub

    ''' <summary>
    ''' Walks the cavities and toggles footprint envelopes. For a virtual cavity, only child
    ''' features whose stored type is Envelope are suppressed or unsuppressed. For a footprint
    ''' cavity, its envelope sketch is selected and then blanked or unblanked. If neither option
    ''' button is checked, nothing changes.
    ''' </summary>
    Private Sub ShowHideFootprintEnvelope()
        Dim oCavitiesCollection As New Microsoft.VisualBasic.Collection
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oFeature As SolidWorks.Interop.sldworks.Feature
        Dim oEnvelopeSketch As SolidWorks.Interop.sldworks.Sketch = Nothing
        ' Passes False as the last argument, whereas the assembly routines pass True.
        oCavitiesCollection = olayoutVariable.GetCavitiesOnlyCollection(swApp, partDoc, -1, False)

        For Each oCavityData In oCavitiesCollection
            If oCavityData.IsVirtual Then
                Dim sFeatureIDArray() As String
                Dim sFeatureID As String = GetStoredVirtualCavAttribute(swApp, partDoc, oCavityData.swFeature, "VirtualChildFeatureID")
                Dim i As Short
                sFeatureIDArray = sFeatureID.Split(New Char() {";"c})
                For i = LBound(sFeatureIDArray) To UBound(sFeatureIDArray)
                    oFeature = GetFeature(sFeatureIDArray(i), partDoc)
                    If oFeature IsNot Nothing Then
                        Dim type As String = GetStoredVirtualCavAttribute(swApp, partDoc, oFeature, "VirtualEntityType")
                        If type.ToLowerInvariant = VirtualEntityType.Envelope.ToString.ToLowerInvariant Then
                            If Option1.Checked Then
                                SupressUnSupressVirtualFeature(oFeature, partDoc, False)
                            ElseIf Option2.Checked Then
                                SupressUnSupressVirtualFeature(oFeature, partDoc, True)
                            End If

                        End If
                    End If
                    oFeature = Nothing
                Next
                sFeatureID = Nothing
                sFeatureIDArray = Nothing
            ElseIf oCavityData.IsFootPrint Then
                If oCavityData.GetFootPrintEnvelopeSketch(oEnvelopeSketch) Then
                    ' Select2 with False replaces the selection, so the following blank or unblank
                    ' acts on this sketch alone.
                    oEnvelopeSketch.Select2(False, 0)
                    If Option1.Checked Then
                        partDoc.UnblankSketch()
                    ElseIf Option2.Checked Then
                        partDoc.BlankSketch()
                    End If
                End If

            End If

        Next
        oEnvelopeSketch = Nothing
        oCavitiesCollection = Nothing
        oCavityData = Nothing
        oFeature = Nothing
    End Sub

    ''' <summary>
    ''' Items from this collection are handled as Feature objects, not CavityData. In virtual mode,
    ''' child features of type ComponentOutline are toggled first. Then, in either mode, the
    ''' envelope sketch found by GetEnvelopeSketch is blanked or unblanked.
    ''' </summary>
    Private Sub ShowHideAssyEnvelope()
        Dim oCavitiesCollection As New Microsoft.VisualBasic.Collection
        Dim oChildEnvelopeSketch As Feature
        oCavitiesCollection = olayoutVariable.GetCavitiesOnlyCollection(swApp, partDoc, -1, True)
        Dim bIsVirtual As Boolean = VESTReadCavityData975.Extensions.classes.LayoutVariables.IsVirtualMode(swApp, partDoc, False)
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oEnvelopeSketch As Sketch

        For Each oChildEnvelopeSketch In oCavitiesCollection
            If bIsVirtual Then
                Dim sFeatureIDArray() As String
                Dim sFeatureID As String = GetStoredVirtualCavAttribute(swApp, partDoc, oChildEnvelopeSketch, "VirtualChildFeatureID")
                Dim i As Short
                Dim oFeature As Feature
                sFeatureIDArray = sFeatureID.Split(New Char() {";"c})
                For i = LBound(sFeatureIDArray) To UBound(sFeatureIDArray)
                    oFeature = GetFeature(sFeatureIDArray(i), partDoc)
                    If oFeature IsNot Nothing Then
                        Dim type As String = GetStoredVirtualCavAttribute(swApp, partDoc, oFeature, "VirtualEntityType")
                        If type.ToLowerInvariant = VirtualEntityType.ComponentOutline.ToString.ToLowerInvariant Then
                            If Option1.Checked Then
                                SupressUnSupressVirtualFeature(oFeature, partDoc, False)
                            ElseIf Option2.Checked Then
                                SupressUnSupressVirtualFeature(oFeature, partDoc, True)
                            End If

                        End If
                    End If
                    oFeature = Nothing
                Next
                sFeatureID = Nothing
                sFeatureIDArray = Nothing

            End If
            ' Returns Nothing when no matching envelope sketch exists; that cavity is then
            ' skipped.
            oEnvelopeSketch = GetEnvelopeSketch(oChildEnvelopeSketch)
            If oEnvelopeSketch IsNot Nothing Then
                oEnvelopeSketch.Select2(False, 0)

                If Option1.Checked Then
                    partDoc.UnblankSketch()
                ElseIf Option2.Checked Then
                    partDoc.BlankSketch()
                End If

            End If
        Next
        oEnvelopeSketch = Nothing
        oCavitiesCollection = Nothing
        oCavityData = Nothing
        oChildEnvelopeSketch = Nothing
    End Sub
   
    ''' <summary>
    ''' Public variant of the assembly routine. The caller supplies the document and the show flag,
    ''' so the option buttons and the undo recording are not used.
    ''' </summary>
    Public Function ManageAssyEnvelop(ByVal ObjModelDoc As ModelDoc2, ByVal ShowEnevelope As Boolean)
        Dim oCavitiesCollection As New Microsoft.VisualBasic.Collection
        Dim oChildEnvelopeSketch As Feature
        oCavitiesCollection = olayoutVariable.GetCavitiesOnlyCollection(swApp, ObjModelDoc, -1, True)
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oEnvelopeSketch As Sketch

        For Each oChildEnvelopeSketch In oCavitiesCollection
            oEnvelopeSketch = GetEnvelopeSketch(oChildEnvelopeSketch)
            If oEnvelopeSketch IsNot Nothing Then

                oEnvelopeSketch.Select2(False, 0)

                If ShowEnevelope Then
                    partDoc.UnblankSketch()
                Else
                    partDoc.BlankSketch()
                End If

            End If
        Next
        oEnvelopeSketch = Nothing
        oCavitiesCollection = Nothing
        oCavityData = Nothing
        oChildEnvelopeSketch = Nothing
    End Function

    ''' <summary>
    ''' Public variant of the footprint routine. It handles footprint cavities only and ignores
    ''' virtual ones, and it takes its show flag from the caller.
    ''' </summary>
    Public Function ManageFootprintEnvelop(ByVal ObjModelDoc As ModelDoc2, ByVal ShowEnevelope As Boolean)
        Dim oFeature As Feature
        Dim oCavitiesCollection As New Microsoft.VisualBasic.Collection
        Dim oCavityData As VESTReadCavityData975.Extensions.classes.CavityData
        Dim oEnvelopeSketch As SolidWorks.Interop.sldworks.Sketch = Nothing
        oCavitiesCollection = olayoutVariable.GetCavitiesOnlyCollection(swApp, ObjModelDoc, -1, False)

        For Each oCavityData In oCavitiesCollection
            If oCavityData.IsFootPrint Then
                If oCavityData.GetFootPrintEnvelopeSketch(oEnvelopeSketch) Then
                    If oEnvelopeSketch IsNot Nothing Then
                        oEnvelopeSketch.Select2(False, 0)

                        If ShowEnevelope Then
                            partDoc.UnblankSketch()
                        Else
                            partDoc.BlankSketch()
                        End If

                    End If
                End If
            End If

        Next
        oEnvelopeSketch = Nothing
        oCavitiesCollection = Nothing
        oCavityData = Nothing
        oFeature = Nothing
    End Function

    '************************************************************************************************************
    ' Name:     GetEnvelopeSketch()

    ' Purpose:  Function to get envelope sketch on child cavity
    '************************************************************************************************************

    Private Function GetEnvelopeSketch(ByRef oCavToDelete As Feature) As Sketch
        ' Finds the envelope sketch by walking the children of the cavity's selection sketch. A
        ' child qualifies if it is a ProfileFeature whose first sub-feature is an attribute. That
        ' attribute's REFFEATUREID parameter must equal the cavity ID, and its name must start
        ' with ENVELOPESKETCHID. The first match is returned; otherwise the result stays Nothing.
        Dim oChildCav As New VESTReadCavityData975.Extensions.classes.CavityData(swApp, oCavToDelete, partDoc, LengthUnit)
        Dim sChildID As String
        Dim oSelCavSketch As Sketch
        Dim oBaseCavtSketch As Feature
        Dim vMateEntity As SolidWorks.Interop.sldworks.Attribute
        Dim fParam As SolidWorks.Interop.sldworks.Parameter
        Dim oSketch As Feature
        Dim oEnvSketch As Sketch
        If oChildCav.PrepareCavityForRead = True Then


            sChildID = oChildCav.CavityID

            If oChildCav.GetCavitySelectionSketch(oSelCavSketch) Then
                ' A Sketch is stored in a Feature variable so that GetChildren can be called on
                ' it. This conversion relies on Option Strict Off.
                oBaseCavtSketch = oSelCavSketch
                Dim vEnvSketchID As String = "ENVELOPESKETCHID"
                Dim mChildrens As Object = oBaseCavtSketch.GetChildren
                Dim i As Short
                Dim vChildName As String
                Dim isLoopContiune As Boolean = True
                If Not IsNothing(mChildrens) Then
                    i = LBound(mChildrens)
                    ' isLoopContiune stops the walk at the first matching child.
                    Do While i <= UBound(mChildrens) And isLoopContiune
                        oBaseCavtSketch = mChildrens(i)
                        If oBaseCavtSketch.GetTypeName = "ProfileFeature" Then
                            oSketch = oBaseCavtSketch.GetFirstSubFeature
                            If Not oSketch Is Nothing Then
                                vMateEntity = CType(oSketch.GetSpecificFeature2, SolidWorks.Interop.sldworks.Attribute)
                                If Not vMateEntity Is Nothing Then
                                    fParam = CType(vMateEntity.GetParameter("REFFEATUREID"), SolidWorks.Interop.sldworks.Parameter)
                                    If Not fParam Is Nothing Then
                                        ' "ENVELOPESKETCHID" is 16 characters long, so the first
                                        ' 16 characters of the name are compared. Left returns
                                        ' shorter names whole, and those then fail the comparison.
                                        vChildName = Strings.Left(oSketch.Name, 16)
                                        If fParam.GetStringValue = sChildID And vChildName = vEnvSketchID Then
                                            isLoopContiune = False
                                            ' The sketch is taken from the ProfileFeature itself,
                                            ' not from the attribute sub-feature that matched.
                                            oEnvSketch = CType(oBaseCavtSketch.GetSpecificFeature2, Sketch)
                                            GetEnvelopeSketch = oEnvSketch
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        i += 1
                    Loop
                End If
            End If

        End If
        oEnvSketch = Nothing
        oSelCavSketch = Nothing
        oChildCav = Nothing
        oBaseCavtSketch = Nothing
        vMateEntity = Nothing
        fParam = Nothing
        oSketch = Nothing
    End Function

    Private Sub frmDisplayFPEnvelope_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Returns focus to the SolidWorks main window. This must run before swApp is cleared
            ' below.
            CommonFunctions.SetForegroundWindow(swApp.Frame.GetHwnd)
            swApp = Nothing
            partDoc = Nothing

            olayoutVariable = Nothing
            ' Cleared so that the next dialog creates a fresh ResManager, unless
            ' SetResourceManager supplies one first.
            resManager = Nothing
            myInstance.Dispose()
            myInstance = Nothing
            Me.Dispose()
            GC.Collect()
        Catch ex As Exception
            ' myInstance is reset even if cleanup fails, so that GetInstance can open the dialog
            ' again.
            myInstance = Nothing
        End Try
    End Sub

    Private Sub frmDisplayFPEnvelope_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Gives the dialog keyboard focus as soon as the pointer enters it, without a click.
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Lets the caller provide the shared ResManager before construction; the constructor then
    ''' keeps it instead of creating one.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)

        resManager = oResourceManager

    End Sub
    Private Function GetFeature(ByVal FeatureID As String, ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2) As SolidWorks.Interop.sldworks.Feature

        'Description: Returns feature object using FeatureID
        If FeatureID.Trim <> "" Then
            ' IsNumeric guards the string-to-ID conversion in FeatureById. For example, "42" is
            ' looked up, while "abc" or "   " return Nothing without calling the model.
            If IsNumeric(FeatureID) Then
                Dim cfeature As SolidWorks.Interop.sldworks.Feature
                cfeature = CType(oPartDoc, SolidWorks.Interop.sldworks.PartDoc).FeatureById(FeatureID)
                If Not cfeature Is Nothing Then
                    Return cfeature
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If

        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Selects the parent by name as a BODYFEATURE, replacing the current selection. Hiding
    ''' suppresses only that selection. Showing first appends each child by name and then
    ''' unsuppresses them all in one call. Returns False, without editing anything, when the parent
    ''' cannot be selected.
    ''' </summary>
    Private Function SupressUnSupressVirtualFeature(ByVal oParentFeat As SolidWorks.Interop.sldworks.Feature, ByVal swModel As SolidWorks.Interop.sldworks.ModelDoc2, ByVal vSupress As Boolean) As Boolean

        'Description: This function will supress the passed virtual parent feature
        If swModel.Extension.SelectByID2(oParentFeat.Name, "BODYFEATURE", 0.0, 0.0, 0.0, False, 0, Nothing, 0) Then
            If vSupress = True Then
                swModel.EditSuppress2()
                Return True

            Else
                Dim oFeatures As Object = oParentFeat.GetChildren
                If Not oFeatures Is Nothing Then
                    For Each oFeat As SolidWorks.Interop.sldworks.Feature In oFeatures
                        ' The result is ignored, so a child that cannot be selected is simply left
                        ' out of the unsuppress.
                        If swModel.Extension.SelectByID2(oFeat.Name, "BODYFEATURE", 0.0, 0.0, 0.0, True, 0, Nothing, 0) Then
                        End If
                    Next
                End If
                swModel.EditUnsuppress2()
                Return True
            End If

        End If
        Return False
    End Function

End Class

Imports SolidWorks.Interop.sldworks
Imports TelneDor
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit tests that drive frmSetAttributesToValves on a new block part and read the resulting tags
''' back through MainModule; its IsOK and IsCancel flags are read after each dialog run.
''' </summary>
Public Class TelneDorTests
    ''' <summary>The host's pick, made while the dialog waits for it.</summary>
    Private Shared Sub PickLater(ByVal frm As Form, ByVal doc As ModelDoc2, ByVal obj As Object)
        ' BeginInvoke queues the pick on the form's message loop, so it runs only once the next
        ' button click has started waiting for a selection.
        frm.BeginInvoke(New MethodInvoker(Sub() CObj(doc).HostSelect(obj, 0.05, 0.04, 0.06)))
    End Sub

    <Fact>
    Public Sub SetAttributesTagsThePickedPlanesAndAxisAndTheyReadBack()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim top As Face2 = FaceWithNormal(doc, 0, 0, 1)
        Dim bottom As Face2 = FaceWithNormal(doc, 0, 0, -1)
        Dim frm As New frmSetAttributesToValves(app, doc)
        frm.ShowForm()
        ' Queued before the click, because PerformClick blocks in the pick wait until a selection
        ' arrives.
        PickLater(frm, doc, bottom)
        frm.cmdCVBottomFace.PerformClick()
        PickLater(frm, doc, top)
        frm.cmdCVTopFace.PerformClick()
        PickLater(frm, doc, CType(top, Object).GetEdges()(0))
        frm.cmdCVAxis.PerformClick()
        ' Each picture shows only after its pick has been accepted.
        Assert.True(frm.PictCVBottomFace.Visible And frm.PictCVTopFace.Visible And frm.PictCVAxis.Visible)
        frm.cmdSetAttributes.PerformClick()

        Dim oBottom As Entity = Nothing, oTop As Entity = Nothing, oAxis As Entity = Nothing
        Assert.True(MainModule.GetPlaneAndAxisOfCV(doc, oBottom, oTop, oAxis))
        ' The bottom plane's third parameter is -0.06, which matches the block's 60 mm height
        ' below the top plane at 0; the check holds to 6 decimal places.
        Assert.Equal(-0.06, CDbl(CType(oBottom, RefPlane).GetRefPlaneParams()(2)), 6)
        Assert.Equal(0.0, CDbl(CType(oTop, RefPlane).GetRefPlaneParams()(2)), 6)
        Assert.IsAssignableFrom(Of RefAxis)(oAxis)
        frm.cmdOK.PerformClick()
        Assert.True(frm.IsOK And MainModule.IsOK)
    End Sub

    <Fact>
    Public Sub OrificeTabTagsTheDocumentWithTheChosenTypeAndReplacesTheEarlierTag()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim frm As New frmSetAttributesToValves(app, doc)
        frm.ShowForm()
        frm.TabValveTypes.SelectedTab = frm.TabOrificePlug
        frm.cmdSetAttributes.PerformClick()
        Dim isDisc As Boolean = False
        ' Nothing is passed for plane and axis, so only the orifice type is read back.
        MainModule.GetPlaneAxisAndTypeOfOrifice(doc, Nothing, Nothing, isDisc)
        Assert.False(isDisc)
        frm.RbIsOrificeDisc.Checked = True
        ' A second tagging with the disc option checked must replace the first, so isDisc flips
        ' from False to True.
        frm.cmdSetAttributes.PerformClick()
        MainModule.GetPlaneAxisAndTypeOfOrifice(doc, Nothing, Nothing, isDisc)
        Assert.True(isDisc)
        frm.Close()
    End Sub

    <Fact>
    Public Sub CancelEndsAPickWaitWithoutAPick()
        Dim app As SldWorksClass = Nothing
        Dim doc As ModelDoc2 = NewPart(app)
        Dim frm As New frmSetAttributesToValves(app, doc)
        frm.ShowForm()
        ' The cancel is queued so that it fires inside the pick wait started on the next line.
        frm.BeginInvoke(New MethodInvoker(Sub() frm.cmdCancel.PerformClick()))
        frm.cmdCVTopFace.PerformClick()
        Assert.True(frm.IsCancel And MainModule.IsCancel)
        Dim oBottom As Entity = Nothing, oTop As Entity = Nothing, oAxis As Entity = Nothing
        MainModule.GetPlaneAndAxisOfCV(doc, oBottom, oTop, oAxis)
        ' No pick happened, so the top plane stays Nothing, whatever the ignored return value
        ' says.
        Assert.Null(oTop)
    End Sub
End Class

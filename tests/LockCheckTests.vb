Imports Xunit

Public Class LockCheckTests
    <Fact>
    Public Sub TheLicenceCheckRefusesAndSaysSoUnderItsTitle()
        Dim allowed As Boolean = True
        ' CheckAccess for CavityLimit returns False and shows exactly one message.
        Dim shown As List(Of String) = Messages(Sub() allowed = New VESTLockCheck975.CLockCheck().CheckAccess(VESTLockCheck975.CLockCheck.AccessType.CavityLimit, "MDTools", Nothing))
        Assert.False(allowed)
        Assert.Single(shown)
    End Sub

    <Fact>
    Public Sub EveryMenuCommandFromTheHostShowsTheRefusalAndLeavesNothingOpen()
        Dim app As SolidWorks.Interop.sldworks.SldWorksClass = Nothing
        NewPart(app)
        ' ConnectToSW registers the menu items that are then read back from app.MenuItems.
        Call New NorveTro.SwAddin().ConnectToSW(app, 1)
        Dim names As List(Of String) = app.MenuItems.Select(Function(i) i.MenuItem).ToList()
        Assert.Contains("Move Cavity", names)
        Assert.DoesNotContain("Select Multiple Cavities", names)
        ' The refusal is recorded once so that each command's messages can be compared with it
        ' exactly.
        Dim refusal As List(Of String) = Messages(Sub() Call New VESTLockCheck975.CLockCheck().CheckAccess(VESTLockCheck975.CLockCheck.AccessType.CavityLimit, "MDTools", Nothing))
        Dim shownForms As Func(Of Integer) = Function() Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible)
        Dim before As Integer = shownForms()
        For Each name As String In names
            Assert.Equal(refusal, Messages(Sub() app.RunMenuItem(name)))
            ' DoEvents lets pending window work finish before the visible forms are counted.
            Application.DoEvents()
            ' Pairing the name with the count makes a failure show which command left a form open.
            Assert.Equal((name, before), (name, shownForms()))
        Next
    End Sub
End Class

Imports Xunit

Public Class LockCheckTests
    <Fact>
    Public Sub TheLicenceCheckRefusesAndSaysSoUnderItsTitle()
        Dim allowed As Boolean = True
        Dim shown As List(Of String) = Messages(Sub() allowed = New VESTLockCheck975.CLockCheck().CheckAccess(VESTLockCheck975.CLockCheck.AccessType.CavityLimit, "MDTools", Nothing))
        Assert.False(allowed)
        Assert.Single(shown)
    End Sub
End Class

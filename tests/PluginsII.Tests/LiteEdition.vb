Imports PelveNia.Common

''' <summary>
''' For the checks the Free edition refuses (the edition here, as the licence is refused): each test
''' finds the check refused, then sets the Lite edition itself, as a licence would, and puts Free back.
''' </summary>
Public MustInherit Class LiteEdition
    Implements IDisposable

    Protected Sub New(ByVal CheckName As String)
        Assert.False(clsFeatureLockUnlock.CheckFeature(CheckName))
        clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Lite
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Free
    End Sub
End Class

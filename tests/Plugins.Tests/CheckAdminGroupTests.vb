' P6 CheckAdminGroup (011): members added to or removed from the local Administrators group since the
' stored list are critical; AutoFix makes the current members the stored list.
Public Class CheckAdminGroupTests
    <Fact>
    Public Sub MemberMissingFromTheGroupIsCritical()
        Dim Plugin = Load("CheckAdminGroup", "011_HMPlugin")
        Configure(Plugin, "AutoFix=False", "NumOfMembers=1", "MemberArray_0=pelvenia-former-admin")
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Assert.Contains("Critical !  Removed Users  pelvenia-former-admin from local Administrators Group.", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub AutoFixTakesTheChangedGroupAsTheNewList()
        Dim Plugin = Load("CheckAdminGroup", "011_HMPlugin")
        Configure(Plugin, "AutoFix=True", "NumOfMembers=1", "MemberArray_0=pelvenia-former-admin")
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Plugin = Load("CheckAdminGroup", "011_HMPlugin") ' as after a restart: the stored list is read again
        Plugin.CheckNow()
        Assert.Equal(0, Plugin.LastStatus)
        Assert.Equal("OK", Plugin.LastStatusDetails)
    End Sub
End Class

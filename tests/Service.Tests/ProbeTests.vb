Public Class ProbeTests
    <Fact>
    Public Sub Probe()
        ServiceHost.Start()
        Assert.Equal("PelveNia", Reflection.Assembly.GetEntryAssembly.GetName.Name)
        PelveNia.Logging.LogConfigGroup("4.0")
        Assert.NotNull(ServiceHost.WaitForCall("ConfigGroupLog", "4.0"))
    End Sub
End Class

Imports DNSFixApp.DNSFixApp

Namespace P010
    ''' <summary>
    ''' What MainWindow's Apply button runs, with echo or false in place of netsh.
    ''' </summary>
    Public Class DnsSettingsTests
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
            DnsSettings.NetshPath = "netsh"
        End Sub

        <Fact>
        Public Sub Apply_SetsPrimaryThenAddsSecondary_OnEachAdapter()
            DnsSettings.NetshPath = "echo"
            Dim cloudflare = DnsSettings.Providers().Single(Function(p) p.ProviderName = "Cloudflare")
            Dim lines = DnsSettings.Apply(cloudflare, {"Ethernet", "Wi-Fi"}).Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal({"interface ip set dns name=Ethernet static 1.1.1.1",
                          "interface ip add dns name=Ethernet 1.0.0.1 index=2",
                          "interface ip set dns name=Wi-Fi static 1.1.1.1",
                          "interface ip add dns name=Wi-Fi 1.0.0.1 index=2"}, lines)
        End Sub

        <Fact>
        Public Sub Apply_FailingCommand_ThrowsWithTheCommand()
            DnsSettings.NetshPath = "false"
            Dim ex = Assert.Throws(Of InvalidOperationException)(Sub() DnsSettings.Apply(DnsSettings.Providers()(0), {"Ethernet"}))
            Assert.StartsWith("false interface ip set dns name=""Ethernet"" static 8.8.8.8", ex.Message)
        End Sub
    End Class
End Namespace

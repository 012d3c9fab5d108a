Namespace DNSFixApp
''' <summary>
''' The providers MainWindow offers, and setting a provider's primary and secondary DNS servers
''' on network adapters with Windows' netsh (it needs administrator rights).
''' </summary>
Public Module DnsSettings
    ''' <summary>
    ''' The program that runs each command; a test may point it at another one.
    ''' </summary>
    Public Property NetshPath As String = "netsh"

    Public Function Providers() As List(Of DnsProviderItem)
        Return New List(Of DnsProviderItem) From {
            New DnsProviderItem("Google (8.8.8.8, 8.8.4.4)", "8.8.8.8", "8.8.4.4", "Google"),
            New DnsProviderItem("Cloudflare (1.1.1.1, 1.0.0.1)", "1.1.1.1", "1.0.0.1", "Cloudflare"),
            New DnsProviderItem("Quad9 (9.9.9.9, 149.112.112.112)", "9.9.9.9", "149.112.112.112", "Quad9"),
            New DnsProviderItem("OpenDNS (208.67.222.222, 208.67.220.220)", "208.67.222.222", "208.67.220.220", "OpenDNS")}
    End Function

    ''' <summary>
    ''' Names of the adapters that are up, loopback left out.
    ''' </summary>
    Public Function ActiveAdapters() As List(Of String)
        Return NetworkInterface.GetAllNetworkInterfaces().
            Where(Function(n) n.OperationalStatus = OperationalStatus.Up AndAlso n.NetworkInterfaceType <> NetworkInterfaceType.Loopback).
            Select(Function(n) n.Name).ToList()
    End Function

    ''' <summary>
    ''' Sets the primary server on each adapter, then adds the secondary one; returns what netsh printed.
    ''' A command that fails throws with its output.
    ''' </summary>
    Public Function Apply(item As DnsProviderItem, adapters As IEnumerable(Of String)) As String
        Dim log As New StringBuilder()
        For Each name In adapters
            log.AppendLine(Run($"interface ip set dns name=""{name}"" static {item.Primary}"))
            log.AppendLine(Run($"interface ip add dns name=""{name}"" {item.Secondary} index=2"))
        Next
        Return log.ToString()
    End Function

    Private Function Run(arguments As String) As String
        Dim info As New ProcessStartInfo(NetshPath, arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}
        Using proc As Process = Process.Start(info)
            Dim output As String = proc.StandardOutput.ReadToEnd().Trim()
            proc.WaitForExit()
            If proc.ExitCode <> 0 Then Throw New InvalidOperationException($"{NetshPath} {arguments}: {output}")
            Return output
        End Using
    End Function
End Module
End Namespace

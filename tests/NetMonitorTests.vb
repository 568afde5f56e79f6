' 004_NetMonitor: the service as mono-service starts and stops it, and its installers as
' installutil runs them, with the sc.exe stand-in on PATH.
Imports System.Net.NetworkInformation

Public Class NetMonitorTests

    Public Sub New()
        UseFreshEventLog()
    End Sub

    Private ReadOnly Property ServiceFolder As String
        Get
            Return Path.GetDirectoryName(BuiltProgram("004_NetMonitor/src", "NetMonitor.exe"))
        End Get
    End Property

    <Fact>
    Public Sub LogsTheSessionWhenTheConnectionDrops()
        Dim started As Date = Now.AddSeconds(-1)
        Dim lockFile As String = Path.GetTempFileName()
        File.Delete(lockFile)
        Using Online()
            Dim service = Process.Start("mono-service", "-l:" & lockFile & " -d:" & ServiceFolder & " NetMonitor.exe")
            service.WaitForExit()
            ' The first probe, at start, finds the connection and takes the baseline.
            Threading.Thread.Sleep(5000)
        End Using
        ' The next probe, 20 s after the first, finds the connection gone and logs the session.
        Threading.Thread.Sleep(20000)
        Process.Start("kill", File.ReadAllText(lockFile).Trim()).WaitForExit()

        Dim log As New EventLog(EventLog.LogNameFromSourceName("Network", "."))
        Assert.Equal("Internet Explorer", log.Log)
        Dim entries = log.Entries.Cast(Of EventLogEntry)().Where(Function(entry) entry.TimeWritten >= started).ToList()
        Dim session = Assert.Single(entries)
        Assert.Equal(300L, session.InstanceId)
        Assert.Equal("Network", session.Source)
        Dim figures As Match = Regex.Match(session.Message, "^Session from: .+ \(Adapter: (?<card>.+)\)\. Download = \d+\.\d{3} Mb, Upload = \d+\.\d{3} Mb\.$")
        Assert.True(figures.Success, session.Message)
        ' The adapter measured is one that is up, not the loopback.
        Assert.Contains(NetworkInterface.GetAllNetworkInterfaces(), Function(card) card.Description = figures.Groups("card").Value AndAlso card.OperationalStatus = OperationalStatus.Up AndAlso card.NetworkInterfaceType <> NetworkInterfaceType.Loopback)
    End Sub

    <Fact>
    Public Sub InstallSetsTheRecoveryToTheFailureProgramBesideTheService()
        Dim scFolder As String = Path.Combine(Path.GetTempPath(), "sc-" & Guid.NewGuid().ToString("N"))
        Dim environment As New Dictionary(Of String, String) From {
            {"SC_STUB_DIR", scFolder},
            {"PATH", Path.GetDirectoryName(BuiltProgram("stubs/sc", "sc.exe")) & ":" & System.Environment.GetEnvironmentVariable("PATH")}}
        Dim installUtil As String = "/usr/lib/mono/4.5/installutil.exe"
        ' Mono's installutil reads an argument that starts with "/" as an option, so the service is
        ' named from its own folder, as the README does.

        Dim install = RunMono(installUtil, "NetMonitor.exe", environment, ServiceFolder)
        Assert.DoesNotContain("Rollback", install.Output)
        Dim recovery() As String = File.ReadAllLines(Path.Combine(scFolder, "NetMonitor.failure"))
        Assert.Contains("command= """ & ServiceFolder & "\failure.exe"" Network_Monitor /fail=%1%", recovery)
        Assert.Contains("actions= restart/5000/run/10000", recovery)
        Assert.Contains("reset= 1800", recovery)

        Dim uninstall = RunMono(installUtil, "/u NetMonitor.exe", environment, ServiceFolder)
        Assert.Equal(0, uninstall.ExitCode)
        Assert.DoesNotContain("Rollback", uninstall.Output)
    End Sub

End Class

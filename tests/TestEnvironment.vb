' Helpers shared by the tests: where the repository and the built programs are, and how to run one
' of them under Mono with the environment that the README's start commands set.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestEnvironment

    Public ReadOnly Property RepoRoot As String
        Get
            Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until File.Exists(Path.Combine(folder, "GprsOnline.slnx"))
                folder = Path.GetDirectoryName(folder)
            Loop
            Return folder
        End Get
    End Property

    ''' <summary>
    ''' Points the test (and the programs it starts) at a fresh file-backed event log, shared by all
    ''' parts, so that entries from other tests, runs or tries are not counted.
    ''' </summary>
    Public Sub UseFreshEventLog()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "gprs-test-eventlog-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        System.Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & folder)
        System.Environment.SetEnvironmentVariable("MONO_IOMAP", "all")
    End Sub

    ''' <summary>Makes a session with the dial-up stand-in: connect, then disconnect after a while.</summary>
    Public Sub MakeSession(ByVal seconds As Integer)
        Dim dialUp As String = BuiltProgram("stubs/dialup", "dialup.exe")
        Assert.Equal(0, RunMono(dialUp, "connect").ExitCode)
        Threading.Thread.Sleep(seconds * 1000)
        Assert.Equal(0, RunMono(dialUp, "disconnect").ExitCode)
    End Sub

    ''' <summary>The seconds online of the sessions in the System log (connect, disconnect pairs).</summary>
    Public Function SessionSeconds() As Long
        Dim entries = New EventLog("System").Entries.Cast(Of EventLogEntry)().ToList()
        Dim total As Long = 0
        For index As Integer = 0 To entries.Count - 2 Step 2
            total += DateDiff(DateInterval.Second, entries(index).TimeWritten, entries(index + 1).TimeWritten)
        Next
        Return total
    End Function

    ''' <summary>
    ''' Writes traffic entries as the Network Monitor service does (event 300 from source "Network"
    ''' in the "Internet Explorer" log): ppp0 has 5 Mb in all, eth1 4 Mb.
    ''' </summary>
    Public Sub WriteTraffic()
        EventLog.CreateEventSource("Network", "Internet Explorer")
        For Each figures In {"(Adapter: ppp0). Download = 1.500 Mb, Upload = 0.500 Mb.",
                             "(Adapter: eth1). Download = 3.250 Mb, Upload = 0.750 Mb.",
                             "(Adapter: ppp0). Download = 2.000 Mb, Upload = 1.000 Mb."}
            EventLog.WriteEntry("Network", "Session from: " & Now.ToString("G") & " " & figures, EventLogEntryType.Information, 300)
        Next
    End Sub

    Public Function BuiltProgram(ByVal project As String, ByVal program As String) As String
        Return Path.Combine(RepoRoot, project, "bin", "Debug", "net48", program)
    End Function

    ''' <summary>Runs a program under mono and returns its exit code and standard output.</summary>
    Public Function RunMono(ByVal program As String, ByVal arguments As String, Optional ByVal environment As Dictionary(Of String, String) = Nothing, Optional ByVal folder As String = Nothing) As (ExitCode As Integer, Output As String)
        Dim start As New ProcessStartInfo("mono", """" & program & """ " & arguments)
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        start.WorkingDirectory = If(folder, Path.GetDirectoryName(program))
        If environment IsNot Nothing Then
            For Each pair In environment
                start.EnvironmentVariables(pair.Key) = pair.Value
            Next
        End If
        Using running As Process = Process.Start(start)
            Dim output As String = running.StandardOutput.ReadToEnd()
            running.WaitForExit()
            Return (running.ExitCode, output)
        End Using
    End Function

    ''' <summary>
    ''' Makes the names that the programs probe (www.google.com, www.yahoo.com) resolve to this
    ''' machine, so that they see themselves online; disposing restores /etc/hosts.
    ''' </summary>
    Public Function Online() As IDisposable
        Return New HostsMapping()
    End Function

    Private Class HostsMapping
        Implements IDisposable
        Private ReadOnly saved As String = File.ReadAllText("/etc/hosts")

        Public Sub New()
            File.AppendAllText("/etc/hosts", vbLf & "127.0.0.1 www.google.com www.yahoo.com" & vbLf)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            File.WriteAllText("/etc/hosts", saved)
        End Sub
    End Class

End Module

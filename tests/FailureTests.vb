' 001_Failure: failure.exe run as the service recovery runs it, through the wtsapi32 stand-in.
Public Class FailureTests

    Private Function RunFailure(ByVal arguments As String) As String
        Dim environment As New Dictionary(Of String, String) From {
            {"MONO_CONFIG", Path.Combine(RepoRoot, "stubs", "wtsapi32", "mono.config")}}
        Dim result = RunMono(BuiltProgram("001_Failure/src", "failure.exe"), arguments, environment)
        Assert.Equal(0, result.ExitCode)
        Return result.Output
    End Function

    <Fact>
    Public Sub SendsTheNoticeWithTheFailureCount()
        ' Carriage returns are dropped before splitting on line feeds, so the checks hold
        ' whichever line ending is printed.
        Dim lines() As String = RunFailure("Network_Monitor /FAIL=%3%").Replace(vbCr, "").Split(ChrW(10))
        Assert.Equal("Network_Monitor Service ", lines(0))
        Assert.Equal("The Network_Monitor Service has failed.  Count = 3 time(s).", lines(1))
        Assert.StartsWith(Format(Now, "dd/MM/yyyy") & " (" & Now.DayOfWeek.ToString & ")", lines(2))
        Assert.Contains("Computer: " & System.Net.Dns.GetHostName(), lines(2))
    End Sub

    <Fact>
    Public Sub WithoutACountTheMessageHasNone()
        Dim output As String = RunFailure("Network_Monitor")
        Assert.Contains("The Network_Monitor Service has failed." & vbCr & vbLf, output)
        Assert.DoesNotContain("Count", output)
    End Sub

    <Fact>
    Public Sub WithNoArgumentNothingIsSent()
        ' An empty argument gives no output at all, while RunFailure still requires exit code 0.
        Assert.Equal("", RunFailure(""))
    End Sub

End Class

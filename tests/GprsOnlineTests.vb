' 002_GPRS: the Get-GprsOnline cmdlet run by the PowerShell stand-in, over sessions written by the
' dial-up stand-in.
Public Class GprsOnlineTests

    Public Sub New()
        UseFreshEventLog()
    End Sub

    ''' <summary>
    ''' The GPRS.dll path is quoted so that a folder with spaces stays one argument; the parameter
    ''' string is appended unchanged.
    ''' </summary>
    Private Function GetGprsOnline(ByVal parameters As String) As (ExitCode As Integer, Output As String)
        Return RunMono(BuiltProgram("stubs/PowerShell/powershell", "powershell.exe"),
                       """" & BuiltProgram("002_GPRS/src", "GPRS.dll") & """ Get-GprsOnline " & parameters)
    End Function

    <Fact>
    Public Sub TodayCountsTheSessionsAndTheirTotal()
        EventLog.CreateEventSource("RemoteAccess", "System")
        ' This check runs before any session is made, so the cmdlet must report an empty log.
        Assert.Contains("(There are no events indicated in the System Event Log)", GetGprsOnline("-Today").Output)

        MakeSession(2)
        MakeSession(1)
        Dim result = GetGprsOnline("-Today")
        Assert.Equal(0, result.ExitCode)
        Assert.Contains("VERBOSE: A total of 2 online sessions extracted from the System Event Log.", result.Output)
        ' The expected time is recomputed from the logged connect and disconnect pairs, not from
        ' the sleeps: for example, 2 s and 1 s give 00:00:03. With no traffic written, usage is 0
        ' Mb.
        Assert.Contains("Total online usage for today " & Format(Now, "D") & " is " &
                        TimeSpan.FromSeconds(SessionSeconds()).ToString() & " seconds (0 Mb).", result.Output)
    End Sub

    <Fact>
    Public Sub NetworkSumsThatAdaptersTraffic()
        MakeSession(0)
        WriteTraffic()
        Dim output As String = GetGprsOnline("-Today -Adapter ppp0").Output
        ' The two ppp0 entries add up: downloads 1.5 + 2.0 = 3.5 and uploads 0.5 + 1.0 = 1.5, for
        ' a total of 5 Mb.
        Assert.Contains("VERBOSE: Session data: Download = 3.500 Mb, Upload = 1.500 Mb (Adapter: ppp0)", output)
        Assert.Contains(" (5 Mb).", output)
        Dim everyAdapter As String = GetGprsOnline("-Today").Output
        ' Adding eth1's 3.25 and 0.75 to ppp0 gives 6.75 and 2.25, for a total of 9 Mb.
        Assert.Contains("VERBOSE: Session data: Download = 6.750 Mb, Upload = 2.250 Mb (All Adapters)", everyAdapter)
        Assert.Contains(" (9 Mb).", everyAdapter)
    End Sub

    <Fact>
    Public Sub ConflictingOrFutureDatesAreRefusedWithWarnings()
        MakeSession(0)
        Dim both As String = GetGprsOnline("-Start " & Format(Now, "yyyy-MM-dd") & " -Monthly " & Format(Now, "yyyy-MM-dd")).Output
        Assert.Contains("WARNING: [Get-GprsOnline] Invalid input: -Monthly and -Start cannot be used together", both)
        Assert.DoesNotContain("Total online usage", both)

        ' The future date is passed as a positional argument, with no switch name.
        Dim future As String = GetGprsOnline(Format(Now.AddDays(2), "yyyy-MM-dd")).Output
        Assert.Contains("WARNING: Future dates are not allowed - resubmit with valid parameter.", future)
        Assert.DoesNotContain("Total online usage", future)

        Dim noDate As String = GetGprsOnline("").Output
        Assert.Contains("WARNING: [Get-GprsOnline] No valid start date available. Please resubmit.", noDate)
    End Sub

    <Fact>
    Public Sub AnAccountTermOutsideItsRangeIsRefusedBeforeTheCmdletRuns()
        MakeSession(0)
        ' Term 3 must fail with exit code 1 and print nothing, while term 30 is accepted.
        Dim result = GetGprsOnline("-Today -Account 3")
        Assert.Equal(1, result.ExitCode)
        Assert.Equal("", result.Output)
        Assert.Equal(0, GetGprsOnline("-Today -Account 30").ExitCode)
    End Sub

    <Fact>
    Public Sub WhatIfLeavesTheMonthlyDateUnset()
        MakeSession(0)
        ' With -WhatIf, the new date is only announced: no default date is created and no usage is
        ' reported.
        Dim output As String = GetGprsOnline("-Monthly " & Format(Now, "yyyy-MM-dd") & " -WhatIf").Output
        Assert.Contains("What if: New search date: ", output)
        Assert.DoesNotContain("Creating default GPRS (Monthly) search date", output)
        Assert.DoesNotContain("Total online usage", output)
    End Sub

End Class

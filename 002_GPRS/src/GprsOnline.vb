' Implements a PowerShell cmdlet, Get-GprsOnline, that totals modem online time and data volume
' from the Windows event logs since a chosen date. BeginProcessing resolves the search date from
' -Start, -Monthly, -Today or the per-user DTAC environment variable, which -Monthly writes and
' -Remove clears. It also parses any -Hours adjustment and may raise a tray balloon when the
' account period is near or past expiry. ProcessRecord walks the System or Application log from
' newest to oldest, pairing disconnect and connect events into sessions, then sums download and
' upload figures from Network source messages. EndProcessing prints the totals; the shared skip
' flag lets any early exit in BeginProcessing bypass the later stages, and cleanup restores the
' session's preference variables and disposes the tray icon.
Imports System.Management
Imports System.Management.Automation
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Media
Imports System.Threading
Imports System.Text.RegularExpressions
Imports System.Net.NetworkInformation
Imports System.ServiceProcess


''' <summary>
''' Containing class only; all behavior lives in the nested cmdlet.
''' </summary>
Public Class GprsOnline


    ''' <summary>
    ''' Declares the cmdlet as Get-GprsOnline; SupportsShouldProcess gives it -WhatIf and -Confirm,
    ''' which guard the two writes to the DTAC variable in BeginProcessing.
    ''' </summary>
    <Cmdlet(VerbsCommon.Get, "GprsOnline", SupportsShouldProcess:=True)> _
    Public Class GetGprsOnlineCmd
        Inherits PSCmdlet

        ''' <summary>
        ''' _start and _monthly are kept as strings so that Nothing means the parameter was not
        ''' supplied; the Date properties convert on read and write.
        ''' </summary>
        Private _start As String
        Private _monthly As String
        Private _today As Boolean
        Private _network As String = ""
        Private _account As Integer = 0
        Private _remove As Boolean
        ''' <summary>
        ''' _limit is the oldest event time that is counted; _convert is its long-date text used in
        ''' messages.
        ''' </summary>
        Private _limit As Date
        Private _convert As String
        ''' <summary>
        ''' Running sum of session seconds; each session adds connect minus disconnect, which is
        ''' negative, so every reader takes Math.Abs.
        ''' </summary>
        Private total As Long
        ''' <summary>
        ''' Wording placed before the date in the final line; -Today changes it to "for today ".
        ''' </summary>
        Private _tag As String = "since "
        Private counter As Integer = 0
        Private mySource As String = "Undetermined"
        Private _strAdjust As String
        Private _parms As Boolean = False
        ''' <summary>
        ''' Set by each early exit in BeginProcessing so that ProcessRecord and EndProcessing do
        ''' nothing; that exit has already called cleanup.
        ''' </summary>
        Private skip As Boolean = False
        ''' <summary>
        ''' Preference values saved before -Today or -Information override them, and put back by
        ''' cleanup.
        ''' </summary>
        Private vbPref As ActionPreference
        Private dbPref As ActionPreference
        Private setting As PSVariableIntrinsics
        ''' <summary>
        ''' Seconds parsed from -Hours; zero means no adjustment.
        ''' </summary>
        Private extraSeconds As Long = 0
        ''' <summary>
        ''' Operating system caption from WMI; the default keeps the XP event choice if the query
        ''' fails.
        ''' </summary>
        Private opName As String = " XP "
        ''' <summary>
        ''' Event IDs for connect and disconnect; ProcessRecord replaces them according to the
        ''' operating system.
        ''' </summary>
        Private connEvent As String = "20158"
        Private discEvent As String = "20159"
        Private objNotifyIcon As New NotifyIcon()
        Private PlusMinus As String
        Private usingLog As String = "System"
        ''' <summary>
        ''' Names for ServiceControllerStatus numbers, which share these values, so Enum.GetName can
        ''' turn the NetMonitor service status into text.
        ''' </summary>
        Public Enum MonitorStatus
            Stopped = 1
            StartPending = 2
            StopPending = 3
            Running = 4
            ContinuePending = 5
            PausePending = 6
            Paused = 7
        End Enum
        ''' <summary>
        ''' Megabyte sums from Network event messages, added to across every ProcessRecord call.
        ''' </summary>
        Private downloads As Decimal = 0
        Private uploads As Decimal = 0
        Private outDown As String
        Private outUp As String
        ''' <summary>
        ''' Adapter list taken once when the cmdlet object is built; EndProcessing only lists it in
        ''' debug output.
        ''' </summary>
        Private cards() As System.Net.NetworkInformation.NetworkInterface = _
                        System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
        Private ieLogEntryCollection As Diagnostics.EventLogEntryCollection
        ''' <summary>
        ''' False when no event log holds the Network source, which drops the adapter name from the
        ''' summary.
        ''' </summary>
        Private source As Boolean = True
        ''' <summary>
        ''' Handle to the local service named NetMonitor; reading its Status throws
        ''' InvalidOperationException if the service does not exist.
        ''' </summary>
        Private objSvcHandle As System.ServiceProcess.ServiceController = New System.ServiceProcess.ServiceController("NetMonitor", ".")
        Private Status As Type = GetType(MonitorStatus)


        ''' <summary>
        ''' Position 0 and pipeline-bindable, with the aliases Base, Begin and From.
        ''' </summary>
        <ValidateNotNullOrEmpty()> _
        <[Alias]("Base", "Begin", "From")> _
        <Parameter(Position:=0, Mandatory:=False, ValueFromPipeline:=True, HelpMessage:="The date to start the log search")> _
        Public Property Start() As Date
            Get
                Return CDate(_start)
            End Get
            Set(ByVal value As Date)
                _start = value
            End Set
        End Property

        ''' <summary>
        ''' Setting -Monthly also stores the date as the user's default in DTAC.
        ''' </summary>
        <[Alias]("Period")> _
        <Parameter(Mandatory:=False, ValueFromPipeline:=False, HelpMessage:="Set the Monthly date parameter")> _
        <ValidateNotNullOrEmpty()> _
        Public Property Monthly() As Date
            Get
                Return CDate(_monthly)
            End Get
            Set(ByVal value As Date)
                _monthly = value
            End Set
        End Property

        ''' <summary>
        ''' Searches from midnight today and also turns on verbose output for the run.
        ''' </summary>
        <Parameter(Mandatory:=False, ValueFromPipeline:=False, HelpMessage:="Use times from today only")> _
        Public Property Today() As SwitchParameter
            Get
                Return _today
            End Get
            Set(ByVal value As SwitchParameter)
                _today = value
            End Set
        End Property

        <[Alias]("Adapter")> _
        <Parameter(Mandatory:=False, ValueFromPipeline:=False, HelpMessage:="Query this network adapter only")> _
        <ValidateNotNullOrEmpty()> _
        Public Property Network() As String
            Get
                Return _network
            End Get
            Set(ByVal value As String)
                _network = value
            End Set
        End Property

        <Parameter(Mandatory:=False, ValueFromPipeline:=False, HelpMessage:="Remove GPRS environment variable")> _
        Public Property Remove() As SwitchParameter
            Get
                Return _remove
            End Get
            Set(ByVal value As SwitchParameter)
                _remove = value
            End Set
        End Property

        ''' <summary>
        ''' Account length in days, limited to 7 through 365; when not given it stays zero and falls
        ''' back to the number of days in the stored month.
        ''' </summary>
        <Parameter(Mandatory:=False, ValueFromPipeline:=False, HelpMessage:="The validiy period in days")> _
        <ValidateNotNullOrEmpty(), ValidateRange(7, 365)> _
        Public Property Account() As Integer
            Get
                Return _account
            End Get
            Set(ByVal value As Integer)
                _account = value
            End Set
        End Property

        ''' <summary>
        ''' Text such as "2h30m15s", optionally ending in "-" to subtract; it is only read when the
        ''' search date comes from DTAC.
        ''' </summary>
        <[Alias]("Correction")> _
        <Parameter(Mandatory:=False, ValueFromPipeline:=False, HelpMessage:="Time adjustment")> _
        <ValidateNotNullOrEmpty()> _
        Public Property Hours() As String
            Get
                Return _strAdjust
            End Get
            Set(ByVal value As String)
                _strAdjust = value
            End Set
        End Property

        ''' <summary>
        ''' Turns DebugPreference to Continue for the run so that WriteDebug lines appear.
        ''' </summary>
        <Parameter(Mandatory:=False, ValueFromPipeline:=False, HelpMessage:="Show some settings in DEBUG mode")> _
        Public Property Information() As SwitchParameter
            Get
                Return _parms
            End Get
            Set(ByVal value As SwitchParameter)
                _parms = value
            End Set
        End Property


        ''' <summary>
        ''' Resolves one search date into _limit. Later steps overwrite earlier ones, so -Monthly
        ''' wins over -Start and -Today wins over both, and the stored DTAC value is used only when
        ''' none of the three is given. Rejected input plays a sound, sets skip, runs cleanup and
        ''' returns.
        ''' </summary>
        Protected Overrides Sub BeginProcessing()
            Dim sTime As String
            Dim sHost As String
            Dim sUser As String
            Dim sCommand As String
            Dim sAppName As String
            Dim sAppVers As String
            Dim parsedDate As Date


            ' If debug information requested, store pref and set to enabled
            Try
                ' Preferences are read and set through the caller's session, so they stay changed
                ' for the whole session until cleanup puts the saved values back.
                setting = Me.SessionState.PSVariable
                If Information.IsPresent Then
                    dbPref = setting.Get("DebugPreference").Value
                    setting.Set("DebugPreference", ActionPreference.Continue)
                End If

                If Today.IsPresent Then
                    vbPref = setting.Get("VerbosePreference").Value
                    setting.Set("VerbosePreference", ActionPreference.Continue)
                End If
            Catch ex As Exception
                WriteObject("Error setting ActionPreference: " & ex.Message)
            End Try

            sCommand = MyInvocation.MyCommand.ToString()

            total = 0
            sTime = System.Environment.GetEnvironmentVariable("DTAC", EnvironmentVariableTarget.User)
            sHost = My.Computer.Name
            sUser = Environment.UserName

            sAppName = My.Application.Info.Trademark.ToString
            sAppVers = My.Application.Info.Version.ToString
            WriteDebug("GPRS Online Log (Version " & sAppVers & ") by " & sAppName)

            ' If both the -Start and -Monthly switches are used, assume ambiguity and exit
            If _start IsNot Nothing AndAlso _monthly IsNot Nothing Then
                WriteWarning("[" & sCommand & "] Invalid input: -Monthly and -Start cannot be used together")
                Try
                    ' If playing the system sound throws, Beep is used instead.
                    System.Media.SystemSounds.Hand.Play()
                Catch Ex As Exception
                    Beep()
                End Try
                skip = True
                cleanup()
                Exit Sub
            End If

            ' If -Remove switch is set, delete the default date
            If Remove.IsPresent Then
                ' Remove switch exists so user wants to delete the default date if it exists
                If Not _monthly Is Nothing Or Not _start Is Nothing Then
                    Try
                        SystemSounds.Exclamation.Play()
                    Catch Ex As Exception
                        Beep()
                    End Try

                End If
                ' With -WhatIf or a declined -Confirm, ShouldProcess returns False and the run
                ' ends without deleting.
                If ShouldProcess("GPRS Environment Variable", "Delete") Then
                    WriteWarning("[" & sCommand & "] Deleting default GPRS (Monthly) search date.")
                    Environment.SetEnvironmentVariable("DTAC", "", EnvironmentVariableTarget.User)
                Else
                    skip = True
                    cleanup()
                    Exit Sub
                End If
            End If

            ' If start date exists (!), validate and reset $_limit variable
            If _start IsNot Nothing AndAlso IsDate(_start) Then
                ' Both arguments convert to Date and the first is midnight today, so a negative
                ' result means the given date lies after that midnight and is rejected; today's
                ' date at 00:00 gives zero and passes.
                If [Date].Compare(Date.Now.ToShortDateString, _start) < 0 Then
                    WriteWarning("Future dates are not allowed - resubmit with valid parameter.")
                    skip = True
                    cleanup()
                    Exit Sub
                Else
                    WriteDebug("Date " & _start & " is valid")
                End If
                ' _limit becomes the cutoff for both event walks in ProcessRecord.
                _limit = CDate(_start)
                _convert = Format(_limit, "D")
            End If

            ' If monthly switch has been set use this value instead
            If _monthly IsNot Nothing AndAlso IsDate(_monthly) Then
                If [Date].Compare(Date.Now.ToShortDateString, _monthly) < 0 Then
                    WriteWarning("Future dates are not allowed - resubmit with valid parameter.")
                    skip = True
                    cleanup()
                    Exit Sub
                Else
                    WriteDebug("Date " & _monthly & " is valid")
                End If
                ' -Monthly replaces -Start here, so both variables now hold the monthly date.
                _start = _monthly.ToString
                If ShouldProcess("GPRS Environment variable", "New search date: " & _start) Then
                    WriteWarning("[" & sCommand & "] Creating new default GPRS (Monthly) search date.")
                    WriteObject("Creating default GPRS (Monthly) search date for: " & _monthly)
                    ' Drops a midnight time part before storing, so DTAC holds only the date text
                    ' when the value is at 00:00:00.
                    Dim shortFormat As String = _start.Replace("00:00:00", "")
                    Environment.SetEnvironmentVariable("DTAC", shortFormat, EnvironmentVariableTarget.User)
                    _limit = CDate(_start)
                    _convert = Format(_limit, "D")
                Else
                    skip = True
                    cleanup()
                    Exit Sub
                End If
            End If

            ' Use today's date as the search start
            If Today.IsPresent Then
                ' _convert is formatted before _limit is cut to midnight; both still name the same
                ' day.
                _limit = Date.Now
                _convert = Format(_limit, "D")
                _limit = _limit.Date
                _tag = "for today "
            End If

            ' Read environment variable value
            sTime = System.Environment.GetEnvironmentVariable("DTAC", EnvironmentVariableTarget.User)

            ' Fallback path: with no -Start, -Monthly or -Today, the stored DTAC date decides the
            ' search start, and only on this path is -Hours parsed.
            If _monthly Is Nothing AndAlso _start Is Nothing AndAlso Today = False Then

                ' Try to convert the date
                Dim blnIsDate As Boolean = [Date].TryParse(sTime, parsedDate)
                If blnIsDate Then
                    _monthly = parsedDate
                    _limit = CDate(_monthly)
                    _convert = Format(_limit, "D")

                    If _strAdjust IsNot Nothing Then
                        ' Needs three digit groups separated by non-digits: "2h30m15s" gives 2, 30
                        ' and 15, a TimeSpan of 2:30:15 and 9015 extra seconds. "$0" keeps the
                        ' whole matched input, so a trailing "-" survives into PlusMinus for
                        ' EndProcessing.
                        Dim adjustPattern As New Regex("^(\d{1,3})\D+(\d{1,2})\D+(\d{1,2})\D*?$", RegexOptions.None)
                        Dim myMatch As Match = adjustPattern.Match(_strAdjust)
                        If myMatch.Success Then
                            PlusMinus = myMatch.Result("$0")
                            Dim hours As Integer = myMatch.Result("$1")
                            Dim minutes As Integer = myMatch.Result("$2")
                            Dim seconds As Integer = myMatch.Result("$3")
                            Dim dtAdjust As New TimeSpan(hours, minutes, seconds)
                            extraSeconds = dtAdjust.TotalSeconds
                        Else
                            WriteWarning("Invalid time adjustment: use <hours>h<min>m<sec>s")
                        End If
                    End If
                Else
                    Try
                        SystemSounds.Hand.Play()
                    Catch Ex As Exception
                        Beep()
                    End Try
                    skip = True
                    cleanup()
                    WriteWarning("[" & sCommand & "] No valid start date available. Please resubmit.")
                    Exit Sub
                End If

            End If

            WriteDebug("Summary [" & _convert & "]. Submitting Log search date: " & _limit)


            ' Expiry is judged from the stored DTAC date even when -Start or -Today chose the
            ' search range; without a parseable stored date no expiry check runs.
            If [Date].TryParse(sTime, parsedDate) Then

                ' Expiry date calculations
                Dim sMonth As String = Format(parsedDate, "%M")
                Dim sYear As String = Format(parsedDate, "yyyy")
                Dim sFullMonth As String = Format(parsedDate, "MMMM")
                ' This local total holds the day count of the stored month; it hides the field
                ' total, so the session-seconds sum is not touched here.
                Dim total As Integer = DateTime.DaysInMonth(sYear, sMonth)
                WriteDebug(String.Format("Valid Monthly date: " _
                                         & parsedDate.ToShortDateString & " ({0,-9}{1,3} days)", sFullMonth & ",", total))
                ' Default account length: a stored date in a 30-day month gives 30 days.
                If _account = 0 Then
                    _account = total
                End If
                Dim mSetting As String = CreditMsg(_account, parsedDate)

                ' CreditMsg returns CURRENT when expiry is more than five days away; any other
                ' text raises the tray balloon for ten seconds.
                If mSetting <> "CURRENT" Then
                    ' The field's icon, so that cleanup hides and disposes it.
                    Dim AccountExpiry As System.Windows.Forms.NotifyIcon = objNotifyIcon
                    AccountExpiry.Text = "GPRS: Credit " & mSetting
                    AccountExpiry.Icon = My.Resources.exclamation
                    AccountExpiry.BalloonTipIcon = ToolTipIcon.Info
                    AccountExpiry.BalloonTipTitle = "GPRS online account"
                    AccountExpiry.BalloonTipText = "Credit " & mSetting
                    AccountExpiry.Visible = True
                    AccountExpiry.ShowBalloonTip(10000)

                End If
            Else
                WriteDebug("Monthly value is invalid or not set; unable to determine expiry date.")

            End If

            WriteVerbose("All records " & _tag.Replace("for ", "") & " - " & _convert)
            WriteVerbose("Command activation - User [" & sUser & "] Computer [" & sHost & "]")

            Try
                ' Enum.GetName gives the MonitorStatus name for the numeric service status, so
                ' status 4 becomes "Running".
                Dim serviceStatus As String = System.Enum.GetName(Status, objSvcHandle.Status)
                If serviceStatus.Equals("") Then
                    WriteVerbose("Network Monitor    - (Status unknown)")
                Else
                    WriteVerbose("Network Monitor    - " & serviceStatus)
                End If

            Catch ex As InvalidOperationException
                ' ServiceController raises InvalidOperationException when the named service is
                ' missing; any other failure writes no verbose line.
                WriteVerbose("Network Monitor    - (Not installed)")

            Catch ex As Exception

            End Try

            WriteObject("")
            WriteObject("Calculating total connect time of all GPRS modem devices...")

        End Sub 'BeginProcessing

        ''' <summary>
        ''' Runs once per pipeline input; sums go into fields, so every call adds to the same totals
        ''' that EndProcessing reports.
        ''' </summary>
        Protected Overrides Sub ProcessRecord()

            ' Abort processing record if -Remove or Bad parameter
            If skip Then
                Exit Sub
            End If

            ' Initialise variables
            Dim connTime As New Date
            Dim discTime As New Date
            Dim Period As Long = 0
            Dim mDuration As String = ""
            Dim startTime As Date = _limit
            Dim sessionLog As New System.Diagnostics.EventLog()


            ' Check on windows version and set Event logging
            Dim objWMIService As ManagementObjectSearcher
            Dim query As SelectQuery

            ' Get Windows version operating system information
            Try
                query = New SelectQuery("Win32_OperatingSystem")
                objWMIService = New ManagementObjectSearcher(query)

                ' The caption of the last returned object is kept; a failed query leaves the
                ' default, which selects the XP log.
                For Each objItem As ManagementObject In objWMIService.Get

                    opName = objItem("Caption").ToString
                Next
            Catch Ex As Exception

            End Try
            ' Captions containing " XP " use the System log with IDs 20158 and 20159; every other
            ' caption uses the Application log with 20225 and 20226.
            If opName.Contains(" XP ") Then
                usingLog = "System"
                sessionLog = New System.Diagnostics.EventLog("SYSTEM", ".")
                connEvent = "20158"
                discEvent = "20159"
            Else
                usingLog = "Application"
                sessionLog = New System.Diagnostics.EventLog("APPLICATION", ".")
                connEvent = "20225"
                discEvent = "20226"
            End If

            ' Get the event log entries holding the connect and disconnect events
            Dim hEventCollection As System.Diagnostics.EventLogEntryCollection = sessionLog.Entries
            Dim hTotal As Integer = hEventCollection.Count
            Dim sPrevious As String = "BLANK"

            ' Shows the time of the oldest entry, which is how far back the log can be searched.
            If hTotal > 0 Then WriteDebug(usingLog & " Event records available from - " & hEventCollection(0).TimeWritten)
            WriteDebug("Counter base value (Total): " & TimeSpan.FromSeconds(Math.Abs(total)).ToString)
            WriteDebug("")

            ' Loop from the last record in the EventLog to the first
            For hCounter As Integer = (hTotal - 1) To 0 Step -1
                ' Store the most recent event record that matches the user search into a single row object
                Dim hEntry As System.Diagnostics.EventLogEntry = hEventCollection.Item(hCounter)

                ' Stop at records older than the search date
                If [Date].Compare(hEntry.TimeWritten, startTime) < 0 Then
                    Exit For
                End If

                Select Case hEntry.InstanceId
                    Case connEvent

                        ' A connect seen before any disconnect, such as the newest connect of a
                        ' session still open, has nothing to pair with and is skipped.
                        If sPrevious = "BLANK" Then Continue For

                        connTime = hEntry.TimeWritten
                        mySource = hEntry.Source
                        ' Period is connect minus disconnect: a connect at 10:00:00 and disconnect
                        ' at 10:30:00 give -1800, which adds -1800 to total and prints as 00:30:00
                        ' minutes through Interval(1800).
                        Try
                            ' Get the difference in seconds between current event and previous entry
                            Period = DateDiff(DateInterval.Second, discTime, connTime)

                            ' Add length of time to total for each iteration - use for checks etc
                            total = total + Period
                        Catch ex As Exception
                            ' Exit the try and move to the next iteration of the loop
                            Continue For
                        End Try

                        ' Calculate string format for session
                        mDuration = Interval(Math.Abs(Period))

                        ' Increment session counter
                        counter = counter + 1

                        ' Report values for Verbose log
                        WriteVerbose("Disconnect at: " & sPrevious & ". Online -" & mDuration)
                        WriteVerbose("   Connect at: " & Format(hEntry.TimeWritten, "G") & ".")

                    ' Records the disconnect that the next older connect event will close.
                    Case discEvent
                        discTime = hEntry.TimeWritten
                        sPrevious = Format(hEntry.TimeWritten, "G")
                End Select
            Next

            ' Release the collection and close current session
            sessionLog.Close()

            Dim NetEvents As New System.Diagnostics.EventLog()
            Try
                ' Finds which log holds the Network event source; when the lookup finds no log,
                ' the data sums stay zero and source is cleared.
                Dim logName As String = System.Diagnostics.EventLog.LogNameFromSourceName("Network", ".")
                If Not logName.Equals("") Then

                    NetEvents = New System.Diagnostics.EventLog(logName, ".")


                    ' Get the network event log entries
                    Dim nEventCollection As System.Diagnostics.EventLogEntryCollection = NetEvents.Entries
                    Dim nTotal As Integer = nEventCollection.Count

                    Dim mRegex As Regex

                    For nCounter As Integer = (nTotal - 1) To 0 Step -1
                        ' Store the most recent event record that matches the user search into a single row object
                        Dim nEntry As EventLogEntry = nEventCollection.Item(nCounter)

                        ' Reaching an entry older than startTime returns from ProcessRecord at
                        ' once; the Finally block still closes the log.
                        If [Date].Compare(nEntry.TimeWritten, startTime) < 0 Then
                            Exit Sub
                        End If

                        ' Only ID 300 entries from the Network source carry the traffic figures.
                        If nEntry.InstanceId = "300" AndAlso nEntry.Source = "Network" Then

                            ' "*", or no -Network at all (""), accepts any adapter. Any other value is
                            ' matched literally, because it is escaped, and without regard to case after "Adapter: ".
                            If _network = "*" OrElse _network = "" Then
                                ' Each figure is digits, a separator and digits, with an optional
                                ' leading group, as in "12.345" or "1,234.567"; the greedy prefix
                                ' makes the last two "= " parts that fit become Down and Up.
                                mRegex = New Regex("^.*= (?<Down>(\d+\W)?\d+\W\d+).*= (?<Up>(\d+\W)?\d+\W\d+).*$", RegexOptions.IgnoreCase)
                            Else
                                mRegex = New Regex("^.*Adapter: (?<card>" & Regex.Escape(_network) & ")\).*= (?<Down>(\d+\W)?\d+\W\d+).*= (?<Up>(\d+\W)?\d+\W\d+).*$", RegexOptions.IgnoreCase)
                            End If
                            Dim mMatch As Match = mRegex.Match(nEntry.Message)
                            ' CDbl parses the captured text with the current culture, so "12.345"
                            ' adds 12.345 only where the period is the decimal separator.
                            If mMatch.Success Then

                                ' Calculate total downloads and uploads during online time
                                downloads = downloads + CDbl(mMatch.Groups("Down").Value)
                                uploads = uploads + CDbl(mMatch.Groups("Up").Value)
                            End If
                        End If
                    Next
                Else
                    source = False
                End If

            Catch ex As Exception
                ' A failure here, such as no access to the log, keeps what was summed so far and
                ' reports it as incomplete.
                WriteWarning("Session data is incomplete: " & ex.Message)
            Finally
                NetEvents.Close()
            End Try
        End Sub 'ProcessRecord


        ''' <summary>
        ''' Prints the totals gathered by ProcessRecord, applies any -Hours adjustment, then runs
        ''' cleanup; an early exit from BeginProcessing already cleaned up, so skip returns before
        ''' any of this.
        ''' </summary>
        Protected Overrides Sub EndProcessing()

            ' Abort processing record if -Remove or Bad parameter
            Dim strDevice As String = " (All Adapters)"
            If skip Then
                Exit Sub
            End If
            'Present the EventLog summary information
            If counter = 0 Then
                WriteObject("(There are no events indicated in the " & usingLog & " Event Log)")
            Else

                WriteVerbose("A total of " & CStr(counter) & " online sessions extracted from the " & usingLog & " Event Log.")
            End If
            ' Adapter names are listed for choosing a -Network value; ISATAP tunnel adapters are
            ' left out.
            If _today = False Then
                WriteDebug("The following Adapters are available for use:")

                ' Loop through the host network adapter card(s) - not necessary but could reveal WAP
                For Each card As System.Net.NetworkInformation.NetworkInterface In cards
                    If Not card.Name.ToLower().StartsWith("isatap") Then
                        WriteDebug("Adapter: " & card.Name)
                    End If
                Next
            End If

            ' The label names the adapter only when -Network was given and a Network log was
            ' found.
            If source AndAlso Not _network.Equals("") Then
                strDevice = " (Adapter: " & _network & ")"
            End If

            ' Three decimals, so 12.3456 prints as 12.346 Mb.
            outDown = String.Format("{0:0.000}", downloads) & " Mb"
            outUp = String.Format("{0:0.000}", uploads) & " Mb"
            WriteVerbose("Using local event source - " & usingLog & " Event Log [" & mySource & "]")

            WriteVerbose("Session data: Download = " & outDown & ", Upload = " & outUp & strDevice)
            Dim totalInterval As String

            ' Correct the total online usage value- if strAdjust parameter was not used (default)
            If extraSeconds = 0 Then
                ' Interval pads short values to nine characters and puts three spaces before
                ' "hours"; collapsing triple spaces and trimming turns " 00:30:00 minutes" into
                ' "00:30:00 minutes".
                totalInterval = Interval(Math.Abs(total))
                totalInterval = totalInterval.Replace("   ", " ")
                WriteObject("Total online usage " & _tag & _convert & " is " & totalInterval.TrimStart() & " (" & Decimal.Round(downloads + uploads) & " Mb).")

            Else
                Dim adjustInterval As String = Interval(extraSeconds)
                adjustInterval = adjustInterval.Replace("   ", " ")
                ' A -Hours value ending in "-" subtracts: 3600 session seconds less an 1800-second
                ' adjustment reports 00:30:00 minutes. Any other ending adds the adjustment.
                If PlusMinus.EndsWith("-") Then
                    ' Deduct the adjustment from the system consumption
                    If Math.Abs(total) > extraSeconds Then
                        Dim lessInterval As String = Interval(Math.Abs(total) - extraSeconds)
                        lessInterval = lessInterval.Replace("   ", " ")
                        WriteObject("Total online usage " & _tag & _convert & " is " & lessInterval.TrimStart() & " (" & Decimal.Round(downloads + uploads) & " Mb).")
                        WriteObject("(excluding " & (adjustInterval.TrimStart()) & " adjustment time)")
                    Else
                        ' An adjustment equal to or larger than the measured time prints no total.
                        WriteWarning("Adjustment exceeds total usage. Please enter a lower value.")
                    End If
                Else
                    ' Add excess time from user input to system consumption 
                    Dim plusInterval As String = Interval(extraSeconds + Math.Abs(total))
                    plusInterval = plusInterval.Replace("   ", " ")
                    WriteObject("Total online usage " & _tag & _convert & " is " & plusInterval.TrimStart() & " (" & Decimal.Round(downloads + uploads) & " Mb).")
                    WriteObject("(including additional " & (adjustInterval.TrimStart()) & " adjustment time)")
                End If
            End If


            WriteObject("")
            cleanup()
        End Sub 'EndProcessing


        ''' <summary>
        ''' PowerShell calls this when the pipeline is stopped, such as by Ctrl+C; it restores the
        ''' preferences and removes the tray icon.
        ''' </summary>
        Protected Overrides Sub StopProcessing()
            cleanup()

        End Sub 'StopProcessing

        ''' <summary>
        ''' Can run more than once per invocation: setting objNotifyIcon to Nothing makes a later
        ''' call skip the icon, and the preferences are simply set again to the saved values.
        ''' </summary>
        Private Sub cleanup()

            Try
                ' Each preference is put back only when -Today or -Information changed it in
                ' BeginProcessing.
                If Today.IsPresent Or Information.IsPresent Then
                    setting = Me.SessionState.PSVariable
                    If Today.IsPresent Then setting.Set("VerbosePreference", vbPref)
                    If Information.IsPresent Then setting.Set("DebugPreference", dbPref)
                End If
            Catch ex As Exception
                WriteObject("Error 503 setting ActionPreference: " & ex.Message)
            End Try

            Try
                If objNotifyIcon IsNot Nothing Then
                    objNotifyIcon.Visible = False
                    objNotifyIcon.Icon = Nothing
                    objNotifyIcon.BalloonTipIcon = ToolTipIcon.None
                    objNotifyIcon.Dispose()
                    objNotifyIcon = Nothing
                End If
            Catch Ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Adds the account length (value, made positive) to the period start (value2) and compares
        ''' the expiry with today in whole days. Case order matters: 1, 0 and -1 get their own
        ''' wording, other negatives say expired on, 2 to 5 say will expire on, and more than five
        ''' returns CURRENT. With 30 days and expiry four days ahead the result is "(30 days) will
        ''' expire on" plus the date.
        ''' </summary>
        Private Function CreditMsg(ByVal value As Integer, ByVal value2 As DateTime) As String
            ' convert to absolute value if required
            value = Math.Abs(value)
            Dim accountStatus As String = "CURRENT"

            ' Updates to calendar calculations
            Try
                Dim expireDate As Date = value2
                expireDate = expireDate.AddDays(value)
                Dim StartDate As String = Format(Date.Now, "d")
                ' StartDate is today's date text without a time, so the day difference is counted
                ' from midnight.
                Dim difference As Long = DateDiff(DateInterval.Day, CDate(StartDate), expireDate)
                Dim strCreditDate As String = expireDate.ToShortDateString
                WriteDebug(String.Format("Credit expiry date: " & strCreditDate & " ({0,-9}{1,3} days)", "Account,", value.ToString))
                WriteDebug("")

                Select Case difference
                    Case 1
                        accountStatus = "(" & value & " days) will expire tomorrow"
                    Case 0
                        accountStatus = "(" & value & " days) will expire today"
                    Case -1
                        accountStatus = "(" & value & " days) expired yesterday"
                    Case Is < 0
                        accountStatus = "(" & value & " days) expired on " & strCreditDate
                    Case Is <= 5
                        accountStatus = "(" & value & " days) will expire on " & strCreditDate
                    Case Else
                        accountStatus = "CURRENT"
                End Select

            Catch ex As Exception
                WriteDebug("Error in credit date conversion; using default.")

            End Try
            Return accountStatus
        End Function

        ''' <summary>
        ''' Renders seconds as TimeSpan text with a unit word. Under a day the text, such as
        ''' 00:30:00, is padded to nine characters; from one day up the d.hh part is folded into
        ''' hours, so 90061 seconds is "1.01:01:01", giving 25 plus ":01:01", which becomes
        ''' "25:01:01   hours".
        ''' </summary>
        Private Function Interval(ByVal value As Long) As String
            Dim timeInterval As String
            Dim difference As TimeSpan = TimeSpan.FromSeconds(value)
            ' Default that stays in place if the day-folding match below fails.
            timeInterval = (difference.ToString.PadLeft(9, " ")) & "   hours"

            Select Case value
                Case Is < 60
                    timeInterval = (difference.ToString.PadLeft(9, " ")) & " seconds"
                Case Is < 3600
                    timeInterval = (difference.ToString.PadLeft(9, " ")) & " minutes"
                Case Is < 86400
                    timeInterval = (difference.ToString.PadLeft(9, " ")) & "   hours"
                Case Else
                    Dim tsDays As New Regex("^(\d+)\D(\d{1,2})(\S*)$", RegexOptions.None)
                    Dim tsMatch As Match = tsDays.Match(difference.ToString)
                    If tsMatch.Success Then
                        Try
                            Dim daysComponent As Integer = tsMatch.Result("$1")
                            Dim hoursComponent As Integer = tsMatch.Result("$2")
                            Dim residue As String = tsMatch.Result("$3")
                            timeInterval = ((daysComponent * 24) + hoursComponent).ToString + residue + "   hours"
                        Catch ex As Exception
                            timeInterval = "*00:00;00   hours"
                        End Try
                    End If
            End Select

            Return timeInterval
        End Function

    End Class 'GetGprsOnlineCmd

End Class

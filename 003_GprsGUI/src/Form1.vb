' Reports GPRS online time by reading connect and disconnect entries from the Windows event log,
' and data traffic from entries in the log registered for the "Network" source. Form1_Load picks
' the log and event IDs from the operating system caption, restores saved settings and sets the
' date range. The date picker sets searchStart, which bounds both runScript's session scan and
' dataButton_Click's traffic scan. runScript pairs entries into list rows and a running total that
' displayMessage formats with an optional adjustment, while Timer1 polls connectivity and either
' updates the open session's row or rescans. The cMenu array is shared state written by most
' handlers and mainly shown when the context menu opens. Form1_Load must run before any scan,
' since it sets myLog, myLogEntryCollection and MyCount.
Imports System.Text.RegularExpressions
Imports System.Security
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.Net
Imports System.Net.Sockets
Imports WMI = System.Management
Imports System.Security.Permissions
Imports System.Net.NetworkInformation

Public Class Form1
    Dim myComputer As String = My.Computer.Name
    Private isOnline As Boolean = False
    ''' <summary>
    ''' Sentinel meaning no sort has run yet; ColumnClick compares its short date text with the same
    ''' literal and applies the one-second throttle only once a real sort time has replaced it.
    ''' </summary>
    Private timeStamp As Date = ("01/01/2000")
    Private sortDifference As Long
    ''' <summary>
    ''' Column of the last sort; runScript resets it to -1 so the first click after a rescan sorts
    ''' ascending.
    ''' </summary>
    Private sortColumn As Integer = -1

    ''' <summary>
    ''' Lower time bound for both log scans; the first entry written before it ends each
    ''' newest-to-oldest loop.
    ''' </summary>
    Dim searchStart As Date = Now
    Dim total As Long
    ''' <summary>
    ''' Seconds the still-open session had lasted when runScript ran. That amount is already inside
    ''' total, so Timer1_Tick subtracts it and adds the current elapsed time instead.
    ''' </summary>
    Dim logonSession As Long = 0
    ''' <summary>
    ''' Connect time of the open session, used by Timer1_Tick to recompute its elapsed seconds.
    ''' </summary>
    Dim currentSession As Date
    ''' <summary>
    ''' strConn, strDisc and strDiff carry values between iterations of runScript's loop: a
    ''' disconnect entry sets strDisc, and the next older connect entry is measured against it.
    ''' </summary>
    Dim strConn As Date
    Dim strDisc As Date
    Dim strDiff As Long
    Dim strReal As String
    Dim strType As String
    Dim myLog As New EventLog
    Dim ielog As New EventLog
    Dim explorerLog As New EventLog
    Dim myLogEntryCollection As EventLogEntryCollection
    Dim ieLogEntryCollection As EventLogEntryCollection
    Dim MyCount As Integer
    Dim ieCount As Integer
    ''' <summary>
    ''' Traffic totals summed by dataButton_Click and shown in the context menu with three decimals.
    ''' </summary>
    Dim downloads As Decimal = 0.0
    Dim uploads As Decimal = 0.0
    Dim discTime As String
    Dim discDate As String
    Dim connTime As String
    ''' <summary>
    ''' Manual adjustment in seconds. TextBox1_Validating only stores a non-negative count here,
    ''' because the sign is kept separately in My.Settings.Minus.
    ''' </summary>
    Dim extraSeconds As Long = 0
    Dim msg As String
    ''' <summary>
    ''' Default SIM date, read from the user environment variable GPRX in Form1_Load and written
    ''' there by ToolStripMenuItem1_Click; Period counts the account term from it.
    ''' </summary>
    Private dtac As Date = Now
    Dim insertTag As String = "for today "
    Dim firstRecord As Date
    ''' <summary>
    ''' Values for the context menu, by index: 0 version, 1 first record date, 2 search date, 3
    ''' adjustment, 4 status, 5 IP address, 6 expiry date, 7 SIM date, 8 days in the SIM date's
    ''' month, 9 sessions, 10 account term, 11 downloads, 12 uploads. ContextMenuStrip1_Opening
    ''' reads 6 and 7, and 9 and 10, in swapped order to match its titles.
    ''' </summary>
    Dim cMenu() As String = _
        {My.Application.Info.Version.ToString, "", "", "None", _
        "Disconnected", "Offline", "N/A", "N/A", "N/A", "N/A", "N/A", "N/A", "N/A"}
    Dim adjuster As String
    ''' <summary>
    ''' Account term in days. 0 means none was stored or passed, and Period then replaces it with
    ''' the number of days in the SIM date's month.
    ''' </summary>
    Dim account As Integer = 0
    Dim sessions As Integer = 0
    ''' <summary>
    ''' Never placed on the form; Timer1_Tick uses its TextChanged event only as a way to invoke the
    ''' refresh handler.
    ''' </summary>
    Private refreshTrigger As New System.Windows.Forms.TextBox
    Private imageListSmall As New ImageList

    Dim newTime As Long = 0
    ''' <summary>
    ''' Defaults for the XP branch; Form1_Load overwrites all four from the operating system
    ''' caption.
    ''' </summary>
    Dim opName As String = " XP "
    Dim connEvent As String = "20158"
    Dim discEvent As String = "20159"
    Dim searchTag As String = "IP Address"
    Dim objNotifyIcon As New NotifyIcon
    ''' <summary>
    ''' False when no log is registered for the "Network" source, which turns off the traffic scan.
    ''' </summary>
    Dim network As Boolean = True
    ''' <summary>
    ''' Controller for a local service named "NetMonitor". Reading its Status throws
    ''' InvalidOperationException when the service does not exist, and both callers catch that to
    ''' show "Not installed".
    ''' </summary>
    Dim objSvcHandle As New ServiceProcess.ServiceController("NetMonitor", ".")
    ''' <summary>
    ''' The account-term input control, wrapped in a ToolStripControlHost so it can sit inside the
    ''' Account drop-down.
    ''' </summary>
    Private MyUC As New UserControl1
    Private MyHost As New System.Windows.Forms.ToolStripControlHost(MyUC)
    ''' <summary>
    ''' Members carry the same numbers as ServiceControllerStatus, so each name matches the service
    ''' state with that number.
    ''' </summary>
    Enum MonitorStatus
        Running = 4
        Stopped = 1
        StartPending = 2
        StopPending = 3
        ContinuePending = 5
        PausePending = 6
        Paused = 7
    End Enum
    Private Status As Type = GetType(MonitorStatus)

    Public Sub New()
        InitializeComponent()
        ' Both renderers are assigned after InitializeComponent, which creates the two menu
        ' strips.
        ContextMenuStrip1.Renderer = New MyRenderer
        MenuStrip1.Renderer = New MyRenderer


    End Sub


    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = My.Resources.shell32_95

        Try
            ' Queries WMI for the operating system caption. If the query fails, opName keeps its "
            ' XP " default and the XP log settings are used.
            Dim query = New WMI.SelectQuery("Win32_OperatingSystem")
            Dim searcher As New WMI.ManagementObjectSearcher(query)
            For Each item As WMI.ManagementObject In searcher.Get()
                opName = item("Caption").ToString()
            Next
        Catch ex As Exception
        End Try

        ' Only captions containing " XP " with surrounding spaces keep the System log settings.
        ' Every other caption switches the log, the connect/disconnect IDs and the ipconfig line
        ' label together, because runScript and GetIP depend on all three matching.
        If opName.Contains(" XP ") Then
            myLog = New EventLog("SYSTEM", ".")
            connEvent = "20158"
            discEvent = "20159"
            searchTag = "IP Address"
        Else
            myLog = New EventLog("APPLICATION", ".")
            connEvent = "20225"
            discEvent = "20226"
            searchTag = "IPv4 Address"
        End If

        Dim netCards() As NetworkInterface
        netCards = NetworkInterface.GetAllNetworkInterfaces()

        For Each card As NetworkInterface In netCards
            ' Adapters whose names begin with "isatap", in any case, are left out of the selection
            ' list.
            If Not card.Name.ToLower.StartsWith("isatap") Then
                ComboBox1.Items.Add(card.Name)
            End If
        Next
        ToolTip1.SetToolTip(RunButton, "Adapter: " & ComboBox1.Text)

        ' The entry collection and its count are read once here; ToolStripMenuItem3_Click re-reads
        ' both so that later entries reach the scan.
        myLogEntryCollection = myLog.Entries


        Try
            ' An empty log name means the "Network" source is not registered, so traffic reading
            ' is turned off and Label4 says why; otherwise ielog opens the log that source writes
            ' to.
            Dim monitorLog As String = EventLog.LogNameFromSourceName("Network", ".")
            If monitorLog.Equals("") Then
                network = False
                dataButton.Enabled = False
                Me.Label4.ForeColor = Color.Blue
                Me.Label4.Text = "The Network Monitor Service is not installed."
            Else
                ielog = New EventLog(monitorLog, ".")
                Dim ServiceStatus As String = [Enum].GetName(Status, objSvcHandle.Status)
                If ServiceStatus.Equals("") Then
                    ToolTip1.SetToolTip(Me.dataButton, "Network Monitor: (Status unknown)")
                Else
                    ToolTip1.SetToolTip(Me.dataButton, "Network Monitor: " & ServiceStatus)
                End If
            End If
        Catch ex As InvalidOperationException
            'Service is not installed
            ToolTip1.SetToolTip(Me.dataButton, "Network Monitor: Not installed")
        Catch ex As Exception
            'cannot find log source
        End Try

        MyCount = myLogEntryCollection.Count
        Me.Text = "GPRS Online Log            (" & Now.ToLongDateString & ")"
        ' A stored term is used only if it parses as an integer; otherwise account stays 0 for
        ' Period to fill.
        If Integer.TryParse(My.Settings.MyAccount, account) Then
            cMenu(10) = My.Settings.MyAccount.ToString
        End If

        'Cope with command line arguments
        Dim argument As Integer
        ' A numeric first argument overrides the stored term and is clamped to 7..365, the same
        ' range the Account drop-down accepts: "400" becomes 365 and "3" becomes 7. A non-numeric
        ' argument is ignored.
        If My.Application.CommandLineArgs.Count Then
            If Integer.TryParse(My.Application.CommandLineArgs(0), argument) Then
                account = argument
                account = Math.Min(365, account)
                account = Math.Max(7, account)
            End If
        End If

        'Set truncated label messages as footer
        Me.Label2.Text = ""
        ' The list width is 21 plus the first four column widths, so the fifth column, which holds
        ' the sort key, lies past the visible width.
        Dim listWidth As Integer = 21
        For index As Integer = 0 To 3
            listWidth += Me.ListView1.Columns(index).Width
        Next
        Me.ListView1.Width = listWidth

        'Displaying ListView sort arrows
        Dim imageSortUp As Icon = My.Resources.sortUp
        Dim imageSortDown As Icon = My.Resources.sortDown
        ' Image index 0 is the up arrow and 1 the down arrow; ColumnClick and runScript switch
        ' column 0's ImageIndex between them.
        imageListSmall.Images.Add(imageSortUp)
        imageListSmall.Images.Add(imageSortDown)
        ListView1.SmallImageList = imageListSmall
        ListView1.Columns(0).ImageIndex = 1

        Try
            ' The variable's text is converted to a Date on assignment. A value that cannot
            ' convert raises InvalidCastException, and dtac keeps the time the form was created.
            dtac = Environment.GetEnvironmentVariable("GPRX", EnvironmentVariableTarget.User)
            msg = "Using Default date " & dtac.ToLongDateString
        Catch ex As InvalidCastException
            msg = "Default variable has not been not set - using Today as default."
        End Try

        Dim minDate As Date = Now
        Try
            ' The picker's earliest date is the first log entry's day, so no search can start
            ' before the log does. Assigning Value raises ValueChanged, which sets searchStart. If
            ' dtac falls outside the range the assignment throws, and the catch uses minDate
            ' instead.
            If myLogEntryCollection.Count > 0 Then
                Me.DatePicker.MinDate = myLogEntryCollection(0).TimeWritten.Date
                minDate = myLogEntryCollection(0).TimeWritten
            Else
                Me.DatePicker.MinDate = minDate.Date
            End If

            Me.DatePicker.MaxDate = Now
            Me.DatePicker.Value = dtac.ToLongDateString
        Catch ex As Exception
            msg = "Error 109: Default date out of range - using " & minDate.ToLongDateString
            Me.DatePicker.Value = minDate
        End Try

        Label1.Text = msg

        My.Settings.Reload()

        ' A saved adapter name is restored even if no current adapter has it, by adding it to the
        ' list. With no saved name, the first adapter is selected.
        If Not My.Settings.adapter.Equals("") Then
            ComboBox1.Text = My.Settings.adapter
            If Not ComboBox1.Items.Contains(My.Settings.adapter) Then
                ComboBox1.Items.Add(My.Settings.adapter)
            End If
            ToolTip1.SetToolTip(RunButton, "Adapter: " & My.Settings.adapter)
        Else
            If ComboBox1.Items.Count > 0 Then
                ComboBox1.SelectedIndex = 0
            End If
        End If


        ' extraSeconds is still 0 at this point, so this restores the saved adjustment; its text
        ' comes back only when that adjustment is positive.
        extraSeconds = extraSeconds + My.Settings.seconds
        If extraSeconds > 0 Then
            Me.TextBox1.Text = My.Settings.adjuster
        End If

        ' The adjustment text is saved without its sign, and My.Settings.Minus restores the "-"
        ' prefix. An empty saved text shows "None" whatever the flag says.
        If My.Settings.Minus Then
            cMenu(3) = "-" & My.Settings.menu3
        Else
            cMenu(3) = My.Settings.menu3
        End If
        If My.Settings.menu3.Equals("") Then
            cMenu(3) = "None"
        End If

        Me.Label2.Text = My.Settings.label
        Me.Label2.ForeColor = My.Settings.colour
        Me.TopMostCheckBox.Checked = My.Settings.Top
        Me.VbCheckBox.Checked = My.Settings.vb
        ' minDate is the first entry's time, or now when the log is empty.
        firstRecord = minDate
        cMenu(1) = firstRecord.ToShortDateString.Trim
        ToolTip1.SetToolTip(Me.Label3, "Range: " & firstRecord.ToLongDateString & " - Today")
        ToolTip1.SetToolTip(Me.MonthlyRadioButton, dtac.ToLongDateString)

        ' Attached here rather than through Handles so that runScript and Timer1_Tick can detach
        ' it while a session is open.
        AddHandler ListView1.ColumnClick, AddressOf ColumnClick
        ' Period runs after the settings are loaded because it reads account and dtac and may
        ' raise the credit balloon.
        Period()
        Timer1.Enabled = True
        HelpProvider1.HelpNamespace = My.Application.Info.DirectoryPath & "\GPRShelp.chm"

        Dim myControl As Control
        ' Help is enabled only for controls placed directly on the form, not for controls nested
        ' inside containers.
        For Each myControl In Controls
            HelpProvider1.SetShowHelp(myControl, True)
            HelpProvider1.SetHelpNavigator(myControl, HelpNavigator.TableOfContents)
        Next

    End Sub

    Private Sub ColumnClick(ByVal o As [Object], ByVal e As ColumnClickEventArgs)
        ' Set the ListViewItemSorter property to a new ListViewItemComparer
        ' object. Setting this property immediately sorts the 
        ' ListView using the ListViewItemComparer object.
        If ListView1.Items.Count = 0 Then Return
        Try
            ' Clicks less than a whole second after the previous sort are ignored. For example, a
            ' click half a second after a sort gives sortDifference 0 and returns.
            If Not timeStamp.ToShortDateString.Equals("01/01/2000") Then
                sortDifference = DateDiff(DateInterval.Second, timeStamp, Now)
                If sortDifference < 1 Then Return
            End If

            ' The column index is fixed at 4, the UTC disconnect text, so every click sorts by
            ' that column whichever header was clicked. The first click after runScript sorts
            ' ascending and later clicks toggle the order.
            Dim sorted As Integer = 4
            If sorted <> sortColumn Then
                ' Set the sort column to the new column.
                sortColumn = sorted
                ' Set the sort order to ascending by default.
                ListView1.Sorting = SortOrder.Ascending
                ListView1.Columns(0).ImageIndex = 0
            Else
                ' Determine what the last sort order was and change it.
                If ListView1.Sorting = SortOrder.Ascending Then
                    ListView1.Sorting = SortOrder.Descending
                    ListView1.Columns(0).ImageIndex = 1
                Else
                    ListView1.Sorting = SortOrder.Ascending
                    ListView1.Columns(0).ImageIndex = 0
                End If
            End If

            ListView1.Sort()
            ' The comparer receives the same column and the order just chosen, and timeStamp then
            ' starts the throttle window.
            Me.ListView1.ListViewItemSorter = New ListViewItemComparer(sorted, Me.ListView1.Sorting)
            timeStamp = Now
        Catch ex As Exception
            Me.Label1.Text = "Error 165: " & ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Formats a second count as TimeSpan text plus a unit word chosen by size: 45 gives " 00:00:45
    ''' seconds" and 1800 gives " 00:30:00 minutes". From one day up, TimeSpan prints "d.hh:mm:ss",
    ''' so the regex folds the days into hours. For example, 90061 seconds prints "1.01:01:01",
    ''' which gives days 1, hours 01 and remainder ":01:01", so the result is "25:01:01 hours".
    ''' Callers pass non-negative values.
    ''' </summary>
    Private Function Interval(ByVal value As Long) As String

        Dim dt As TimeSpan = TimeSpan.FromSeconds(value)
        ' This fallback is kept when the regex does not match a value of a day or more.
        Interval = dt.ToString & " hours"
        Select Case value
            Case Is < 60
                Interval = dt.ToString.PadLeft(9, " "c) & " seconds"
            Case Is < 3600
                Interval = dt.ToString.PadLeft(9, " "c) & " minutes"
            Case Is < 86400
                Interval = dt.ToString.PadLeft(9, " "c) & " hours"
            Case Else
                Dim r As New RegEx("^(\d+)\D(\d{1,2})(\S*)$", RegexOptions.None)
                Dim m As Match = r.Match(dt.ToString)
                If m.Success Then
                    Dim days As Integer = CInt(m.Result("$1"))
                    Dim hours As Integer = CInt(m.Result("$2"))
                    Dim remainder As String = m.Result("$3")
                    Try
                        Interval = (days * 24 + hours).ToString & remainder & " hours"
                    Catch ex As Exception
                        Interval = "00:00:00 hours*"
                    End Try
                End If
        End Select

    End Function

    Private Sub RunButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunButton.Click
        ' The status entries are reset before the scan, and runScript sets them back to Connected
        ' and an address only when it finds an open session. The catch restores the cursor that
        ' runScript switched to waiting.
        Me.cMenu(4) = "Disconnected"
        Me.cMenu(5) = "Offline"
        Try
            runScript()
        Catch ex As Exception
            Me.Label1.Text = "Error 196: " & ex.Message
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Runs "ipconfig /ALL" hidden, with its output redirected, and reads the output line by line.
    ''' The last line containing searchTag that yields a usable address wins, and "N/A" is returned
    ''' when none does.
    ''' </summary>
    Private Function GetIP() As String
        Dim IP As String = "N/A"
        Dim ipconfigProcess As New Process()
        Dim startInfo As New System.Diagnostics.ProcessStartInfo("ipconfig.exe")
        startInfo.UseShellExecute = False
        startInfo.RedirectStandardOutput = True
        startInfo.RedirectStandardError = True
        startInfo.CreateNoWindow = True
        startInfo.Arguments = "/ALL"

        ipconfigProcess.StartInfo = startInfo
        ipconfigProcess.Start()
        Dim myStreamReader As System.IO.StreamReader = ipconfigProcess.StandardOutput
        Dim Line As String = myStreamReader.ReadLine()

        Do
            If Line.Contains(searchTag) Then
                Try
                    ' Only the text after the first colon is used, which fits an IPv4 address.
                    ' Lines whose text does not parse or resolve, and addresses that resolve to
                    ' this computer's name, are skipped.
                    Dim tagArray() As String = Line.Split(New Char() {":"c})
                    ' Any "(Preferred)" suffix is removed before parsing, because IPAddress.Parse
                    ' rejects extra text.
                    Dim stringIP As String = tagArray(1).Trim.Replace("(Preferred)", "")
                    Dim address As IPAddress = IPAddress.Parse(stringIP)
                    Dim de As IPHostEntry = Dns.GetHostEntry(address)
                    If Not de.HostName.ToLower.Equals(Me.myComputer.ToLower) Then IP = address.ToString
                Catch ex As Exception
                End Try
            End If
            Line = myStreamReader.ReadLine
        Loop Until Line Is Nothing

        ' The output is read to its end before the reader and the process handle are released.
        myStreamReader.Close()
        ipconfigProcess.Close()
        Return IP

    End Function

    ''' <summary>
    ''' Works out the days in the SIM date's month and fills the menu entries. It shows a tray
    ''' balloon when CreditMsg reports that the term ends within five days or has already ended.
    ''' </summary>
    Private Sub Period()
        Try
            Dim testTime As DateTime
            If DateTime.TryParse(dtac, testTime) Then
                ' dayOfMonth receives the month number ("%M") and monthTwo the four-digit year,
                ' and they are passed to Date.DaysInMonth as year then month. For example, a SIM
                ' date in a 30-day month gives cMenu(8) "30" and, with no stored term, a 30-day
                ' account.
                Dim dayOfMonth As String = Format(dtac, "%M")
                Dim monthTwo As String = Format(dtac, "yyyy")
                Dim NameOfMonth As String = Format(dtac, "MMMM")

                Dim daysInMonth As Integer = Date.DaysInMonth(CInt(monthTwo), CInt(dayOfMonth))

                cMenu(7) = CDate(dtac).ToShortDateString
                cMenu(8) = daysInMonth.ToString
                If account = 0 Then
                    account = daysInMonth
                End If
                cMenu(10) = CStr(account)

                Dim message As String = CreditMsg(account, dtac)
                If Not (message = "CURRENT") Then
                    objNotifyIcon.Text = "GPRS: Credit " & message
                    objNotifyIcon.Icon = SystemIcons.Exclamation
                    objNotifyIcon.BalloonTipIcon = ToolTipIcon.Info
                    objNotifyIcon.BalloonTipTitle = "GPRS online account"
                    objNotifyIcon.BalloonTipText = "Credit " & message
                    objNotifyIcon.Visible = True
                    objNotifyIcon.ShowBalloonTip(10000)
                End If

            Else
                Me.Label2.Text = "Default value is invalid or not set;" & vbNewLine & "unable to determine expiry date."
                Beep()
            End If
        Catch ex As Exception
            Me.Label1.Text = "Error 263: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Adds the term to the start date and counts whole days from today's midnight to that expiry.
    ''' Case order matters: 1, 0 and -1 get their own wording, any other past expiry reports its
    ''' date, 2 to 5 days ahead warns with the date, and more than 5 returns "CURRENT". For example,
    ''' a 30-day term started 28 days ago gives days_away 2 and "(30 days) will expire on" followed
    ''' by the date.
    ''' </summary>
    Private Function CreditMsg(ByVal value As Integer, ByVal value2 As Date) As String
        value = Math.Abs(value)
        CreditMsg = "CURRENT"
        Try
            Dim expiresDay As Date = value2
            expiresDay = expiresDay.AddDays(CDbl(value))
            ' Formatting now as a short date and converting it back drops the time of day, so
            ' days_away counts from midnight.
            Dim today As String = Format(DateTime.Now, "d")
            Dim days_away As Long = DateDiff(DateInterval.Day, CDate(today), expiresDay)
            Dim expires As String = expiresDay.ToShortDateString
            ' The expiry is stored for the menu as a side effect. On any exception the result
            ' stays "CURRENT".
            cMenu(6) = expires
            Select Case days_away
                Case 1
                    CreditMsg = "(" & value & " days) will expire tomorrow"
                Case 0
                    CreditMsg = "(" & value & " days) will expire today"
                Case -1
                    CreditMsg = "(" & value & " days) expired yesterday"
                Case Is < 0
                    CreditMsg = "(" & value & " days) expired on " & expires
                Case Is <= 5
                    CreditMsg = "(" & value & " days) will expire on " & expires
                Case Else
                    CreditMsg = "CURRENT"
            End Select
        Catch ex As Exception
        End Try

    End Function

    Private Sub DatePicker_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatePicker.ValueChanged
        Try
            ' Any date change empties the list and the total and re-enables RunButton. For the
            ' Monthly option, msg keeps whatever it last held.
            Me.ListView1.Items.Clear()
            total = 0
            Me.RunButton.Enabled = True
            If Me.TodayRadioButton.Checked Then
                msg = "Start search for today " & Now.ToLongDateString
            End If

            If Me.OtherRadioButton.Checked Then
                msg = "Start search from " & Me.DatePicker.Value.ToLongDateString
            End If
            Me.Label1.ForeColor = Color.Blue
            Me.Label1.Text = msg
            ' searchStart is the lower time bound for both the session scan and the traffic scan.
            searchStart = DatePicker.Value
        Catch ex As Exception
            Me.Label1.Text = "Error 304: " & ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Handles all three options, so it runs once for the option being unchecked and again for the
    ''' one being checked; each pass acts on whichever option is checked now.
    ''' </summary>
    Private Sub TodayRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TodayRadioButton.CheckedChanged, OtherRadioButton.CheckedChanged, MonthlyRadioButton.CheckedChanged

        ' Clears the open-session seconds so that a later Timer1 total does not subtract a value
        ' left from the previous search.
        logonSession = 0

        Try
            If Me.TodayRadioButton.Checked Then
                Me.DatesGroupBox.Text = "Select Date"
                ' Assigning the long date string sets the picker to midnight today. ValueChanged
                ' then makes searchStart that midnight, so the search covers the whole day.
                Me.DatePicker.Value = Now.ToLongDateString
                Label1.Text = "Start search for today " & Now.ToLongDateString
                Me.DatePicker.Enabled = False
            End If

            If Me.MonthlyRadioButton.Checked Then
                Me.DatesGroupBox.Text = "Select Date"
                ' The picker is moved to dtac only when dtac is after its earliest date, because
                ' an earlier value would throw.
                If dtac > Me.DatePicker.MinDate Then
                    Me.DatePicker.Value = dtac.ToLongDateString
                End If
                Me.DatePicker.Enabled = False
                Label1.Text = "Start search from " & dtac.ToLongDateString
            End If

            If Me.OtherRadioButton.Checked Then
                Me.DatesGroupBox.Text = "Set Date"
                Label1.Text = "Start search from " & Me.DatePicker.Value.ToLongDateString
                Me.DatePicker.Enabled = True
            End If
        Catch ex As ArgumentOutOfRangeException
            Label1.Text = "Selected date is out of range - using Today"
            Me.DatePicker.Value = Now.ToLongDateString
        Catch ex As Exception
        End Try
    End Sub

    Private Sub VbCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VbCheckBox.CheckedChanged
        ' runScript fills the list only when this box is checked or Today is selected, so
        ' unchecking the box empties the list at once.
        If Not VbCheckBox.Checked Then
            ListView1.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Stores the picker date as the user environment variable GPRX, which Form1_Load reads into
    ''' dtac at the next start, then recomputes the term and expiry with Period.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Try
            Me.Label1.Text = "Resetting Default date; please wait..."
            ' DoEvents lets the waiting message paint before the environment variable is written.
            My.Application.DoEvents()

            Dim envDate As String = Me.DatePicker.Value.ToShortDateString
            Environment.SetEnvironmentVariable("GPRX", envDate, EnvironmentVariableTarget.User)
            dtac = DatePicker.Value
            Period()
            Me.Label1.Text = "Default date now set to " & Me.DatePicker.Value.ToLongDateString
            ToolTip1.SetToolTip(Me.MonthlyRadioButton, dtac.ToLongDateString)
        Catch ex As Exception
            Me.Label1.Text = "Error 359: " & ex.Message
        End Try

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        My.Application.DoEvents()
        ' Label2 texts starting with "Total" come from dataButton_Click and are not saved, so the
        ' saved label keeps the adjustment message.
        If Not Me.Label2.Text.StartsWith("Total") Then
            My.Settings.label = Me.Label2.Text
            My.Settings.Save()
        End If
        My.Settings.colour = Me.Label2.ForeColor
        My.Settings.adjuster = Me.TextBox1.Text
        My.Settings.Top = Me.TopMostCheckBox.CheckState
        My.Settings.menu3 = cMenu(3)
        My.Settings.vb = Me.VbCheckBox.CheckState
        My.Settings.seconds = CInt(extraSeconds)
        ' Close raises FormClosing, which writes these settings again and stores menu3 without its
        ' sign.
        Me.Close()
    End Sub


    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' The menu is rebuilt from cMenu on every opening, so it shows current values, with each
        ' value placed in the item's shortcut-key text beside its title.
        Me.ContextMenuStrip1.Items.Clear()
        Dim versionImage As Image = My.Resources.build
        Dim searchImage As Image = My.Resources.date_and_time
        Dim simImage As Image = My.Resources.calendar
        Dim creditImage As Image = My.Resources.credit_card

        Dim downloadImage As Image = My.Resources.folder_download.ToBitmap

        Dim title() As String = {"GPRS Version:", "Records from:", "Search Date:", "Adjustment:", "Status:", _
                                 "IP Address:", "SIM Date:", "SIM Expires:", "Number Days:", "Account Term:", "Sessions:", "Downloads:", "Uploads:"}
        Dim value() As String = {cMenu(0), cMenu(1), cMenu(2), cMenu(3), cMenu(4), cMenu(5), cMenu(7), _
                                cMenu(6), cMenu(8), cMenu(10), cMenu(9), cMenu(11), cMenu(12)}
        Dim images() As Image = {versionImage, Nothing, searchImage, Nothing, Nothing, Nothing, simImage, _
                                Nothing, Nothing, creditImage, Nothing, downloadImage, Nothing}

        Dim index As Integer = 0
        Do While index <= 12
            Dim m As New System.Windows.Forms.ToolStripMenuItem(title(index), images(index))
            m.ShortcutKeyDisplayString = value(index)
            Me.ContextMenuStrip1.Items.Add(m)
            ' Separators follow entry 5 (IP Address) and entry 9 (Account Term).
            If index = 5 Or index = 9 Then Me.ContextMenuStrip1.Items.Add("-")
            index += 1
        Loop
        e.Cancel = False
    End Sub

    Private Sub ClearAdjustToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAdjustToolStripMenuItem1.Click
        ' Drops the adjustment in memory and in the Minus flag, then redisplays the current total
        ' without adjustment; the saved seconds become 0 when the form closes.
        extraSeconds = 0
        My.Settings.Minus = False
        My.Settings.Save()
        Me.TextBox1.Text = ""
        Me.Label2.Text = ""
        Me.cMenu(3) = "None"
        ErrorProvider1.Clear()
        displayMessage(0, total)
        Me.Label1.Text = "Resume search from " & Me.DatePicker.Value.ToLongDateString
        Me.Label2.ForeColor = Color.Blue
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        My.Application.DoEvents()
        ' Re-reads the log so that entries written since the last read are scanned, updates the
        ' first-record date and tooltip, then runs runScript. Timer1_Tick also reaches this
        ' handler through refreshTrigger.
        myLogEntryCollection = myLog.Entries
        MyCount = myLogEntryCollection.Count
        ' With an empty log, firstRecord keeps its earlier value.
        If MyCount > 0 Then firstRecord = myLogEntryCollection(0).TimeWritten
        cMenu(1) = firstRecord.ToShortDateString
        ToolTip1.SetToolTip(Me.Label3, "Range: " & firstRecord.ToLongDateString & " - Today")
        runScript()
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Timer1.Enabled = Not Timer1.Enabled
        ' The menu text names the action the next click will take.
        If Timer1.Enabled Then
            ToolStripMenuItem4.Text = "&Stop Timer"
        Else
            ToolStripMenuItem4.Text = "&Start Timer"
        End If
        Me.Label4.Text = ""
    End Sub


    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        My.Application.DoEvents()
        HelpProvider1.HelpNamespace = My.Application.Info.DirectoryPath & "\GPRShelp.chm"
        ' The help file is shown only if it exists in the application folder; otherwise the click
        ' does nothing.
        If System.IO.File.Exists(HelpProvider1.HelpNamespace) Then
            Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
        End If
    End Sub

    Private Sub IndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexToolStripMenuItem.Click
        My.Application.DoEvents()
        HelpProvider1.HelpNamespace = My.Application.Info.DirectoryPath & "\GPRShelp.chm"
        If System.IO.File.Exists(HelpProvider1.HelpNamespace) Then
            Help.ShowHelpIndex(Me, HelpProvider1.HelpNamespace)
        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        My.Application.DoEvents()
        AboutBox1.Show()
        AboutBox1.Text = "About GPRS Online Log"
    End Sub

    Private Sub AccountToolStripMenuItem_DropDownOpening_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccountToolStripMenuItem.DropDownOpening

        Dim Credit As Image = My.Resources.credit_card
        ' The drop-down is rebuilt on each opening with a " New Term" item, a separator and the
        ' hosted account control.
        AccountToolStripMenuItem.DropDownItems.Clear()
        AccountToolStripMenuItem.DropDownItems.Add(" New Term", Credit)
        AccountToolStripMenuItem.DropDownItems.Add(("-"))
        AccountToolStripMenuItem.DropDownItems.Add(MyHost)
        ' Mono's Clear takes MyUC out of the drop-down but leaves MyHost's parent set, so the Add
        ' above doesn't bring it back.
        If MyUC.Parent Is Nothing Then AccountToolStripMenuItem.DropDown.Controls.Add(MyUC)
        AccountToolStripMenuItem.DropDown.BackColor = Color.Wheat
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'Checks for now online then increments total time by length of session

        Try
            ' Online means that a DNS lookup of a fixed public host name succeeds; any exception,
            ' including having no network, counts as offline.
            Dns.GetHostEntry("www.yahoo.com")
            isOnline = True
        Catch ex As Exception
            isOnline = False
        End Try

        If isOnline Then
            ' A change from offline to online rescans through the refresh handler, and runScript
            ' then finds the open session and sets the address.
            If cMenu(5).Equals("Offline") Then
                ' Routes a refresh through refreshTrigger's TextChanged event. The handler is
                ' attached, the text change fires it once, and it is detached before the text is
                ' cleared so the clearing does not fire it again.
                AddHandler refreshTrigger.TextChanged, AddressOf ToolStripMenuItem3_Click
                refreshTrigger.Text = "Nothing"
                RemoveHandler refreshTrigger.TextChanged, AddressOf ToolStripMenuItem3_Click
                refreshTrigger.Text = ""
            End If
            My.Application.DoEvents()
            Try
                ' When the newest row is the open session, only its duration and the total are
                ' updated, without a rescan. total already holds logonSession, the elapsed time at
                ' scan time, so that amount is swapped for the current elapsed time: a total of
                ' 5000 with logonSession 600 and 720 seconds now elapsed shows 5120.
                If ListView1.Items.Count > 0 Then
                    If ListView1.Items(0).SubItems(2).Text.Equals("(Online)") Then
                        Dim timeSeconds As Long = DateDiff(DateInterval.Second, currentSession, Now)
                        Dim interval As String = Me.Interval(Math.Abs(timeSeconds))
                        Me.ListView1.Items(0).SubItems(3).Text = interval
                        displayMessage(extraSeconds, total - logonSession + timeSeconds)
                        Exit Try
                    End If
                End If
                ' Without an open row at the top, the log is scanned again on every tick while
                ' online.
                logonSession = 0
                runScript()
            Catch ex As Exception
                logonSession = 0
            End Try
            ' Sorting stays detached while online, so row 0 remains the open session that the next
            ' tick reads.
            RemoveHandler ListView1.ColumnClick, AddressOf ColumnClick

        Else
            ' Going offline also rescans first, so a disconnect entry that has already been
            ' written closes the row normally.
            AddHandler refreshTrigger.TextChanged, AddressOf ToolStripMenuItem3_Click
            refreshTrigger.Text = "Nothing"
            RemoveHandler refreshTrigger.TextChanged, AddressOf ToolStripMenuItem3_Click
            refreshTrigger.Text = ""
            Try
                If ListView1.Items.Count > 0 Then
                    ' If the rescan still shows the session as open, the current time is written
                    ' as its disconnect time.
                    If ListView1.Items(0).SubItems(2).Text.Equals("(Online)") Then
                        ListView1.Items(0).SubItems(2).Text = Now.ToLongTimeString()
                    End If
                End If
            Catch
                Me.Label1.Text = "Error 517 - Inconsistent Offline status"
            End Try

            Me.Label4.ForeColor = Color.Blue
            Me.Label4.Text = "Offline status (or no SIM device) detected at " & Now.ToLongTimeString & ". Timer reset to Off."

            ' The timer stops itself after the first offline tick and must be restarted from the
            ' menu. The click handler is reattached so the list can be sorted again.
            ToolStripMenuItem4.Text = "&Start Timer"
            Timer1.Enabled = False
            Me.cMenu(4) = "Disconnected"
            Me.cMenu(5) = "Offline"

            AddHandler ListView1.ColumnClick, AddressOf ColumnClick

        End If

    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        My.Application.DoEvents()

        If Not Me.Label2.Text.StartsWith("Total") Then
            My.Settings.label = Me.Label2.Text
        End If
        My.Settings.colour = Me.Label2.ForeColor
        My.Settings.adjuster = Me.TextBox1.Text
        ' The sign is stripped because My.Settings.Minus holds it and Form1_Load adds it back.
        My.Settings.menu3 = cMenu(3).TrimStart("-")
        My.Settings.Top = Me.TopMostCheckBox.CheckState
        My.Settings.vb = Me.VbCheckBox.CheckState
        My.Settings.seconds = CInt(extraSeconds)
        ' An empty adapter text keeps the adapter saved earlier.
        If Not Me.ComboBox1.Text.Equals("") Then
            My.Settings.adapter = Me.ComboBox1.Text
        End If

        ' Hiding the tray icon removes it before the process ends.
        objNotifyIcon.Visible = False

    End Sub

    Private Sub runScript()
        'Gets list of StartTimes and EndTimes from Logs

        Dim ServiceStatus As String
        Try
            ' Refreshes the service tooltip on every scan, in the same way as Form1_Load.
            ServiceStatus = [Enum].GetName(Status, objSvcHandle.Status)
            If ServiceStatus.Equals("") Then
                ToolTip1.SetToolTip(Me.dataButton, "Network Monitor: (Status unknown)")
            Else
                ToolTip1.SetToolTip(Me.dataButton, "Network Monitor: " & ServiceStatus)
            End If
        Catch ex As InvalidOperationException
            ToolTip1.SetToolTip(Me.dataButton, "Network Monitor: Not installed")
        Catch ex As Exception 'cannot find log source
        End Try


        Me.Label4.Text = ""
        sortColumn = -1

        Try
            ' Column 0 goes back to the down arrow, matching the newest-first order the scan
            ' produces.
            Me.ListView1.Columns(0).ImageIndex = 1
        Catch ex As Exception
            Exit Sub
        End Try

        sessions = 0
        cMenu(2) = searchStart.ToShortDateString
        ' "ONLINE" means no disconnect entry has been seen yet in this scan, so the first connect
        ' entry found is a session that is still open.
        discDate = "ONLINE"

        total = 0
        Me.Label1.Text = ""
        Me.Label2.ForeColor = Color.Blue


        ' Rows use the second dimension because ReDim Preserve can resize only the last one.
        ' Indices 0 to 4 hold the date, connect time, disconnect time, duration and the UTC
        ' disconnect text used as the sort key, and one spare row always follows the last filled
        ' one.
        Dim results(5, 1) As String
        Dim row As Integer = 0

        Me.Cursor = Cursors.WaitCursor
        Me.Label1.Text = "Searching Event Log; please wait..."
        My.Application.DoEvents()

        'Read events from newest to oldest
        For index As Integer = MyCount - 1 To 0 Step -1
            Dim myLogEntry As EventLogEntry = myLogEntryCollection(index)
            ' The loop relies on entries being stored in time order and stops at the first entry
            ' older than searchStart.
            If myLogEntry.TimeWritten < searchStart Then
                Exit For
            End If
            Dim eventID As Long = myLogEntry.InstanceId
            ' A connect entry completes a row. It is either the open session, measured to now, or
            ' a finished one measured to strDisc, the disconnect seen just before it in this
            ' newest-first scan. For example, a disconnect at 10:30 followed by a connect at 10:00
            ' gives a row with duration " 00:30:00 minutes" and adds 1800 to total.
            If eventID = CLng(connEvent) Then
                strConn = myLogEntry.TimeWritten
                sessions += 1

                Try
                    If discDate.Equals("ONLINE") Then
                        ' An open session disables sorting so that it stays in row 0 for
                        ' Timer1_Tick.
                        RemoveHandler ListView1.ColumnClick, AddressOf ColumnClick
                        strDiff = DateDiff(DateInterval.Second, strConn, Now)
                        logonSession = strDiff
                        currentSession = strConn
                        discTime = "(Online)"
                        strReal = Format(Now, "ddd', 'MMMM d")

                        ' The open row's sort key is the current UTC time.
                        discDate = Now.ToUniversalTime
                        cMenu(4) = "Connected"
                        ' On XP the address comes from ipconfig. Elsewhere it is taken from the
                        ' connect entry's message as the text after the second "=", with any
                        ' "TunnelIpv6Address" text removed, and ipconfig is used only if that
                        ' fails.
                        If Me.opName.Contains(" XP ") Then
                            cMenu(5) = GetIP()
                            Exit Try
                        End If

                        Try
                            Dim txt As String = myLogEntry.Message
                            Dim tagArray() As String = txt.Split(New Char() {"="c})
                            cMenu(5) = tagArray(2).Replace("TunnelIpv6Address", "").Trim
                        Catch ex As Exception
                            cMenu(5) = GetIP()
                        End Try
                        ' Exit Try skips the duration line below, so strDiff keeps the elapsed
                        ' time to now and the open row is still added and counted.
                        Exit Try
                    End If

                    strDiff = DateDiff(DateInterval.Second, strConn, strDisc)
                Catch ex As Exception
                    ' An exception while measuring skips this entry without adding a row.
                    Continue For
                End Try

                total = total + strDiff
                strType = Interval(Math.Abs(strDiff))

                connTime = Format(myLogEntry.TimeWritten, "T")

                results(0, row) = strReal
                results(1, row) = connTime
                results(2, row) = discTime
                results(3, row) = strType
                results(4, row) = discDate
                row += 1

                ' Grows the array by one row for each session.
                ReDim Preserve results(5, row)

            ElseIf (eventID = CLng(discEvent)) Then
                ' A disconnect entry only records its time and texts; the row is written when the
                ' older matching connect entry is reached.
                strDisc = myLogEntry.TimeWritten
                discTime = Format(myLogEntry.TimeWritten, "T")

                discDate = myLogEntry.TimeWritten.ToUniversalTime
                strReal = Format(myLogEntry.TimeWritten, "ddd', 'MMMM d")

            End If

        Next

        myLog.Close()

        ' Traffic values come from the last dataButton_Click run, because this scan does not read
        ' them.
        cMenu(11) = String.Format("{0:0.000}", downloads) & " Mb"
        cMenu(12) = String.Format("{0:0.000}", uploads) & " Mb"

        ' Without the Vb box or the Today option, only the totals and menu values are updated.
        ' Sorting is set to None so the rows stay in scan order, newest first.
        If Me.VbCheckBox.Checked Or TodayRadioButton.Checked Then
            Me.ListView1.Sorting = SortOrder.None
            Me.ListView1.Items.Clear()
            Me.ListView1.BeginUpdate()
            For i = 0 To row - 1
                With ListView1.Items.Add(results(0, i))
                    .SubItems.Add(results(1, i))
                    .SubItems.Add(results(2, i))
                    .SubItems.Add(results(3, i))
                    .SubItems.Add(results(4, i))
                End With
            Next
            Me.ListView1.EndUpdate()
        End If

        Me.Cursor = Cursors.Default
        Me.cMenu(9) = sessions.ToString
        If TodayRadioButton.Checked Then
            insertTag = "for today "
        Else
            insertTag = "since "
        End If

        ' insertTag, set just above, picks the "for today" or "since" wording, and the adjustment
        ' is applied to the unadjusted total.
        displayMessage(extraSeconds, total)
        If Not network Then
            Me.Label4.ForeColor = Color.Blue
            Me.Label4.Text = "The Network Monitor Service is not installed."
        End If

    End Sub

    ''' <summary>
    ''' The adjustment, in seconds, is added to the total unless My.Settings.Minus is set.
    ''' </summary>
    Private Sub displayMessage(ByVal adjustment As Long, ByVal usage As Long)
        Dim totalInterval As String = String.Empty
        Dim periodInterval As String = String.Empty
        Dim totalSeconds As Long

        If adjustment > 0 Then
            periodInterval = Me.Interval(adjustment)
            If My.Settings.Minus Then
                ' Subtracting needs usage above the adjustment: usage 7200 with a Minus adjustment
                ' of 1800 shows 5400 seconds as " 01:30:00 hours". An equal or larger adjustment
                ' shows a warning instead of a total, and the sign of usage is always dropped.
                If Math.Abs(usage) > adjustment Then
                    totalSeconds = Math.Abs(usage) - adjustment
                    totalInterval = Me.Interval(totalSeconds)
                    Label1.Text = "Total online usage " & insertTag _
                    & DatePicker.Value.ToLongDateString _
                    & " is " & totalInterval & vbNewLine & " (excluding" & periodInterval & " adjustment)"
                Else
                    Label1.Text = "Adjustment exceeds total usage. Please enter a lower value."
                    Beep()
                End If

            Else
                totalSeconds = adjustment + Math.Abs(usage)
                totalInterval = Me.Interval(totalSeconds)
                Label1.Text = "Total online usage " & insertTag _
                        & DatePicker.Value.ToLongDateString _
                        & " is " & totalInterval & vbNewLine & " (including" _
                        & periodInterval & " adjustment)"

            End If
        Else
            Label1.Text = "Total online usage " & insertTag _
                    & DatePicker.Value.ToLongDateString _
                    & " is " & Me.Interval(Math.Abs(usage))
        End If


    End Sub
    Private Sub TopMostCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopMostCheckBox.CheckedChanged
        If TopMostCheckBox.Checked Then
            Me.TopMost = True
        Else
            Me.TopMost = False
        End If
        ' Stores the choice at once; FormClosing and the Exit item write it again from the check
        ' box.
        My.Settings.Top = Me.TopMost
    End Sub

    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox1.Validating
        If Not TextBox1.Text.Equals("") Then
            ' "m0s" is appended so that input in hours-h-minutes form gets the seconds part the
            ' regex requires. For example, "2h30" becomes "2h30m0s", which gives 2, 30 and 0, so
            ' 9000 seconds. Input that already has a seconds part, such as "2h30m15s", no longer
            ' matches once the suffix is added.
            Dim input As String = TextBox1.Text & "m0s"
            Me.Label2.Text = ""
            ' Hours take 1 to 3 digits, and minutes and seconds 1 or 2, separated by any
            ' non-digits. TimeSpan carries any overflow, so "1h90" also gives 9000 seconds. A
            ' leading "-" sets Minus rather than making the value negative.
            Dim r As New RegEx("^-?(\d{1,3})\D+(\d{1,2})\D+(\d{1,2})\D*?$", RegexOptions.None)
            Dim m As Match = r.Match(input)
            If r.IsMatch(input) Then
                Dim matchText As String = m.Result("$0")
                Dim h As Integer = CInt(m.Result("$1"))
                Dim min As Integer = CInt(m.Result("$2"))
                Dim s As Integer = CInt(m.Result("$3"))
                Dim ts As New TimeSpan(h, min, s)
                extraSeconds = CLng(ts.TotalSeconds)

                My.Settings.seconds = CInt(extraSeconds)

                Dim time As String = Me.Interval(extraSeconds)
                Me.Label2.ForeColor = Color.Blue
                If matchText.StartsWith("-") Then
                    My.Settings.Minus = True
                    Me.Label2.Text = "Subtracting " & time & " from total."
                    cMenu(3) = "-" & time
                Else
                    Me.Label2.Text = "Adding " & time & " to total."
                    My.Settings.Minus = False
                    cMenu(3) = time
                End If
                ErrorProvider1.Clear()
                My.Settings.Save()
            Else
                Me.Label1.Text = ""
                extraSeconds = 0
                Beep()
                ' Cancelling keeps focus in the box until the text is valid or cleared; an empty
                ' box passes without changing the adjustment.
                e.Cancel = True
                ErrorProvider1.SetError(Me.TextBox1, "Invalid time format: use <hours>h<minutes>")
            End If
        End If
    End Sub

    Private Sub dataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dataButton.Click
        ' "*" selects every adapter.
        If ComboBox1.Text.Equals("*") Then
            ToolTip1.SetToolTip(RunButton, "Adapter: All adapters")
        Else
            ToolTip1.SetToolTip(RunButton, "Adapter: " & ComboBox1.Text)
        End If

        downloads = 0
        uploads = 0

        If network Then
            Me.Cursor = Cursors.WaitCursor
            Try
                ieLogEntryCollection = ielog.Entries
                ieCount = ieLogEntryCollection.Count

                ' The same newest-to-oldest walk as runScript, stopping at the first entry older
                ' than searchStart and counting only instance 300 entries from the "Network"
                ' source.
                For index As Integer = ieCount - 1 To 0 Step -1
                    Dim myLogEntry As EventLogEntry = ieLogEntryCollection(index)
                    If myLogEntry.TimeWritten < searchStart Then
                        Exit For
                    End If
                    Dim card As String = ComboBox1.Text.Trim
                    If (myLogEntry.InstanceId = "300") AndAlso (myLogEntry.Source = "Network") Then
                        Dim r As Regex
                        ' With "*", any message with two "= number" values is read as Down then
                        ' Up. Otherwise the message must name the adapter as "Adapter: <name>)",
                        ' with the name escaped so that regex characters in it match literally.
                        ' Numbers take one or two separators, such as "12.5" or "1,234.567", and
                        ' CDbl reads them with the current culture.
                        If card = "*" Then
                            r = New Regex("^.*= (?<Down>(\d+\W)?\d+\W\d+).*= (?<Up>(\d+\W)?\d+\W\d+).*$", RegexOptions.IgnoreCase)
                        Else
                            r = New Regex("^.*Adapter: (?<card>" & Regex.Escape(card) & ")\).*= (?<Down>(\d+\W)?\d+\W\d+).*= (?<Up>(\d+\W)?\d+\W\d+).*$", RegexOptions.IgnoreCase)
                        End If

                        Dim m As Match = r.Match(myLogEntry.Message)
                        If m.Success Then
                            downloads += CDbl(m.Groups("Down").Value)
                            uploads += CDbl(m.Groups("Up").Value)
                        End If
                    End If
                Next
            Catch ex As Exception
                Me.Label4.ForeColor = Color.Red
                Me.Label4.Text = "Error 758: " & ex.Message
            End Try

            ' The adjustment label is saved before it is replaced by the traffic total, because
            ' labels starting with "Total" are never saved.
            If Not Me.Label2.Text.StartsWith("Total") Then
                My.Settings.label = Me.Label2.Text
            End If
            My.Settings.adapter = ComboBox1.Text
            My.Settings.Save()

            ' Decimal.Round with no digits rounds to a whole number, sending halves to the even
            ' neighbour, so 12.5 Mb shows as 12.
            Me.Label2.Text = "Total data sent/received is " _
                    & Decimal.Round(downloads + uploads).ToString & " Mb."

            ielog.Close()
            Me.Cursor = Cursors.Default
        End If

        ' These are written even when network is false, in which case the menu shows zero.
        cMenu(11) = String.Format("{0:0.000}", downloads) & " Mb"
        cMenu(12) = String.Format("{0:0.000}", uploads) & " Mb"


    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ToolTip1.SetToolTip(RunButton, "Adapter: " & ComboBox1.Text)
    End Sub

    Private Sub AccountToolStripMenuItem_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccountToolStripMenuItem.DropDownClosed
        'Closing validation

        Label4.ForeColor = Color.Red

        ' An empty box removes the stored term. The term falls back to the month's day count, and
        ' the expiry shows the SIM date.
        If MyUC.UCaccountBox.Text.Equals("") Then
            Label4.Text = ""
            My.Settings.MyAccount = ""
            cMenu(10) = cMenu(8)
            cMenu(6) = cMenu(7)
            Exit Sub
        End If

        ' TryParse writes account before the range check and writes 0 when parsing fails. Valid
        ' terms are 7 to 365 days, and the expiry becomes the SIM date plus the term, so 30 gives
        ' dtac plus 30 days.
        If Integer.TryParse(MyUC.UCaccountBox.Text, account) Then
            If account < 7 Or account > 365 Then
                Label4.Text = "Enter a number from 7 to 365."
                Beep()
                Exit Sub
            Else
                Label4.Text = ""
                My.Settings.MyAccount = MyUC.UCaccountBox.Text
                My.Settings.Save()
                cMenu(10) = MyUC.UCaccountBox.Text
                Dim testTime As DateTime
                If DateTime.TryParse(dtac, testTime) Then
                    cMenu(6) = testTime.AddDays(account).ToShortDateString
                Else
                    cMenu(6) = "N/A"
                End If
            End If

        Else
            Label4.Text = "Enter an integer or leave blank."
            Beep()
            Exit Sub
        End If

    End Sub

    Private Sub AccountToolStripMenuItem_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccountToolStripMenuItem.DropDownOpened
        'Opening event - set focus in custom control (in UserControl1)

        If Not My.Settings.MyAccount.Equals("") Then
            ' The box is prefilled with the stored term; an empty stored term leaves whatever the
            ' box last held.
            MyUC.UCaccountBox.Text = My.Settings.MyAccount.ToString
        End If

        Try
            MyUC.UCaccountBox.Focus()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub dataButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataButton.MouseEnter, RunButton.MouseEnter
        ' Both buttons share these handlers through their Handles lists, so the sender is cast to
        ' find which button to recolour.
        Dim myButton As Button = CType(sender, Button)
        myButton.BackColor = Color.LightGray
    End Sub

    Private Sub dataButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataButton.MouseLeave, RunButton.MouseLeave
        Dim myButton As Button = CType(sender, Button)
        myButton.BackColor = Color.DarkGray
    End Sub

End Class

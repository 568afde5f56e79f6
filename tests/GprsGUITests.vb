' 003_GprsGUI: the GPRS Online Log window, shown as the program shows it (under Xvfb), over sessions
' written by the dial-up stand-in and traffic entries as the Network Monitor writes them.
Imports System.Windows.Forms
Imports GprsGUI

Public Class GprsGUITests

    Public Sub New()
        UseFreshEventLog()
        Dim ipconfig As String = Path.GetDirectoryName(BuiltProgram("stubs/ipconfig", "ipconfig.exe"))
        System.Environment.SetEnvironmentVariable("PATH", ipconfig & ":" & System.Environment.GetEnvironmentVariable("PATH"))
        GprsGUI.My.MySettings.Default.Reset()
    End Sub

    ''' <summary>Shows a new Form1 on a UI thread of its own, runs the check, and closes it.</summary>
    Private Shared Sub WithForm(ByVal check As Action(Of Form1))
        ' An exception thrown on the UI thread would not reach the test runner, so it is kept here
        ' and rethrown after Join; ExceptionDispatchInfo keeps its original stack trace.
        Dim failure As Exception = Nothing
        Dim ui As New Threading.Thread(
            Sub()
                Try
                    Using form As New Form1()
                        form.Show()
                        Application.DoEvents()
                        check(form)
                        form.Close()
                    End Using
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        ' Windows Forms expects a single-threaded apartment on the thread that owns its controls,
        ' and Join holds the test until the form has closed.
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Calls a non-public instance method of Form1 by name. A method with overloads makes GetMethod
    ''' throw, and an exception inside the method arrives wrapped in a TargetInvocationException.
    ''' </summary>
    Private Shared Function Invoke(ByVal form As Form1, ByVal name As String, ParamArray args() As Object) As Object
        Return GetType(Form1).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, args)
    End Function

    <Fact>
    Public Sub TimeListsTodaysSessionsAndTheirTotal()
        ' A System log with no entries yet opens the window and lists nothing.
        EventLog.CreateEventSource("RemoteAccess", "System")
        WithForm(
            Sub(form)
                form.TodayRadioButton.Checked = True
                form.RunButton.PerformClick()
                Assert.Equal(0, form.ListView1.Items.Count)
            End Sub)

        MakeSession(2)
        MakeSession(1)
        WithForm(
            Sub(form)
                form.TodayRadioButton.Checked = True
                form.RunButton.PerformClick()
                Assert.Equal(2, form.ListView1.Items.Count)
                ' TimeSpan.ToString gives hh:mm:ss, eight characters below a day, and PadLeft(9)
                ' adds one space in front; 90 seconds would read ' 00:01:30'.
                Assert.Equal("Total online usage for today " & Now.ToLongDateString & " is " &
                             TimeSpan.FromSeconds(SessionSeconds()).ToString().PadLeft(9) & " seconds", form.Label1.Text)

                ' A column click sorts on the hidden date column: oldest first, where the scan
                ' listed the newest first.
                Dim newest As String = form.ListView1.Items(0).SubItems(4).Text
                ' ListView has no public way to raise ColumnClick, so its protected OnColumnClick
                ' is called through reflection, which runs Form1's handler as a click on column 1
                ' would.
                GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.ListView1, {New ColumnClickEventArgs(1)})
                Assert.Equal(SortOrder.Ascending, form.ListView1.Sorting)
                Assert.Equal(newest, form.ListView1.Items(1).SubItems(4).Text)

                ' The right-click menu: 13 information items and two separators.
                form.ContextMenuStrip1.Show(form, New Drawing.Point(10, 10))
                ' The items are read after the menu has been shown and closed, so whatever runs as
                ' it opens has set them; OfType keeps the 13 menu items and drops the separators.
                Dim items = form.ContextMenuStrip1.Items.OfType(Of ToolStripMenuItem)().ToList()
                form.ContextMenuStrip1.Close()
                Assert.Equal(13, items.Count)
                Assert.Equal(15, form.ContextMenuStrip1.Items.Count)
                ' Each row's value is its ShortcutKeyDisplayString: 2 for the two sessions written
                ' above, and Disconnected in a test that runs no dialup connect.
                Assert.Equal("2", items.Single(Function(item) item.Text = "Sessions:").ShortcutKeyDisplayString)
                Assert.Equal("Disconnected", items.Single(Function(item) item.Text = "Status:").ShortcutKeyDisplayString)
            End Sub)
    End Sub

    <Fact>
    Public Sub TimerFollowsTheOpenSessionUntilOffline()
        MakeSession(0)
        RunMono(BuiltProgram("stubs/dialup", "dialup.exe"), "connect")
        ' Timer's protected OnTick raises Tick, so calling it runs Form1's timer handler at once
        ' instead of waiting for the interval.
        Dim tick = Sub(form As Form1) GetType(Timer).GetMethod("OnTick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.Timer1, {EventArgs.Empty})
        WithForm(
            Sub(form)
                Using Online()
                    form.TodayRadioButton.Checked = True
                    form.RunButton.PerformClick()
                    Assert.Equal("(Online)", form.ListView1.Items(0).SubItems(2).Text)
                    ' Waiting 1.5 seconds makes sure a whole second has passed, so the time in
                    ' column 3, read before and after the tick, can differ when kept to the
                    ' second.
                    Threading.Thread.Sleep(1500)
                    Dim before As String = form.ListView1.Items(0).SubItems(3).Text
                    tick(form)
                    Assert.True(form.Timer1.Enabled)
                    Assert.Equal("(Online)", form.ListView1.Items(0).SubItems(2).Text)
                    Assert.NotEqual(before, form.ListView1.Items(0).SubItems(3).Text)
                End Using
                ' This tick comes after Online() has been disposed: the timer is expected to stop
                ' and the row to leave (Online).
                tick(form)
                Assert.False(form.Timer1.Enabled)
                Assert.NotEqual("(Online)", form.ListView1.Items(0).SubItems(2).Text)
                Assert.StartsWith("Offline status (or no SIM device) detected", form.Label4.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub SettingsAreKeptBetweenRuns()
        MakeSession(0)
        WithForm(
            Sub(form)
                form.TopMostCheckBox.Checked = True
                form.VbCheckBox.Checked = True
                form.TextBox1.Text = "2h30"
                ' ValidateChildren raises Validating on the text box as leaving it would, so the
                ' adjustment is taken in before Exit is clicked.
                form.ValidateChildren()
                form.ExitToolStripMenuItem.PerformClick()
            End Sub)
        ' What the program does on shutdown (SaveMySettingsOnExit); the next run reads them back.
        GprsGUI.My.MySettings.Default.Save()
        GprsGUI.My.MySettings.Default.Reload()
        WithForm(
            Sub(form)
                Assert.True(form.TopMostCheckBox.Checked)
                Assert.True(form.VbCheckBox.Checked)
                Assert.Equal("2h30", form.TextBox1.Text)
                Assert.Equal("Adding  02:30:00 hours to total.", form.Label2.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub DataSumsTheTrafficOfOneAdapterOrOfAll()
        MakeSession(0)
        WriteTraffic()
        WithForm(
            Sub(form)
                form.ComboBox1.Text = "ppp0"
                form.dataButton.PerformClick()
                ' ppp0 alone gives 5 Mb and '*' gives 9 Mb over all adapters, so the traffic
                ' written for the other adapters adds 4 Mb.
                Assert.Equal("Total data sent/received is 5 Mb.", form.Label2.Text)
                form.ComboBox1.Text = "*"
                form.dataButton.PerformClick()
                Assert.Equal("Total data sent/received is 9 Mb.", form.Label2.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub AdjustTakesHoursAndMinutesAndRefusesOtherText()
        MakeSession(0)
        WithForm(
            Sub(form)
                form.TextBox1.Text = "1h30"
                form.ValidateChildren()
                ' 1h30 is 5400 seconds, shown as ' 01:30:00 hours' with a leading space; -0h45 is
                ' 2700 seconds, under an hour, so the unit is minutes and the sign turns Adding
                ' into Subtracting.
                Assert.Equal("Adding  01:30:00 hours to total.", form.Label2.Text)
                Assert.Equal("", form.ErrorProvider1.GetError(form.TextBox1))

                form.TextBox1.Text = "-0h45"
                form.ValidateChildren()
                Assert.Equal("Subtracting  00:45:00 minutes from total.", form.Label2.Text)

                form.TextBox1.Text = "abc"
                form.ValidateChildren()
                Assert.Equal("Invalid time format: use <hours>h<minutes>", form.ErrorProvider1.GetError(form.TextBox1))

                ' Clearing the adjustment empties the box and also removes the error that 'abc'
                ' left on it.
                form.ClearAdjustToolStripMenuItem1.PerformClick()
                Assert.Equal("", form.TextBox1.Text)
                Assert.Equal("", form.ErrorProvider1.GetError(form.TextBox1))
            End Sub)
    End Sub

    <Fact>
    Public Sub AccountTermRefusesOutOfRangeAndKeepsAValidTerm()
        MakeSession(0)
        WithForm(
            Sub(form)
                ' Types the term into the open drop-down's box as Windows Forms delivers each key:
                ' WM_KEYDOWN through the box's PreProcessMessage and, when no shortcut takes it,
                ' WM_CHAR to the box. A backspace first clears what the box holds, selected.
                Dim wndProc = GetType(TextBox).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Dim enter = Sub(term As String)
                                form.AccountToolStripMenuItem.ShowDropDown()
                                Dim host = form.AccountToolStripMenuItem.DropDownItems.OfType(Of ToolStripControlHost)().Single()
                                ' The box's parent is the Account drop-down, not a Form, which is
                                ' the case where UserControl1.ProcessCmdKey turns the
                                ' InvalidCastException into False.
                                Assert.Same(form.AccountToolStripMenuItem.DropDown, host.Control.Parent)
                                Dim box As TextBox = CType(host.Control, UserControl1).UCaccountBox
                                box.SelectAll()
                                For Each key As Char In ChrW(8) & term
                                    ' The WM_KEYDOWN wParam is a virtual-key code, which for
                                    ' digits and letters is the upper-case character and for
                                    ' backspace is 8. A True result means a shortcut used the key,
                                    ' so no WM_CHAR follows.
                                    If Not box.PreProcessMessage(Message.Create(box.Handle, &H100, New IntPtr(AscW(Char.ToUpper(key))), IntPtr.Zero)) Then
                                        wndProc.Invoke(box, {Message.Create(box.Handle, &H102, New IntPtr(AscW(key)), IntPtr.Zero)})
                                    End If
                                Next
                                Assert.Equal(term, box.Text)
                                form.AccountToolStripMenuItem.HideDropDown()
                            End Sub
                ' 3 is below the least term of 7, and x is no integer; each leaves its own message
                ' in Label4.
                enter("3")
                Assert.Equal("Enter a number from 7 to 365.", form.Label4.Text)
                enter("x")
                Assert.Equal("Enter an integer or leave blank.", form.Label4.Text)
                ' 30 lies within 7 to 365, so the message clears, MyAccount keeps it, and the
                ' Account Term row shows it once the menu has opened.
                enter("30")
                Assert.Equal("", form.Label4.Text)
                Assert.Equal("30", GprsGUI.My.MySettings.Default.MyAccount)
                form.ContextMenuStrip1.Show(form, New Drawing.Point(10, 10))
                form.ContextMenuStrip1.Close()
                Assert.Equal("30", form.ContextMenuStrip1.Items.OfType(Of ToolStripMenuItem)().Single(Function(item) item.Text = "Account Term:").ShortcutKeyDisplayString)
                ' A blank term types only the backspace and is accepted, so MyAccount is emptied
                ' rather than refused.
                enter("")
                Assert.Equal("", GprsGUI.My.MySettings.Default.MyAccount)
            End Sub)
    End Sub

    <Fact>
    Public Sub HelpAboutShowsTheProductAndVersion()
        MakeSession(0)
        WithForm(
            Sub(form)
                form.AboutToolStripMenuItem.PerformClick()
                Dim about = Application.OpenForms.OfType(Of AboutBox1)().Single()
                Assert.Equal("About GPRS Online Log", about.Text)
                Assert.Equal("GPRS Online Log", about.LabelProductName.Text)
                Assert.Equal("Version " & GetType(Form1).Assembly.GetName().Version.ToString(), about.LabelVersion.Text)
                ' OK closes the box, and with that it leaves Application.OpenForms.
                about.OKButton.PerformClick()
                Assert.Empty(Application.OpenForms.OfType(Of AboutBox1)())
            End Sub)
    End Sub

    <Fact>
    Public Sub IntervalAndCreditRules()
        MakeSession(0)
        WithForm(
            Sub(form)
                ' 93784 = 26 × 3600 + 3 × 60 + 4 stays in hours past a day and has no leading
                ' space, unlike the shorter values.
                Assert.Equal(" 00:00:59 seconds", Invoke(form, "Interval", 59L))
                Assert.Equal(" 00:01:30 minutes", Invoke(form, "Interval", 90L))
                Assert.Equal(" 01:00:00 hours", Invoke(form, "Interval", 3600L))
                Assert.Equal("26:03:04 hours", Invoke(form, "Interval", 93784L))

                Dim today As Date = Now.Date
                ' Thirty days from today−30 ends today, from today−29 tomorrow, from today−31
                ' yesterday, from today−25 in five days and from today−33 three days ago. The term
                ' −30 reads as 30 days, and a date of today gives CURRENT.
                Assert.Equal("CURRENT", Invoke(form, "CreditMsg", 30, today))
                Assert.Equal("(30 days) will expire today", Invoke(form, "CreditMsg", 30, today.AddDays(-30)))
                Assert.Equal("(30 days) will expire tomorrow", Invoke(form, "CreditMsg", -30, today.AddDays(-29)))
                Assert.Equal("(30 days) expired yesterday", Invoke(form, "CreditMsg", 30, today.AddDays(-31)))
                Assert.Equal("(30 days) will expire on " & today.AddDays(5).ToShortDateString, Invoke(form, "CreditMsg", 30, today.AddDays(-25)))
                Assert.Equal("(30 days) expired on " & today.AddDays(-3).ToShortDateString, Invoke(form, "CreditMsg", 30, today.AddDays(-33)))
            End Sub)
    End Sub

End Class

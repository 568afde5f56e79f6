Imports System.ServiceProcess
Imports System.ComponentModel
Imports System.Net.NetworkInformation
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Diagnostics

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class NetMonitor
    Inherits System.ServiceProcess.ServiceBase
    Private Components As System.ComponentModel.IContainer
    Private ipv4Stats As System.Net.NetworkInformation.IPv4InterfaceStatistics
    Private nic As System.Net.NetworkInformation.NetworkInterface
    Private startUploaded As Long
    Private startDownloaded As Long
    Private adapterName As String = "Unknown"
    Private logged As Boolean = True
    Private info As IPPacketInformation
    Private checkConnect As Boolean = False
    Private online As Boolean = False
    Private logmsg As String
    Private timerTag As String = System.DateTime.Now.ToString("G")
    Private myLog As New EventLog
    Private stopped As Boolean = False
    Private startTime As Date = Now()
    Private diff As Long
    Private probeThread As Thread

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE:  The following procedure is required by the Component Designer
    'It can be modified using the Component Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'NetMonitor
        '
        Me.ServiceName = "NetMonitor"

    End Sub

    ' The main entry point for the process
    <System.Diagnostics.DebuggerNonUserCode()> _
    <MTAThread()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' More than one NT Service may run within the same process. To add
        ' another service to this process, change the following line to
        ' create a second service object.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New NetMonitor}

        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    ''' <summary>
    ''' The probe loop runs on its own thread so OnStart can return promptly. IsBackground keeps
    ''' that thread from holding the process open.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        checkConnect = False
        probeThread = New Thread(AddressOf probeLoop)
        probeThread.IsBackground = True
        probeThread.Start()
    End Sub

    Protected Overrides Sub OnStop()
        ' This flag lets OnShutdown skip its entry when OnStop has already written the final one.
        stopped = True
        Try
            ' The loop is aborted first so it cannot rewrite logmsg while the last entry is being
            ' written.
            probeThread.Abort()

            ' If the host does not resolve, a SocketException skips the closing entry. That entry
            ' is therefore only written while online.
            Dns.GetHostEntry("www.google.com")

            EventLog.WriteEntry("Network", logmsg & " (Service stopped).", EventLogEntryType.Information, 300)

            EventLog.Close()
        Catch ex As SocketException
        Catch ex1 As Exception
        End Try
    End Sub

    Protected Overrides Sub OnShutdown()
        If stopped.Equals(False) Then
            Try
                probeThread.Abort()

                Dns.GetHostEntry("www.google.com")

                EventLog.WriteEntry("Network", logmsg & " (Service stopped on Shutdown).", EventLogEntryType.Information, 300)

                EventLog.Close()
            Catch ex As SocketException
            Catch ex1 As Exception
            End Try
        End If
    End Sub

    Public Sub New()
        InitializeComponent()
        ' On first run the "Network" source is registered in the "Internet Explorer" log.
        ' Otherwise the log it is already bound to is reused.
        If Not EventLog.SourceExists("Network") Then
            EventLog.CreateEventSource("Network", "Internet Explorer")
            Me.myLog.Log = "Internet Explorer"
        Else
            Dim logname As String = EventLog.LogNameFromSourceName("Network", ".")
            Me.myLog.Log = logname
        End If

        Me.myLog.Source = "Network"


        Me.ServiceName = "NetMonitor"
        Me.CanShutdown = True
        Me.CanStop = True
        Me.CanPauseAndContinue = False
        ' AutoLog is off, so the only start and stop entries are the ones this class writes.
        Me.AutoLog = False
        Me.CanHandlePowerEvent = False
        Me.CanHandleSessionChangeEvent = False

    End Sub

    Private Sub probeLoop()
        While (True)
            Try
                ' A SocketException from this lookup is what marks the connection as down.
                Dns.GetHostEntry("www.google.com")
                logged = False
                ' Counters are re-baselined only after an outage or a failed attempt, which starts
                ' a new session total.
                If checkConnect = False Then checkConnect = checkConnected()
                ' logmsg is built before ipv4Stats is refreshed, so it reflects the previous tick.
                ' For example, 3,145,728 bytes received gives "3.000 Mb".
                logmsg = "Session from: " & timerTag & _
                    String.Format(" (Adapter: {2}). Download = {0:0.000} Mb, Upload = {1:0.000} Mb.", (ipv4Stats.BytesReceived - startDownloaded) / (1024 * 1024), (ipv4Stats.BytesSent - startUploaded) / (1024 * 1024), adapterName)
                ipv4Stats = nic.GetIPv4Statistics

                ' DateDiff counts minute boundaries crossed, so the summary fires once more than
                ' 60 have passed. checkConnected then resets the byte baselines for the next hour,
                ' and the next entry names the time of that reset as its start.
                diff = DateDiff(DateInterval.Minute, startTime, Now)
                If diff > 60 Then
                    EventLog.WriteEntry("Network", logmsg & " (Hourly summary)", EventLogEntryType.Information, 300, 20)
                    EventLog.Close()
                    checkConnected()
                    timerTag = System.DateTime.Now.ToString("G")
                    startTime = Now()
                End If
            Catch ex As SocketException When logged = False

                EventLog.WriteEntry("Network", logmsg, EventLogEntryType.Information, 300)

                EventLog.Close()
                logged = True
                checkConnect = False
            Catch ex As SocketException When logged = True
                ' While offline, each tick moves the session start forward to the latest failed
                ' probe.
                timerTag = System.DateTime.Now.ToString("G")
                startTime = Now()
            Catch ex As Exception
                EventLog.WriteEntry("Network", ex.Message, EventLogEntryType.Error, 100, 1)
                EventLog.Close()
            End Try
            ' The probe runs every 20 seconds whatever the outcome.
            Thread.Sleep(20000)
            GC.Collect()
        End While
    End Sub

    Private Function checkConnected() As Boolean
        Try
            ' The first adapter listed that is up and not the loopback. With no such adapter the
            ' exception returns False.
            nic = NetworkInterface.GetAllNetworkInterfaces().First(Function(card) card.OperationalStatus = OperationalStatus.Up AndAlso card.NetworkInterfaceType <> NetworkInterfaceType.Loopback)
            ipv4Stats = nic.GetIPv4Statistics
            startDownloaded = ipv4Stats.BytesReceived
            startUploaded = ipv4Stats.BytesSent
            adapterName = nic.Description
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

End Class

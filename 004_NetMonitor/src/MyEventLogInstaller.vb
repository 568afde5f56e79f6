' Configures and starts the NetMonitor service right after installation, and stops it before
' uninstall. After install, sc.exe sets the service's failure actions, and the code waits for that
' process to exit before starting the service. A failed start is only written to the console, so
' the installation itself still completes. Before uninstall, exceptions are swallowed so removal
' goes on.
Imports System.ComponentModel
Imports System.Configuration.Install

<RunInstaller(True)> Public Class MyEventLogInstaller
    Inherits Installer

    Private location As String = My.Application.Info.DirectoryPath

    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub AfterInstallEventHandler(ByVal sender As Object, ByVal e As InstallEventArgs) Handles Me.AfterInstall
        Dim failureProcess As New System.Diagnostics.Process()
        ' The service's own folder, where failure.exe lies beside NetMonitor.exe (under installutil,
        ' My.Application.Info.DirectoryPath is installutil's folder).
        Dim path As String = System.IO.Path.GetDirectoryName(Me.GetType().Assembly.Location)
        Try
            Dim serviceName As String = "NetMonitor"
            Dim shortName As String = "Network_Monitor"
            ' The reboot message and the command path are wrapped in escaped quotes so that sc.exe
            ' receives each as a single argument even when they contain spaces.
            Dim failString As String = """\""" & shortName & " Service failed -- restarting.\"""""
            Dim commandString As String = """\""" & path & "\failure.exe\"" " & shortName & " /fail=%1%"""
            Dim exeName As String = "sc.exe"

            ' The first failure restarts the service after 5000 ms. The second failure runs
            ' failure.exe after 10000 ms. The failure count resets after 1800 seconds without
            ' failures.
            Dim exeString As String = "failure " & serviceName & " reset= 1800 reboot= " & failString & " command= " & commandString & " actions= restart/5000/run/10000"

            Dim failureProcessInfo As New ProcessStartInfo(exeName)
            ' UseShellExecute must be False for CreateNoWindow to take effect.
            failureProcessInfo.UseShellExecute = False
            failureProcessInfo.RedirectStandardOutput = False
            failureProcessInfo.RedirectStandardError = False
            failureProcessInfo.CreateNoWindow = True
            failureProcessInfo.Arguments = exeString
            failureProcess.StartInfo = failureProcessInfo
            failureProcess.Start()
        Catch ex As Exception
        Finally
            ' Waiting for sc.exe to exit ensures the failure actions are registered before the
            ' service is started below.
            failureProcess.WaitForExit()
            failureProcess.Close()
        End Try

        Try
            Dim Service As System.ServiceProcess.ServiceController
            Service = New System.ServiceProcess.ServiceController("NetMonitor")
            Service.Start()
        Catch ex As Exception
            Console.WriteLine("NetMonitor was installed but not started: " & ex.Message)
        End Try
    End Sub

    Protected Sub BeforeUninstalleventhandler(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles Me.BeforeUninstall
        Try
            Using MyService As New System.ServiceProcess.ServiceController("NetMonitor")
                ' Stop is called only when the service is running. The wait is capped at 30
                ' seconds, and a timeout is swallowed so uninstall continues. Using closes the
                ' controller on every path.
                If Not MyService.Status.Equals(System.ServiceProcess.ServiceControllerStatus.Stopped) Then
                    MyService.Stop()
                    MyService.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 30))
                End If
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Class

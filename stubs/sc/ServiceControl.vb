' Stand-in for Windows' sc.exe, which MyEventLogInstaller (004_NetMonitor) runs after install.
' Only the verb "failure" is served: the recovery settings given for a service are kept in the file
' <service>.failure, in the folder named by SC_STUB_DIR or else beside this program, and printed.
Module ServiceControl

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 OrElse Not args(0).Equals("failure", StringComparison.OrdinalIgnoreCase) Then
            Console.WriteLine("[SC] " & If(args.Length > 0, args(0), "") & ": not supported by this sc.exe stand-in.")
            Return 1
        End If

        Dim service As String = args(1)
        Dim settings As New System.Text.StringBuilder
        ' Options come as "name= value" pairs, as sc takes them.
        For index As Integer = 2 To args.Length - 2 Step 2
            If Not args(index).EndsWith("=") Then
                Console.WriteLine("[SC] failure: option " & args(index) & " is not of the form name= value.")
                Return 1
            End If
            settings.AppendLine(args(index) & " " & args(index + 1))
        Next

        Dim folder As String = Environment.GetEnvironmentVariable("SC_STUB_DIR")
        If String.IsNullOrEmpty(folder) Then folder = My.Application.Info.DirectoryPath
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, service & ".failure"), settings.ToString)

        Console.Write(settings.ToString)
        Console.WriteLine("[SC] ChangeServiceConfig2 SUCCESS")
        Return 0
    End Function

End Module

' Stand-in for the GPRS modem's dial-up connection. On Windows, Remote Access writes event 20158 to
' the System log when the connection is made and 20159 when it ends; this program writes the one
' that it is told: "dialup.exe connect" or "dialup.exe disconnect".
Module DialUp

    Function Main(ByVal args() As String) As Integer
        Dim eventId As Integer
        Select Case If(args.Length > 0, args(0).ToLower, "")
            Case "connect"
                eventId = 20158
            Case "disconnect"
                eventId = 20159
            Case Else
                Console.WriteLine("Usage: dialup.exe connect|disconnect")
                Return 1
        End Select

        If Not EventLog.SourceExists("RemoteAccess") Then
            EventLog.CreateEventSource("RemoteAccess", "System")
        End If
        Dim message As String = "The user " & Environment.UserName & " has " & args(0).ToLower & "ed the GPRS modem (dial-up stand-in)."
        EventLog.WriteEntry("RemoteAccess", message, EventLogEntryType.Information, eventId)
        Console.WriteLine("Event " & eventId & " written: " & message)
        Return 0
    End Function

End Module

' Stand-in for Windows' ipconfig.exe, which Form1.GetIP (003_GprsGUI) runs with /ALL to find the
' address of the open session: it prints this machine's IPv4 addresses in ipconfig's lines.
Imports System.Net.NetworkInformation

Module IpConfig

    Function Main(ByVal args() As String) As Integer
        Console.WriteLine("Windows IP Configuration")
        For Each card As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            Console.WriteLine()
            Console.WriteLine("Ethernet adapter " & card.Name & ":")
            Console.WriteLine()
            For Each address As UnicastIPAddressInformation In card.GetIPProperties().UnicastAddresses
                If address.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                    Console.WriteLine("        IP Address. . . . . . . . . . . . : " & address.Address.ToString())
                End If
            Next
        Next
        Return 0
    End Function

End Module

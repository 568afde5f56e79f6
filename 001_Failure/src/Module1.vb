' Shows a timed message box on the console session reporting that a named service has failed, for
' a program launched with the service name and a "/fail=" count on its command line. Main reads
' the OS caption through WMI, builds the text from the arguments, date and console user, plays the
' exclamation sound, then calls WTSSendMessage. GetUserName reads the console session's user
' through WTSQuerySessionInformation and tries several string decodings of the returned buffer.
' The module-level fields supply the icon flag, timeout, OS-name default and the response slot.
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Module Module1



#Region "API Declarations for RDP"

    ''' <summary>
    ''' Only these two information classes are declared, and only WTSUserName is passed by Main.
    ''' </summary>
    Public Enum WTS_INFO_CLASS
        WTSUserName = 5
        WTSDomainName = 7
    End Enum

    <DllImport("wtsapi32.dll", EntryPoint:="WTSSendMessage", SetLastError:=True)> _
    Public Function WTSSendMessage(ByVal hServer As IntPtr, _
    ByVal SessionId As Integer, _
    ByVal title As String, _
    ByVal titleLength As UInteger, _
    ByVal message As String, _
    ByVal messageLength As UInteger, _
    ByVal style As UInteger, _
    ByVal timeout As UInteger, _
    ByRef pResponse As UInteger, _
    ByVal bWait As Boolean) _
    As Boolean
    End Function

    <DllImport("Kernel32.dll", EntryPoint:="WTSGetActiveConsoleSessionId")> _
    Public Function WTSGetActiveConsoleSessionId() As Integer
    End Function

    <DllImport("Wtsapi32.dll", EntryPoint:="WTSQuerySessionInformation")> _
    Public Function WTSQuerySessionInformation(ByVal hServer As IntPtr, _
     ByVal sessionId As Integer, _
     ByVal wtsInfoClass As WTS_INFO_CLASS, _
     ByRef ppBuffer As IntPtr, _
     ByRef pBytesReturned As UInt32) As Boolean
    End Function


    <DllImport("wtsapi32.dll", EntryPoint:="WTSFreeMemory")> _
    Public Sub WTSFreeMemory(ByVal memory As IntPtr)
    End Sub

    Private Declare Function GetCurrentProcessId Lib "kernel32" Alias "GetCurrentProcessId" () As Long



    ''' <summary>
    ''' Receives the user's response code from WTSSendMessage; Main does not read it afterwards.
    ''' </summary>
    Private pResp As UInteger

    Dim iconType As UInteger = 64
    ''' <summary>
    ''' Passed as WTSSendMessage's timeout, in seconds, so the box closes by itself after 10
    ''' seconds.
    ''' </summary>
    Dim timer As UInteger = 10
    ''' <summary>
    ''' Fallback when the WMI query fails; it contains "XP ", so the message then goes to session 0.
    ''' </summary>
    Dim opName As String = " XP "

    Sub Main()

        '------------------------------------------------get operating system name
        Try
            Dim mos As SelectQuery
            Dim mosS As ManagementObjectSearcher
            Dim mosE As ManagementObject

            mos = New SelectQuery("Win32_OperatingSystem")
            mosS = New ManagementObjectSearcher(mos)
            For Each mosE In mosS.Get
                ' Only the last instance's caption is kept if more than one is returned.
                opName = mosE("Caption").ToString
            Next
        Catch ex As Exception
        End Try
        '------------------------------------------------

        Dim pargs As String() = System.Environment.GetCommandLineArgs()

        Dim serviceRef As String = "BATTERY"
        Dim failCount As String = "0"
        Dim computerRef As String = "Computer: " & My.Computer.Name
        Dim userRef As String = "   User: " & GetUserName(WTS_INFO_CLASS.WTSUserName)
        Dim userComp As String = computerRef & userRef

        ' get date
        Dim dateRef As String = Format(Now, "dd/MM/yyyy")
        Dim dayRef As String = " (" & Now.DayOfWeek.ToString & ")"
        ' PadLeft(45) right-aligns the computer and user text in a field at least 45 characters
        ' wide after the date.
        Dim dateTimeStamp As String = dateRef & dayRef & userComp.PadLeft(45)

        Dim message As String = "The " & serviceRef & " Service has failed."

        Try
            ' pargs(0) is the program path, so with no user arguments nothing is shown at all.
            If pargs.Length < 2 Then
                Return
            End If

            serviceRef = pargs(1)
            message = "The " & serviceRef & " Service has failed."
            ' The argument is lowered first so "/FAIL=" also splits; e.g. "/FAIL=%3" gives {"",
            ' "%3"}, and after "%" is removed the text reads "Count = 3 time(s)." Without "/fail="
            ' or a third argument, an exception skips the count but keeps the service name.
            Dim refSplit() As String = Split(pargs(2).ToLower, "/fail=")
            failCount = refSplit(1)
            message = message & ("  Count = " & failCount & " time(s).").Replace("%", "")
        Catch ex As Exception

        End Try

        ' Add date stamp on second line of message

        message = message & vbNewLine & dateTimeStamp


        Dim title As String
        title = serviceRef & " Service "
        Dim RDPsessionID As Integer = 0


        ' Captions containing "XP " or " 2000" use session 0; other systems target the active
        ' console session.
        If opName.Contains("XP ") Or opName.Contains(" 2000") Then
            RDPsessionID = 0
        Else
            RDPsessionID = WTSGetActiveConsoleSessionId()
        End If

        ' change to buttonset of variable below to allow
        ' show dialog box - waiting for calling application for response

        Dim retValue As Boolean
        Dim ResponseStyle As UInteger
        Dim ResultCode As Integer
        Dim titleStringLength As Integer
        Dim messageStringLength As Integer

        ResponseStyle = 0

        Dim lpServer As IntPtr = System.IntPtr.Zero

        retValue = False
        messageStringLength = 0
        titleStringLength = 0

        ' play standard Windows system sound (exclamation)
        ' or wav file set in standard Sounds Control Panel


        Try

            ' A sound failure is ignored so the message box is still shown.
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)

        Catch ex As Exception
        End Try

        Try
            ' Each length is the character count plus one; e.g. "BATTERY Service " has 16
            ' characters, so 17 is passed.
            titleStringLength = title.Length + 1
            messageStringLength = message.Length + 1


            ' With bWait True the call blocks until the user answers or the timeout expires.
            retValue = WTSSendMessage(lpServer, RDPsessionID, _
                                    title, titleStringLength, message _
                                    , messageStringLength, _
                                    ResponseStyle Or iconType, _
                                    timer, pResp, True)

            ' Must run straight after the call; SetLastError on the import makes the native error
            ' code readable here.
            ResultCode = Marshal.GetLastWin32Error()


        Catch ex As Exception

        End Try


    End Sub

    Friend Function GetUserName(ByVal value As WTS_INFO_CLASS) As String
        Dim SessionInfoPtr As IntPtr = IntPtr.Zero
        Dim number As UInt32 = 0
        ' Queries the console session, not the session Main sends to.
        Dim ActiveSessionId As Integer = WTSGetActiveConsoleSessionId()
        Dim resultName As String = "<Unknown>"
        ' Requires at least two characters, ending in a word character followed by a letter,
        ' digit, "-", "_" or ".".
        Dim namePattern As String = "\w[-a-z0-9_.]$"

        Try
            WTSQuerySessionInformation(IntPtr.Zero, _
                                       ActiveSessionId, _
                                       value, SessionInfoPtr, _
                                       number)

            ' string info. returned as a STRING in .NET2 (unicode?)

            If True = Regex.IsMatch(Marshal.PtrToStringAnsi(SessionInfoPtr), namePattern, RegexOptions.IgnoreCase) Then
                resultName = Marshal.PtrToStringAnsi(SessionInfoPtr)
                Exit Try
            End If

            If True = Regex.IsMatch(Marshal.PtrToStringUni(SessionInfoPtr), namePattern, RegexOptions.IgnoreCase) Then
                resultName = Marshal.PtrToStringUni(SessionInfoPtr)
                Exit Try
            End If

            If True = Regex.IsMatch(Marshal.PtrToStringBSTR(SessionInfoPtr), namePattern, RegexOptions.IgnoreCase) Then
                resultName = Marshal.PtrToStringBSTR(SessionInfoPtr)
                Exit Try
            End If

        Catch ex As Exception
        Finally
            ' Runs on every path, including exceptions, which leave the result as "<Unknown>".
            WTSFreeMemory(SessionInfoPtr)
            SessionInfoPtr = IntPtr.Zero
        End Try

        Return resultName
    End Function

#End Region


End Module

' Stand-in for PowerShell's System.Management.Automation, which can't run here: only the members
' that GprsOnline (002_GPRS) calls, and what the powershell.exe stand-in needs to run a cmdlet.
Namespace System.Management.Automation

    Public MustInherit Class Cmdlet
        Friend State As New SessionState()
        Friend Invocation As InvocationInfo
        Friend WhatIf As Boolean

        Protected Overridable Sub BeginProcessing()
        End Sub

        Protected Overridable Sub ProcessRecord()
        End Sub

        Protected Overridable Sub EndProcessing()
        End Sub

        Protected Overridable Sub StopProcessing()
        End Sub

        ''' <summary>Runs the cmdlet once, with no pipeline input.</summary>
        Friend Sub Run()
            BeginProcessing()
            ProcessRecord()
            EndProcessing()
        End Sub

        Public Sub WriteObject(ByVal sendToPipeline As Object)
            ' Writes the object's text straight to the console; PowerShell sends it down the
            ' pipeline and its host formats it.
            Console.WriteLine(sendToPipeline)
        End Sub

        Public Sub WriteWarning(ByVal text As String)
            ' Printed whatever $WarningPreference holds, unlike PowerShell, which hides warnings
            ' when it is SilentlyContinue.
            Console.WriteLine("WARNING: " & text)
        End Sub

        Public Sub WriteVerbose(ByVal text As String)
            If Shows("VerbosePreference") Then Console.WriteLine("VERBOSE: " & text)
        End Sub

        Public Sub WriteDebug(ByVal text As String)
            If Shows("DebugPreference") Then Console.WriteLine("DEBUG: " & text)
        End Sub

        Private Function Shows(ByVal preference As String) As Boolean
            Return CType(State.PSVariable.Get(preference).Value, ActionPreference) = ActionPreference.Continue
        End Function

        ''' <summary>With -WhatIf, tells what would be done and answers no.</summary>
        Public Function ShouldProcess(ByVal target As String, ByVal action As String) As Boolean
            ' Only -WhatIf is honoured here; PowerShell's ShouldProcess may also ask for
            ' confirmation under -Confirm, and it words its What if line differently.
            If WhatIf Then
                Console.WriteLine("What if: " & action & " on target """ & target & """.")
                Return False
            End If
            Return True
        End Function
    End Class

    Public MustInherit Class PSCmdlet
        Inherits Cmdlet

        Public ReadOnly Property SessionState As SessionState
            Get
                Return State
            End Get
        End Property

        Public ReadOnly Property MyInvocation As InvocationInfo
            Get
                Return Invocation
            End Get
        End Property
    End Class

    Public Class InvocationInfo
        Public ReadOnly Property MyCommand As CommandInfo

        Friend Sub New(ByVal command As CommandInfo)
            MyCommand = command
        End Sub
    End Class

    Public Class CommandInfo
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Enum ActionPreference
        SilentlyContinue
        [Stop]
        [Continue]
        Inquire
    End Enum

    Public Class SessionState
        Public ReadOnly Property PSVariable As New PSVariableIntrinsics()
    End Class

    ''' <summary>The session's variables, by name without regard to case.</summary>
    Public Class PSVariableIntrinsics
        ''' <summary>
        ''' Holds only these two variables, while a PowerShell session has many more, so Get gives
        ''' Nothing here for any other name.
        ''' </summary>
        Private ReadOnly variables As New Dictionary(Of String, PSVariable)(StringComparer.OrdinalIgnoreCase) From {
            {"VerbosePreference", New PSVariable("VerbosePreference", ActionPreference.SilentlyContinue)},
            {"DebugPreference", New PSVariable("DebugPreference", ActionPreference.SilentlyContinue)}}

        Public Function [Get](ByVal name As String) As PSVariable
            Dim variable As PSVariable = Nothing
            variables.TryGetValue(name, variable)
            Return variable
        End Function

        Public Sub [Set](ByVal name As String, ByVal value As Object)
            variables(name) = New PSVariable(name, value)
        End Sub
    End Class

    Public Class PSVariable
        Public ReadOnly Property Name As String
        Public Property Value As Object

        Public Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

    ''' <summary>A switch: present or not.</summary>
    Public Structure SwitchParameter
        Private ReadOnly present As Boolean

        Public Sub New(ByVal isPresent As Boolean)
            present = isPresent
        End Sub

        Public ReadOnly Property IsPresent As Boolean
            Get
                Return present
            End Get
        End Property

        Public Shared Widening Operator CType(ByVal value As Boolean) As SwitchParameter
            Return New SwitchParameter(value)
        End Operator

        Public Shared Widening Operator CType(ByVal value As SwitchParameter) As Boolean
            Return value.present
        End Operator

        Public Shared Operator =(ByVal first As SwitchParameter, ByVal second As Boolean) As Boolean
            Return first.present = second
        End Operator

        Public Shared Operator <>(ByVal first As SwitchParameter, ByVal second As Boolean) As Boolean
            Return first.present <> second
        End Operator
    End Structure

End Namespace

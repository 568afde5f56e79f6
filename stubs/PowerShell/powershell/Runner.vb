' Stand-in for the PowerShell host, which can't run here: loads a cmdlet library and runs one of its
' cmdlets with the parameters given, as PowerShell binds them.
'   powershell.exe <library.dll> <Verb-Noun> [-Name value | -Switch | value] ... [-Verbose] [-Debug] [-WhatIf]
Module Runner

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("Usage: powershell.exe <library.dll> <Verb-Noun> [parameters]")
            Return 1
        End If
        Dim commandName As String = args(1)
        Dim cmdletType As Type = Assembly.LoadFrom(args(0)).GetTypes().FirstOrDefault(
            Function(candidate)
                Dim attribute = candidate.GetCustomAttribute(Of CmdletAttribute)()
                Return attribute IsNot Nothing AndAlso String.Equals(attribute.VerbName & "-" & attribute.NounName, commandName, StringComparison.OrdinalIgnoreCase)
            End Function)
        If cmdletType Is Nothing Then
            Console.Error.WriteLine("The term '" & commandName & "' is not recognized as the name of a cmdlet in " & args(0) & ".")
            Return 1
        End If

        Dim cmdlet As Cmdlet = CType(Activator.CreateInstance(cmdletType), Cmdlet)
        cmdlet.Invocation = New InvocationInfo(New CommandInfo(commandName))
        Try
            Bind(cmdlet, args.Skip(2).ToArray())
        Catch ex As ArgumentException
            Console.Error.WriteLine(commandName & " : " & ex.Message)
            Return 1
        End Try
        cmdlet.Run()
        Return 0
    End Function

    ''' <summary>
    ''' Sets the cmdlet's parameters from the command line: "-Name value" by name or alias (without
    ''' regard to case), "-Switch" for a switch, a bare value for the positional parameter, and the
    ''' common -Verbose, -Debug and -WhatIf. Each value is converted to its parameter's type and
    ''' checked by its Validate attributes.
    ''' </summary>
    Private Sub Bind(ByVal cmdlet As Cmdlet, ByVal words() As String)
        ' Mandatory is never checked: a missing mandatory parameter is simply left unset here,
        ' where PowerShell prompts for it or fails.
        Dim parameters = cmdlet.GetType().GetProperties().Where(Function(p) p.GetCustomAttribute(Of ParameterAttribute)() IsNot Nothing).ToList()
        Dim index As Integer = 0
        Do While index < words.Length
            Dim word As String = words(index)
            index += 1
            Dim target As PropertyInfo
            If word.StartsWith("-") Then
                Dim name As String = word.Substring(1)
                Select Case name.ToLower()
                    Case "verbose"
                        cmdlet.State.PSVariable.Set("VerbosePreference", ActionPreference.Continue)
                        Continue Do
                    Case "debug"
                        cmdlet.State.PSVariable.Set("DebugPreference", ActionPreference.Continue)
                        Continue Do
                    ' -WhatIf is taken for any cmdlet; PowerShell offers it only where
                    ' SupportsShouldProcess is set.
                    Case "whatif"
                        cmdlet.WhatIf = True
                        Continue Do
                End Select
                ' A name must match whole; PowerShell also takes any unambiguous prefix of a
                ' parameter name.
                target = parameters.FirstOrDefault(
                    Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase) OrElse
                        (p.GetCustomAttribute(Of AliasAttribute)() IsNot Nothing AndAlso
                         p.GetCustomAttribute(Of AliasAttribute)().AliasNames.Contains(name, StringComparer.OrdinalIgnoreCase)))
                If target Is Nothing Then Throw New ArgumentException("A parameter cannot be found that matches parameter name '" & name & "'.")
                If target.PropertyType Is GetType(SwitchParameter) Then
                    target.SetValue(cmdlet, New SwitchParameter(True))
                    Continue Do
                End If
                If index >= words.Length Then Throw New ArgumentException("Missing an argument for parameter '" & target.Name & "'.")
                word = words(index)
                index += 1
            Else
                ' Every bare value goes to the Position 0 parameter, and a later one replaces an
                ' earlier one; PowerShell binds further bare values to Position 1, 2 and so on, or
                ' fails.
                target = parameters.FirstOrDefault(Function(p) p.GetCustomAttribute(Of ParameterAttribute)().Position = 0)
                If target Is Nothing Then Throw New ArgumentException("A positional parameter cannot be found that accepts argument '" & word & "'.")
            End If
            SetParameter(cmdlet, target, word)
        Loop
    End Sub

    Private Sub SetParameter(ByVal cmdlet As Cmdlet, ByVal target As PropertyInfo, ByVal text As String)
        Dim value As Object
        Try
            value = Convert.ChangeType(text, target.PropertyType, Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
            Throw New ArgumentException("Cannot convert '" & text & "' for parameter '" & target.Name & "' to " & target.PropertyType.Name & ".")
        End Try
        For Each validation In target.GetCustomAttributes(Of ValidateArgumentsAttribute)()
            Dim problem As String = validation.Check(value)
            If problem IsNot Nothing Then Throw New ArgumentException("Cannot validate argument on parameter '" & target.Name & "': " & problem)
        Next
        target.SetValue(cmdlet, value)
    End Sub

End Module

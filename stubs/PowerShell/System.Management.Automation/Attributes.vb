' Stand-in for PowerShell's System.Management.Automation: the attributes that GprsOnline (002_GPRS)
' carries, read by the powershell.exe stand-in when it binds and checks parameters.
Namespace System.Management.Automation

    Public NotInheritable Class VerbsCommon
        Public Const [Get] As String = "Get"
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class CmdletAttribute
        Inherits Attribute

        Public ReadOnly Property VerbName As String
        Public ReadOnly Property NounName As String
        Public Property SupportsShouldProcess As Boolean

        Public Sub New(ByVal verbName As String, ByVal nounName As String)
            Me.VerbName = verbName
            Me.NounName = nounName
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class ParameterAttribute
        Inherits Attribute

        Public Property Position As Integer = Integer.MinValue
        Public Property Mandatory As Boolean
        Public Property ValueFromPipeline As Boolean
        Public Property HelpMessage As String
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class AliasAttribute
        Inherits Attribute

        Public ReadOnly Property AliasNames As String()

        Public Sub New(ByVal ParamArray aliasNames() As String)
            Me.AliasNames = aliasNames
        End Sub
    End Class

    ''' <summary>A check on a parameter's value; Check answers what is wrong, or Nothing.</summary>
    Public MustInherit Class ValidateArgumentsAttribute
        Inherits Attribute

        ''' <summary>
        ''' PowerShell's ValidateArgumentsAttribute has an abstract Validate that throws on a bad
        ''' value; this stub's Check returns the problem as text instead.
        ''' </summary>
        Friend MustOverride Function Check(ByVal value As Object) As String
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class ValidateNotNullOrEmptyAttribute
        Inherits ValidateArgumentsAttribute

        Friend Overrides Function Check(ByVal value As Object) As String
            ' An empty array passes here, since its ToString is not empty, unlike PowerShell,
            ' which refuses empty collections.
            If value Is Nothing OrElse value.ToString() = "" Then Return "the argument is null or empty."
            Return Nothing
        End Function
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class ValidateRangeAttribute
        Inherits ValidateArgumentsAttribute

        Public ReadOnly Property MinRange As Object
        Public ReadOnly Property MaxRange As Object

        Public Sub New(ByVal minRange As Object, ByVal maxRange As Object)
            Me.MinRange = minRange
            Me.MaxRange = maxRange
        End Sub

        Friend Overrides Function Check(ByVal value As Object) As String
            Dim number As Double = Convert.ToDouble(value)
            If number < Convert.ToDouble(MinRange) OrElse number > Convert.ToDouble(MaxRange) Then
                Return value.ToString() & " is outside the range " & MinRange.ToString() & " to " & MaxRange.ToString() & "."
            End If
            Return Nothing
        End Function
    End Class

End Namespace

Imports System.Text
''' <summary>
''' Holds optional New-PSSessionOption arguments. Any property left as Nothing, or a credential name
''' left empty, is left out of the generated PowerShell text, so only the values a caller sets are
''' passed.
''' </summary>
Public Class SessionOptions
    Public Property MaximumRedirection As Integer?
    Public Property NoCompression As Boolean?
    Public Property NoMachineProfile As Boolean?
    Public Property MaximumReceivedDataSizePerCommand As Integer?
    Public Property MaximumReceivedObjectSize As Integer?
    Public Property OutputBufferingMode As Management.Automation.Runspaces.OutputBufferingMode?
    Public Property MaxConnectionRetryCount As Integer?
    Public Property OpenTimeoutMS As Integer?
    Public Property CancelTimeoutMS As Integer?
    Public Property IdleTimeoutMS As Integer?
    Public Property ProxyAccessType As Management.Automation.Remoting.ProxyAccessType?
    Public Property ProxyAuthentication As Management.Automation.Runspaces.AuthenticationMechanism?
    Public Property ProxyCredentialVariableName As String
    Public Property SkipCACheck As Boolean?
    Public Property SkipCNCheck As Boolean?
    Public Property SkipRevocationCheck As Boolean?
    Public Property OperationTimeoutMS As Integer?
    Public Property NoEncryption As Boolean?
    Public Property UseUTF16 As Boolean?
    Public Property IncludePortInSPN As Boolean?

    ''' <summary>
    ''' Gives the options in a form that can be appended to a remoting command, e.g. "-SessionOption
    ''' (New-PSSessionOption -SkipCACheck:$True )". When no option is set it returns "", so callers
    ''' can concatenate it without checking first.
    ''' </summary>
    Public ReadOnly Property AsParameter As String
        Get
            If String.IsNullOrEmpty(ToString()) Then Return ""
            Return String.Format("-SessionOption {0}", ToString)
        End Get
    End Property
    ''' <summary>
    ''' Builds a parenthesised New-PSSessionOption expression. It walks every set property in a
    ''' fixed order, and each argument ends with a trailing space.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim SO As New StringBuilder
        SO.Append("(New-PSSessionOption ")
        If MaximumRedirection.HasValue Then SO.Append(String.Format("-MaximumRedirection {0} ", MaximumRedirection))
        ' Switches use the "-Name:$value" form so that False is passed explicitly as well as True.
        ' A Boolean formats as "True" or "False", which produces $True or $False.
        If NoCompression.HasValue Then SO.Append(String.Format("-NoCompression:${0} ", NoCompression))
        If NoMachineProfile.HasValue Then SO.Append(String.Format("-NoMachineProfile:${0} ", NoMachineProfile))
        If MaximumReceivedDataSizePerCommand.HasValue Then SO.Append(String.Format("-MaximumReceivedDataSizePerCommand {0} ", MaximumReceivedDataSizePerCommand))
        If MaximumReceivedObjectSize.HasValue Then SO.Append(String.Format("-MaximumReceivedObjectSize {0} ", MaximumReceivedObjectSize))
        If OutputBufferingMode.HasValue Then SO.Append(String.Format("-OutputBufferingMode {0} ", OutputBufferingMode))
        If MaxConnectionRetryCount.HasValue Then SO.Append(String.Format("-MaxConnectionRetryCount {0} ", MaxConnectionRetryCount))
        ' Properties whose names end in MS map to cmdlet parameters without that suffix, and the
        ' number is passed through unchanged.
        If OpenTimeoutMS.HasValue Then SO.Append(String.Format("-OpenTimeout {0} ", OpenTimeoutMS))
        If CancelTimeoutMS.HasValue Then SO.Append(String.Format("-CancelTimeout {0} ", CancelTimeoutMS))
        If IdleTimeoutMS.HasValue Then SO.Append(String.Format("-IdleTimeout {0} ", IdleTimeoutMS))
        If ProxyAccessType.HasValue Then SO.Append(String.Format("-ProxyAccessType {0} ", ProxyAccessType))
        If ProxyAuthentication.HasValue Then SO.Append(String.Format("-ProxyAuthentication {0} ", ProxyAuthentication))
        ' A "$" is added only when the name lacks one, so "cred" and "$cred" both give
        ' "-ProxyCredential $cred". The credential is referenced as a script variable, not
        ' embedded as text.
        If Not String.IsNullOrEmpty(ProxyCredentialVariableName) Then SO.Append(String.Format("-ProxyCredential {0} ", If(ProxyCredentialVariableName(0) = "$", "", "$") & ProxyCredentialVariableName))
        If SkipCACheck.HasValue Then SO.Append(String.Format("-SkipCACheck:${0} ", SkipCACheck))
        If SkipCNCheck.HasValue Then SO.Append(String.Format("-SkipCNCheck:${0} ", SkipCNCheck))
        If SkipRevocationCheck.HasValue Then SO.Append(String.Format("-SkipRevocationCheck:${0} ", SkipRevocationCheck))
        If OperationTimeoutMS.HasValue Then SO.Append(String.Format("-OperationTimeout {0} ", OperationTimeoutMS))
        If NoEncryption.HasValue Then SO.Append(String.Format("-NoEncryption:${0} ", NoEncryption))
        If UseUTF16.HasValue Then SO.Append(String.Format("-UseUTF:${0} ", UseUTF16))
        If IncludePortInSPN.HasValue Then SO.Append(String.Format("-IncludePortInSPN:${0} ", IncludePortInSPN))
        SO.Append(")")
        ' If no argument was appended, the bare wrapper is recognised here and "" is returned
        ' instead of a call with no arguments.
        If SO.ToString = "(New-PSSessionOption )" Then Return ""
        Return SO.ToString
    End Function

    ''' <summary>
    ''' Returns a new instance on every access, so one caller's changes never reach another caller.
    ''' </summary>
    Public Shared ReadOnly Property Empty As SessionOptions
        Get
            Return New SessionOptions
        End Get
    End Property

    ''' <summary>
    ''' Returns a new instance with the three certificate checks switched off. Its ToString is
    ''' "(New-PSSessionOption -SkipCACheck:$True -SkipCNCheck:$True -SkipRevocationCheck:$True )".
    ''' </summary>
    Public Shared ReadOnly Property SkipChecks As SessionOptions
        Get
            Return New SessionOptions With {.SkipCACheck = True, .SkipCNCheck = True, .SkipRevocationCheck = True}
        End Get
    End Property
End Class

' Powershell.EXoP: a PSBridge connected to an on-premises Exchange server's remote PowerShell (New-PSSession, Import-PSSession).
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Net

Namespace EXoP
    ''' <summary>
    ''' Each member name is written into the New-PSSession script through {authType}, so the names
    ''' double as the -Authentication argument: Kerberos gives "-Authentication Kerberos".
    ''' </summary>
    Public Enum AuthenticationMechanism
        [Default] = 0
        Basic = 1
        Negotiate = 2
        NegotiateWithImplicitCredential = 3
        Credssp = 4
        Digest = 5
        Kerberos = 6
    End Enum

    Public Class Powershell
        Inherits PSBridge
        Private ReadOnly _sessionOptions As SessionOptions

        Public Sub New(host As PSHost, options As SessionOptions)
            MyBase.New(host)
            ' A Nothing options argument becomes SessionOptions.Empty, so Connect can read
            ' AsParameter without a null check.
            _sessionOptions = If(options, SessionOptions.Empty)
        End Sub

        ' Without a credential, the host is asked for one (a headless host answers with its stored credential).
        Public Sub Connect(credential As NetworkCredential, server As String)
            ' The short overload connects over plain http with Kerberos and passes no cmdlet
            ' names, so every command of the session is imported.
            Connect(credential, server, False, AuthenticationMechanism.Kerberos)
        End Sub

        Public Sub Connect(credential As NetworkCredential, server As String, useSSL As Boolean, authType As AuthenticationMechanism, ParamArray cmdlets As String())
            ' The lock is held across setting the variables, running both scripts and clearing the
            ' credential, which keeps the sequence together against other code that takes
            ' ExecutionSyncLocker.
            SyncLock ExecutionSyncLocker
                ' With no user name the host is prompted; a missing host or a Nothing prompt
                ' result leaves credential Nothing.
                If String.IsNullOrEmpty(credential?.UserName) Then credential = Host?.UI.PromptForCredential("Exchange", "Credentials for " & server, "", server)?.GetNetworkCredential
                Dim throwErrors = ThrowInvocationErrors
                ' Errors are forced to throw, so a failed New-PSSession stops before
                ' Import-PSSession; the Finally restores the caller's setting and clears the
                ' stored credential on success or failure.
                ThrowInvocationErrors = True
                Try
                    CredentialVariable("exopCred") = credential
                    Variable("exopUri") = $"{If(useSSL, "https", "http")}://{server}/PowerShell/"
                    CallScript($"$exopSession = New-PSSession -ConfigurationName Microsoft.Exchange -ConnectionUri $exopUri -Credential $exopCred -Authentication {authType} {_sessionOptions.AsParameter}")
                    If cmdlets IsNot Nothing AndAlso cmdlets.Length > 0 Then
                        Variable("exopCommands") = cmdlets
                        CallScript("Import-PSSession $exopSession -CommandName $exopCommands -AllowClobber -DisableNameChecking")
                    Else
                        CallScript("Import-PSSession $exopSession -AllowClobber -DisableNameChecking")
                    End If
                Finally
                    ThrowInvocationErrors = throwErrors
                    CredentialVariable("exopCred") = Nothing
                End Try
            End SyncLock
        End Sub

        Public Sub Disconnect()
            ' The $exopSession test makes Disconnect do nothing in script when Connect never
            ' created a session.
            CallScript("if ($exopSession) { Remove-PSSession $exopSession }")
        End Sub
    End Class
End Namespace

' Acts as the user-interface side of a custom PowerShell host: output, progress and prompts from a
' running pipeline are written to System.Diagnostics Trace and passed on as events to whoever
' subscribes. Prompts are answered by event handlers only when Environment.UserInteractive is
' True. Otherwise the prompt details are traced as errors and a PSNotImplementedException is
' thrown. Credentials are kept in one field, which is set by the constructor or by the first
' credential prompt that succeeds, and they are handed back on every later request. RawUI returns
' a ProxyRawUI instance that only stores values.
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Net
Imports System.Security
Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel


''' <summary>
''' A class that implements the Public Powershell host UI Interface so that 
''' the powershell session can provide input ( such as proxy credentials ) 
''' Similarly it can also post back output 
''' This class have to be provided to Runspace while opening it.
''' </summary>
Friend Class ProxyHostUI
    Inherits PSHostUserInterface

    ''' <summary>
    ''' Shared by both PromptForCredential overloads. Once it is not Nothing, it is returned for
    ''' every request, whatever user name or target is asked for.
    ''' </summary>
    Private _creds As PSCredential
    ''' <summary>
    ''' Handlers fill the passed dictionary in place and Prompt returns it unchanged, so with no
    ''' handler attached the caller gets an empty dictionary.
    ''' </summary>
    Public Event PromptUser(caption As String, message As String, descriptions As Collection(Of FieldDescription), response As Dictionary(Of String, PSObject))
    ''' <summary>
    ''' The handler writes the chosen index into the ByRef response. With no handler attached,
    ''' PromptForChoice returns 0.
    ''' </summary>
    Public Event PromptUserChoice(caption As String, message As String, choices As Collection(Of ChoiceDescription), defaultChoice As Integer, ByRef response As Integer)
    ''' <summary>
    ''' The handler assigns Credential. Leaving it Nothing means nothing is cached, and the prompt
    ''' returns Nothing.
    ''' </summary>
    Public Event PromptCredential(caption As String, message As String, userName As String, targetName As String, allowedCredentialTypes As PSCredentialTypes, options As PSCredentialUIOptions, ByRef Credential As NetworkCredential)
    ''' <summary>
    ''' Category marks the kind of output: Information for WriteLine and completed progress, Warning
    ''' for warnings and coloured Write, Verbose for verbose and debug text, Error for errors.
    ''' </summary>
    Public Event WriteMessage(message As String, Category As System.Diagnostics.TraceEventType)
    ''' <summary>
    ''' percent is PercentComplete divided by 100, so 40 becomes 0.4. Completion is always reported
    ''' as exactly 1.
    ''' </summary>
    Public Event Progress(percent As Single, message As String)

    Private _rawUI As New ProxyRawUI()

    ''' <summary>
    ''' Supplying a credential here makes PromptForCredential return it without ever raising
    ''' PromptCredential.
    ''' </summary>
    Public Sub New(credentials As PSCredential)
        _creds = credentials
    End Sub

    Public Sub New()
    End Sub

    Public Overrides Function Prompt(caption As String, message As String, descriptions As Collection(Of FieldDescription)) As Dictionary(Of String, PSObject)
        If Environment.UserInteractive =True Then
            Dim result As New Dictionary(Of String, PSObject)()
            RaiseEvent PromptUser(caption, message, descriptions, result)
            Return result
        Else
            Trace.TraceError("A powershell command was issued that requires input from a user.  The current PSHost is set as non-interactive.  The prompt details are: " & vbNewLine & message)
            Throw New PSNotImplementedException("The 'Prompt' method is not implemented in this PowershellHost")
        End If

    End Function

    Public Overrides Function PromptForChoice(caption As String, message As String, choices As Collection(Of ChoiceDescription), defaultChoice As Integer) As Integer
        If Environment.UserInteractive =true Then
            Dim result As Integer
            RaiseEvent PromptUserChoice(caption, message, choices, defaultChoice, result)
            Return result
        Else
            ' Choices are numbered from 0, so the number listed matches the choice index, e.g. "0 =
            ' Yes", "1 = No".
            Dim curChoice = 0
            Dim optionString = ""

            ' Builds one line per choice, such as "0 = Yes", two tabs, then the help text. The
            ' lines are added to the traced error so the log still shows what was asked.
            For Each choice In choices
                optionString = optionString & curChoice & " = " & choice.Label & vbTab & vbTab & choice.HelpMessage & vbNewLine
                curChoice += 1
            Next
            Trace.TraceError("A powershell command was issued that requires a choice from a user.  The current PSHost is set as non-interactive.  The prompt details are: " & vbNewLine & message & vbNewLine & optionString)
            Throw New PSNotImplementedException("The 'PromptForChoice' method is not implemented in this PowershellHost")
        End If

    End Function

    Public Overrides Function PromptForCredential(caption As String, message As String, userName As String, targetName As String) As PSCredential
        If _creds IsNot Nothing Then
            Trace.TraceInformation("Powershell session requested credentials and previous credential for '" & _creds.UserName & "' was provided.")

        Else
            If Environment.UserInteractive =true Then
                Dim result As NetworkCredential = Nothing
                ' This overload has no type or option arguments, so the handler is offered Domain
                ' or Generic credentials with the default UI options.
                RaiseEvent PromptCredential(caption, message, userName, targetName, PSCredentialTypes.Domain Or PSCredentialTypes.Generic, PSCredentialUIOptions.Default, result)
                If result IsNot Nothing Then
                    ' Converts the handler's NetworkCredential into a PSCredential from its
                    ' SecurePassword and caches it for every later call.
                    _creds = New PSCredential(result.UserName, result.SecurePassword)
                End If
            End If
            Trace.TraceInformation("Powershell session requested credentials but no credentials were available to use.")
        End If

        Return _creds
    End Function

    ''' <summary>
    ''' Follows the same flow as the four-argument overload, but passes the caller's credential
    ''' types and options through to the handler.
    ''' </summary>
    Public Overrides Function PromptForCredential(caption As String, message As String, userName As String, targetName As String, allowedCredentialTypes As PSCredentialTypes, options As PSCredentialUIOptions) As PSCredential
        If _creds IsNot Nothing Then
            Trace.TraceInformation("Powershell session requested credentials and previous credential for '" & _creds.UserName & "' was provided.")

        Else
            If Environment.UserInteractive =true Then
                Dim result As NetworkCredential = Nothing
                RaiseEvent PromptCredential(caption, message, userName, targetName, allowedCredentialTypes, options, result)
                If result IsNot Nothing Then
                    _creds = New PSCredential(result.UserName, result.SecurePassword)
                End If
            End If
            Trace.TraceInformation("Powershell session requested credentials but no credentials were available to use.")
        End If

        Return _creds
    End Function

    Public Overrides ReadOnly Property RawUI As PSHostRawUserInterface
        Get
            Return _rawUI
        End Get
    End Property

    ''' <summary>
    ''' ReadLine and ReadLineAsSecureString always throw, so scripts that read host input directly
    ''' fail even when the process is interactive.
    ''' </summary>
    Public Overrides Function [ReadLine]() As String
        Throw New PSNotImplementedException("The 'Readline' method is not implemented in this PowershellHost")
    End Function

    Public Overrides Function ReadLineAsSecureString() As System.Security.SecureString
        Throw New PSNotImplementedException("The 'ReadLineAsSecureString' method is not implemented in this PowershellHost")
    End Function

    ''' <summary>
    ''' The uncoloured Write only traces and raises no WriteMessage event.
    ''' </summary>
    Public Overrides Sub Write(value As String)
        Trace.TraceInformation(value)
    End Sub

    Public Overrides Sub Write(foregroundColor As ConsoleColor, backgroundColor As ConsoleColor, value As String)
        Trace.TraceInformation(value)
        RaiseEvent WriteMessage(value, Diagnostics.TraceEventType.Warning)
    End Sub

    Public Overrides Sub WriteDebugLine(message As String)
        Trace.TraceInformation("DEBUG: " & message)
        ' The debug event keeps the "DEBUG: " prefix, whereas WriteVerboseLine sends handlers its
        ' message without the "VERBOSE: " prefix.
        RaiseEvent WriteMessage("DEBUG: " & message, Diagnostics.TraceEventType.Verbose)
    End Sub

    Public Overrides Sub WriteErrorLine(value As String)
        RaiseEvent WriteMessage(value, Diagnostics.TraceEventType.Error)
        Trace.TraceError(value)
    End Sub

    Public Overrides Sub WriteLine(value As String)
        Trace.TraceInformation(value)
        RaiseEvent WriteMessage(value, Diagnostics.TraceEventType.Information)
    End Sub

    Public Overrides Sub WriteProgress(sourceId As Long, [record] As ProgressRecord)
        ' A completed record is also traced and sent as an Information message, so the final
        ' status is kept in the log. Intermediate updates only raise Progress.
        If [record].PercentComplete=100 then
            Trace.TraceInformation([record].ToString())
            RaiseEvent WriteMessage([record].ToString(), Diagnostics.TraceEventType.Information)
            RaiseEvent Progress(1, [record].ToString())
        Else
            ' Converts the percentage to a fraction, so 25 becomes 0.25. A PercentComplete of -1,
            ' which PowerShell uses for an unknown amount, becomes -0.01.
            RaiseEvent Progress([record].PercentComplete/100, [record].ToString())
        End If
    End Sub

    Public Overrides Sub WriteVerboseLine(message As String)
        Trace.TraceInformation("VERBOSE: " & message)
        RaiseEvent WriteMessage(message, Diagnostics.TraceEventType.Verbose)
    End Sub

    Public Overrides Sub WriteWarningLine(message As String)
        Trace.TraceWarning(message)
        RaiseEvent WriteMessage(message, Diagnostics.TraceEventType.Warning)
    End Sub
End Class

' HeadlessPowershellHost: a PowerShell host without a console; its UI (ProxyHostUI) answers credential prompts with the stored credential and passes messages and choice prompts on as events.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Net

Public Class HeadlessPowershellHost
    Inherits PSHost
    ''' <summary>
    ''' WithEvents lets the Handles clauses below pass the UI's events on as this host's own events.
    ''' </summary>
    Private WithEvents _ui As ProxyHostUI
    ''' <summary>
    ''' One GUID per host object, returned unchanged by InstanceId for the object's lifetime.
    ''' </summary>
    Private ReadOnly _instanceID As Guid = Guid.NewGuid
    Public Property Credential As NetworkCredential
    Public Event WriteMessage(message As String, Category As TraceEventType)
    Public Event PromptChoice(caption As String, message As String, choices As Collection(Of ChoiceDescription), defaultChoice As Integer, ByRef response As Integer)

    ''' <summary>
    ''' Keeps the credential as a NetworkCredential for callers and hands the PSCredential to the UI
    ''' for prompts. A Nothing credential stays Nothing in both.
    ''' </summary>
    Public Sub New(credential As PSCredential)
        Me.Credential = credential?.GetNetworkCredential
        _ui = New ProxyHostUI(credential)
    End Sub

    Public Sub New(credential As NetworkCredential)
        Me.Credential = credential
        ' The UI gets a PSCredential built from the NetworkCredential's user name and
        ' SecurePassword.
        _ui = New ProxyHostUI(If(credential Is Nothing, Nothing, New PSCredential(credential.UserName, credential.SecurePassword)))
    End Sub

    Private Sub _ui_WriteMessage(message As String, Category As TraceEventType) Handles _ui.WriteMessage
        RaiseEvent WriteMessage(message, Category)
    End Sub

    ''' <summary>
    ''' response is ByRef all the way through, so a value set by a PromptChoice handler goes back to
    ''' whoever called the UI.
    ''' </summary>
    Private Sub _ui_PromptUserChoice(caption As String, message As String, choices As Collection(Of ChoiceDescription), defaultChoice As Integer, ByRef response As Integer) Handles _ui.PromptUserChoice
        RaiseEvent PromptChoice(caption, message, choices, defaultChoice, response)
    End Sub

    Public Overrides ReadOnly Property UI As PSHostUserInterface
        Get
            Return _ui
        End Get
    End Property

    ''' <summary>
    ''' Both cultures are taken from the creating thread when the host is built and do not follow
    ''' later changes.
    ''' </summary>
    Public Overrides ReadOnly Property CurrentCulture As CultureInfo = CultureInfo.CurrentCulture
    Public Overrides ReadOnly Property CurrentUICulture As CultureInfo = CultureInfo.CurrentUICulture
    Public Overrides ReadOnly Property Name As String = "HeadlessPowershellHost"
    Public Overrides ReadOnly Property Version As New Version(1, 0)

    Public Overrides ReadOnly Property InstanceId As Guid
        Get
            Return _instanceID
        End Get
    End Property

    ''' <summary>
    ''' Nested prompts, application notifications and exit requests are all ignored; SetShouldExit
    ''' drops the exit code.
    ''' </summary>
    Public Overrides Sub EnterNestedPrompt()
    End Sub
    Public Overrides Sub ExitNestedPrompt()
    End Sub
    Public Overrides Sub NotifyBeginApplication()
    End Sub
    Public Overrides Sub NotifyEndApplication()
    End Sub
    Public Overrides Sub SetShouldExit(exitCode As Integer)
    End Sub
End Class

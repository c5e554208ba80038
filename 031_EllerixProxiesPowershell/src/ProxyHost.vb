' Supplies a PowerShell host that can run without anyone at the console. The runspace talks to the
' user through ProxyHost, which reports fixed identity data and the current thread cultures. Its
' UI property builds one ProxyHostUI on first use and hands it the same PSCredential the host got
' in its constructor. ProxyHostUI answers every credential request with that stored credential and
' throws PSNotImplementedException for every other kind of interactive input. Its write calls drop
' their text, and ProxyRawUI accepts every console call without doing anything.
Imports System.Globalization
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Security

''' <summary>
''' Proxy class - used for special handling in the operations executed in the associated powershell runspace instance of the ExchangePowershellProxy class instance.
''' </summary>
Friend Class ProxyHost
    Inherits PSHost
    '   - The reason why PSCredential is used for storage of the user credentials:
    '       o mainly for special clear memory implementation of the PSCredential class (despite limitations due to managed memory - GC makes it not fully effective)
    '
    Private _creds As PSCredential
    ''' <summary>
    ''' Created once per host object, so InstanceId stays the same for the host's whole lifetime and
    ''' differs from one host to another.
    ''' </summary>
    Private _instanceID As Guid = Guid.NewGuid()
    ''' <summary>
    ''' The credential is kept by reference and later passed to the ProxyHostUI, so the host and its
    ''' UI share one PSCredential object.
    ''' </summary>
    Public Sub New(credentials As PSCredential)
        _creds = credentials
    End Sub

    Public Overrides ReadOnly Property CurrentCulture As CultureInfo
        Get
            Return CultureInfo.CurrentCulture
        End Get
    End Property

    Public Overrides ReadOnly Property CurrentUICulture As CultureInfo
        Get
            Return CultureInfo.CurrentUICulture
        End Get
    End Property

    ''' <summary>
    ''' Entering or leaving a nested prompt returns at once and changes nothing in the host.
    ''' </summary>
    Public Overrides Sub EnterNestedPrompt()

    End Sub

    Public Overrides Sub ExitNestedPrompt()

    End Sub

    Public Overrides ReadOnly Property InstanceId As Guid
        Get
            Return _instanceID
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Ellerix Powershell Proxy Host"
        End Get
    End Property

    Public Overrides Sub NotifyBeginApplication()

    End Sub

    Public Overrides Sub NotifyEndApplication()

    End Sub

    ''' <summary>
    ''' Exit requests are ignored, and no exit code is recorded.
    ''' </summary>
    Public Overrides Sub SetShouldExit(exitCode As Integer)

    End Sub

    Private _UI As ProxyHostUI
    ''' <summary>
    ''' The UI is built on the first read and cached, so later reads return the same ProxyHostUI
    ''' with the credentials given to this host.
    ''' </summary>
    Public Overrides ReadOnly Property UI As PSHostUserInterface
        Get
            If _UI Is Nothing Then
                _UI = New ProxyHostUI(_creds)
            End If
            Return _UI
        End Get
    End Property


    Public Overrides ReadOnly Property Version As Version
        Get
            Return New Version(1, 0, 0, 0)
        End Get
    End Property
End Class

Friend Class ProxyHostUI
    Inherits PSHostUserInterface
    Private _creds As PSCredential
    ''' <summary>
    ''' Each ProxyHostUI owns one ProxyRawUI, and RawUI always returns that same object.
    ''' </summary>
    Private _rawUI As New ProxyRawUI()
    Public Sub New(credentials As PSCredential)
        _creds = credentials
    End Sub
    ''' <summary>
    ''' Prompts that ask for field values cannot be answered, so the exception goes back to the
    ''' caller that asked for input.
    ''' </summary>
    Public Overrides Function Prompt(caption As String, message As String, descriptions As Collections.ObjectModel.Collection(Of FieldDescription)) As Generic.Dictionary(Of String, PSObject)
        Throw New PSNotImplementedException("The 'Prompt' method is not implemented in this PowershellHost")

    End Function

    Public Overrides Function PromptForChoice(caption As String, message As String, choices As Collections.ObjectModel.Collection(Of ChoiceDescription), defaultChoice As Integer) As Integer
        Throw New PSNotImplementedException("The 'PromptForChoice' method is not implemented in this PowershellHost")
    End Function

    ''' <summary>
    ''' Any credential request gets the stored credential unchanged, whatever caption, user name or
    ''' target it names. The user name is not compared against the stored one.
    ''' </summary>
    Public Overrides Function PromptForCredential(caption As String, message As String, userName As String, targetName As String) As PSCredential
        Return _creds
    End Function

    ''' <summary>
    ''' Gives the same answer as the four-argument overload. The allowed credential types and UI
    ''' options are ignored.
    ''' </summary>
    Public Overrides Function PromptForCredential(caption As String, message As String, userName As String, targetName As String, allowedCredentialTypes As PSCredentialTypes, options As PSCredentialUIOptions) As PSCredential
        Return _creds
    End Function

    Public Overrides ReadOnly Property RawUI As PSHostRawUserInterface
        Get
            Return _rawUI
        End Get
    End Property

    ''' <summary>
    ''' Reading typed input is refused in both plain and secure form, because no input source
    ''' exists.
    ''' </summary>
    Public Overrides Function ReadLine() As String
        Throw New PSNotImplementedException("The 'Readline' method is not implemented in this PowershellHost")
    End Function

    Public Overrides Function ReadLineAsSecureString() As SecureString
        Throw New PSNotImplementedException("The 'ReadLineAsSecureString' method is not implemented in this PowershellHost")
    End Function

    ''' <summary>
    ''' Text written through any Write method, including error, warning, verbose and debug lines, is
    ''' dropped here rather than shown.
    ''' </summary>
    Public Overrides Sub Write(value As String)
    End Sub

    Public Overrides Sub Write(foregroundColor As ConsoleColor, backgroundColor As ConsoleColor, value As String)
    End Sub

    Public Overrides Sub WriteDebugLine(message As String)
    End Sub

    Public Overrides Sub WriteErrorLine(value As String)

    End Sub

    Public Overrides Sub WriteLine(value As String)

    End Sub

    Public Overrides Sub WriteProgress(sourceId As Long, record As ProgressRecord)
        If record.PercentComplete = 100 Then
        End If

    End Sub

    Public Overrides Sub WriteVerboseLine(message As String)
    End Sub

    Public Overrides Sub WriteWarningLine(message As String)
    End Sub
End Class

''' <summary>
''' The members have empty bodies, so getters and functions return their type's default value
''' (Nothing, zero or an empty structure). Setters and buffer operations throw away their input.
''' </summary>
Friend Class ProxyRawUI
    Inherits PSHostRawUserInterface
    Public Overrides Property BackgroundColor As ConsoleColor
        Get
        End Get
        Set(value As ConsoleColor)
        End Set
    End Property

    Public Overrides Property BufferSize As Size
        Get
        End Get
        Set(value As Size)
        End Set
    End Property

    Public Overrides Property CursorPosition As Coordinates
        Get
        End Get
        Set(value As Coordinates)
        End Set
    End Property

    Public Overrides Property CursorSize As Integer
        Get
        End Get
        Set(value As Integer)
        End Set
    End Property

    Public Overrides Sub FlushInputBuffer()

    End Sub

    Public Overrides Property ForegroundColor As ConsoleColor
        Get
        End Get
        Set(value As ConsoleColor)
        End Set
    End Property

    Public Overrides Function GetBufferContents(rectangle As Rectangle) As BufferCell(,)

    End Function

    ''' <summary>
    ''' These are auto-implemented read-only properties with no initializer, so KeyAvailable stays
    ''' False and both sizes stay zero.
    ''' </summary>
    Public Overrides ReadOnly Property KeyAvailable As Boolean

    Public Overrides ReadOnly Property MaxPhysicalWindowSize As Size

    Public Overrides ReadOnly Property MaxWindowSize As Size

    Public Overrides Function ReadKey(options As ReadKeyOptions) As KeyInfo

    End Function

    Public Overrides Sub ScrollBufferContents(source As Rectangle, destination As Coordinates, clip As Rectangle, fill As BufferCell)

    End Sub

    Public Overrides Sub SetBufferContents(origin As Coordinates, contents(,) As BufferCell)

    End Sub

    Public Overrides Sub SetBufferContents(rectangle As Rectangle, fill As BufferCell)

    End Sub

    Public Overrides Property WindowPosition As Coordinates
        Get
        End Get
        Set(value As Coordinates)
        End Set
    End Property

    Public Overrides Property WindowSize As Size
        Get
        End Get
        Set(value As Size)
        End Set
    End Property

    Public Overrides Property WindowTitle As String
        Get
        End Get
        Set(value As String)
        End Set
    End Property

End Class

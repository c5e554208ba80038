' Defines five serializable exception types, each with the usual four constructors that pass
' straight to Exception, and a Mailbox class that holds the connection details for one mailbox.
' The Mailbox constructor normalises the server DN by appending the private store suffix when it
' is missing, gives the instance a fresh Guid and pulls the server name out of the DN.
' SetROHFromSettings decodes a Base64, pipe-delimited list of key=value pairs into an
' OutlookAnywereSettings object and stores it in ROHSettings. Dispose releases nothing and only
' records that it has run.
Imports Mapi.NET
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mapi.Net.Profiles

<System.Serializable()> Public Class InvalidExchangeMailStoreDNException
	Inherits Exception
	''' <summary>
	''' Serialization constructor, so the runtime can rebuild the exception from serialized data
	''' when it crosses a serialization boundary.
	''' </summary>
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

	Public Sub New()
	End Sub

	Public Sub New(ByVal message As [String])
		MyBase.New(message)
	End Sub

	Public Sub New(ByVal message As [String], ByVal innerException As Exception)
		MyBase.New(message, innerException)
	End Sub
End Class

<System.Serializable()> Public Class InvalidExchangeServerDNException
	Inherits Exception
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

	Public Sub New()
	End Sub

	Public Sub New(ByVal message As [String])
		MyBase.New(message)
	End Sub

	Public Sub New(ByVal message As [String], ByVal innerException As Exception)
		MyBase.New(message, innerException)
	End Sub
End Class

<System.Serializable()> Public Class InvalidExchangeMailboxDNException
	Inherits Exception
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

	Public Sub New()
	End Sub

	Public Sub New(ByVal message As [String])
		MyBase.New(message)
	End Sub

	Public Sub New(ByVal message As [String], ByVal innerException As Exception)
		MyBase.New(message, innerException)
	End Sub
End Class

<System.Serializable()> Public Class InvalidExchangeSystemAttendantDNException
	Inherits Exception
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

	Public Sub New()
	End Sub

	Public Sub New(ByVal message As [String])
		MyBase.New(message)
	End Sub

	Public Sub New(ByVal message As [String], ByVal innerException As Exception)
		MyBase.New(message, innerException)
	End Sub
End Class

<System.Serializable()> Public Class NotLoggedOnException
	Inherits Exception
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

	Public Sub New()
	End Sub

	Public Sub New(ByVal message As [String])
		MyBase.New(message)
	End Sub

	Public Sub New(ByVal message As [String], ByVal innerException As Exception)
		MyBase.New(message, innerException)
	End Sub
End Class

''' <summary>
''' The Mailbox object represents a single mailbox on the system where there are one or more Users assigned.
''' </summary>
Public Class Mailbox
    Implements IDisposable
    Private _AutoDiscoverCreds As NetworkCredential
    Private _AutoDiscoverHostOrURL As String
    Private _DoNotUseSharedProfile As Boolean
    Private _ID As Guid
    Private _MailboxDN As String
    Private _MailboxServerDN As String
    Private _MailboxServerName As String
    Private _ROHSettings As Mapi.Net.Profiles.OutlookAnywereSettings
    Private _SMTP As String
    Private _UseROH As Boolean

    Public FirstLogEntryMade As Boolean
    Public MaxSizeBeforeFailure As Long = 0

    Public Property AutoDiscoverCreds As NetworkCredential
        Get
            Return _AutoDiscoverCreds
        End Get
        Set(ByVal value As NetworkCredential)
            _AutoDiscoverCreds = value
        End Set
    End Property

    Public Property AutoDiscoverHostOrURL As String
        Get
            Return _AutoDiscoverHostOrURL
        End Get
        Set(ByVal value As String)
            _AutoDiscoverHostOrURL = value
        End Set
    End Property

    Public Property DoNotUseSharedProfile As Boolean
        Get
            Return _DoNotUseSharedProfile
        End Get
        Set(ByVal value As Boolean)
            _DoNotUseSharedProfile = value
        End Set
    End Property

    Public ReadOnly Property ID As Guid
        Get
            Return _ID
        End Get
    End Property

    Public ReadOnly Property MailboxDN As String
        Get
            Return _MailboxDN
        End Get
    End Property

    Public ReadOnly Property MailboxServerDN As String
        Get
            Return _MailboxServerDN
        End Get
    End Property

    Public Property MailboxServerName As String
        Get
            Return _MailboxServerName
        End Get
        Set(ByVal value As String)
            _MailboxServerName = value
        End Set
    End Property

    Public Property ROHSettings As Mapi.Net.Profiles.OutlookAnywereSettings
        Get
            Return _ROHSettings
        End Get
        Set(ByVal value As Mapi.Net.Profiles.OutlookAnywereSettings)
            _ROHSettings = value
        End Set
    End Property

    Public Property SMTP As String
        Get
            Return _SMTP
        End Get
        Set(ByVal value As String)
            _SMTP = value
        End Set
    End Property

    Public Property UseROH As Boolean
        Get
            Return _UseROH
        End Get
        Set(ByVal value As Boolean)
            _UseROH = value
        End Set
    End Property

    ''' <summary>
    ''' Both DNs are required; a Nothing MailboxServerDN fails at EndsWith with a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal MailboxServerDN As String, ByVal MailboxDN As String)
        ' The suffix test ignores case, so a DN that already ends in any casing of the suffix is
        ' not suffixed twice. For example "/o=Org/ou=Site/cn=Configuration/cn=Servers/cn=EX01"
        ' becomes ".../cn=Servers/cn=EX01/cn=Microsoft Private MDB", from which the regex below
        ' takes "EX01".
        If Not MailboxServerDN.EndsWith("/cn=Microsoft Private MDB", StringComparison.OrdinalIgnoreCase) Then _
            MailboxServerDN &= "/cn=Microsoft Private MDB"
        _MailboxDN = MailboxDN
        _MailboxServerDN = MailboxServerDN
        ' A new Guid per instance, so two Mailbox objects built from the same DNs still have
        ' different IDs.
        _ID = Guid.NewGuid()
        ' Takes everything after "cn=servers/cn=" in the suffixed DN, up to the private store
        ' suffix. With no match, MailboxServerName stays Nothing.
        Dim M As Match = Regex.Match(MailboxServerDN, "(?<=cn=servers/cn=).+(?=/cn=Microsoft Private MDB$)", RegexOptions.IgnoreCase)
        If M.Success Then MailboxServerName = M.Value
    End Sub

    ''' <summary>
    ''' Settings must be valid Base64 or Convert.FromBase64String throws a FormatException. The
    ''' decoded bytes are read with Encoding.Default, the system ANSI code page, then split on "|".
    ''' For example, decoded text "proxyserver=host1|usessl=True" sets ServerName to "host1" and
    ''' UseSslOnly to True.
    ''' </summary>
    Public Sub SetROHFromSettings(ByVal Settings As String)
        Dim values() As String = Encoding.Default.GetString(Convert.FromBase64String(Settings)).Split("|"c)
        Dim ROH As New Mapi.Net.Profiles.OutlookAnywereSettings
        ' Flags is set to ROH_CONFIGURED before any pair is read, so the result is marked
        ' configured even if the string holds no known keys.
        ROH.Flags = Flags.PR_ROH_FLAGS.ROH_CONFIGURED
        For Each value As String In values
            ' The value is everything after the first "=", so a value may itself contain "=".
            ' Every piece must contain an "=": without one, IndexOf returns -1 and the Substring
            ' on the next line throws ArgumentOutOfRangeException.
            Dim val = value.Substring(value.IndexOf("=") + 1)
            ' Keys are lower-cased before matching, so their case does not matter. Unknown keys
            ' match no case and are skipped.
            Select Case value.Substring(0, value.IndexOf("=")).ToLower
                Case "proxyserver" : ROH.ServerName = val
                ' Boolean.Parse accepts only "True" or "False" in any case and throws a
                ' FormatException otherwise, which aborts the whole call before ROHSettings is
                ' assigned.
                Case "usessl" : ROH.UseSslOnly = Boolean.Parse(val)
                Case "useprincipalname" : ROH.MutuallyAuthenticate = Boolean.Parse(val)
                Case "principalname" : ROH.CertificatePrincipalName = val
                Case "usehttpfast" : ROH.HttpFirstOnFast = Boolean.Parse(val)
                Case "usehttpslow" : ROH.HttpFirstOnSlow = Boolean.Parse(val)
                ' The mode is compared upper-cased; any value other than NTLM or NEGOTIATE,
                ' including an empty one, falls back to basic authentication.
                Case "authmode"
                    If val.ToUpper = "NTLM" Then
                        ROH.AuthenticationType = Flags.PR_ROH_PROXY_AUTH_SCHEME.ROH_AUTH_NTLM
                    ElseIf val.ToUpper = "NEGOTIATE" Then
                        ROH.AuthenticationType = Flags.PR_ROH_PROXY_AUTH_SCHEME.ROH_AUTH_NEGOTIATE
                    Else
                        ROH.AuthenticationType = Flags.PR_ROH_PROXY_AUTH_SCHEME.ROH_AUTH_BASIC
                    End If
                ' Username and password entries match cases that set nothing, so they leave ROH
                ' unchanged.
                Case "username"
                Case "password"
            End Select
        Next
        ' This runs after the loop, so the order of keys does not matter. For example,
        ' "useprincipalname=true" with no "principalname" entry still ends with
        ' MutuallyAuthenticate False.
        If String.IsNullOrEmpty(ROH.CertificatePrincipalName) Then ROH.MutuallyAuthenticate = False
        ' The whole object is replaced through the property setter; UseROH is not touched here and
        ' must be set separately.
        ROHSettings = ROH
    End Sub

    Private disposed As Boolean = False

    ''' <summary>
    ''' Standard dispose pattern: the disposing branch releases nothing in this class, and disposed
    ''' is set on every call, so repeated calls are harmless.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                ' Dispose managed resources.
            End If

        End If
        Me.disposed = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

' Configures RPC-over-HTTP connection settings for the source and target sides, and exposes
' readiness checks and read-only views over migration state held in other members of
' MailboxMigration. The source and target setters are built the same way; each builds a fresh
' OutlookAnywereSettings object and stores it in sourceROH or targetROH, replacing anything set
' earlier. The base64 overloads take a pipe-separated key=value string. Two methods keep Send As
' and Full Access permission data as base64 strings in a two-slot array property on the target's
' IPM subtree folder, each keeping the other's slot. TargetMailboxReady proves write access by
' creating and removing a scratch folder and message.
#If NODISTRIBUTION = "" Then

Imports System.Text

Partial Public Class MailboxMigration

    ''' <summary>
    ''' Sets the ROH settings for the connection to the source exchange server
    ''' </summary>
    ''' <param name="Enabled">Enables ROH (almost always true)</param>
    ''' <param name="ProxyServer">Exchange Server to connect to, without https, ie: exch01.domain.com</param>
    ''' <param name="UseSSL">Enables SSL when connecting to the server</param>
    ''' <param name="HTTPFast">Enables HTTP Fast (always true)</param>
    ''' <param name="HTTPSlow">Enables HTTP Slow (always true)</param>
    ''' <param name="AuthMode">Authentication style (always basic to work)</param>
    ''' <remarks></remarks>
    Public Sub SetSourceROHSettings(Enabled As Boolean, ProxyServer As String, UseSSL As Boolean, HTTPFast As Boolean, HTTPSlow As Boolean, AuthMode As ROHAuthMode)
        ' This overload always sets ENABLED, BASIC_CONNECTION and MOH_CONNECTION whatever HTTPFast
        ' and HTTPSlow are; SSL is added below.
        sourceROH = New Mapi.Net.Profiles.OutlookAnywereSettings()
        sourceROH.Flags = Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_ENABLED Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_BASIC_CONNECTION Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_MOH_CONNECTION
        ' AuthMode is converted by its numeric value, so ROHAuthMode members must line up with the
        ' MAPI auth-scheme values.
        sourceROH.AuthenticationType = CType(AuthMode, Mapi.NET.Flags.PR_ROH_PROXY_AUTH_SCHEME)
        If ProxyServer IsNot Nothing AndAlso ProxyServer.Length > 0 Then
            ' A value with the "msstd:" prefix (any case) keeps the full text as the principal
            ' name and drops the first six characters for the server name, e.g. "msstd:server01"
            ' gives server "server01".
            If ProxyServer.StartsWith("msstd:", StringComparison.OrdinalIgnoreCase) Then
                'we have a "declared SPN"
                sourceROH.UseCertificatePrincipalName = True
                sourceROH.CertificatePrincipalName = ProxyServer
                ProxyServer = ProxyServer.Substring(6)
            End If
        Else
            ' A null or empty server turns principal-name use off and stores that null or empty
            ' value as ServerName.
            sourceROH.UseCertificatePrincipalName = False
        End If
        sourceROH.ServerName = ProxyServer
        If UseSSL Then
            sourceROH.Flags = sourceROH.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_PROXY_SSL
        End If
    End Sub

    Public Sub SetSourceROHSettings(Enabled As Boolean, ProxyServer As String, ProxyServerPrincipalName As String, UseSSL As Boolean, HTTPFast As Boolean, HTTPSlow As Boolean, AuthMode As ROHAuthMode)
        sourceROH = New Mapi.Net.Profiles.OutlookAnywereSettings()
        ' Unlike the six-argument overload, this one starts from ENABLED alone and adds the two
        ' connection flags only when HTTPFast or HTTPSlow asks for them.
        sourceROH.Flags = Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_ENABLED
        If HTTPFast Then
            sourceROH.Flags = sourceROH.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_BASIC_CONNECTION
        End If
        If HTTPSlow Then
            sourceROH.Flags = sourceROH.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_MOH_CONNECTION
        End If
        sourceROH.AuthenticationType = CType(AuthMode, Mapi.NET.Flags.PR_ROH_PROXY_AUTH_SCHEME)
        If ProxyServer IsNot Nothing AndAlso ProxyServer.Length > 0 Then
            If ProxyServer.StartsWith("msstd:", StringComparison.OrdinalIgnoreCase) Then
                'we have a "declared SPN"
                sourceROH.UseCertificatePrincipalName = True
                sourceROH.CertificatePrincipalName = ProxyServer
                ProxyServer = ProxyServer.Substring(6)
            End If
        Else
            sourceROH.UseCertificatePrincipalName = False
        End If
        sourceROH.ServerName = ProxyServer
        If UseSSL Then
            sourceROH.Flags = sourceROH.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_PROXY_SSL
        End If
    End Sub

    ''' <summary>
    ''' Expects base64 text which, decoded with the system default encoding, looks like
    ''' "proxyserver=srv|usessl=true|authmode=ntlm". Keys are matched without regard to case;
    ''' unlisted keys are ignored.
    ''' </summary>
    Public Sub SetSourceROHSettings(base64stringSettings As String)
        Dim items() As String = System.Text.Encoding.Default.GetString(Convert.FromBase64String(base64stringSettings)).Split("|"c)
        Dim roh As New Mapi.Net.Profiles.OutlookAnywereSettings()
        roh.Flags = Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_ENABLED
        For Each i In items
            ' The value is everything after the first "=", so a value may itself contain "="
            ' characters.
            Dim value As String = i.Substring(i.IndexOf("=") + 1)
            Select Case i.Substring(0, i.IndexOf("=")).ToLower()
                Case "proxyserver" : roh.ServerName = value
                ' Boolean.Parse accepts only "true" or "false" in any case and throws on anything
                ' else; a throw leaves the existing sourceROH unchanged, because it is assigned
                ' only after the loop.
                Case "usessl" : If Boolean.Parse(value) Then roh.Flags = roh.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_PROXY_SSL
                Case "useprincipalname" : If Boolean.Parse(value) Then roh.Flags = roh.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_PROXY_USE_CERTIFICATE_PRINCIPAL_NAME
                Case "principalname" : roh.CertificatePrincipalName = value
                Case "usehttpfast" : If Boolean.Parse(value) Then roh.Flags = roh.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_BASIC_CONNECTION
                Case "usehttpslow" : If Boolean.Parse(value) Then roh.Flags = roh.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_MOH_CONNECTION
                ' Only "NTLM" in any case picks NTLM; every other value, including an empty one,
                ' falls back to BASIC.
                Case "authmode" : If value.ToUpper() = "NTLM" Then roh.AuthenticationType = Mapi.NET.Flags.PR_ROH_PROXY_AUTH_SCHEME.NTLM Else roh.AuthenticationType = Mapi.NET.Flags.PR_ROH_PROXY_AUTH_SCHEME.BASIC
                ' Username and password entries are accepted but not applied to the settings.
                Case "username"
                Case "password"
            End Select
        Next
        ' Assigned once, after every entry parsed, so callers never see half-built settings.
        sourceROH = roh
    End Sub

    ''' <summary>
    ''' Slot 1 of the two-string property holds the Full Access data and slot 0 the Send As data.
    ''' When the property already exists, slot 0 is carried over so the Send As cache survives. The
    ''' method returns True whenever it completes; a failure surfaces as an exception instead.
    ''' </summary>
    Public Function SetTargetMailboxFullAccessPermissionsCache(FMAData() As Byte) As Boolean
        Using tFolder = targetStore.GetIPMSubtreeFolder()
            Dim b64s = tFolder.AnsiArrayProp(&H100101E)
            If b64s Is Nothing OrElse b64s.Length = 0 Then
                ' With no existing value, slot 0 is written as an empty string, keeping the array
                ' two long.
                tFolder.AnsiArrayProp(&H100101E) = {"", Convert.ToBase64String(FMAData)}
            Else
                Dim newItems() As String = {"", ""}
                ' Reading b64s(0) is safe here because the branch runs only when the array has at
                ' least one element.
                newItems(0) = b64s(0)
                newItems(1) = Convert.ToBase64String(FMAData)
                tFolder.AnsiArrayProp(&H100101E) = newItems
            End If
            tFolder.SaveChanges()
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Mirror of the Full Access setter: writes slot 0 and keeps slot 1.
    ''' </summary>
    Public Function SetTargetMailboxSendAsPermissionsCache(SendAsData() As Byte) As Boolean
        Using tFolder = targetStore.GetIPMSubtreeFolder()
            Dim b64s = tFolder.AnsiArrayProp(&H100101E)
            If b64s Is Nothing OrElse b64s.Length = 0 Then
                tFolder.AnsiArrayProp(&H100101E) = {Convert.ToBase64String(SendAsData), ""}
            Else
                Dim newItems() As String = {"", ""}
                newItems(0) = Convert.ToBase64String(SendAsData)
                ' An existing one-element array has no slot 1 to keep, so that slot stays an empty
                ' string.
                If b64s.Length > 1 Then
                    newItems(1) = b64s(1)
                End If
                tFolder.AnsiArrayProp(&H100101E) = newItems
            End If
            tFolder.SaveChanges()
        End Using
        Return True
    End Function


    ''' <summary>
    ''' Target-side twin of the six-argument source overload: fixed connection flags, "msstd:"
    ''' handling, and an optional SSL flag.
    ''' </summary>
    Public Sub SetTargetROHSettings(Enabled As Boolean, ProxyServer As String, UseSSL As Boolean, HTTPFast As Boolean, HTTPSlow As Boolean, AuthMode As ROHAuthMode)
        targetROH = New Mapi.Net.Profiles.OutlookAnywereSettings()
        targetROH.Flags = Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_ENABLED Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_BASIC_CONNECTION Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_MOH_CONNECTION
        targetROH.AuthenticationType = CType(AuthMode, Mapi.NET.Flags.PR_ROH_PROXY_AUTH_SCHEME)
        If ProxyServer IsNot Nothing AndAlso ProxyServer.Length > 0 Then
            If ProxyServer.StartsWith("msstd:", StringComparison.OrdinalIgnoreCase) Then
                'we have a "declared SPN"
                targetROH.UseCertificatePrincipalName = True
                targetROH.CertificatePrincipalName = ProxyServer
                ProxyServer = ProxyServer.Substring(6)
            End If
        Else
            targetROH.UseCertificatePrincipalName = False
        End If
        targetROH.ServerName = ProxyServer
        If UseSSL Then
            targetROH.Flags = targetROH.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_PROXY_SSL
        End If
    End Sub

    ''' <summary>
    ''' Target-side twin of the seven-argument source overload: connection flags follow HTTPFast and
    ''' HTTPSlow.
    ''' </summary>
    Public Sub SetTargetROHSettings(Enabled As Boolean, ProxyServer As String, ProxyServerPrincipalName As String, UseSSL As Boolean, HTTPFast As Boolean, HTTPSlow As Boolean, AuthMode As ROHAuthMode)
        targetROH = New Mapi.Net.Profiles.OutlookAnywereSettings()
        targetROH.Flags = Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_ENABLED
        If HTTPFast Then
            targetROH.Flags = targetROH.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_BASIC_CONNECTION
        End If
        If HTTPSlow Then
            targetROH.Flags = targetROH.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_MOH_CONNECTION
        End If
        targetROH.AuthenticationType = CType(AuthMode, Mapi.NET.Flags.PR_ROH_PROXY_AUTH_SCHEME)
        If ProxyServer IsNot Nothing AndAlso ProxyServer.Length > 0 Then
            If ProxyServer.StartsWith("msstd:", StringComparison.OrdinalIgnoreCase) Then
                'we have a "declared SPN"
                targetROH.UseCertificatePrincipalName = True
                targetROH.CertificatePrincipalName = ProxyServer
                ProxyServer = ProxyServer.Substring(6)
            End If
        Else
            targetROH.UseCertificatePrincipalName = False
        End If
        targetROH.ServerName = ProxyServer
        If UseSSL Then
            targetROH.Flags = targetROH.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_PROXY_SSL
        End If
    End Sub

    ''' <summary>
    ''' Same key=value parsing as the source overload, assigned to targetROH only after every entry
    ''' has parsed.
    ''' </summary>
    Public Sub SetTargetROHSettings(base64stringSettings As String)
        Dim items() As String = System.Text.Encoding.Default.GetString(Convert.FromBase64String(base64stringSettings)).Split("|"c)
        Dim roh As New Mapi.Net.Profiles.OutlookAnywereSettings()
        roh.Flags = Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_ENABLED
        For Each i In items
            Dim value As String = i.Substring(i.IndexOf("=") + 1)
            Select Case i.Substring(0, i.IndexOf("=")).ToLower()
                Case "proxyserver" : roh.ServerName = value
                Case "usessl" : If Boolean.Parse(value) Then roh.Flags = roh.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_PROXY_SSL
                Case "useprincipalname" : If Boolean.Parse(value) Then roh.Flags = roh.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_PROXY_USE_CERTIFICATE_PRINCIPAL_NAME
                Case "principalname" : roh.CertificatePrincipalName = value
                Case "usehttpfast" : If Boolean.Parse(value) Then roh.Flags = roh.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_BASIC_CONNECTION
                Case "usehttpslow" : If Boolean.Parse(value) Then roh.Flags = roh.Flags Or Mapi.NET.Flags.PR_ROH_FLAGS.CONNECT_FLAGS_MOH_CONNECTION
                Case "authmode" : If value.ToUpper() = "NTLM" Then roh.AuthenticationType = Mapi.NET.Flags.PR_ROH_PROXY_AUTH_SCHEME.NTLM Else roh.AuthenticationType = Mapi.NET.Flags.PR_ROH_PROXY_AUTH_SCHEME.BASIC
                Case "username"
                Case "password"
            End Select
        Next
        targetROH = roh
    End Sub

    Public Function SourceMailboxReady(MailboxToCheck As Mailbox) As OperationResult
        ' Fails fast with a NotLoggedOnException-wrapped result, so no store is opened until logon
        ' has happened.
        If Not loggedOn Then
            Return New OperationResult(False, "MailboxReady", "Cannot check mailbox until MAPI has been logged on", New NotLoggedOnException("Not Logged On To MAPI"))
        End If
        Dim SourceMailboxStore As Mapi.NET.Store = Nothing
        ' The result of GetMailboxStore is the answer; the opened store is only needed to prove
        ' access and is released straight away.
        Dim results As OperationResult = GetMailboxStore(sourceSession, MailboxToCheck, SourceMailboxStore, True)

        If SourceMailboxStore IsNot Nothing Then SourceMailboxStore.Dispose()
        Return results
    End Function

    ''' <summary>
    ''' Each nested Try maps a failure to the stage it happened in (OpenStore, GetRootFolder,
    ''' CreateSubFolder, CreateNewMessage, SetProperty, SaveChanges), because an exception is caught
    ''' by the nearest enclosing Catch. Returns from inside the Using blocks still dispose the
    ''' objects opened so far.
    ''' </summary>
    Public Function TargetMailboxReady(MailboxToCheck As Mailbox, ExchangeServer As String, ExchangeServerDN As String, SysMbxDN As String,
                                       Optional inlineCreds As System.Net.NetworkCredential = Nothing) As OperationResult

        Dim TargetMailboxStore As Mapi.NET.Store = Nothing
        Try
            Try
                ' Passes Not TargetIsOffice365 as the last argument; its return value is not
                ' checked here, so failures appear only through exceptions or a later step.
                GetMailboxStore(targetSession, MailboxToCheck, TargetMailboxStore, Not TargetIsOffice365)

                Using TargetMailboxStore
                    Try
                        Using tfolder = TargetMailboxStore.GetIPMSubtreeFolder()
                            Try
                                ' A GUID folder name keeps the scratch folder from clashing with
                                ' an existing folder.
                                Using newFolder = tfolder.NewFolder(System.Guid.NewGuid().ToString(), Mapi.NET.Flags.CreateFolderFlags.CreateFolderMapiDeferredErrors, "IPF.Note")
                                    Try
                                        ' A Boolean property is set on the scratch folder before
                                        ' the test message is made.
                                        newFolder.BooleanProp(&H10F4000B) = True
                                        Dim testEID As Mapi.NET.EntryID = Nothing
                                        Using test = newFolder.NewItem()
                                            Try
                                                ' The test message gets the "IPM.Note" class string
                                                ' before saving.
                                                test.StringProp(&H1A001E) = "IPM.Note"
                                                Try
                                                    test.SaveChanges()
                                                    ' The entry ID exists only after a successful save,
                                                    ' so it is captured here for the delete below.
                                                    testEID = test.EntryID
                                                Catch ex As Exception
                                                    Return New OperationResult(False, "SaveChanges", "Could not save the changes to the new message", ex)
                                                End Try
                                            Catch ex As Exception
                                                Return New OperationResult(False, "SetProperty", "Could not set a property on the new message", ex)
                                            End Try
                                        End Using
                                        Try
                                            ' Cleanup errors are ignored: the check already proved
                                            ' a message could be saved.
                                            newFolder.DeleteItem(testEID)
                                        Catch ex As Exception
                                            'Ignore the error here
                                        End Try
                                    Catch ex As Exception
                                        Return New OperationResult(False, "CreateNewMessage", "Could not create a message in the new folder", ex)
                                    End Try
                                    Try
                                        ' A recursive delete with messages and subfolders removes
                                        ' the scratch folder even if the message delete failed.
                                        tfolder.DeleteFolder(newFolder.EntryID, Mapi.NET.Flags.DeleteFolderFlags.Recursive Or Mapi.NET.Flags.DeleteFolderFlags.DeleteMessages Or Mapi.NET.Flags.DeleteFolderFlags.DeleteSubFolders)
                                    Catch ex As Exception
                                        'Ignore the error here
                                    End Try
                                End Using
                            Catch ex As Exception
                                Return New OperationResult(False, "CreateSubFolder", "Could not create a folder in the store", ex)
                            End Try
                        End Using
                    Catch ex As Exception
                        Return New OperationResult(False, "GetRootFolder", "Could not open the root folder of the store", ex)
                    End Try
                End Using
            Catch ex As Exception
                Return New OperationResult(False, "OpenStore", "Could not open the mailbox store", ex)
            End Try
        Catch ex As Exception
            Return New OperationResult(False, "CreateSession", "Failed to create a MAPI session for the mailbox", ex)
        End Try
        ' Reached only when every stage succeeded without returning early.
        Return New OperationResult(True, "TargetMailboxReady", "Target Mailbox is ready for migration", Nothing)

    End Function

    Public ReadOnly Property DelegateDetails As List(Of DelegateDetailRecord)
        Get
            ' Builds a new list on each call, so changes to it do not reach the underlying
            ' dictionary.
            Return _delegateDetail.Values.ToList()
        End Get
    End Property

    ''' <summary>
    ''' Reads True exactly while a DnsShim instance is held.
    ''' </summary>
    Public Property DNSHijackEnabled As Boolean
        Get
            Return _DNSHijacker IsNot Nothing
        End Get
        Set(value As Boolean)
            If value = True Then
                ' Setting True again while already on keeps the existing shim and does not make a
                ' second one.
                If _DNSHijacker Is Nothing Then
                    _DNSHijacker = New DnsShim
                    _DNSHijacker.Enabled = True
                End If
            Else
                If _DNSHijacker IsNot Nothing Then
                    ' The shim is disabled before the reference is dropped.
                    _DNSHijacker.Enabled = False
                    _DNSHijacker = Nothing
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property DNSHijacker As DnsShim
        Get
            Return _DNSHijacker
        End Get
    End Property

    Public ReadOnly Property DoAssociatedMessageCopy As Boolean
        Get
            Return _doAssociatedMessageCopy
        End Get
    End Property

    Public ReadOnly Property DoMessageCopy As Boolean
        Get
            Return _doMessageCopy
        End Get
    End Property

    Public ReadOnly Property HasDelegates As Boolean
        Get
            Return _hasDelegates
        End Get
    End Property

    Public ReadOnly Property SourceMailbox As Mailbox
        Get
            Return _sourceMailbox
        End Get
    End Property

    Public ReadOnly Property SourceMailboxServernameFromEntryID As String
        Get
            ' Returns an empty string when no source entry ID is known.
            If SourceMailboxEntryID Is Nothing Then
                Return ""
            End If
            ' Reads the short server name through the PublicStoreEntryID view of the entry ID.
            Return CType(SourceMailboxEntryID, Mapi.NET.EIDs.PublicStoreEntryID).ServerShortName
        End Get
    End Property

    Public ReadOnly Property SourceMailboxX500FromEntryID As String
        Get
            If SourceMailboxEntryID Is Nothing Then
                Return ""
            End If
            Return SourceMailboxEntryID.MailboxX500
        End Get
    End Property

    Public ReadOnly Property TargetMailbox As Mailbox
        Get
            Return _targetMailbox
        End Get
    End Property

    Public ReadOnly Property TargetMailboxServernameFromEntryID As String
        Get
            If TargetMailboxEntryID Is Nothing Then
                Return ""
            End If
            Return CType(TargetMailboxEntryID, Mapi.NET.EIDs.PublicStoreEntryID).ServerShortName
        End Get
    End Property

    ''' <summary>
    ''' Builds a server X500 path from the mailbox's X500 path. Everything before "/cn=Recip" (any
    ''' case) is kept and "/cn=configuration/cn=servers/cn=" plus the short server name is appended,
    ''' e.g. "/o=Org/ou=Grp/cn=Recipients/cn=user" with server "EX1" gives
    ''' "/o=Org/ou=Grp/cn=configuration/cn=servers/cn=EX1".
    ''' </summary>
    Public ReadOnly Property TargetMailboxServerX500FromEntryID As String
        Get
            If TargetMailboxEntryID Is Nothing Then
                Return ""
            End If
            Dim serverName = CType(TargetMailboxEntryID, Mapi.NET.EIDs.PublicStoreEntryID).ServerShortName
            Return TargetMailboxEntryID.MailboxX500.Substring(0, TargetMailboxEntryID.MailboxX500.IndexOf("/cn=Recip", StringComparison.OrdinalIgnoreCase)) & String.Format("/cn=configuration/cn=servers/cn={0}", CType(TargetMailboxEntryID, Mapi.NET.EIDs.PublicStoreEntryID).ServerShortName)
        End Get
    End Property

    Public ReadOnly Property TargetMailboxX500FromEntryID As String
        Get
            If TargetMailboxEntryID Is Nothing Then
                Return ""
            End If
            Return TargetMailboxEntryID.MailboxX500
        End Get
    End Property

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the disposing path, then tells the GC to skip finalization, since cleanup has
        ' already happened.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class

#End If

Imports System.Collections.Generic
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.IO
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.HelperClass
Imports Microsoft.VisualBasic
Imports System.DirectoryServices
Imports Mapi.NET
Imports Mapi.NET.Utils
Imports System.Threading
Imports Mapi.NET.AutoDiscoverUtils
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.CommonClasses.LDAP.Common

''' <summary>
''' Holds one MAPI profile, one session and the mailbox store currently open, and uses them to
''' re-apply permissions that a migration cached in a target mailbox. These are folder permissions
''' from the delegate cache or from a SOAP-serialized list, plus full-access and send-as records
''' kept as base64 blobs on the IPM subtree. A logon must succeed before any Resolve method runs:
''' either Logon, or a CreateProfile method followed by LogonMailbox. Progress goes out through
''' StatusEvent and failures through OperationException, and either handler can set the shared
''' cancelOperations flag to skip later steps.
''' </summary>
Public Class DelegateMigration
    Implements IDisposable

    ''' <summary>
    ''' Raised synchronously by RaiseErrorEvent, and only for a failed OperationResult. The handler
    ''' receives the cancelOperations field by reference, so setting CancelOperation to True makes
    ''' every later cancellation check on this instance skip its step.
    ''' </summary>
    Public Event OperationException(ByVal Result As OperationResult, ByRef CancelOperation As Boolean)
    ''' <summary>
    ''' Raised in two ways. DoStatusEvent fires it on a thread-pool thread through BeginInvoke.
    ''' ResolveDelegatesOnFolder_MapiOnly and RestoreDelegatesOnFolder raise it directly on the
    ''' caller's thread with EventData set to Nothing. Handlers must accept both a null EventData
    ''' and calls from other threads.
    ''' </summary>
    Event StatusEvent(ByVal EventType As EventTypes, ByVal EventMessage As String, ByVal EventData As Hashtable, ByRef CancelFurtherOperations As Boolean)

    ''' <summary>
    ''' LDAP filters filled in with String.Format. Each one matches a user with a homemdb value, a
    ''' user whose msExchRecipientTypeDetails equals the listed value, or any group. It also
    ''' requires a proxyAddresses entry of the form x500:{0}, NTSID:{0} or NTUSER:{0}. The value put
    ''' into the placeholder must already be LDAP-escaped; callers do this with EscapeFilterValue or
    ''' by writing a backslash as \5c.
    ''' </summary>
    Private Const ADSearchFilterForDelegates As String = "(&(|(&(objectcategory=user)(homemdb=*))(&(objectcategory=user)(msExchRecipientTypeDetails=32768))(objectcategory=group))(proxyaddresses=x500:{0}))", _
                                                     ADSearchFilderForDelegatesBySid As String = "(&(|(&(objectcategory=user)(homemdb=*))(&(objectcategory=user)(msExchRecipientTypeDetails=32768))(objectcategory=group))(proxyaddresses=NTSID:{0}))", _
                                                       ADSearchFilderForDelegatesByNtId As String = "(&(|(&(objectcategory=user)(homemdb=*))(&(objectcategory=user)(msExchRecipientTypeDetails=32768))(objectcategory=group))(proxyaddresses=NTUSER:{0}))"
    ''' <summary>
    ''' Created only in Logon, and only when a replacement address is given; it then maps the
    ''' RPC-over-HTTP proxy host name to that address.
    ''' </summary>
    Private DnsShim As DnsShim
    ''' <summary>
    ''' Set by Logon, CreateLegacyProfile or the autodiscover CreateProfile. It is read by
    ''' LogonMailbox, which also names its mutex after this profile.
    ''' </summary>
    Private profile As Profiles.Profile
    ''' <summary>
    ''' Created from profile and then logged on. Every store open and address-book lookup in this
    ''' class goes through it, and Dispose logs it off.
    ''' </summary>
    Private session As Mapi.NET.Session
    ''' <summary>
    ''' The mailbox currently being processed. Each Resolve method fills it through GetMailboxStore
    ''' and disposes it at the end of its Using block. Helpers that read this field, such as
    ''' EnumerateFolders and ResolveDelegatesOnFolder_MapiOnly, only work while one of those calls
    ''' is running.
    ''' </summary>
    Private store As Mapi.NET.Store
    ''' <summary>
    ''' Rebuilt for each mailbox from the open store. It holds the original delegate IDs cached per
    ''' folder entry ID together with their Restored flags, and SaveChanges writes those flags back.
    ''' </summary>
    Private DelegateCache As DelegateCacheManager
    ''' <summary>
    ''' Filled by GetIPMSubtree during ResolveDelegates and disposed by that method's Using block;
    ''' Dispose also tries to dispose it.
    ''' </summary>
    Private IPMSubTree As Mapi.NET.Folder
    Dim _exchangeServerDN As String
    Private mailboxOwnerEntryID As Mapi.NET.EIDs.AddressBookEntryID
    ''' <summary>
    ''' Set from the open store by each Resolve method; ResolveFolderDelegatesEx uses it to build
    ''' the per-mailbox log file name.
    ''' </summary>
    Private mailboxOwnerDisplayName As String
    Private threadedInstance As Boolean
    Private eventDataTable As Hashtable
    ''' <summary>
    ''' Shared cancellation flag. It is set only by event handlers, through the ByRef event
    ''' parameters, and nothing in this class resets it. Once it is set, every later Logon,
    ''' LogonMailbox or Resolve step on this instance stays skipped.
    ''' </summary>
    Private cancelOperations As Boolean
    Private _mailbox As Mailbox
    ''' <summary>
    ''' One row per directory object that matched a delegate lookup more than once, deduplicated by
    ''' windowsdn in AddAmbiguousDelegate; exposed through AmbiguousDelegates.
    ''' </summary>
    Private _ambiguousDelegates As DataTable
    Private profileKey As Microsoft.Win32.RegistryKey
    Private _adSearchRoot As System.DirectoryServices.DirectoryEntry
    ''' <summary>
    ''' Reset to zero at the start of each Resolve method. Each failed or unresolved folder,
    ''' full-access record or send-as record adds one, so a single folder can add several.
    ''' </summary>
    Private _foldersWithUnresolvedDelegates As Integer
    ''' <summary>
    ''' Recreated empty at the start of each Resolve method. It holds trimmed, lowercased lookup
    ''' values that had no directory match. A value is removed again when a later lookup for it
    ''' finds exactly one object.
    ''' </summary>
    Private _collUnresolvableDelegates As List(Of String)
    ''' <summary>
    ''' Supplied by the constructor and checked with List.Contains against trimmed, lowercased
    ''' values, so an entry only takes effect if it is stored in lower case. Excluded delegates are
    ''' dropped without being reported as unresolved.
    ''' </summary>
    Private _collExclusionDelegates As List(Of String)
    ''' <summary>
    ''' Shared by every GetResolvedDelegates call, both to read the serialized delegate list and to
    ''' write the still-unresolved entries back.
    ''' </summary>
    Private _soapFormatter As SoapFormatter
    ''' <summary>
    ''' Selects Office 365 handling. Full-access records are applied through _msProxy only when this
    ''' is True, and GetMailboxStore leaves out one open flag on the SMTP-based open when it is
    ''' True.
    ''' </summary>
    Public IsOffice365 As Boolean
    ''' <summary>
    ''' These tenant credentials are passed on every _msProxy.AddMailboxPermission and
    ''' AddSendAsPermission call.
    ''' </summary>
    Public MSOTenantUser As String
    Public MSOTenantPassword As String
    ''' <summary>
    ''' Supplied to the constructor. The full-access and send-as branches call it directly, so a
    ''' proxy instance must be present whenever those branches reach a call.
    ''' </summary>
    Private _msProxy As Ellerix.MSOL.PowershellProxyInstance
    ''' <summary>
    ''' When it has a value, ResolveFolderDelegatesEx2 builds its own Add-MailboxPermission command
    ''' with -AutoMapping set to that value. When it is Nothing, that method calls
    ''' _msProxy.AddMailboxPermission instead.
    ''' </summary>
    Public AutoMapping As Boolean?
    ''' <summary>
    ''' These three switches are read only by ResolveFolderDelegatesEx2. When one is False, that
    ''' method logs a skip message and leaves the matching data untouched.
    ''' </summary>
    Public ProcessFolderDelegates As Boolean = True
    Public ProcessFullAccess As Boolean = True
    Public ProcessSendAs As Boolean = True

    ''' <summary>
    ''' Input bundle for Logon. The target server name and the legacy DNs build the profile. The
    ''' RPC-over-HTTP fields are applied only when Is2013OrLater or IsOffice365 is True.
    ''' OutlookAnywhereHijackIP, when set, redirects the proxy host name through DnsShim.
    ''' </summary>
    Public Class MapiLogonInfo
        Public systemMailboxLegDN As String
        Public systemMailboxDE As System.DirectoryServices.DirectoryEntry
        Public targetExchangeServer As String
        Public targetExchangeServerLegDN As String
        Public OutlookAnywhereProxyServer As String
        Public OutlookAnywhereServerPrincipalName As String
        Public OutlookAnywhereAuthMode As MailboxMigration.ROHAuthMode
        Public OutlookAnywhereUseSSL As Boolean
        Public Is2013OrLater As Boolean
        Public Is2019 As Boolean
        Public Is2010 As Boolean
        Public OutlookAnywhereHijackIP As System.Net.IPAddress
        Public IsOffice365 As Boolean
        Public Office365TenantUser As String
        Public Office365TenantPassword As String
        Public MapiCreds As System.Net.NetworkCredential

        ''' <summary>
        ''' Only the three values every logon needs are required here; the caller sets the remaining
        ''' public fields directly.
        ''' </summary>
        Public Sub New(systemMailboxLegDN As String, targetExchangeServer As String, targetExchangeServerLegDN As String)
            Me.systemMailboxLegDN = systemMailboxLegDN
            Me.targetExchangeServer = targetExchangeServer
            Me.targetExchangeServerLegDN = targetExchangeServerLegDN
        End Sub
    End Class

    ''' <summary>
    ''' Prepares an instance without opening anything; a logon must follow. collExclusions is kept
    ''' by reference and must not be Nothing, because the delegate lookups call Contains on it.
    ''' </summary>
    Public Sub New(ExchangeServerDN As String, collExclusions As List(Of String), Optional CalledFromOtherThanMainThread As Boolean = False, Optional ByVal Office365Proxy As Ellerix.MSOL.PowershellProxyInstance = Nothing)
        _exchangeServerDN = ExchangeServerDN
        threadedInstance = CalledFromOtherThanMainThread
        eventDataTable = System.Collections.Specialized.CollectionsUtil.CreateCaseInsensitiveHashtable()
        dStatusEventDelegate = New StatusEventDelegate(AddressOf StatusEventDelegateHandler)
        ' SetMaxThreads changes the thread-pool limits of the whole process, not just this
        ' instance, and the asynchronous status events from DoStatusEvent run on that pool.
        System.Threading.ThreadPool.SetMaxThreads(25, 4)
        _collExclusionDelegates = collExclusions
        ' The Binder maps the type names found in each SOAP payload to types while Deserialize
        ' runs in GetResolvedDelegates.
        _soapFormatter = New SoapFormatter() With {.Binder = New ExpectedTypesBinder}
        ' The column order here must match the ItemArray order written by AddAmbiguousDelegate:
        ' Windows DN, legacy Exchange DN, searched value, rights.
        _ambiguousDelegates = New DataTable("ambiguousDelegates")
        _ambiguousDelegates.Columns.Add("windowsdn", GetType(String))
        _ambiguousDelegates.Columns.Add("legacyexchangden", GetType(String))
        _ambiguousDelegates.Columns.Add("x500searchedfor", GetType(String))
        _ambiguousDelegates.Columns.Add("delegaterights", GetType(String))
        _msProxy = Office365Proxy
    End Sub

    ''' <summary>
    ''' Values passed as the first StatusEvent argument, so handlers can tell progress stages,
    ''' ambiguous delegates and exceptions apart.
    ''' </summary>
    Public Enum EventTypes
        Initialized
        ProfileCreated
        ExchangeLoggedOn
        MailboxConnected
        ChangedFolder
        SessionCreated
        ProcessingDelegate
        AmbiguousDelegate
        [Exception]
    End Enum

    ''' <summary>
    ''' Has the same signature as StatusEventDelegateHandler, so status events can be dispatched
    ''' with BeginInvoke without making the caller wait.
    ''' </summary>
    Private Delegate Sub StatusEventDelegate(ByVal EventType As EventTypes, ByVal EventMessage As String, ByVal EventData As Hashtable)
    Private dStatusEventDelegate As StatusEventDelegate
    ''' <summary>
    ''' Copies the given entries into eventDataTable, a case-insensitive Hashtable, and then raises
    ''' StatusEvent asynchronously. The same table instance is handed to every event, and
    ''' cancellation reaches callers only through the cancelOperations field.
    ''' </summary>
    Private Sub DoStatusEvent(ByVal EventType As EventTypes, ByVal EventMessage As String, ByRef cancelOperation As Boolean, ByVal ParamArray EventData() As DictionaryEntry)
        'null out the existing event data table
        eventDataTable.Clear()

        'loop over the event data and insert into the event data table
        For Each data As DictionaryEntry In EventData
            ' Hashtable.Add throws on a repeated key, and keys are compared without case here. Two
            ' entries such as "FolderCount" and "foldercount" in one call therefore raise
            ' ArgumentException in the caller.
            eventDataTable.Add(data.Key, data.Value)
        Next

        ' BeginInvoke queues the handler on the thread pool and returns at once. EndInvoke is
        ' never called, so an exception thrown in a StatusEvent handler does not reach this
        ' caller.
        dStatusEventDelegate.BeginInvoke(EventType, EventMessage, eventDataTable, Nothing, Nothing)
    End Sub

    Private Sub StatusEventDelegateHandler(ByVal EventType As EventTypes, ByVal EventMessage As String, ByVal EventData As Hashtable)
        ' Passing the cancelOperations field as the ByRef argument means a subscriber that sets
        ' CancelFurtherOperations changes the field itself.
        RaiseEvent StatusEvent(EventType, EventMessage, EventData, cancelOperations)
    End Sub

    ''' <summary>
    ''' SessionLogon sets this to True on success, and Logon reassigns it from its final result.
    ''' Every Resolve method and MailboxReady refuse to work while it is False.
    ''' </summary>
    Private loggedOn As Boolean = False
    ''' <summary>
    ''' Builds or reuses a profile for the system mailbox under a named mutex, then creates a
    ''' session and logs on. A status event is sent after each step only if that step succeeded. A
    ''' cancellation seen between steps returns a canceled result. The function returns only the
    ''' OperationResult of the last step it ran.
    ''' </summary>
    Public Function Logon(ByVal LogonInfo As MapiLogonInfo, Optional ByVal InlineCreds As System.Net.NetworkCredential = Nothing) As OperationResult
        Dim opResult As OperationResult = Nothing

        ' Initializes the MAPI wrapper before any profile call is made.
        Mapi.NET.Utils.Utils.Initialize(True, False)

        'do the profile create
        Using SMutex As New EllerixMutex("Ellerix.Migration.TargetProfile.Create")
            ' The profile name combines a server label with a hash of the system mailbox DN. When
            ' RPC-over-HTTP applies, it also includes the proxy host hash, the SSL choice and the
            ' auth mode. Changing any of these gives a new name, so a fresh profile is built
            ' instead of one created with other settings being reused.
            Dim sb As New System.Text.StringBuilder
            sb.Append("PS: ")
            If LogonInfo.targetExchangeServer.Contains(".") Then
                If LogonInfo.targetExchangeServer.Contains("@") Then
                    Dim domainLabel As String = LogonInfo.targetExchangeServer.Substring(LogonInfo.targetExchangeServer.IndexOf("@") + 1)
                    domainLabel = domainLabel.Substring(0, domainLabel.IndexOf("."))
                    sb.Append(domainLabel)
                Else
                    sb.Append(LogonInfo.targetExchangeServer.Substring(0, LogonInfo.targetExchangeServer.IndexOf(".")))
                End If
            Else
                sb.Append(LogonInfo.targetExchangeServer)
            End If
            ' Appends the hex form of String.GetHashCode of the lowercased DN, giving for example
            ' "PS: ex01/1A2B3C4D". Lowercasing makes DNs that differ only in case share one
            ' profile name.
            sb.Append("/").Append(LogonInfo.systemMailboxLegDN.ToLower.GetHashCode.ToString("X"))
            Dim Settings As Mapi.Net.Profiles.OutlookAnywereSettings = Nothing
            ' Only these two server kinds get RPC-over-HTTP settings. Otherwise Settings stays
            ' Nothing and CreateMailboxProfile receives no proxy configuration.
            If (LogonInfo.Is2013OrLater OrElse LogonInfo.IsOffice365) Then
                Settings = New Mapi.Net.Profiles.OutlookAnywereSettings
                ' The HTTP-first options and UseRpcOnHttp are always switched on. Only the proxy
                ' server, auth mode, SSL choice and principal name come from LogonInfo.
                Settings.HttpFirstOnFast = True
                Settings.HttpFirstOnSlow = True
                Settings.AuthenticationType = LogonInfo.OutlookAnywhereAuthMode
                Settings.ServerName = LogonInfo.OutlookAnywhereProxyServer
                Settings.UseRpcOnHttp = True
                Settings.UseSslOnly = LogonInfo.OutlookAnywhereUseSSL

                ' A non-empty principal name turns on mutual authentication and is stored with the
                ' "msstd:" prefix in front of it.
                If Not String.IsNullOrEmpty(LogonInfo.OutlookAnywhereServerPrincipalName) Then
                    Settings.MutuallyAuthenticate = True
                    Settings.CertificatePrincipalName = "msstd:" & LogonInfo.OutlookAnywhereServerPrincipalName
                End If

                ' The host-to-address mapping is added and enabled before the profile and session
                ' are created.
                If LogonInfo IsNot Nothing AndAlso LogonInfo.OutlookAnywhereHijackIP IsNot Nothing Then
                    DnsShim = New DnsShim()
                    DnsShim.Replacements.Add(LogonInfo.OutlookAnywhereProxyServer, LogonInfo.OutlookAnywhereHijackIP)
                    DnsShim.Enabled = True
                    'to avoid exceptions of not having a status delegate, assign to a no-op
                    AddHandler DnsShim.Status, Sub(msg) Exit Sub
                End If

                ' Example suffix: a proxy of "oa.corp.local" with SSL on and an auth value of 2
                ' gives "/OA/<hash of oa.corp.local>/SSL/0x2".
                sb.Append("/OA")
                sb.Append("/").Append(Settings.ServerName.ToLower.GetHashCode.ToString("X"))
                If Settings.UseSslOnly Then
                    sb.Append("/SSL")
                Else
                    sb.Append("/NoSSL")
                End If
                sb.Append("/0x").Append(CInt(Settings.AuthenticationType).ToString("X"))
            End If

            ' The list is always created, even when it stays empty, because CreateMailboxProfile
            ' calls ToArray on it.
            Dim props As New List(Of Mapi.NET.Wrappers.PropValue)
            If LogonInfo.IsOffice365 Then
                ' For Office 365 targets, six fixed tag/value pairs are passed to the profile's
                ' Exchange service; other targets get none.
                props.Add((CType(1711538179UI, Mapi.NET.Tags), 2))
                props.Add((CType(1711341571UI, Mapi.NET.Tags), 4))
                props.Add((CType(1711603715UI, Mapi.NET.Tags), 3))
                props.Add((CType(1711669251UI, Mapi.NET.Tags), 33024))
                props.Add((CType(1711865859UI, Mapi.NET.Tags), 12))
                props.Add((CType(1712914435UI, Mapi.NET.Tags), -2147422207))
            End If

            ' CreateMailboxProfile returns an existing profile of the same name unchanged, so the
            ' settings passed here only take effect when the name is new. RPC encryption is always
            ' requested.
            opResult = CreateMailboxProfile(sb.ToString, LogonInfo.targetExchangeServer, LogonInfo.targetExchangeServerLegDN, LogonInfo.systemMailboxLegDN, profile, Settings, True, props)

            ' A failed profile step is not returned here. Execution continues to CreateSession,
            ' which reports its own failure if profile is still Nothing.
            If opResult.Success Then
                DoStatusEvent(EventTypes.ProfileCreated, EventTypes.ProfileCreated.ToString & ": " & opResult.ResultMessage, cancelOperations, _
                              New DictionaryEntry("profilename", profile.Name))
            End If
        End Using

        'create the session
        If Not cancelOperations Then
            ' CreateSession writes the new session into the session field by reference. A failure
            ' goes to OperationException before the success check below.
            opResult = CreateSession(profile, session)
            RaiseErrorEvent(opResult)
        Else
            ' Returned only when a handler set cancelOperations during the profile step; the mutex
            ' was already released at the end of the Using block.
            Return New OperationResult(False, "Logon@CreateSession", "Operation was canceled.", Nothing)
        End If

        If opResult.Success Then
            DoStatusEvent(EventTypes.SessionCreated, EventTypes.SessionCreated.ToString & ": " & opResult.ResultMessage, cancelOperations)
        End If

        'logon
        If Not cancelOperations Then
            ' InlineCreds, when given, become the session's logon credentials inside SessionLogon.
            opResult = SessionLogon(session, False, InlineCreds)
            RaiseErrorEvent(opResult)
        Else
            Return New OperationResult(False, "Logon@SessionLogon", "Operation was canceled.", Nothing)
        End If

        If opResult.Success Then
            DoStatusEvent(EventTypes.ExchangeLoggedOn, EventTypes.ExchangeLoggedOn.ToString & ": " & opResult.ResultMessage, cancelOperations)
        End If

        ' SessionLogon already sets loggedOn on success. This line also sets it to False when the
        ' last step failed, so a failed Logon on a reused instance blocks the Resolve methods.
        loggedOn = opResult.Success

        Return opResult
    End Function

    ''' <summary>
    ''' Holds the failure count from the most recent Resolve call on this instance.
    ''' </summary>
    Public ReadOnly Property FoldersWithUnresolvedDelegates() As Integer
        Get
            Return _foldersWithUnresolvedDelegates
        End Get
    End Property

    ''' <summary>
    ''' For Exchange servers that have the MiniADS installed in the domain and do not have a LocalGroup Domain Controller configured, sendas and
    ''' fullaccess permissions may need to be resolved in a batch after all the mailboxes are done migrating.
    ''' </summary>
    Public Function ResolveFolderDelegatesEx2(ByVal mailbox As Mailbox, ByVal mailboxDE As DirectoryEntry, ByVal dnc As DirectoryEntry) As OperationResult
        Dim OpResult As OperationResult = Nothing

        ' Recreated here so UnresolvableDelegates reflects only this mailbox.
        _collUnresolvableDelegates = New List(Of String)()

        ' Throws instead of returning a failed result, unlike MailboxReady, so callers must log on
        ' first.
        If Not loggedOn Then
            Throw New NotLoggedOnException("Resolution of delegates requires a valid mapi session.  Please logon before calling this method.")
        Else
            If mailbox Is Nothing Then
                Throw New ArgumentNullException("Mailbox")
            End If
            _foldersWithUnresolvedDelegates = 0

            If Not cancelOperations Then
                ' GetMailboxStore writes the opened store into the store field by reference, and a
                ' failure raises OperationException.
                OpResult = GetMailboxStore(session, mailbox, store)

                RaiseErrorEvent(OpResult)
            End If

            ' When the open failed, the thrown exception's text from OpResult is appended to the
            ' message so the reason is visible to the caller.
            If store Is Nothing Then
                Throw New NotLoggedOnException("Could not Logon to the User mailbox using Administrative Priveleges. Please review msExchMasterAccountSid if the user account is disabled." & vbCrLf & OpResult.OperationException.ToString)
            End If

            ' An empty path from GetLogfilePathName turns the writeLog calls below into no-ops.
            Dim logfile As String = GetLogfilePathName(mailbox.MailboxDN, mailboxOwnerDisplayName)
            ' Appends a timestamped entry followed by a blank line. If the write throws, the error
            ' goes to DelegateProcessExceptions.txt next to the application and the captured
            ' logfile is blanked, so the lambda writes nothing more during this call.
            Dim writeLog As Action(Of String) = Sub(msg)
                                                    If Not String.IsNullOrEmpty(logfile) Then
                                                        Try
                                                            If Not String.IsNullOrEmpty(logfile) Then File.AppendAllText(logfile, DateTime.Now.ToString("s") & " :: " & msg & ControlChars.NewLine + ControlChars.NewLine)
                                                        Catch ex As Exception
                                                            Try
                                                                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\DelegateProcessExceptions.txt", Now().ToString("s") & " - " & ex.Message & ControlChars.NewLine & ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine, True)
                                                            Catch
                                                            End Try
                                                            logfile = String.Empty
                                                        End Try
                                                    End If
                                                End Sub

            'if we haven't logged a successful user connect yet, do so now
            If Not mailbox.FirstLogEntryMade Then
                ' The banner is written once per Mailbox object. FirstLogEntryMade stays True on
                ' that object, so passing it in again appends to the log without a new banner.
                writeLog(ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine &
                         New String("="c, 80) & ControlChars.NewLine &
                         "Delgate resolver log started at: " & Date.Now.ToString("F") & ControlChars.NewLine)
                mailbox.FirstLogEntryMade = True
            End If

            ' Using on the field disposes the store when this block ends, so the store must not be
            ' used after this method returns.
            Using store
                DoStatusEvent(EventTypes.MailboxConnected, OpResult.ResultMessage, cancelOperations)

                If Not cancelOperations Then
                    'i need the mailboxowner entryid for future uses (stupid API)
                    mailboxOwnerEntryID = store.MailboxOwnerEntryID
                End If

                If Not cancelOperations Then
                    'and i need the mailboxowner display name....stupid API, strikes again!
                    mailboxOwnerDisplayName = store.MailboxOwnerName
                End If

                ' The first log line holds the server short name, the mailbox DN and the mailbox
                ' server DN, separated by tabs.
                writeLog(store.EntryID.Converters.AsMailboxStoreEntryID.ServerShortName & vbTab &
                         mailbox.MailboxDN & vbTab &
                         mailbox.MailboxServerDN)

                ' A new cache is built on this store, replacing the previous mailbox's cache.
                DelegateCache = New DelegateCacheManager(store)

                ' All the work below runs on the IPM subtree folder, which also carries the
                ' property that holds both permission blobs.
                Using vipmsubtreeFolder = store.GetIPMSubtreeFolder()
                    'get contact information from the folder
                    Dim expandedSubFolders As Integer = vipmsubtreeFolder.ExpandedSubfolderCount
                    Dim messageCount As Integer = vipmsubtreeFolder.ContentCount
                    Dim folderCount As Integer = vipmsubtreeFolder.ImmediateSubfolderCount
                    ' CInt throws OverflowException when SubtreeSize is beyond the Integer range,
                    ' and that exception ends the method.
                    Dim mailboxSizeInBytes As Integer = CInt(vipmsubtreeFolder.SubtreeSize)

                    DoStatusEvent(EventTypes.ChangedFolder, "Mailbox: " & store.DisplayName & ControlChars.NewLine & "Analyzing Folder: " & ControlChars.NewLine & "Top of Infomation Store",
                                  cancelOperations, New DictionaryEntry("totalfoldercount", expandedSubFolders),
                                                    New DictionaryEntry("messagecount", messageCount),
                                                    New DictionaryEntry("foldercount", folderCount),
                                                    New DictionaryEntry("foldersize", mailboxSizeInBytes))

                    writeLog("Changed Folder:: Mailbox:" & store.DisplayName & "\\Top of Infomation Store")
                    writeLog("Mailbox stats:  MessageCount=" & messageCount.ToString("n0") &
                             "; FolderSubtreeCount=" & folderCount.ToString("n0") &
                             "; MailboxSize=" & mailboxSizeInBytes.ToString("n0") & " bytes"
                            )

                    ' The root folder is always resolved; ProcessFolderDelegates only controls the
                    ' walk through the subfolders.
                    ResolveDelegatesOnFolder_MapiOnly(vipmsubtreeFolder.EntryID, writeLog)

                    If ProcessFolderDelegates Then
                        ' Two property tags are requested with each subfolder, and the display
                        ' name is read back through the second one as text.
                        For Each sfld In vipmsubtreeFolder.IterateSubfolders(True, CType(&H3001001F, Mapi.NET.Tags), CType(&H66B5001F, Mapi.NET.Tags))
                            Dim DisplayName As String = sfld.TextProp(CType(&H66B5001E, Mapi.NET.TagTypes.Strings))
                            DoStatusEvent(EventTypes.ChangedFolder, "Mailbox: " & store.DisplayName & ControlChars.NewLine & "Analyzing Folder: " & DisplayName, cancelOperations)
                            writeLog("Changed Folder:: " & DisplayName)

                            ' mapi only resolution
                            ResolveDelegatesOnFolder_MapiOnly(sfld.EntryID, writeLog)
                        Next
                    Else
                        DoStatusEvent(EventTypes.ChangedFolder, "Option is set to skip folder permissions.  No folders are being enumerated.", cancelOperations)
                        writeLog("Option is set to skip folder permissions.  No folders are being enumerated.")
                    End If

                    'newer versions of outlook only save the delgates on the actual calendar (not keeping a copy in freebusy)
                    'when running ScriptRunner there is a problem resolving delegates on the FreeBusy folder.  This should be a
                    'no-op for cases when the delegates cannot be resolved, but should set the permissions for outlook users
                    Try
                        ' The FreeBusy entry ID is taken from element 3 of a multi-valued binary
                        ' property on the Inbox. A missing property or a shorter array throws, and
                        ' the empty Catch then skips the copy without logging anything.
                        Using calFolder = store.GetCalendarFolder(), inboxFolder = store.GetInboxFolder()
                            Dim FBEntryID As Mapi.NET.EntryID = inboxFolder.BinaryArrayProp(CType(&H36E41102, Mapi.NET.TagTypes.MV_Binary))(3)
                            If FBEntryID IsNot Nothing AndAlso FBEntryID.Length > 0 Then
                                Using freebusyFolder = store.FolderFromID(FBEntryID)
                                    ' Each permission entry on the calendar is set on the FreeBusy
                                    ' folder as it is.
                                    For Each entry In calFolder.IteratePermissions
                                        freebusyFolder.SetPermissions(entry)
                                    Next
                                End Using
                            End If
                        End Using
                        ' Reported whenever the block did not throw, including when no FreeBusy
                        ' entry ID was found and nothing was copied.
                        DoStatusEvent(EventTypes.ProcessingDelegate, "Copied the delegates from the calendar to the FreeBusy folder", cancelOperations)
                        writeLog("Copied the delegates from the calendar to the FreeBusy folder")
                    Catch
                    End Try

                    ' The same multi-valued ANSI property holds both blobs as base64 text: element
                    ' 0 is the send-as data and element 1 is the full-access data.
                    If ProcessFullAccess Then
                        If vipmsubtreeFolder.HasProp(CType(&H100101E, Mapi.NET.Tags), False) Then
                            Dim binaryArray As String() = vipmsubtreeFolder.AnsiArrayProp(CType(&H100101E, Mapi.NET.TagTypes.MV_Ansi))
                            Dim outputval As String = ""
                            ' Fewer than two elements, or an empty second element, means there is
                            ' no full-access data; the branch then does nothing and logs nothing.
                            If binaryArray IsNot Nothing AndAlso binaryArray.Length > 1 Then
                                If Not String.IsNullOrEmpty(binaryArray(1)) Then
                                    outputval = binaryArray(1)
                                End If
                            End If

                            If Not String.IsNullOrEmpty(outputval) Then
                                'process full access
                                'this value is stored as information within a binary array
                                'in the published array, there are the following elements
                                'Integer - COUNT - # of fma records serialized
                                'String - NAME - "x500 address" or "NTUSER:domain_netbios\username"
                                'Integer - RIGHTS - the permissions to apply to the user
                                'bool - isgroup - to indicate whether the delegate was a group
                                Using br As New BinaryReader(New MemoryStream())
                                    ' Malformed base64 makes FromBase64String throw
                                    ' FormatException. That happens outside any Try here, so it
                                    ' ends the whole method.
                                    Dim tmpBytes As Byte() = System.Convert.FromBase64String(outputval)
                                    If tmpBytes.Length <> 0 Then
                                        br.BaseStream.Write(tmpBytes, 0, tmpBytes.Length)
                                        br.BaseStream.Position = 0
                                    End If

                                    Dim RecordCount As Integer = br.ReadInt32()

                                    ' RecordCount comes straight from the blob and counts records
                                    ' already marked COMPLETED as well as pending ones.
                                    DoStatusEvent(EventTypes.ProcessingDelegate, "Processing FullAccess permissions.  Source mailbox had " & CStr(RecordCount) & " FMA permissions...", cancelOperations)
                                    writeLog("Processing FullAccess permissions.  Source mailbox had " & CStr(RecordCount) & " FMA permissions...")

                                    ' A memory stream to hold the updated delegate
                                    ' during the save process.  xchgDel serialization
                                    ' optimized for Exchange 2007
                                    Using xchgDel As New BinaryWriter(New MemoryStream)
                                        ' The output starts with the original count and repeats
                                        ' the record layout, so the next run can read it with this
                                        ' same code.
                                        xchgDel.Write(RecordCount) ' RecordCount  Integer

                                        'loop on our records to find appropriate username and setpermission with rights
                                        For rctr As Integer = 1 To RecordCount
                                            Dim FMA_LEGDN As String = br.ReadString
                                            Dim FMA_Rights As Integer = br.ReadInt32
                                            Dim FMA_IsGroup As Boolean = br.ReadBoolean
                                            Dim FMA_InheritanceType As Integer = br.ReadInt32

                                            'check if this used was previously processed and completed
                                            If FMA_LEGDN.StartsWith("COMPLETED:") Then
                                                ' A record prefixed "COMPLETED:" was applied in an
                                                ' earlier run and is copied through without any
                                                ' lookup.
                                                xchgDel.Write(FMA_LEGDN)
                                                xchgDel.Write(FMA_Rights)
                                                xchgDel.Write(FMA_IsGroup)
                                                xchgDel.Write(FMA_InheritanceType)

                                                DoStatusEvent(EventTypes.ProcessingDelegate, "Delegate '" & FMA_LEGDN & "' was marked as completed from a previous run.", cancelOperations)
                                                writeLog("Delegate '" & FMA_LEGDN & "' was marked as completed from a previous run.")
                                            Else
                                                Try
                                                    DoStatusEvent(EventTypes.ProcessingDelegate, "Attempting to resolve source FMA permission '" & FMA_LEGDN & "' to a target object...", cancelOperations)
                                                    writeLog("Attempting to resolve source FMA permission '" & FMA_LEGDN & "' to a target object...")

                                                    Dim directoryObjects As DirectoryEntry() = FindDirectoryObject(dnc, "(proxyAddresses=NTUSER:" & FMA_LEGDN.Replace("\", "\5c") & ")")

                                                    If directoryObjects IsNot Nothing Then
                                                        ' Only a single match is used. Zero or several
                                                        ' matches count as unresolved, and the record is
                                                        ' written back unchanged so it is retried.
                                                        If directoryObjects.Length = 1 Then
                                                            ' The target ID comes from a proxyAddresses value
                                                            ' that starts with "O365OID:" (matched ignoring
                                                            ' case). Substring(8) removes exactly that prefix,
                                                            ' so "O365OID:abc-123" gives "abc-123".
                                                            Dim O365OID As String = GetFirstMatchFromMultiValueString(directoryObjects(0), "proxyAddresses", "^O365OID:", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                                                            If Not String.IsNullOrEmpty(O365OID) Then
                                                                O365OID = O365OID.Substring(8)
                                                                DoStatusEvent(EventTypes.ProcessingDelegate, "Source FMA permissions resolved to: " & GetStringProp(directoryObjects(0), "DisplayName", ControlChars.Cr) & ".", cancelOperations)
                                                                writeLog("Source FMA permissions resolved to: " & GetStringProp(directoryObjects(0), "DisplayName", ControlChars.Cr) & ".")
                                                                ' When IsOffice365 is False, a resolved record is
                                                                ' written back unchanged and not counted, so it is
                                                                ' attempted again on the next run.
                                                                If IsOffice365 Then
                                                                    'office365
                                                                    Try
                                                                        DoStatusEvent(EventTypes.ProcessingDelegate, "Attempting to call Office365 MSO PowerShell to set the FMA permission...", cancelOperations)
                                                                        writeLog("Attempting to call Office365 MSO PowerShell to set the FMA permission...")

                                                                        If AutoMapping.HasValue Then
                                                                            DoStatusEvent(EventTypes.ProcessingDelegate, "AutoMapping feature was enabled in the registry and has a value of: " & AutoMapping.ToString, cancelOperations)

                                                                            ' Example: rights of &H20001 masked with &HF0007
                                                                            ' stay &H20001 and print as "0x00020001"; bits
                                                                            ' outside the mask are dropped. Both quoted values
                                                                            ' pass through EscapePSSingleQuotes before they are
                                                                            ' placed inside single quotes.
                                                                            Dim callStr As String = "Add-MailboxPermission -Identity '" & MiscExtensions.EscapePSSingleQuotes(store.EntryID.Converters.AsMailboxStoreEntryID.MailboxX500) & "' -User '" & MiscExtensions.EscapePSSingleQuotes(O365OID) & "' -AccessRights 0x" & (FMA_Rights And &HF0007).ToString("X8") & " -InheritanceType " & FMA_InheritanceType & " -Confirm:$false -AutoMapping " & AutoMapping?.ToString()
                                                                            ' CheckReturnForErrors receives the command text
                                                                            ' together with the result. If it throws, the catch
                                                                            ' below counts the record and leaves it without the
                                                                            ' COMPLETED prefix.
                                                                            Ellerix.MSOL.PowershellProxyInstance.CheckReturnForErrors(_msProxy.ProxyClient.CallExchangePowershellScript(_msProxy.ExchSessionID, callStr, False), callStr)

                                                                            DoStatusEvent(EventTypes.ProcessingDelegate, "Script called: " & callStr, cancelOperations)
                                                                        Else
                                                                            _msProxy.AddMailboxPermission(MSOTenantUser, MSOTenantPassword, store.EntryID.Converters.AsMailboxStoreEntryID.MailboxX500, O365OID, FMA_Rights And &HF0007, CBool(FMA_IsGroup), FMA_InheritanceType)
                                                                        End If


                                                                        DoStatusEvent(EventTypes.ProcessingDelegate, "Permission added.", cancelOperations)
                                                                        writeLog("Permission added.")
                                                                        ' Adding the prefix before the record is written
                                                                        ' back below is what stops the next run from
                                                                        ' applying this permission again.
                                                                        FMA_LEGDN = "COMPLETED:" & FMA_LEGDN
                                                                    Catch ex As Exception
                                                                        ' The failure text only goes to the status event;
                                                                        ' nothing about it is written to the log file.
                                                                        DoStatusEvent(EventTypes.Exception, "Failed to add the FMA permission: " & ControlChars.NewLine & ex.ToString, cancelOperations)

                                                                        _foldersWithUnresolvedDelegates += 1
                                                                    End Try
                                                                Else
                                                                    ' not Office365
                                                                End If
                                                            Else
                                                                ' must have an O365OID to process
                                                                DoStatusEvent(EventTypes.ProcessingDelegate, "Unable to get the O365OID value from the backup user.  Delegate cannot be restored.", cancelOperations)
                                                                writeLog("Unable to get the O365OID value from the backup user.  Delegate cannot be restored.")

                                                                _foldersWithUnresolvedDelegates += 1
                                                            End If
                                                        Else
                                                            ' must only find one entry
                                                            DoStatusEvent(EventTypes.Exception, "Unable to resolve the source FMA permission.  The value will be left as is and retried the next time the delegate resolver executes.", cancelOperations)
                                                            _foldersWithUnresolvedDelegates += 1
                                                        End If

                                                        ' re-write it back out for next runs
                                                        xchgDel.Write(FMA_LEGDN)
                                                        xchgDel.Write(FMA_Rights)
                                                        xchgDel.Write(FMA_IsGroup)
                                                        xchgDel.Write(FMA_InheritanceType)
                                                    End If
                                                Catch ex As Exception
                                                    ' An exception while resolving or applying this
                                                    ' record is counted as unresolved, with no status
                                                    ' event or log entry.
                                                    _foldersWithUnresolvedDelegates += 1
                                                End Try
                                            End If
                                        Next

                                        ' serialize memory stream to overried the original
                                        ' value for the next run of the migrator
                                        outputval = Convert.ToBase64String(CType(xchgDel.BaseStream, MemoryStream).ToArray())
                                        ' Only element 1 is replaced. Element 0, the send-as data,
                                        ' is kept, or set to "" when the property had no elements.
                                        If binaryArray Is Nothing OrElse binaryArray.Length = 0 Then
                                            binaryArray = {"", outputval}
                                        Else
                                            binaryArray = {binaryArray(0), outputval}
                                        End If

                                        ' Writing the array back and calling SaveChanges stores
                                        ' the COMPLETED markers on the IPM subtree for the next
                                        ' run.
                                        vipmsubtreeFolder.AnsiArrayProp(CType(&H100101E, Mapi.NET.TagTypes.MV_Ansi)) = binaryArray
                                        vipmsubtreeFolder.SaveChanges(False)
                                    End Using
                                End Using
                            End If
                        Else
                            DoStatusEvent(EventTypes.ProcessingDelegate, "Mailbox did not have any cached FullAccess permissions from the migration.", cancelOperations)
                            writeLog("Mailbox did not have any cached FullAccess permissions from the migration.")
                        End If
                    Else
                        DoStatusEvent(EventTypes.ProcessingDelegate, "Option is set to skip FullAccess permissions.", cancelOperations)
                        writeLog("Option is set to skip FullAccess permissions.")
                    End If

                    ' The send-as pass runs after the full-access save and re-reads the property,
                    ' so it sees the array just written.
                    If ProcessSendAs Then
                        If vipmsubtreeFolder.HasProp(CType(&H100101E, Mapi.NET.Tags), False) Then
                            Dim binaryArray As String() = vipmsubtreeFolder.AnsiArrayProp(CType(&H100101E, Mapi.NET.TagTypes.MV_Ansi))
                            Dim outputval As String = ""
                            ' Element 0 is the send-as blob. An empty array or an empty element
                            ' leads to the "no cached SendAs permissions" message below.
                            If binaryArray IsNot Nothing AndAlso binaryArray.Length > 0 Then
                                If Not String.IsNullOrEmpty(binaryArray(0)) Then
                                    outputval = binaryArray(0)
                                End If
                            End If

                            If Not String.IsNullOrEmpty(outputval) Then
                                Using br As New BinaryReader(New MemoryStream())
                                    'process sendAs
                                    'this value is stored as information within a binary array
                                    'the first element contains a count of members with Send As permissions.
                                    'The value will then have a set of Send As records stored on it.
                                    'Send As Record - SID in the format NTUSER:S-1-5-xxxx or NT User:S-1-5-xxxx
                                    ' we are only concerned with the SID portion here
                                    Using xchgDel As New BinaryWriter(New MemoryStream())
                                        'Integer - RecordCount - # of sendas records serialized
                                        'String - SID - NTUSER:SID format
                                        Dim tmpBytes As Byte() = Convert.FromBase64String(outputval)
                                        If tmpBytes.Length <> 0 Then
                                            br.BaseStream.Write(tmpBytes, 0, tmpBytes.Length)
                                            br.BaseStream.Position = 0
                                        End If

                                        ' Need to loop each record on the delegate until
                                        '  records are exhausted (OK to include more than 1)
                                        Dim RecordCount As Integer = br.ReadInt32()
                                        ' A blob that holds only the count is rewritten as a bare
                                        ' zero count, so later runs find no send-as records.
                                        If br.BaseStream.Position >= br.BaseStream.Length Then
                                            ' Nothing in the stream to process
                                            DoStatusEvent(EventTypes.ProcessingDelegate, "No delegate info is left to be restored for this user.", cancelOperations)
                                            writeLog("No delegate info is left to be restored for this user.")

                                            xchgDel.Write(0)
                                        Else
                                            ' The original count is written first; the loop then
                                            ' writes one string for each record it reaches.
                                            xchgDel.Write(RecordCount) ' write out how many are supposed to be found

                                            DoStatusEvent(EventTypes.ProcessingDelegate, "Processing SendAs permissions.  Source mailbox had " & CStr(RecordCount) & " Send-As permissions...", cancelOperations)
                                            writeLog("Processing SendAs permissions.  Source mailbox had " & CStr(RecordCount) & " Send-As permissions...")

                                            'loop over records looking for FIRST instance of SELF
                                            For rctr As Integer = 1 To RecordCount
                                                ' If the data runs out before the count is reached,
                                                ' a completed SELF marker is written and the loop
                                                ' ends, so the rewritten blob ends with that entry.
                                                Try
                                                    ' Get the next STRING (NTUSER:SIDHERE)
                                                    If br.BaseStream.Position >= br.BaseStream.Length Then
                                                        DoStatusEvent(EventTypes.ProcessingDelegate, "No delegate info is left to be restored for this user.", cancelOperations)
                                                        writeLog("No delegate info is left to be restored for this user.")

                                                        xchgDel.Write("COMPLETED:" & "S-1-5-10")
                                                        Exit For
                                                    End If

                                                    ' Each send-as record is a single length-prefixed
                                                    ' string holding a SID, with no other fields.
                                                    Dim SendAsGrantee As String = br.ReadString
                                                    If SendAsGrantee.StartsWith("COMPLETED:") Then
                                                        xchgDel.Write(SendAsGrantee)

                                                        DoStatusEvent(EventTypes.ProcessingDelegate, "SID of '" & SendAsGrantee & "' was marked as completed from a previous run.", cancelOperations)
                                                        writeLog("SID of '" & SendAsGrantee & "' was marked as completed from a previous run.")

                                                        Continue For
                                                    End If

                                                    ' Ignore the self item as it is already granted
                                                    If SendAsGrantee.Equals("S-1-5-10", StringComparison.OrdinalIgnoreCase) Then
                                                        ' The SELF SID, compared ignoring case, is never
                                                        ' applied. It is stored back with the COMPLETED
                                                        ' prefix so later runs skip it.
                                                        DoStatusEvent(EventTypes.ProcessingDelegate, "'SELF' SID is being ignored for SendAs permissions.", cancelOperations)
                                                        writeLog("'SELF' SID is being ignored for SendAs permissions.")

                                                        SendAsGrantee = "COMPLETED:" & SendAsGrantee
                                                        xchgDel.Write(SendAsGrantee) ' Keeps the record entirely.
                                                        Continue For
                                                    End If

                                                    DoStatusEvent(EventTypes.ProcessingDelegate, "Attempting to resolve source SendAs permission '" & SendAsGrantee & "' to a target object...", cancelOperations)
                                                    writeLog("Attempting to resolve source SendAs permission '" & SendAsGrantee & "' to a target object...")

                                                    'resolve this value from the connected domain controller
                                                    Dim directoryObjects As DirectoryEntry() = FindDirectoryObject(dnc, "(proxyAddresses=NTSID:" & SendAsGrantee & ")")
                                                    ' The SID is searched as an NTSID proxy address
                                                    ' without any escaping. A result of Nothing, zero
                                                    ' matches or several matches all count as
                                                    ' unresolved, and the grantee is written back
                                                    ' unchanged.
                                                    If directoryObjects IsNot Nothing Then
                                                        If directoryObjects.Length = 1 Then
                                                            Dim O365OID As String = GetFirstMatchFromMultiValueString(directoryObjects(0), "proxyAddresses", "^O365OID:", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                                                            If Not String.IsNullOrEmpty(O365OID) Then
                                                                Try
                                                                    ' Removes the same eight-character "O365OID:" prefix
                                                                    ' as the full-access branch.
                                                                    O365OID = O365OID.Substring(8)

                                                                    ' Unlike the full-access branch, this path calls the
                                                                    ' proxy without checking IsOffice365.
                                                                    DoStatusEvent(EventTypes.ProcessingDelegate, "Attempting to call Office365 MSO PowerShell to set the SendAs permission...", cancelOperations)
                                                                    writeLog("Attempting to call Office365 MSO PowerShell to set the SendAs permission...")

                                                                    'call powershell script for o365 send as permissions
                                                                    _msProxy.AddSendAsPermission(MSOTenantUser, MSOTenantPassword, store.EntryID.Converters.AsMailboxStoreEntryID.MailboxX500, O365OID)

                                                                    DoStatusEvent(EventTypes.ProcessingDelegate, "Permission added.", cancelOperations)
                                                                    writeLog("Permission added.")

                                                                    ' The prefix added here is what marks the grant as
                                                                    ' done in the rewritten blob.
                                                                    SendAsGrantee = "COMPLETED:" & SendAsGrantee
                                                                Catch ex As Exception
                                                                    DoStatusEvent(EventTypes.Exception, "Failed to add the SendAs permission: " & ControlChars.NewLine & ex.ToString, cancelOperations)

                                                                    _foldersWithUnresolvedDelegates += 1
                                                                End Try
                                                            Else
                                                                DoStatusEvent(EventTypes.ProcessingDelegate, "Unable to find O365OID value on the backup account.  Cannot restore the delegate", cancelOperations)
                                                                writeLog("Unable to find O365OID value on the backup account.  Cannot restore the delegate")

                                                                _foldersWithUnresolvedDelegates += 1
                                                            End If
                                                        Else
                                                            DoStatusEvent(EventTypes.ProcessingDelegate, "Unable to find matching account for '" & SendAsGrantee & "'.  Cannot restore the delegate.  It will be tried again on the next execution.", cancelOperations)
                                                            writeLog("Unable to find matching account for '" & SendAsGrantee & "'.  Cannot restore the delegate.  It will be tried again on the next execution.")

                                                            _foldersWithUnresolvedDelegates += 1
                                                        End If
                                                    Else
                                                        DoStatusEvent(EventTypes.ProcessingDelegate, "SendAs delegate with SID '" & SendAsGrantee & "' could not be found.", cancelOperations)
                                                        writeLog("SendAs delegate with SID '" & SendAsGrantee & "' could not be found.")

                                                        _foldersWithUnresolvedDelegates += 1
                                                    End If

                                                    ' Exactly one string is written for each record that
                                                    ' reaches this line. It carries the COMPLETED prefix
                                                    ' only when AddSendAsPermission succeeded.
                                                    xchgDel.Write(SendAsGrantee)
                                                Catch ex As EndOfStreamException
                                                    ' A record cut off in the middle of its string is
                                                    ' replaced with a completed SELF marker instead of
                                                    ' being copied.
                                                    xchgDel.Write("COMPLETED:" & "S-1-5-10")
                                                End Try
                                            Next
                                        End If

                                        ' write the newly update xchngDel to the var
                                        outputval = Convert.ToBase64String(CType(xchgDel.BaseStream, MemoryStream).ToArray)
                                        ' save the information back to the property
                                        If binaryArray Is Nothing OrElse binaryArray.Length < 2 Then
                                            ' Here element 0 is replaced and element 1 kept. An
                                            ' array with fewer than two elements gets "" as its
                                            ' full-access slot.
                                            binaryArray = {outputval, ""}
                                        Else
                                            binaryArray = {outputval, binaryArray(1)}
                                        End If

                                        vipmsubtreeFolder.AnsiArrayProp(CType(&H100101E, Mapi.NET.TagTypes.MV_Ansi)) = binaryArray
                                        vipmsubtreeFolder.SaveChanges(False)
                                    End Using
                                End Using
                            Else
                                DoStatusEvent(EventTypes.ProcessingDelegate, "Mailbox did not have any cached SendAs permissions from the migration.", cancelOperations)
                                writeLog("Mailbox did not have any cached SendAs permissions from the migration.")
                            End If
                        Else
                            DoStatusEvent(EventTypes.ProcessingDelegate, "Mailbox did not have any cached SendAs permissions from the migration.", cancelOperations)
                            writeLog("Mailbox did not have any cached SendAs permissions from the migration.")
                        End If
                    Else
                        DoStatusEvent(EventTypes.ProcessingDelegate, "Option is set to skip SendAs permissions.", cancelOperations)
                        writeLog("Option is set to skip SendAs permissions.")
                    End If

                    'dispose folder
                End Using
            End Using
        End If

        ' OpResult is the mailbox-open result. Folder and permission failures show only in
        ' FoldersWithUnresolvedDelegates, the events and the log.
        Return OpResult
    End Function

    ''' <summary>
    ''' Follows the same overall sequence as ResolveFolderDelegatesEx2, but without per-step logging
    ''' and without the Process switches. Every folder is walked. Full-access and send-as records
    ''' are resolved through the first container of the session's GAL collection with ResolveACE,
    ''' and granted with the X500 address of the match.
    ''' </summary>
    Public Function ResolveFolderDelegatesEx(ByVal mailbox As Mailbox) As OperationResult
        Dim OpResult As OperationResult = Nothing

        _collUnresolvableDelegates = New List(Of String)()

        If Not loggedOn Then
            Throw New NotLoggedOnException("Resolution of delegates requires a valid mapi session.  Please logon before calling this method.")
        Else
            If mailbox Is Nothing Then
                Throw New ArgumentNullException("Mailbox")
            End If
            _foldersWithUnresolvedDelegates = 0

            If Not cancelOperations Then
                OpResult = GetMailboxStore(session, mailbox, store)

                RaiseErrorEvent(OpResult)
            End If

            If store Is Nothing Then
                Throw New NotLoggedOnException("Could not Logon to the User mailbox using Administrative Previleges. Please review msExchMasterAccountSid if the user account is disabled.")
            Else
                Using store
                    DoStatusEvent(EventTypes.MailboxConnected, OpResult.ResultMessage, cancelOperations)

                    If Not cancelOperations Then
                        'i need the mailboxowner entryid for future uses (stupid API)
                        mailboxOwnerEntryID = store.MailboxOwnerEntryID
                    End If

                    If Not cancelOperations Then
                        'and i need the mailboxowner display name....stupid API, strikes again!
                        mailboxOwnerDisplayName = store.MailboxOwnerName
                    End If

                    ' mailboxOwnerDisplayName was set from this store just above, so the log name
                    ' belongs to this mailbox.
                    Dim logfile As String = GetLogfilePathName(mailbox.MailboxDN, mailboxOwnerDisplayName)
                    Try
                        ' The header line is written only when the file does not exist yet. A
                        ' write failure goes to DelProcessExceptions.txt.
                        If Not String.IsNullOrEmpty(logfile) AndAlso Not File.Exists(logfile) Then
                            File.WriteAllText(logfile, store.EntryID.Converters.AsMailboxStoreEntryID.MailboxX500 & vbTab &
                                              mailbox.MailboxDN & vbTab &
                                              mailbox.MailboxServerDN & vbCrLf & vbCrLf)
                        End If
                    Catch ex As Exception
                        Try
                            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\DelProcessExceptions.txt", DateAndTime.Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                        Catch
                        End Try
                        logfile = String.Empty
                    End Try

                    ' The cache must exist before the first ResolveDelegatesOnFolder_MapiOnly call
                    ' below, which reads it for every folder.
                    DelegateCache = New DelegateCacheManager(store)

                    Using vipmsubtreeFolder = store.GetIPMSubtreeFolder()
                        ' The root is resolved before the statistics event. A no-op logger is
                        ' passed, so folder resolution in this method writes nothing to the file.
                        ResolveDelegatesOnFolder_MapiOnly(vipmsubtreeFolder.EntryID, Sub(msg) Exit Sub)

                        'get contact information from the folder
                        Dim expandedSubFolders As Integer = vipmsubtreeFolder.ExpandedSubfolderCount
                        Dim messageCount As Integer = vipmsubtreeFolder.ContentCount
                        Dim folderCount As Integer = vipmsubtreeFolder.ImmediateSubfolderCount
                        Dim mailboxSizeInBytes As Integer = CInt(vipmsubtreeFolder.SubtreeSize)
                        DoStatusEvent(EventTypes.ChangedFolder, "Mailbox: " & store.DisplayName & ControlChars.NewLine & "Analyzing Folder: " & ControlChars.NewLine & "Top of Infomation Store",
                                      cancelOperations, New DictionaryEntry("totalfoldercount", expandedSubFolders),
                                                        New DictionaryEntry("messagecount", messageCount),
                                                        New DictionaryEntry("foldercount", folderCount),
                                                        New DictionaryEntry("foldersize", mailboxSizeInBytes))
                        'get all the folders
                        For Each sfld In vipmsubtreeFolder.IterateSubfolders(True, CType(&H3001001E, Mapi.NET.Tags))
                            ' The name shown comes from the folder object's DisplayName, not from
                            ' a requested tag.
                            Dim DisplayName As String = sfld.DisplayName
                            DoStatusEvent(EventTypes.ChangedFolder, "Mailbox: " & store.DisplayName & ControlChars.NewLine & "Analyzing Folder: " & DisplayName, cancelOperations)

                            ' mapi only resolution
                            ResolveDelegatesOnFolder_MapiOnly(sfld.EntryID, Sub(msg) Exit Sub)
                        Next

                        'newer versions of outlook only save the delgates on the actual calendar (not keeping a copy in freebusy)
                        'when running ScriptRunner there is a problem resolving delegates on the FreeBusy folder.  This should be a
                        'no-op for cases when the delegates cannot be resolved, but should set the permissions for outlook users
                        Try
                            ' The same FreeBusy copy as in ResolveFolderDelegatesEx2: the
                            ' calendar's entries are set on the folder found at element 3, and any
                            ' failure is swallowed silently.
                            Using calFolder = store.GetCalendarFolder(), inboxFolder = store.GetInboxFolder()
                                Dim FBEntryID As Mapi.NET.EntryID = inboxFolder.BinaryArrayProp(CType(&H36E41102, Mapi.NET.TagTypes.MV_Binary))(3)
                                If FBEntryID IsNot Nothing AndAlso FBEntryID.Length > 0 Then
                                    Using freebusyFolder = store.FolderFromID(FBEntryID)
                                        For Each entry In calFolder.IteratePermissions
                                            freebusyFolder.SetPermissions(entry)
                                        Next
                                    End Using
                                End If
                            End Using
                            DoStatusEvent(EventTypes.ProcessingDelegate, "Copied the delegates from the calendar to the FreeBusy folder", cancelOperations)
                        Catch
                        End Try

                        ' The address book and the GAL collection are opened once here and
                        ' released at the end of the block. ResolveACE receives the collection's
                        ' first container, which is Nothing when the collection is empty.
                        Using GALs As Mapi.NET.COM.IAddrBook = session.GetAddrBook(), COLgals As Mapi.NET.Wrappers.GALCollection = session.GetGALs(GALs, True)
                            'process full access
                            'this value is stored as information within a binary array
                            'in the published array, there are the following elements
                            'Integer - COUNT - # of fma records serialized
                            'String - NAME - "x500 address" or "NTUSER:domain_netbios\username"
                            'Integer - RIGHTS - the permissions to apply to the user
                            'bool - isgroup - to indicate whether the delegate was a group
                            If vipmsubtreeFolder.HasProp(CType(&H100101E, Mapi.NET.Tags), False) Then
                                ' The writer is created before the data is checked, but the
                                ' property is only rewritten when element 1 held data.
                                Using xchgDel As New BinaryWriter(New MemoryStream())
                                    Dim publishedValues As String() = vipmsubtreeFolder.AnsiArrayProp(CType(&H100101E, Mapi.NET.TagTypes.MV_Ansi))
                                    Dim outputval As String = ""
                                    If publishedValues IsNot Nothing AndAlso publishedValues.Length > 1 Then
                                        If Not String.IsNullOrEmpty(publishedValues(1)) Then
                                            outputval = publishedValues(1)
                                        End If
                                    End If
                                    If Not String.IsNullOrEmpty(outputval) Then
                                        ' The blob is decoded straight into the reader's stream.
                                        ' The record layout is the same four fields as in
                                        ' ResolveFolderDelegatesEx2.
                                        Using br As New BinaryReader(New MemoryStream(Convert.FromBase64String(outputval)))
                                            Dim RecordCount As Integer = br.ReadInt32()

                                            DoStatusEvent(EventTypes.ProcessingDelegate, "Processing FullAccess permissions.  Source mailbox had " & CStr(RecordCount) & " FMA permissions...", cancelOperations)

                                            xchgDel.Write(RecordCount) ' RecordCount  Integer

                                            'loop on our records to find appropriate username and setpermission with rights
                                            For rctr As Integer = 1 To RecordCount
                                                Dim FMA_LEGDN As String = br.ReadString
                                                Dim FMA_Rights As Integer = br.ReadInt32
                                                Dim FMA_IsGroup As Boolean = br.ReadBoolean
                                                Dim FMA_InheritanceType As Integer = br.ReadInt32

                                                'check if this used was previously processed and completed
                                                If FMA_LEGDN.StartsWith("COMPLETED:") Then
                                                    xchgDel.Write(FMA_LEGDN)
                                                    xchgDel.Write(FMA_Rights)
                                                    xchgDel.Write(FMA_IsGroup)
                                                    xchgDel.Write(FMA_InheritanceType)
                                                Else
                                                    Try
                                                        DoStatusEvent(EventTypes.ProcessingDelegate, "Attempting to resolve source FMA permission '" & FMA_LEGDN & "' to a target object...", cancelOperations)
                                                        Dim match As (Recepient As Mapi.NET.Recipient, Result As Mapi.NET.Enums.ABResolveResults) = ResolveACE(COLgals.FirstOrDefault, "NT USER:" & FMA_LEGDN, session)
                                                        If match.Recepient IsNot Nothing AndAlso match.Result = Mapi.NET.Enums.ABResolveResults.SingleMatch Then
                                                            DoStatusEvent(EventTypes.ProcessingDelegate, "Source FMA permissions resolved to: " & match.Recepient.EntryID.Converters.AsAddressBookEntryID.X500 & ".", cancelOperations)
                                                            If IsOffice365 Then
                                                                'office365
                                                                Try
                                                                    DoStatusEvent(EventTypes.ProcessingDelegate, "Attempting to call Office365 MSO PowerShell to set the FMA permission...", cancelOperations)
                                                                    ' The grantee passed here is the X500 address of the
                                                                    ' address-book match, whereas
                                                                    ' ResolveFolderDelegatesEx2 passes the O365OID
                                                                    ' value.
                                                                    _msProxy.AddMailboxPermission(MSOTenantUser, MSOTenantPassword, store.EntryID.Converters.AsMailboxStoreEntryID.MailboxX500, match.Recepient.EntryID.Converters.AsAddressBookEntryID.X500, FMA_Rights And &HF0007, CBool(FMA_IsGroup), FMA_InheritanceType)
                                                                    DoStatusEvent(EventTypes.ProcessingDelegate, "Permission added.", cancelOperations)
                                                                    FMA_LEGDN = "COMPLETED:" & FMA_LEGDN
                                                                Catch ex As Exception
                                                                    DoStatusEvent(EventTypes.Exception, "Failed to add the FMA permission: " & ControlChars.NewLine & ex.ToString, cancelOperations)

                                                                    _foldersWithUnresolvedDelegates += 1
                                                                End Try
                                                            Else
                                                                'not office365, cannot process
                                                            End If
                                                        Else
                                                            DoStatusEvent(EventTypes.Exception, "Unable to resolve the source FMA permission.  The value will be left as is and retried the next time the delegate resolver executes.", cancelOperations)

                                                            _foldersWithUnresolvedDelegates += 1
                                                        End If

                                                        ' The record is written back whether or not the
                                                        ' grant happened; only a thrown exception skips the
                                                        ' write.
                                                        xchgDel.Write(FMA_LEGDN)
                                                        xchgDel.Write(FMA_Rights)
                                                        xchgDel.Write(FMA_IsGroup)
                                                        xchgDel.Write(FMA_InheritanceType)
                                                    Catch ex As Exception
                                                        _foldersWithUnresolvedDelegates += 1
                                                    End Try
                                                End If
                                            Next

                                            outputval = Convert.ToBase64String(CType(xchgDel.BaseStream, MemoryStream).ToArray())
                                            ' Element 1 is replaced in place when the array has at
                                            ' least two elements; otherwise the new array {"",
                                            ' data} is written.
                                            If publishedValues.Length >= 2 Then
                                                publishedValues(1) = outputval
                                                vipmsubtreeFolder.AnsiArrayProp(CType(&H100101E, Mapi.NET.TagTypes.MV_Ansi)) = publishedValues
                                            Else
                                                vipmsubtreeFolder.AnsiArrayProp(CType(&H100101E, Mapi.NET.TagTypes.MV_Ansi)) = {"", outputval}
                                            End If
                                            vipmsubtreeFolder.SaveChanges(False)
                                        End Using
                                    End If
                                End Using
                            Else
                                DoStatusEvent(EventTypes.ProcessingDelegate, "Mailbox did not have any cached FullAccess permissions from the migration.", cancelOperations)
                            End If

                            'process sendAs
                            'this value is stored as information within a binary array
                            'the first element contains a count of members with Send As permissions.
                            'The value will then have a set of Send As records stored on it.
                            'Send As Record - SID in the format NTUSER:S-1-5-xxxx or NT User:S-1-5-xxxx
                            ' we are only concerned with the SID portion here
                            If vipmsubtreeFolder.HasProp(CType(&H100101E, Mapi.NET.Tags), False) Then
                                Using xchgDel As New BinaryWriter(New MemoryStream())
                                    Dim publishedValues As String() = vipmsubtreeFolder.AnsiArrayProp(CType(&H100101E, Mapi.NET.TagTypes.MV_Ansi))
                                    Dim outputval As String = ""
                                    If publishedValues IsNot Nothing AndAlso publishedValues.Length > 0 Then
                                        If Not String.IsNullOrEmpty(publishedValues(0)) Then
                                            outputval = publishedValues(0)
                                        End If
                                    End If

                                    If Not String.IsNullOrEmpty(outputval) Then
                                        'this value needs to be interpretted as an array of sid values
                                        'the received array will have a reclen followed by the reclen # of records
                                        'output array will have a new reclen with only records that cannot be located
                                        'in the target environment
                                        ' if the record is for the SELF sid (S-1-5-10)
                                        'it will be left in the existing array
                                        Using br As New BinaryReader(New MemoryStream(Convert.FromBase64String(outputval)))
                                            ' Need to loop each record on the delegate until
                                            '  records are exhausted (OK to include ALL)
                                            Dim RecordCount As Integer = br.ReadInt32()

                                            DoStatusEvent(EventTypes.ProcessingDelegate, "Processing SendAs permissions.  Source mailbox had " & CStr(RecordCount) & " Send-As permissions...", cancelOperations)

                                            ' Starts the output with the count read from the
                                            ' input.
                                            xchgDel.Write(RecordCount) ' write out how many we going look for

                                            For rctr As Integer = 1 To RecordCount
                                                Dim sendasgrantee As String = br.ReadString
                                                ' A record equal to "S-1-5-10", compared here with
                                                ' case, is skipped and not copied to the output.
                                                If sendasgrantee <> "S-1-5-10" Then
                                                    If sendasgrantee.StartsWith("COMPLETED:") Then
                                                        xchgDel.Write(sendasgrantee)
                                                    Else
                                                        DoStatusEvent(EventTypes.ProcessingDelegate, "Attempting to resolve source SendAs permission '" & sendasgrantee & "' to a target object...", cancelOperations)
                                                        ' A SID value goes through ResolveACE's "NT
                                                        ' USER:S-1" branch as an NTSID lookup. A value that
                                                        ' neither starts with "S-1" nor contains a backslash
                                                        ' is reported as AmbiguousDelegate and counted as
                                                        ' unresolved.
                                                        Dim match As (Recepient As Mapi.NET.Recipient, Result As Mapi.NET.Enums.ABResolveResults) = ResolveACE(COLgals.FirstOrDefault, "NT USER:" & sendasgrantee, session)
                                                        If match.Recepient IsNot Nothing AndAlso match.Result = Mapi.NET.Enums.ABResolveResults.SingleMatch Then
                                                            DoStatusEvent(EventTypes.ProcessingDelegate, "SendAs permission resolved to: " & match.Recepient.EntryID.Converters.AsAddressBookEntryID.X500, cancelOperations)

                                                            If IsOffice365 Then
                                                                Try
                                                                    DoStatusEvent(EventTypes.ProcessingDelegate, "Attempting to call Office365 MSO PowerShell to set the SendAs permission...", cancelOperations)
                                                                    'Office365
                                                                    _msProxy.AddSendAsPermission(MSOTenantUser, MSOTenantPassword, store.EntryID.Converters.AsMailboxStoreEntryID.MailboxX500, match.Recepient.EntryID.Converters.AsAddressBookEntryID.X500)
                                                                    DoStatusEvent(EventTypes.ProcessingDelegate, "Permission added.", cancelOperations)
                                                                    sendasgrantee = "COMPLETED:" & sendasgrantee
                                                                Catch ex As Exception
                                                                    DoStatusEvent(EventTypes.Exception, "Failed to add the SendAs permission: " & ControlChars.NewLine & ex.ToString, cancelOperations)

                                                                    _foldersWithUnresolvedDelegates += 1
                                                                End Try
                                                            Else
                                                                'not office365, can't process
                                                            End If
                                                        Else
                                                            DoStatusEvent(EventTypes.Exception, "Unable to resolve the source SendAs permission.  The value will be left as is and retried the next time the delegate resolver executes.", cancelOperations)

                                                            _foldersWithUnresolvedDelegates += 1
                                                        End If

                                                        ' Written back with the COMPLETED prefix only after
                                                        ' a successful grant; otherwise the value is
                                                        ' unchanged so the next run retries it.
                                                        xchgDel.Write(sendasgrantee)
                                                    End If
                                                End If
                                            Next

                                            outputval = Convert.ToBase64String(CType(xchgDel.BaseStream, MemoryStream).ToArray)
                                            ' Element 0 is replaced in place when the array has at
                                            ' least two elements; otherwise the new array {data,
                                            ' ""} is written.
                                            If publishedValues.Length >= 2 Then
                                                publishedValues(0) = outputval
                                                vipmsubtreeFolder.AnsiArrayProp(CType(&H100101E, Mapi.NET.TagTypes.MV_Ansi)) = publishedValues
                                            Else
                                                vipmsubtreeFolder.AnsiArrayProp(CType(&H100101E, Mapi.NET.TagTypes.MV_Ansi)) = {outputval, ""}
                                            End If
                                            vipmsubtreeFolder.SaveChanges(False)
                                        End Using
                                    Else
                                        DoStatusEvent(EventTypes.ProcessingDelegate, "Mailbox did not have any cached SendAs permissions from the migration.", cancelOperations)
                                    End If
                                End Using
                            Else
                                DoStatusEvent(EventTypes.ProcessingDelegate, "Mailbox did not have any cached SendAs permissions from the migration.", cancelOperations)
                            End If
                        End Using

                        'dispose folder
                    End Using
                End Using
            End If
        End If

        Return OpResult
    End Function

    ''' <summary>
    ''' For one folder, resolves each cached delegate of that folder through the address book and
    ''' grants its stored rights to every single match. It then marks as Restored the cache items
    ''' whose grantee now appears in the folder's permission list, and saves the cache. A folder
    ''' with no cached delegates is returned from without any message. The method uses the store and
    ''' DelegateCache fields, so it only works inside a Resolve method.
    ''' </summary>
    Private Sub ResolveDelegatesOnFolder_MapiOnly(folderID As Mapi.NET.EntryID, logger As Action(Of String))
        ' A fresh address book and GAL collection are fetched on every call, that is, once per
        ' folder.
        Dim GALs As Mapi.NET.COM.IAddrBook = session.GetAddrBook()
        Dim COLgals As Mapi.NET.Wrappers.GALCollection = session.GetGALs(GALs, True)

        Using nodelegatefolder As Mapi.NET.Folder = store.FolderFromID(folderID)
            ' The backslash-separated folder path is used only in messages.
            Dim FolderName As String = nodelegatefolder.Pathname("\")

            'if the folder has an at4delegatecacheentry on it, it must be resolved
            'and adds/removes can be applied to the folder
            DelegateCache.LoadCache()
            ' LoadCache is called for every folder before this check.
            If DelegateCache.HasDelegatesForFolder(nodelegatefolder.EntryID) AndAlso DelegateCache.HasDelegatesForFolder(nodelegatefolder.EntryID) Then
                Dim foundDelegate As Boolean = False

                ' Maps each resolved target X500 to the original delegate ID, with keys compared
                ' ignoring case. After the loop it is used to find the cache item to mark.
                Dim aceCollection As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each item In DelegateCache.GetDelegates(nodelegatefolder.EntryID, True).Values
                    Dim origDel As String = item.OriginalDelegateID
                    Try
                        Dim match As (Recepient As Mapi.NET.Recipient, Result As Mapi.NET.Enums.ABResolveResults) = ResolveACE(COLgals.FirstOrDefault, origDel, session)
                        If match.Recepient IsNot Nothing AndAlso match.Result = Mapi.NET.Enums.ABResolveResults.SingleMatch Then
                            ' The rights appear both as the raw number and as FolderRights flag
                            ' names.
                            RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "Attempting to add: " & match.Recepient.EntryID.Converters.AsAddressBookEntryID.X500 & " with the following rights (" & item.Rights & "): " & CType(item.Rights, Mapi.NET.Flags.FolderRights).ToString & ", to the folder: " & FolderName, Nothing, cancelOperations)

                            logger("Attempting to add: " & match.Recepient.EntryID.Converters.AsAddressBookEntryID.X500 & " with the following rights (" & item.Rights & "): " & CType(item.Rights, Mapi.NET.Flags.FolderRights).ToString & ", to the folder: " & FolderName)
                            ' Sets the permission for each resolved delegate in turn.
                            nodelegatefolder.SetPermissions((match.Recepient.EntryID, CType(item.Rights, Mapi.NET.Flags.FolderRights)))
                            ' If two cached delegates resolve to the same X500, Add throws after
                            ' the permission was already set. The catch then reports it as an
                            ' error and counts it as unresolved.
                            aceCollection.Add(match.Recepient.EntryID.Converters.AsAddressBookEntryID.X500, item.OriginalDelegateID)

                            RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "Add completed...note that the permission will not appear until committed.", Nothing, cancelOperations)
                            logger("Add completed...note that the permission will not appear until committed.")
                        Else
                            RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "Original delegate entry from source could not be resolved to a target object using the value '" & item.OriginalDelegateID & "'.  It will be retried the next time the Delegate Resolver runs for this account.", Nothing, cancelOperations)
                            logger("Original delegate entry from source could not be resolved to a target object using the value '" & item.OriginalDelegateID & "'.  It will be retried the next time the Delegate Resolver runs for this account.")

                            ' Counted once per unresolved delegate, not once per folder.
                            _foldersWithUnresolvedDelegates += 1
                        End If
                    Catch ex As Exception
                        RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "An error occurred when processing delegates: " & ex.ToString, Nothing, cancelOperations)
                        logger("An error occurred when processing delegates: " & ex.ToString)
                        _foldersWithUnresolvedDelegates += 1
                    End Try
                Next

                'now that all permissions have been applied if any, we need to check for x500 address on wl
                'marked restored, null when checking subsequent runs
                Try
                    ' foundDelegate becomes True exactly when at least one delegate was resolved
                    ' above.
                    If aceCollection.Count <> 0 Then foundDelegate = True
                Catch ex As Exception
                    RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "An error occurred when saving the changes to the delegates on the target mailbox folder: " & ex.ToString, Nothing, cancelOperations)
                    logger("An error occurred when saving the changes to the delegates on the target mailbox folder: " & ex.ToString)
                End Try

                If foundDelegate AndAlso aceCollection.Count <> 0 Then
                    RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "Updating delegate cache to mark completed restores...", Nothing, cancelOperations)
                    logger("Updating delegate cache to mark completed restores...")
                    ' Only non-anonymous, non-default entries whose X500 was granted in this call
                    ' are matched. A cache item is therefore marked Restored only when its grant
                    ' appears in the folder's permission list.
                    For Each acl In nodelegatefolder.IteratePermissions()
                        If Not acl.IsAnonymous AndAlso Not acl.IsDefault AndAlso aceCollection.ContainsKey(acl.EntryID.X500) Then
                            ' The original delegate ID stored in aceCollection is the key
                            ' GetDelegate uses to find the cache item.
                            Dim cachedDel As DelegateCacheItem = DelegateCache.GetDelegate(nodelegatefolder.EntryID, aceCollection(acl.EntryID.X500))
                            If cachedDel IsNot Nothing Then cachedDel.Restored = True
                        End If
                    Next

                    Try
                        ' If saving fails, the Restored flags are lost and the same delegates are
                        ' processed again on the next run.
                        DelegateCache.SaveChanges()
                        RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "Update completed.", Nothing, cancelOperations)
                        logger("Update completed.")
                    Catch ex As Exception
                        RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "Update failed and delegates will be reprocessed on next execution. ERROR:" & ex.ToString, Nothing, cancelOperations)
                        logger("Update failed and delegates will be reprocessed on next execution. ERROR:" & ex.ToString)
                    End Try
                ElseIf aceCollection.Count = 0 Then
                    ' Reached only when no cached delegate on this folder resolved.
                    RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "No delegates were found to restore.", Nothing, cancelOperations)
                    logger("No delegates were found to restore.")
                End If
            Else
                Exit Sub
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Turns a stored delegate string into an address-book lookup. "NT USER:" values containing a
    ''' backslash become NTUSER lookups, and "NT USER:S-1…" values become NTSID lookups. "/o="
    ''' legacy DNs become X500 lookups, with one retry that adds or removes a trailing "MIGRATED". A
    ''' single match is kept only if it is a mail user that is a mailbox, or a distribution list;
    ''' other single matches return (Nothing, 0).
    ''' </summary>
    Private Function ResolveACE(gal As Mapi.NET.COM.IABContainer, UserDN As String, sess As Session) As (Recepient As Recipient, Result As Mapi.NET.Enums.ABResolveResults)
        Dim _ace As (Recepient As Recipient, Result As Mapi.NET.Enums.ABResolveResults)
        ' Branch order matters. A value like "NT USER:S-1-5-21-…" has no backslash, so it skips
        ' this branch and reaches the SID branch below. The "NT USER:" prefix test is
        ' case-sensitive.
        If UserDN.StartsWith("NT USER:") AndAlso UserDN.Contains("\") Then
            _ace = sess.ResolveAddress(gal, UserDN.Replace("NT USER:", "NTUSER:"))
        ElseIf UserDN.StartsWith("NT USER:S-1") Then
            _ace = sess.ResolveAddress(gal, UserDN.Replace("NT USER:", "NTSID:"))
        ElseIf UserDN.StartsWith("/o=", StringComparison.OrdinalIgnoreCase) Then
            _ace = sess.ResolveAddress(gal, "X500:" & UserDN)
            ' Example: "/o=Org/ou=Site/cn=Recipients/cn=user1MIGRATED" with no match is retried as
            ' ".../cn=user1", and ".../cn=user1" with no match is retried as
            ' ".../cn=user1MIGRATED". The suffix test is case-sensitive.
            If _ace.Result = Mapi.NET.Enums.ABResolveResults.NoMatch AndAlso
                    UserDN.EndsWith("MIGRATED") Then
                _ace = sess.ResolveAddress(gal, "X500:" & UserDN.Substring(0, UserDN.LastIndexOf("MIGRATED")))
            ElseIf _ace.Result = Mapi.NET.Enums.ABResolveResults.NoMatch AndAlso
                    Not UserDN.EndsWith("MIGRATED") Then
                _ace = sess.ResolveAddress(gal, "X500:" & UserDN & "MIGRATED")
            End If
        Else
            ' Any other format, such as a plain SMTP address or a lowercase "nt user:" value, is
            ' reported through an AmbiguousDelegate event.
            DoStatusEvent(DelegateMigration.EventTypes.AmbiguousDelegate, "Unable to determine the format of the original delegate based.  Original value was: " & UserDN, cancelOperations)
            ' Callers treat a Nothing recipient as unresolved, whatever the result value.
            Return (Nothing, 0)
        End If
        ' Only a single match is filtered further; NoMatch and other results are returned as the
        ' lookup gave them.
        If _ace.Result = Mapi.NET.Enums.ABResolveResults.SingleMatch Then
            If _ace.Recepient.ObjectType = Mapi.NET.Flags.PR_OBJECT_TYPE.MAPI_MAILUSER Then
                Using sRecipient = sess.GetRecipient(gal, _ace.Recepient.EntryID)
                    ' A mail user that is not a mailbox is rejected even though it matched exactly
                    ' once.
                    If Not sRecipient.IsMailbox Then
                        _ace = (Nothing, 0)
                    End If
                End Using
            ElseIf _ace.Recepient.DisplayType <> Mapi.NET.Enums.AddrEntryDisplayType.DT_DISTLIST Then
                _ace = (Nothing, 0)
            Else
                'nothing to do
            End If
        End If
        Return _ace
    End Function

    ''' <summary>
    ''' Directory-based variant of the resolve step; it requires a logon and a search root. It opens
    ''' the mailbox and restores cached or SOAP-serialized folder delegates on the IPM subtree and
    ''' every folder beneath it through RestoreDelegatesOnFolder. Each delegate is resolved against
    ''' Active Directory under ADSearchroot. Finally the calendar permissions are copied to the
    ''' FreeBusy folder. Ambiguous and unresolvable delegates collect in AmbiguousDelegates and
    ''' UnresolvableDelegates.
    ''' </summary>
    Public Function ResolveDelegates(ByVal Mailbox As Mailbox, ByVal ADSearchroot As DirectoryEntry) As OperationResult
        Dim OpResult As OperationResult = Nothing

        If Not loggedOn Then
            Throw New NotLoggedOnException("Resolution of delegates requires a valid mapi session.  Please logon before calling this method.")
        Else
            If Mailbox Is Nothing Then
                Throw New ArgumentNullException("Mailbox")
            ElseIf ADSearchroot Is Nothing Then
                Throw New ArgumentNullException("ADSearchroot")
            Else
                _foldersWithUnresolvedDelegates = 0
                ' The search root is kept in a field because GetResolvedDelegatesV2 and
                ' RestoreDelegatesOnFolder read it from there instead of taking it as a parameter.
                _mailbox = Mailbox
                _adSearchRoot = ADSearchroot

                _collUnresolvableDelegates = New List(Of String)()

                If Not cancelOperations Then
                    OpResult = GetMailboxStore(session, Mailbox, store)

                    RaiseErrorEvent(OpResult)
                End If

                If store Is Nothing Then
                    Throw New NotLoggedOnException("Could not Logon to the User mailbox using Administrative Previleges. Please review msExchMasterAccountSid if the user account is disabled.")
                Else
                    Using store
                        ' The cache is built before the folder walk because
                        ' RestoreDelegatesOnFolder and GetResolvedDelegatesV2 read it for every
                        ' folder.
                        DelegateCache = New DelegateCacheManager(store)

                        ' OperationResult is used directly as a condition here, relying on its
                        ' Boolean conversion.
                        If OpResult Then
                            DoStatusEvent(EventTypes.MailboxConnected, OpResult.ResultMessage, cancelOperations)
                        End If

                        If Not cancelOperations Then
                            'i need the mailboxowner entryid for future uses (stupid API)
                            mailboxOwnerEntryID = store.MailboxOwnerEntryID
                        End If

                        If Not cancelOperations Then
                            'and i need the mailboxowner display name....stupid API, strikes again!
                            mailboxOwnerDisplayName = store.MailboxOwnerName
                        End If

                        If Not cancelOperations Then
                            ' GetIPMSubtree stores the folder in the IPMSubTree field, which the
                            ' Using block below disposes.
                            OpResult = GetIPMSubtree(store, IPMSubTree)

                            RaiseErrorEvent(OpResult)
                        End If

                        Using IPMSubTree
                            If OpResult Then
                                DoStatusEvent(EventTypes.ChangedFolder, OpResult.ResultMessage, cancelOperations, _
                                              New DictionaryEntry("totalfoldercount", IPMSubTree.ExpandedSubfolderCount),
                                              New DictionaryEntry("messagecount", IPMSubTree.ContentCount(False)),
                                              New DictionaryEntry("foldercount", IPMSubTree.ImmediateSubfolderCount),
                                              New DictionaryEntry("foldersize", IPMSubTree.Size))
                            End If

                            ' The header line, with the connected server name and both DNs, is
                            ' written only when the file is new.
                            Dim logfile As String = GetLogfilePathName(Mailbox.MailboxDN, store.MailboxOwnerName)
                            Try
                                If Not String.IsNullOrEmpty(logfile) AndAlso Not File.Exists(logfile) Then
                                    File.WriteAllText(logfile, store.ConnectedServerName & vbTab &
                                                    Mailbox.MailboxDN & vbTab &
                                                    Mailbox.MailboxServerDN & vbCrLf & vbCrLf)
                                End If
                            Catch ex As Exception
                                Try
                                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\DelProcessExceptions.txt", DateAndTime.Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                                Catch
                                End Try
                                logfile = String.Empty
                            End Try
                            ' The log path is passed along so each restored delegate can be
                            ' appended by SaveDelegateInfoToFile.
                            RestoreDelegatesOnFolder(IPMSubTree, logfile)

                            ' EnumerateFolders restores the folder it is given and then recurses
                            ' into each of its children.
                            EnumerateFolders(IPMSubTree, logfile)

                            'newer versions of outlook only save the delgates on the actual calendar (not keeping a copy in freebusy)
                            'when running ScriptRunner there is a problem resolving delegates on the FreeBusy folder.  This should be a
                            'no-op for cases when the delegates cannot be resolved, but should set the permissions for outlook users
                            Try
                                Using calFolder = store.GetCalendarFolder(), inboxFolder = store.GetInboxFolder()
                                    Dim FBEntryID As Mapi.NET.EntryID = inboxFolder.BinaryArrayProp(CType(&H36E41102, Mapi.NET.TagTypes.MV_Binary))(3)
                                    If FBEntryID IsNot Nothing AndAlso FBEntryID.Length > 0 Then
                                        Using freebusyFolder = store.FolderFromID(FBEntryID)
                                            For Each entry In calFolder.IteratePermissions
                                                freebusyFolder.SetPermissions(entry)
                                            Next
                                        End Using
                                    End If
                                End Using
                                DoStatusEvent(EventTypes.ProcessingDelegate, "Copied the delegates from the calendar to the FreeBusy folder", cancelOperations)
                            Catch ex As Exception
                                ' Unlike the other resolve methods, a failed FreeBusy copy here is
                                ' written to DelProcessExceptions.txt. A failure of that write is
                                ' not caught and leaves the method.
                                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\DelProcessExceptions.txt", DateAndTime.Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                            End Try

                        End Using
                    End Using
                End If
            End If
        End If

        Return OpResult
    End Function

    ''' <summary>
    ''' Builds "&lt;owner&gt; [&lt;last cn= part&gt;].delegates.txt" under My Documents\Migration
    ''' Logs\Production\Delegates, creating that folder when needed. Any exception returns "", which
    ''' callers treat as "no logging".
    ''' </summary>
    Private Function GetLogfilePathName(MailboxDN As String, MailboxOwnerName As String) As String
        Dim retVal As String

        Try
            ' Example: "/o=Org/ou=Site/cn=Recipients/cn=user1" with owner "Owner" gives "Owner
            ' [user1].delegates.txt". The split is case-sensitive, so "/O=ORG/CN=USER1" stays
            ' whole and its slashes become "_" below.
            Dim mailboxName() As String = MailboxDN.Split(New String() {"cn="}, StringSplitOptions.RemoveEmptyEntries)
            Dim logFileName As String = MailboxOwnerName & " [" & mailboxName(mailboxName.Length - 1) & "].delegates.txt"
            'clean the invalid filename chars
            For Each ch As Char In Path.GetInvalidFileNameChars
                logFileName = logFileName.Replace(ch, "_")
            Next
            ' Creating the folder here lets the callers append without checking for the directory
            ' themselves.
            If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\Production\Delegates") Then
                Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\Production\Delegates")
            End If
            logFileName = String.Format("{0}\Migration Logs\Production\Delegates\{1}", My.Computer.FileSystem.SpecialDirectories.MyDocuments, logFileName)

            retVal = logFileName
        Catch ex As Exception
            retVal = String.Empty
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Returns the live table, not a copy. It accumulates rows over every Resolve call on this
    ''' instance and is never cleared here.
    ''' </summary>
    Public ReadOnly Property AmbiguousDelegates() As DataTable
        Get
            Return _ambiguousDelegates
        End Get
    End Property

    ''' <summary>
    ''' Recreated at the start of each Resolve method, so it holds only the last mailbox's values;
    ''' it is Nothing before the first call.
    ''' </summary>
    Public ReadOnly Property UnresolvableDelegates() As List(Of String)
        Get
            Return _collUnresolvableDelegates
        End Get
    End Property

    ''' <summary>
    ''' Walks depth-first: raises a status event, restores this folder's delegates, then opens each
    ''' child by entry ID from the store field and recurses, disposing each child after its subtree
    ''' is done. Cancellation is checked once per folder, so a cancel stops processing at the next
    ''' folder visited.
    ''' </summary>
    Public Function EnumerateFolders(ByVal FolderToEnumerate As Mapi.NET.Folder, Optional ByVal Log As String = "") As Boolean
        DoStatusEvent(EventTypes.ChangedFolder, "Resolving delegates on folder: " & FolderToEnumerate.DisplayName, cancelOperations)

        If cancelOperations Then
            Return False ' No need to enumerate this subfolder's child folders
        Else
            RestoreDelegatesOnFolder(FolderToEnumerate, Log)

            For Each child In FolderToEnumerate.ChildFolderList
                ' Children without an entry ID are skipped.
                If child.Value IsNot Nothing Then
                    Using vfolder As Mapi.NET.Folder = store.FolderFromID(child.Value)
                        EnumerateFolders(vfolder, Log)
                    End Using
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Appends one tab-separated line per restored delegate: folder entry ID, folder path, X500,
    ''' numeric rights and rights flag names. An empty file name is noted in
    ''' DelProcessExceptions.txt next to the application, and nothing else is written.
    ''' </summary>
    Private Sub SaveDelegateInfoToFile(ByVal FileName As String, ByVal FolderID As String, ByVal FolderName As String,
                                 ByVal DelegateName As String, ByVal Rights As String, rightsEnum As String)

        If String.IsNullOrEmpty(FileName) Then
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\DelProcessExceptions.txt", Now().ToString("s") & " - " & "Log file path is empty", True)
            Catch
            End Try
            Exit Sub
        End If

        Try
            FileIO.FileSystem.WriteAllText(FileName, FolderID & vbTab & FolderName & vbTab & DelegateName & vbTab & Rights & vbTab & rightsEnum & ControlChars.NewLine, True)
        Catch ex As Exception
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\DelProcessExceptions.txt", Now().ToString("s") & " - " & ex.Message & ControlChars.NewLine & ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine, True)
            Catch
            End Try
        End Try


    End Sub

    ''' <summary>
    ''' For each cached delegate of the folder, removes a trailing "migrated" or "$migrated", picks
    ''' an LDAP filter by format and searches under _adSearchRoot. One hit becomes a resolved entry
    ''' built from its legacyExchangeDN and is stored in the cache item's ResolvedID. Several hits
    ''' go to the unresolved output and the ambiguous table. No hit goes to the unresolved output
    ''' and UnresolvableDelegates unless the value is excluded. Resolved entries are returned;
    ''' unresolved ones come back through the ByRef argument.
    ''' </summary>
    Private Function GetResolvedDelegatesV2(ByVal folder As Folder, ByRef unresolved() As Wrappers.AccessControlEntry) As Wrappers.AccessControlEntry()
        Dim collUnresolvedDelegates As New List(Of Wrappers.AccessControlEntry)()
        Dim collResolvedDelegate As New List(Of Wrappers.AccessControlEntry)()

        ' The searcher is created once with subtree scope and reused for every delegate by
        ' changing its Filter.
        Using searcher As DirectorySearcher = CreateDirectorySearcher(True, _adSearchRoot, SearchScope.Subtree, "", "legacyExchangeDN")
            DelegateCache.LoadCache()

            For Each item In DelegateCache.GetDelegates(folder.EntryID, True).Values
                Dim lookupForX500 As String = item.OriginalDelegateID

                'trim off any migrated suffixes
                lookupForX500 = Text.RegularExpressions.Regex.Replace(lookupForX500, "\$?migrated$", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If lookupForX500.StartsWith("nt user:", StringComparison.OrdinalIgnoreCase) Then
                    Dim match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(lookupForX500, "NT User:(?<domain>[0-9A-z.-]+)\\(?<username>[0-9A-z-$%]+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                    If match.Success Then
                        searcher.Filter = String.Format(ADSearchFilderForDelegatesByNtId, match.Groups("domain").Value & "\5c" & match.Groups("username").Value)
                    Else
                        match = System.Text.RegularExpressions.Regex.Match(lookupForX500, "NT User:(?<sid>s[0-9A-Fa-f-]+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                        If match.Success Then
                            searcher.Filter = String.Format(ADSearchFilderForDelegatesBySid, match.Groups("sid").Value)
                        Else
                            searcher.Filter = String.Format(ADSearchFilterForDelegates, EscapeFilterValue(lookupForX500))
                        End If
                    End If
                Else
                    searcher.Filter = String.Format(ADSearchFilterForDelegates, EscapeFilterValue(lookupForX500))
                End If

                ' An empty collection and Nothing are both treated as no match.
                Dim collResults As SearchResultCollection = searcher.FindAll()
                If collResults IsNot Nothing AndAlso collResults.Count <> 0 Then
                    Using collResults
                        ' Only an exact single hit is accepted, so a value shared by two objects
                        ' is never granted.
                        If collResults.Count = 1 Then
                            collResolvedDelegate.Add(New Wrappers.AccessControlEntry(TryGet(Of String)(collResults(0), "legacyExchangeDN"), Mapi.NET.Enums.AddrEntryDisplayType.DT_MAILUSER, item.Rights))
                            ' ResolvedID records the legacyExchangeDN that will be granted for
                            ' this cache item.
                            item.ResolvedID = TryGet(Of String)(collResults(0), "legacyExchangeDN")

                            'remove the item from the unresolved list
                            _collUnresolvableDelegates.Remove(lookupForX500.Trim.ToLower)
                        Else
                            'To avoid ambiguous names in the mailbox, these are being deleted for now.  
                            'Add to the unresolved collection when deleting
                            collUnresolvedDelegates.Add(New Wrappers.AccessControlEntry(item.OriginalDelegateID, Enums.AddrEntryDisplayType.DT_MAILUSER, item.Rights))

                            For Each e As SearchResult In collResults
                                ' Adds one ambiguous-table row per matching object, keyed by its
                                ' directory path so repeated lookups don't add duplicate rows.
                                AddAmbiguousDelegate(e.Path, TryGet(Of String)(e, "legacyExchangeDN"), lookupForX500, item.Rights)
                            Next
                        End If
                    End Using
                Else
                    'only add the item if it is not on the exclusions list
                    If Not _collExclusionDelegates.Contains(lookupForX500.Trim.ToLower) AndAlso _
                        Not _collExclusionDelegates.Contains(item.OriginalDelegateID.Trim.ToLower) Then
                        ' Reached only when neither the stripped value nor the original ID, both
                        ' trimmed and lowercased, is in the exclusions.
                        collUnresolvedDelegates.Add(New Wrappers.AccessControlEntry(item.OriginalDelegateID, Enums.AddrEntryDisplayType.DT_MAILUSER, item.Rights))

                        'add the entry if it doesn't already exist
                        If Not _collUnresolvableDelegates.Contains(lookupForX500.Trim.ToLower) Then
                            ' Stored once as the trimmed, lowercased stripped value, the same form
                            ' that Remove uses after a later single hit.
                            _collUnresolvableDelegates.Add(lookupForX500.Trim.ToLower)
                        End If
                    End If
                End If
            Next

            unresolved = collUnresolvedDelegates.ToArray()

            Return collResolvedDelegate.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Applies the same filter selection, search and classification as GetResolvedDelegatesV2. It
    ''' also sets ResolvedID and updates the ambiguous and unresolvable collections in the same way.
    ''' </summary>
    Private Function GetResolvedDelegatesV2_MapiOnly(ByVal folder As Folder, ByRef unresolved() As Wrappers.AccessControlEntry) As Wrappers.AccessControlEntry()
        Dim collUnresolvedDelegates As New List(Of Wrappers.AccessControlEntry)()
        Dim collResolvedDelegate As New List(Of Wrappers.AccessControlEntry)()

        Using searcher As DirectorySearcher = CreateDirectorySearcher(True, _adSearchRoot, SearchScope.Subtree, "", "legacyExchangeDN")
            DelegateCache.LoadCache()

            For Each item In DelegateCache.GetDelegates(folder.EntryID, True).Values
                Dim lookupForX500 As String = item.OriginalDelegateID

                'trim off any migrated suffixes
                lookupForX500 = Text.RegularExpressions.Regex.Replace(lookupForX500, "\$?migrated$", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If lookupForX500.StartsWith("nt user:", StringComparison.OrdinalIgnoreCase) Then
                    Dim match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(lookupForX500, "NT User:(?<domain>[0-9A-z.-]+)\\(?<username>[0-9A-z-$%]+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                    If match.Success Then
                        searcher.Filter = String.Format(ADSearchFilderForDelegatesByNtId, match.Groups("domain").Value & "\5c" & match.Groups("username").Value)
                    Else
                        match = System.Text.RegularExpressions.Regex.Match(lookupForX500, "NT User:(?<sid>s[0-9A-Fa-f-]+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                        If match.Success Then
                            searcher.Filter = String.Format(ADSearchFilderForDelegatesBySid, match.Groups("sid").Value)
                        Else
                            searcher.Filter = String.Format(ADSearchFilterForDelegates, EscapeFilterValue(lookupForX500))
                        End If
                    End If
                Else
                    searcher.Filter = String.Format(ADSearchFilterForDelegates, EscapeFilterValue(lookupForX500))
                End If

                Dim collResults As SearchResultCollection = searcher.FindAll()
                If collResults IsNot Nothing AndAlso collResults.Count <> 0 Then
                    Using collResults
                        If collResults.Count = 1 Then
                            collResolvedDelegate.Add(New Wrappers.AccessControlEntry(TryGet(Of String)(collResults(0), "legacyExchangeDN"), Mapi.NET.Enums.AddrEntryDisplayType.DT_MAILUSER, item.Rights))
                            item.ResolvedID = TryGet(Of String)(collResults(0), "legacyExchangeDN")

                            'remove the item from the unresolved list
                            _collUnresolvableDelegates.Remove(lookupForX500.Trim.ToLower)
                        Else
                            'To avoid ambiguous names in the mailbox, these are being deleted for now.  
                            'Add to the unresolved collection when deleting
                            collUnresolvedDelegates.Add(New Wrappers.AccessControlEntry(item.OriginalDelegateID, Enums.AddrEntryDisplayType.DT_MAILUSER, item.Rights))

                            For Each e As SearchResult In collResults
                                AddAmbiguousDelegate(e.Path, TryGet(Of String)(e, "legacyExchangeDN"), lookupForX500, item.Rights)
                            Next
                        End If
                    End Using
                Else
                    'only add the item if it is not on the exclusions list
                    If Not _collExclusionDelegates.Contains(lookupForX500.Trim.ToLower) AndAlso
                        Not _collExclusionDelegates.Contains(item.OriginalDelegateID.Trim.ToLower) Then
                        collUnresolvedDelegates.Add(New Wrappers.AccessControlEntry(item.OriginalDelegateID, Enums.AddrEntryDisplayType.DT_MAILUSER, item.Rights))

                        'add the entry if it doesn't already exist
                        If Not _collUnresolvableDelegates.Contains(lookupForX500.Trim.ToLower) Then
                            _collUnresolvableDelegates.Add(lookupForX500.Trim.ToLower)
                        End If
                    End If
                End If
            Next

            unresolved = collUnresolvedDelegates.ToArray()

            Return collResolvedDelegate.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Restores one folder from one of two sources: the delegate cache when it has entries for the
    ''' folder, otherwise the serialized list kept in the folder's string property. Each resolved
    ''' entry is granted, its cache item is marked restored with a time stamp, and a line goes to
    ''' the log. Afterwards the cache is saved, or the property is rewritten with only the
    ''' unresolved entries. A failure to grant one entry raises OperationException and the loop
    ''' continues; other exceptions are counted and reported once for the folder.
    ''' </summary>
    Private Sub RestoreDelegatesOnFolder(ByVal FolderToEnumerate As Mapi.NET.Folder, Optional ByRef Log As String = "")
        Dim FolderName As String = FolderToEnumerate.Pathname("\")

        Try
            ' An exception thrown by a handler of this first event is swallowed.
            RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "Inspecting Delegates for folder: " & FolderName, Nothing, cancelOperations)
        Catch
        End Try

        ' The serialized delegate list stored as text on the folder; it is empty when the folder
        ' never had one.
        Dim delList As String = FolderToEnumerate.TextProp(CType(&H3E00001E, Mapi.NET.TagTypes.Strings))
        Dim notrestored() As Wrappers.AccessControlEntry = Nothing

        DelegateCache.LoadCache()

        ' Either source is enough to enter. When the cache has entries for the folder they are
        ' used, and the text list is not parsed.
        If Not String.IsNullOrEmpty(delList) OrElse DelegateCache.HasDelegatesForFolder(FolderToEnumerate.EntryID) Then
            Try
                Dim unresolvedDelegates() As Wrappers.AccessControlEntry = Nothing

                If DelegateCache.HasDelegatesForFolder(FolderToEnumerate.EntryID) Then
                    unresolvedDelegates = GetResolvedDelegatesV2(FolderToEnumerate, notrestored)
                Else
                    unresolvedDelegates = GetResolvedDelegates(delList, _adSearchRoot, notrestored)
                End If

                ' The array holds the entries that resolved to exactly one directory object, and
                ' only these are granted.
                If unresolvedDelegates.Length <> 0 Then
                    RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "Attempting restoration of " & unresolvedDelegates.Length & " delegates on folder: " & FolderName, Nothing, cancelOperations)

                    For Each item In unresolvedDelegates
                        Try
                            RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "Attempting to add: " & item.X500 & " with the following rights (" & CType(item.Rights, UInteger) & "): " & item.Rights.ToString & ", to the folder: " & FolderName, Nothing, cancelOperations)
                            ' Grants the entry's own rights value to its entry ID.
                            FolderToEnumerate.SetPermissions((item.EntryID, item.Rights))

                            RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "Add completed.", Nothing, cancelOperations)

                            'update the cache item
                            Dim cacheItem As DelegateCacheItem = DelegateCache.GetResolvedDelegate(FolderToEnumerate.EntryID, item.X500)
                            ' When no cache item matches, only the log line below is written.
                            If cacheItem IsNot Nothing Then
                                cacheItem.Restored = True
                                cacheItem.DateRestored = DateTime.Now
                            End If

                            'save info to file
                            SaveDelegateInfoToFile(Log, FolderToEnumerate.EntryID.ToString, FolderName, item.X500, CStr(CType(item.Rights, UInteger)), item.Rights.ToString())
                        Catch ex As Exception
                            RaiseErrorEvent(New OperationResult(False, "AddACE", "Error when trying to add the permission to the folder [" & ex.Message & "]", ex))
                        End Try
                    Next
                End If

                'save changes to the cache file
                If Not DelegateCache.IsNew Then
                    ' When the cache already existed, the report lists every delegate GetDelegates
                    ' returns for the folder. The cache is then saved, including the Restored
                    ' flags just set.
                    Dim strDelegates As New System.Text.StringBuilder()

                    For Each item In DelegateCache.GetDelegates(FolderToEnumerate.EntryID, True)
                        strDelegates.AppendLine(vbTab & "[X500:" & item.Value.OriginalDelegateID & "] with the following rights: " & CType(item.Value.Rights, Mapi.NET.Flags.FolderRights).ToString)
                    Next

                    ' An empty list means GetDelegates returned nothing for this folder.
                    If strDelegates.Length = 0 Then
                        RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "All delegates for the folder have been restored", Nothing, cancelOperations)
                    Else
                        RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "The following X500 addresses represent unresolved delegates on the folder: " & FolderName & vbCrLf & strDelegates.ToString, Nothing, cancelOperations)
                    End If

                    'save the file
                    DelegateCache.SaveChanges()
                Else
                    'this is the older delegate serialization
                    'update the CommentsW property, possibly with an unresolved list
                    If Not delList = "" Then
                        'can be called on both types of folders, but should only increment only when the delegates couldn't be resolved
                        _foldersWithUnresolvedDelegates += 1

                        ' In this branch delList has been rewritten by GetResolvedDelegates
                        ' through ByRef. It now holds the SOAP text of the still-unresolved
                        ' entries, with its "NEWDELEGATELIST::" prefix removed. The folder counter
                        ' rises once for the whole folder.
                        Dim unresolvedsb As New Text.StringBuilder()
                        For Each unr In notrestored
                            unresolvedsb.AppendLine(vbTab & "[X500:" & unr.X500 & "] with the following rights: " & unr.Rights.ToString)
                        Next

                        RaiseEvent StatusEvent(EventTypes.ProcessingDelegate, "The following X500 addresses represent unresolved delegates on the folder: " & FolderName & vbCrLf & unresolvedsb.ToString, Nothing, cancelOperations)
                        ' The prefix is written back in front, so the next GetResolvedDelegates
                        ' call turns the text into bytes with UTF-8 instead of Unicode.
                        FolderToEnumerate.StringProp(CType(&H3E00001F, Mapi.NET.TagTypes.UniStrings)) = "NEWDELEGATELIST::" & delList
                    Else
                        ' Every legacy entry resolved, so the property is cleared. The next run
                        ' skips this folder unless the cache has entries for it.
                        FolderToEnumerate.StringProp(CType(&H3E00001F, Mapi.NET.TagTypes.UniStrings)) = ""
                    End If
                End If
            Catch ex As Exception
                ' Counted once per folder. The exception object is also passed in the event data
                ' under the Exception enum key.
                _foldersWithUnresolvedDelegates += 1
                DoStatusEvent(EventTypes.Exception, ex.Message, cancelOperations, _
                              New DictionaryEntry(EventTypes.Exception, ex))
            End Try
        Else
            'no changes to the delegates
            'nothing to do
        End If
    End Sub

    ''' <summary>
    ''' Decodes the folder's serialized delegate list. Text with the "NEWDELEGATELIST::" prefix is
    ''' turned into bytes with UTF-8 after the prefix is removed; other text uses UTF-16
    ''' (Encoding.Unicode). Only an AccessControlEntry array is processed, and each entry is
    ''' resolved against the directory as in GetResolvedDelegatesV2. The unresolved entries are
    ''' serialized back into originalSerializedDelegates, which becomes "" when none remain.
    ''' </summary>
    Private Function GetResolvedDelegates(ByRef originalSerializedDelegates As String, ADsearchroot As DirectoryEntry, ByRef UnresolvedDelegates() As Wrappers.AccessControlEntry) As Wrappers.AccessControlEntry()
        Dim isNewStyleSD As Boolean = originalSerializedDelegates.StartsWith("NEWDELEGATELIST::")

        Dim buffer As Byte() = Nothing
        If isNewStyleSD Then
            ' The caller's string loses the prefix here because it is passed ByRef;
            ' RestoreDelegatesOnFolder adds it back when saving.
            originalSerializedDelegates = originalSerializedDelegates.Substring("NEWDELEGATELIST::".Length)
            ' Deserialize using utf8
            buffer = System.Text.Encoding.UTF8.GetBytes(originalSerializedDelegates)
        Else
            ' Deserialize using unicode
            buffer = System.Text.Encoding.Unicode.GetBytes(originalSerializedDelegates)
        End If

        Dim ms As New MemoryStream(buffer)

        Dim unresolvedDelList As List(Of Wrappers.AccessControlEntry)
        Try
            ' A deserialization error reaches RestoreDelegatesOnFolder through the rethrow below,
            ' where the folder is counted as failed.
            Dim DelegatesToBeUpdated As Object = _soapFormatter.Deserialize(ms)
            unresolvedDelList = New List(Of Wrappers.AccessControlEntry)

            'Exchange 2003 sends us a AdrList
            If TypeOf DelegatesToBeUpdated Is Wrappers.AccessControlEntry() Then
                Dim resolvedDelList As New List(Of Wrappers.AccessControlEntry)()

                ' Resolve the delegates from the object retrieved from the delegateToBeUpdated object
                Using searcher As DirectorySearcher = CreateDirectorySearcher(True, ADsearchroot, SearchScope.Subtree, "", "legacyExchangeDN")
                    For Each de As Wrappers.AccessControlEntry In DelegatesToBeUpdated
                        Dim lookupForX500 As String = de.X500
                        ' Removes a trailing "migrated" or "$migrated", ignoring case, before the
                        ' format checks, the same way as the cache-based lookup.
                        lookupForX500 = Text.RegularExpressions.Regex.Replace(lookupForX500, "\$?migrated$", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                        If lookupForX500.StartsWith("nt user:", StringComparison.OrdinalIgnoreCase) Then
                            Dim match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(lookupForX500, "NT User:(?<domain>[0-9A-z.-]+)\\(?<username>[0-9A-z-$%]+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                            If match.Success Then
                                searcher.Filter = String.Format(ADSearchFilderForDelegatesByNtId, match.Groups("domain").Value & "\5c" & match.Groups("username").Value)
                            Else
                                match = System.Text.RegularExpressions.Regex.Match(lookupForX500, "NT User:(?<sid>s[0-9A-Fa-f-]+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                                If match.Success Then
                                    searcher.Filter = String.Format(ADSearchFilderForDelegatesBySid, match.Groups("sid").Value)
                                Else
                                    searcher.Filter = String.Format(ADSearchFilterForDelegates, EscapeFilterValue(lookupForX500))
                                End If
                            End If
                        Else
                            searcher.Filter = String.Format(ADSearchFilterForDelegates, EscapeFilterValue(lookupForX500))
                        End If
                        Dim collResults As SearchResultCollection = searcher.FindAll()
                        If collResults IsNot Nothing AndAlso collResults.Count <> 0 Then
                            Using collResults
                                If collResults.Count = 1 Then
                                    ' A resolved entry is rebuilt from the directory's
                                    ' legacyExchangeDN with the original rights.
                                    resolvedDelList.Add(New Wrappers.AccessControlEntry(TryGet(Of String)(collResults(0), "legacyExchangeDN"), Enums.AddrEntryDisplayType.DT_MAILUSER, de.Rights))

                                    'remove the item from the unresolved list
                                    _collUnresolvableDelegates.Remove(lookupForX500.Trim.ToLower)
                                Else
                                    'To avoid ambiguous names in the mailbox, the are being deleted for now.  Add to the unresolved collection when deleting
                                    unresolvedDelList.Add(de)

                                    For Each e As SearchResult In collResults
                                        ' Rights are stored as the integer value of the entry's
                                        ' rights.
                                        AddAmbiguousDelegate(e.Path, TryGet(Of String)(e, "legacyExchangeDN"), lookupForX500, CType(de.Rights, Integer))
                                    Next
                                End If
                            End Using
                        Else
                            'only add the item if it is not on the exclusions list
                            If Not _collExclusionDelegates.Contains(lookupForX500.Trim.ToLower) AndAlso _
                                Not _collExclusionDelegates.Contains(de.X500.Trim.ToLower) Then

                                unresolvedDelList.Add(de)

                                'add the entry if it doesn't already exist
                                If Not _collUnresolvableDelegates.Contains(lookupForX500.Trim.ToLower) Then
                                    _collUnresolvableDelegates.Add(lookupForX500.Trim.ToLower)
                                End If
                            End If
                        End If
                    Next
                End Using

                'its not really unresolved if we couldn't resolve anything.  Just return resolved dels which is filled with original delegate
                If unresolvedDelList.Count <> 0 Then
                    ' The unresolved entries are re-serialized with the same SOAP formatter and
                    ' read back as text with StreamReader. The UTF-8 branch above then reads this
                    ' text on the next run.
                    UnresolvedDelegates = unresolvedDelList.ToArray()

                    ms = New MemoryStream()
                    _soapFormatter.Serialize(ms, unresolvedDelList.ToArray())
                    ms.Seek(0, SeekOrigin.Begin)
                    originalSerializedDelegates = New StreamReader(ms).ReadToEnd()
                    ms.Close()
                Else
                    ' An empty string tells RestoreDelegatesOnFolder to clear the folder property.
                    originalSerializedDelegates = ""
                End If

                Return resolvedDelList.ToArray()
            End If
        Catch ex As Exception
            Throw ex
        End Try

        ' Reached when the payload is not an AccessControlEntry array. Nothing is granted, and the
        ' caller keeps the text, minus any prefix, as the list to write back.
        Return CType(Array.CreateInstance(GetType(Wrappers.AccessControlEntry), 0), Wrappers.AccessControlEntry())
    End Function

    ''' <summary>
    ''' Finds the property among the result's property names, ignoring case, and converts its value
    ''' with CType. A missing property or a failed conversion, such as a multi-valued property read
    ''' as String, gives Nothing.
    ''' </summary>
    Private Function TryGet(Of T)(DirectorySearchResult As SearchResult, PropertyName As String) As T
        For Each propname As String In DirectorySearchResult.Properties.PropertyNames
            If String.Equals(propname, PropertyName, StringComparison.OrdinalIgnoreCase) Then
                Try
                    Return CType(GetValueForSearchResult(DirectorySearchResult.Properties(propname)), T)
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Zero values give Nothing, one value gives that value, and more give an Object array copied
    ''' from the collection.
    ''' </summary>
    Private Function GetValueForSearchResult(SearchResultProperty As ResultPropertyValueCollection) As Object
        If SearchResultProperty.Count = 0 Then
            Return Nothing
        ElseIf SearchResultProperty.Count = 1 Then
            Return SearchResultProperty(0)
        Else
            Return ArrayList.Adapter(SearchResultProperty).ToArray
        End If
    End Function

    Private Sub AddAmbiguousDelegate(ByVal WindowsDN As String, ByVal LegacyExchangeDN As String, ByVal X500SearchedFor As String, ByVal DelegateRights As Integer)
        ' The DataTable.Select expression doubles single quotes, so "CN=O'Hare" is searched as
        ' 'CN=O''Hare'. Rows are unique by windowsdn only.
        If _ambiguousDelegates.Select("windowsdn='" & If(WindowsDN, "").Replace("'", "''") & "'").Length = 0 Then
            Dim dr As DataRow = _ambiguousDelegates.NewRow()
            dr.ItemArray = {WindowsDN, LegacyExchangeDN, X500SearchedFor, DelegateRights}
            _ambiguousDelegates.Rows.Add(dr)
        End If
    End Sub

    ''' <summary>
    ''' Checks that the mailbox can be opened by opening it and disposing it at once. When not
    ''' logged on it returns a failed result instead of throwing. The local store hides the field,
    ''' so the class's current store is untouched.
    ''' </summary>
    Public Function MailboxReady(MailboxToCheck As Mailbox) As OperationResult
        If Not loggedOn Then
            Return New OperationResult(False, "MailboxReady", "Cannot check mailbox until MAPI has been logged on", New NotLoggedOnException("Not Logged On To MAPI"))
        Else
            Dim store As Mapi.NET.Store = Nothing

            ' Assigning to the function name sets the return value, so GetMailboxStore's result is
            ' returned after the store is disposed.
            MailboxReady = GetMailboxStore(session, MailboxToCheck, store)

            If store IsNot Nothing Then
                store.Dispose()
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills subtreeFolder by reference and turns any exception into a failed result.
    ''' </summary>
    Private Function GetIPMSubtree(ByVal mailboxStore As Mapi.NET.Store, ByRef subtreeFolder As Mapi.NET.Folder) As OperationResult
        If mailboxStore Is Nothing Then
            Return New OperationResult(False, "GetIPMSubtree", "Cannot get the IPMSubtree if the store object is null", New ArgumentNullException("Store"))
        Else
            Try
                subtreeFolder = mailboxStore.GetIPMSubtreeFolder()

                Return New OperationResult(True, "GetIPMSubtree", "Successfully retrieved the IPMSubtree from the store: Store=" & mailboxStore.DisplayName, Nothing)
            Catch ex As Exception
                Return New OperationResult(False, "GetIPMSubtree", "An error occurred when attempting to get the IPMSubtree from the store: Store=" & mailboxStore.DisplayName, ex)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Opens the mailbox in one of three ways. With AutoDiscoverHostOrURL set and SMTP empty, it
    ''' opens by mailbox DN through autodiscover. With both set, it opens by SMTP address through
    ''' autodiscover. Otherwise it opens by mailbox DN and server name. The opened store is written
    ''' to mailboxStore; an exception becomes a failed result and leaves mailboxStore as it was.
    ''' </summary>
    Private Function GetMailboxStore(ByVal mapiSession As Mapi.NET.Session, ByVal Mailbox As Mailbox, ByRef mailboxStore As Mapi.NET.Store) As OperationResult
        If mapiSession Is Nothing Then
            Return New OperationResult(False, "GetMailboxStore", "Cannot get a mailbox store if the session object is null", New ArgumentNullException("Session"))
        Else
            Try
                If Not String.IsNullOrEmpty(Mailbox.AutoDiscoverHostOrURL) Then
                    If String.IsNullOrEmpty(Mailbox.SMTP) Then
                        mailboxStore = mapiSession.OpenExchangeMailbox(Mailbox.MailboxDN, Mailbox.AutoDiscoverHostOrURL, Mailbox.AutoDiscoverCreds, CType(&H40D, Flags.PR_PROFILE_OPEN_FLAGS), CType(&H1A5, Flags.OpenMsgStoreFlags), Nothing, True)
                    Else
                        ' The SMTP open uses a different profile-open flag set from the two DN
                        ' opens and adds one more flag only when IsOffice365 is False. The
                        ' store-open flags are the same in all three calls.
                        mailboxStore = mapiSession.OpenExchangeMailbox(Mailbox.SMTP, Mailbox.AutoDiscoverHostOrURL, Mailbox.AutoDiscoverCreds, CType(CType(&H8, Flags.PR_PROFILE_OPEN_FLAGS) Or IIf(IsOffice365, 0, CType(&H1, Flags.PR_PROFILE_OPEN_FLAGS)), Flags.PR_PROFILE_OPEN_FLAGS), CType(&H1A5, Flags.OpenMsgStoreFlags), Nothing, True)
                    End If
                Else
                    mailboxStore = mapiSession.OpenExchangeMailbox(Mailbox.MailboxDN, Mailbox.MailboxServerName, CType(&H40D, Flags.PR_PROFILE_OPEN_FLAGS), CType(&H1A5, Flags.OpenMsgStoreFlags), True)
                End If

                Return New OperationResult(True, "GetMailboxStore", "Successfully retrieved the mailbox store: MailboxDN=" & Mailbox.MailboxDN, Nothing)
            Catch ex As Exception
                Return New OperationResult(False, "GetMailboxStore", "An error occurred when attempting to get the mailbox store: MailboxDN=" & Mailbox.MailboxDN, ex)
            End Try
        End If
    End Function

    Private Sub RaiseErrorEvent(ByVal Op As OperationResult)
        ' Uses OperationResult's Boolean conversion, so only a failed result raises the event.
        If Not Op Then
            RaiseEvent OperationException(Op, cancelOperations)
        End If
    End Sub

    ''' <summary>
    ''' Logs the session on with one of two fixed flag sets chosen by ShowLogonUI, using the given
    ''' credentials. On success it sets loggedOn. On failure the result's exception is built from
    ''' the returned HRESULT together with the session's last-error lookup.
    ''' </summary>
    Private Function SessionLogon(ByVal mapiSession As Mapi.NET.Session, Optional ByVal ShowLogonUI As Boolean = False, Optional ByVal InlineCreds As System.Net.NetworkCredential = Nothing) As OperationResult
        If mapiSession Is Nothing Then
            Return New OperationResult(False, "SessionLogon", "Cannot logon if the Session object is null", New ArgumentNullException("Session"))
        Else
            Try
                Dim logonFlags As Flags.MapiLogonFlags

                If ShowLogonUI Then
                    logonFlags = CType(&H803B, Flags.MapiLogonFlags)
                Else
                    logonFlags = CType(&H803A, Flags.MapiLogonFlags)
                End If

                ' Assigned even when InlineCreds is Nothing.
                mapiSession.LogonCredentials = InlineCreds
                Dim result As Structs.HResult = mapiSession.Logon(logonFlags)
                If result.Success Then
                    loggedOn = True
                    Return New OperationResult(True, "SessionLogon", "Logged on to the supplied profile", Nothing)
                Else
                    Return New OperationResult(False, "SessionLogon", "Failed to log on to the supplied profile",
                                               result.Exception(AddressOf mapiSession.IMapiSession.GETLASTERROR, ""))
                End If
            Catch ex As Exception
                Return New OperationResult(False, "SessionLogon", "An error occurred when attempting to log on to the supplied profile", ex)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Only checks that the registry container for the key can be opened; the reference is set back
    ''' to Nothing right away instead of being kept in profileKey.
    ''' </summary>
    Private Function SetProfileKey(Optional ByVal Key As String = "MAPI\Profiles") As OperationResult
        Try
            profileKey = GetAppSettingContainerFromRegistry(Key, False, "")

            If profileKey Is Nothing Then
                Return New OperationResult(False, "SetProfileKey", "Failed to create/open the profilekey.", Nothing)
            Else
                profileKey = Nothing
                Return New OperationResult(True, "SetProfileKey", "Successfully Created/Opened the Profile Key: " & Key, Nothing)
            End If
        Catch ex As Exception
            Return New OperationResult(False, "SetProfileKey", "An error occurred when attempting to create/open the registry key to use with mapi profiles", ex)
        End Try
    End Function

    ' X500 addresses hold "(" and ")" (FYDIBOHF23SPDLT), which must be escaped inside a filter.
    Private Shared Function EscapeFilterValue(value As String) As String
        ' Example: "a*(b)" becomes "a\2a\28b\29". The backslash must be replaced first; doing it
        ' later would escape the backslashes introduced by the other replacements.
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29")
    End Function

    ''' <summary>
    ''' Returns an existing profile of this name unchanged. Otherwise it creates the profile and
    ''' adds the Exchange mailbox service with the given settings and extra properties.
    ''' AdditionalProps must not be Nothing, because ToArray is called on it when the service is
    ''' added.
    ''' </summary>
    Private Function CreateMailboxProfile(ByVal Profilename As String, ByVal ExchangeServer As String, ByVal ExchangeServerDN As String, ByVal MailboxDN As String,
                                    ByRef newProfile As Profiles.Profile, Optional ByVal ROHSettings As Mapi.Net.Profiles.OutlookAnywereSettings = Nothing,
                                    Optional ByVal EncryptRPC As Boolean = False, Optional ByVal AdditionalProps As System.Collections.Generic.List(Of Mapi.NET.Wrappers.PropValue) = Nothing) As OperationResult

        Try
            ' EndsWith is case-sensitive while IndexOf ignores case. Example:
            ' ".../cn=Servers/cn=EX01/cn=Microsoft Private MDB" becomes ".../cn=Servers/cn=EX01".
            If ExchangeServerDN.EndsWith("/cn=Microsoft Private MDB") Then
                ExchangeServerDN = ExchangeServerDN.Remove(ExchangeServerDN.IndexOf("/cn=Microsoft Private MDB", StringComparison.OrdinalIgnoreCase))
            End If

            ' An existing name short-circuits creation, so none of the other arguments affect a
            ' profile that already exists.
            If Not Profiles.Profiles.ProfileExists(Profilename) Then
                newProfile = Profiles.Profiles.CreateProfile(Profilename)

                Try
                    newProfile.AddExchangeMailbox(ExchangeServer, ExchangeServerDN, MailboxDN, ROHSettings, EncryptRPC, AdditionalProps.ToArray, True, False, True, "", "")

                    Return New OperationResult(True, "CreateMailboxProfile", "", Nothing)
                Catch ex As Exception
                    Return New OperationResult(False, "CreateMailboxProfile", "Failed to create the Exchange Server profile. " & ex.Message, ex)
                End Try
            Else
                newProfile = Profiles.Profiles.GetProfile(Profilename)
                Return New OperationResult(True, "CreateMailboxProfile", "Using existing profile, " & Profilename & ". ", Nothing)
            End If
        Catch ex As Exception
            Return New OperationResult(False, "CreateMailboxProfile", ex.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds or reuses a profile named "System Attendant: &lt;server&gt; {&lt;hash&gt;}" for a
    ''' server DN that contains "/cn=Configuration/cn=Servers/cn=". Example:
    ''' ".../cn=Configuration/cn=Servers/cn=EX01" gives the server "EX01", and the mailbox DN
    ''' becomes the server DN plus "/cn=Microsoft System Attendant". A DN without that segment
    ''' throws inside the Try and comes back as a failed result.
    ''' </summary>
    Private Function CreateProfile(ExchangeServerDN As String, ByRef newProfile As Profiles.Profile) As OperationResult
        If String.IsNullOrEmpty(ExchangeServerDN) Then
            Return New OperationResult(False, "CreateProfile", "Parameter ExcahngeServerDN is null.  Cannot create profile.", New ArgumentNullException("ExchangeServerDN"))
        Else
            Try

                If Not System.Text.RegularExpressions.Regex.IsMatch(ExchangeServerDN, "/cn=Configuration/cn=Servers/cn=", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New MapiException("Cannot create a system attendant profile.  The Exchange Server DN is not formatted correctly: " & ExchangeServerDN, CType(&H80070057, Enums.Mapi_Error))
                End If

                ' The lookbehind ignores case and takes everything after the first
                ' "cn=servers/cn=" up to the end, so any further "/cn=" parts stay in the name.
                Dim SystemAttendantMailboxName As String = System.Text.RegularExpressions.Regex.Match(ExchangeServerDN, "(?<=cn=servers/cn=).+$", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Value

                ' The hash is taken from the uppercased DN, so DNs that differ only in case map to
                ' one profile name.
                Dim ProfileName As String = "System Attendant: " & SystemAttendantMailboxName & " {" & ExchangeServerDN.ToUpper.GetHashCode.ToString("X") & "}"

                If Profiles.Profiles.ProfileExists(ProfileName) Then
                    newProfile = Profiles.Profiles.GetProfile(ProfileName)

                    Return New OperationResult(True, "CreateProfile", "Created a new SystemAttendant Profile using the supplied ExchangeServerDN", Nothing)
                Else
                    Try
                        newProfile = Profiles.Profiles.CreateProfile(ProfileName)

                        newProfile.AddExchangeMailbox(SystemAttendantMailboxName, ExchangeServerDN, ExchangeServerDN & "/cn=Microsoft System Attendant", Nothing, True, Nothing, True, False, True, "", "")

                        Return New OperationResult(True, "CreateProfile", "Created a new SystemAttendant Profile using the supplied ExchangeServerDN", Nothing)
                    Catch ex As Exception
                        Return New OperationResult(False, "CreateProfile", "Could not create the SystemAttendant Profile using the supplied ExchangeServerDN. " & ex.Message, ex)
                    End Try
                End If
            Catch ex As Exception
                Return New OperationResult(False, "CreateProfile", "An exception occurred when trying to create the profile", ex)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Derives a profile name from the autodiscover data, then either reuses a profile of that name
    ''' as it is or creates one and adds the mailbox from the parsed autodiscover information. The
    ''' profile ends up in the profile field for LogonMailbox. Long names are capped by replacing
    ''' the tail of the address with "…" plus 8 hex digits of the lowercased address's hash.
    ''' </summary>
    Public Function CreateProfile(ByVal AutoDiscoverXML As String, ByVal SmtpAddress As String, ByVal AutoDiscoverHostOrUrl As String,
                    ByVal AutoDiscoverCreds As System.Net.NetworkCredential) As OperationResult


        'we don't care about using the IAMServer stuff - building profile URL here


        ' Result Obj uses Result Message
        ' to allow other procs to understand what was
        ' actually done BUT we will also log this stuff
        '  We will use PS as the base if Autodiscover works fine
        Dim returnValue As OperationResult
        Dim result As New OperationResult(False, "CreateProfile", "", Nothing)


        Dim profData As String = AutoDiscoverXML

        ' An autodiscover failure text is passed straight back as the failure message, and no
        ' profile is touched.
        If profData.StartsWith("AUTODISCOVER ERROR") Then
            Return New OperationResult(False, "MailboxMigration.Logon", profData, Nothing)
        End If

        'do some string manipulation here to generate the profile name
        Dim sbProfileName As New System.Text.StringBuilder()
        sbProfileName.Append("PS:") ' PS prefix is used as we have started using AutoDiscover

        Dim adinfo As AutoDiscoverUtils.AutoDiscoverInfo = AutoDiscoverUtils.AutoDiscoverInfo.FromXML(profData, SmtpAddress, Nothing, "")

        If adinfo.IsMapiHttp Then
            If adinfo.IsOffice365 Then
                Dim adInfoEmailAddress As String = adinfo.EmailAddress
                ' For Office 365 over MAPI/HTTP, an address longer than 47 characters keeps its
                ' first 38, then gets "…" and 8 hex digits, for exactly 47.
                If adInfoEmailAddress.Length > 47 Then
                    adInfoEmailAddress = String.Format("{0}…{1:X8}", adInfoEmailAddress.Substring(0, 38), adInfoEmailAddress.ToLower.GetHashCode)
                End If
                sbProfileName.Append(String.Format("O365:{0}/MH", adInfoEmailAddress))
            Else
                ' The server part is the host of the first MAPI/HTTP internal mailbox URL; First
                ' throws when that list is empty.
                Dim MapiServer As String = adinfo.mapiHTTP.First.MapiHttpInternalMailboxUrl.Host
                Dim EmailAddress As String = adinfo.EmailAddress
                If String.IsNullOrEmpty(EmailAddress) Then
                    ' When the autodiscover data has no address, a legacy DN input supplies its
                    ' last "/cn=" value: "/o=Org/ou=Site/cn=Recipients/cn=user1" gives "user1".
                    ' Any other input is used as it is.
                    If SmtpAddress.StartsWith("/o=", StringComparison.OrdinalIgnoreCase) Then
                        EmailAddress = Text.RegularExpressions.Regex.Match(SmtpAddress, "/cn=[^/]+$", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Value.Substring(4)
                    Else
                        EmailAddress = SmtpAddress
                    End If
                End If

                ' Example: server "mail.corp.local" (15 characters) and a 40-character address
                ' make 55, which is over 50. The address keeps 40 - (55 - 41) = 26 characters,
                ' then gets "…" and 8 hex digits, 35 in all, so the pair totals 50.
                If EmailAddress.Length + MapiServer.Length > 50 Then
                    EmailAddress = String.Format("{0}…{1:X8}", EmailAddress.Substring(0, EmailAddress.Length - ((EmailAddress.Length + MapiServer.Length) - 41)), EmailAddress.ToLower.GetHashCode)
                End If
                sbProfileName.Append(String.Format("{0}:{1}/MH", MapiServer, EmailAddress))
            End If
        ElseIf adinfo.IsOffice365 Then
            Dim adInfoEmailAddress As String = adinfo.EmailAddress
            ' Without MAPI/HTTP, an Office 365 address over 56 characters is cut to 47, then gets
            ' "…" and 8 hex digits, for 56 in all.
            If adInfoEmailAddress.Length > 56 Then
                adInfoEmailAddress = String.Format("{0}…{1:X8}", adInfoEmailAddress.Substring(0, 47), adInfoEmailAddress.ToLower.GetHashCode)
            End If
            sbProfileName.Append(String.Format("O365:{0}", adInfoEmailAddress))
        Else
            Dim MapiServer As String = AutoDiscoverUtils.ServerFromADXml(profData)
            ' A server value containing "@" is replaced by the expression form taken from the XML.
            If MapiServer.Contains("@") Then
                MapiServer = AutoDiscoverUtils.ServerExprFromADXml(profData)
            End If
            Dim EmailAddress As String = AutoDiscoverUtils.EmailAddressFromADXml(profData)
            If String.IsNullOrEmpty(EmailAddress) Then
                If SmtpAddress.StartsWith("/o=", StringComparison.OrdinalIgnoreCase) Then
                    EmailAddress = Text.RegularExpressions.Regex.Match(SmtpAddress, "/cn=[^/]+$", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Value.Substring(4)
                Else
                    EmailAddress = SmtpAddress
                End If
            End If

            ' Same cut as the MAPI/HTTP case with other limits. A pair over 60 characters is
            ' brought to 60. For example, server 20 plus address 45 makes 65, so the address keeps
            ' 45 - 14 = 31 characters plus 9 for the suffix.
            If EmailAddress.Length + MapiServer.Length > 60 Then
                EmailAddress = String.Format("{0}…{1:X8}", EmailAddress.Substring(0, EmailAddress.Length - ((EmailAddress.Length + MapiServer.Length) - 51)), EmailAddress.ToLower.GetHashCode)
            End If
            sbProfileName.Append(String.Format("{0}:{1}", MapiServer, EmailAddress))
        End If

        ' Initialize the structure that contains information about the profile
        ' and create the profile
        If Profiles.Profiles.ProfileExists(sbProfileName.ToString) Then
            ' An existing profile is used without adding or updating its mailbox service.
            profile = Profiles.Profiles.GetOrCreateProfile(sbProfileName.ToString)
            returnValue = New OperationResult(True, "CreateMailboxProfile", String.Format("Existing target environment profile identified and selected for use: {0}", sbProfileName.ToString), Nothing)
        Else
            'create a new profile
            profile = Profiles.Profiles.GetOrCreateProfile(sbProfileName.ToString)


            Dim settings As Mapi.Net.Profiles.OutlookAnywereSettings
            settings = Nothing

            ' Both branches add the mailbox from adinfo with settings left as Nothing; they differ
            ' only in their result messages.
            If AutoDiscoverUtils.MSOnlineFromADXml(profData) Then
                Try
                    If profile.AddExchangeMailboxFromADXInfo(adinfo, AutoDiscoverHostOrUrl, SmtpAddress, True, "", Nothing, "", Nothing, AutoDiscoverCreds) Then
                        result = New OperationResult(True, "CreateO365MailboxProfile", String.Format("Created O365 profile: {0}", sbProfileName.ToString), Nothing)
                    Else
                        result = New OperationResult(False, "CreateO365MailboxProfile", "Failed to create the O365 mailbox profile. ", Nothing)
                    End If
                Catch ex As Exception
                    result = New OperationResult(False, "CreateO365MailboxProfile", String.Format("Error adding mailbox to the O365 mailbox profile. {0}", ex.Message), ex)
                End Try
            Else
                Try
                    If profile.AddExchangeMailboxFromADXInfo(adinfo, AutoDiscoverHostOrUrl, SmtpAddress, True, "", settings, "", Nothing, AutoDiscoverCreds) Then
                        result = New OperationResult(True, "CreateMailboxProfile", String.Format("Created profile: {0}", sbProfileName.ToString), Nothing)
                    Else
                        result = New OperationResult(False, "CreateMailboxProfile", "Failed to create the mailbox profile. ", Nothing)
                    End If
                Catch ex As Exception
                    result = New OperationResult(False, "CreateMailboxProfile", String.Format("Error adding mailbox to the mailbox profile. {0}", ex.Message), ex)
                End Try
            End If

            returnValue = result
        End If

        Return returnValue
    End Function

    Public Function CreateProfile(ByVal AutoDiscoverHostOrURL As String, ByVal SmtpAddress As String, ByVal AutoDiscoverCreds As System.Net.NetworkCredential) As OperationResult
        ' Fetches the autodiscover XML for the address, passing along OutlookSupportsMapiHttp's
        ' answer, and hands it to the overload above.
        Dim profData As String = AutoDiscoverUtils.GetAutodiscoverXML(SmtpAddress, AutoDiscoverHostOrURL, AutoDiscoverCreds, AutoDiscoverUtils.OutlookSupportsMapiHttp(), "", False, False, Nothing)
        Return CreateProfile(profData, SmtpAddress, AutoDiscoverHostOrURL, AutoDiscoverCreds)
    End Function

    ''' <summary>
    ''' Builds a profile for the system mailbox with the same naming scheme as Logon, under a named
    ''' mutex. Settings is Nothing here, so the name never gets the RPC-over-HTTP suffix, and no
    ''' extra properties are added. The profile field receives the result for a later LogonMailbox.
    ''' </summary>
    Public Function CreateLegacyProfile(ByVal ExchServerName As String, ByVal SysMbxDN As String, ByVal SysMbxServerDN As String) As OperationResult
        Dim MutexScope As String = "Ellerix.Migration.Profile.Create"
        Using SMutex As New EllerixMutex(MutexScope)
            Dim sb As New System.Text.StringBuilder
            sb.Append("PS: ")
            ' Uses the same server-label rule as Logon: "ex01.corp.local" gives "ex01".
            If ExchServerName.Contains(".") Then
                If ExchServerName.Contains("@") Then
                    Dim domainLabel As String = ExchServerName.Substring(ExchServerName.IndexOf("@") + 1)
                    domainLabel = domainLabel.Substring(0, domainLabel.IndexOf("."))
                    sb.Append(domainLabel)
                Else
                    sb.Append(ExchServerName.Substring(0, ExchServerName.IndexOf(".")))
                End If
            Else
                sb.Append(ExchServerName)
            End If
            sb.Append("/").Append(SysMbxDN.ToLower.GetHashCode.ToString("X"))
            Dim Settings As Mapi.Net.Profiles.OutlookAnywereSettings = Nothing
            If Settings IsNot Nothing AndAlso Settings.UseRpcOnHttp Then
                sb.Append("/OA")
                sb.Append("/").Append(Settings.ServerName.ToLower.GetHashCode.ToString("X"))
                If Settings.UseSslOnly Then
                    sb.Append("/SSL")
                Else
                    sb.Append("/NoSSL")
                End If
                sb.Append("/0x").Append(CInt(Settings.AuthenticationType).ToString("X"))
            End If
            Dim props As New List(Of Mapi.NET.Wrappers.PropValue)
            Return CreateMailboxProfile(sb.ToString, ExchServerName, SysMbxServerDN, SysMbxDN, profile, Settings, True, props)
        End Using
    End Function

    ''' <summary>
    ''' Creates a session on the profile set by one of the CreateProfile methods and logs on with
    ''' creds. It holds a mutex named after the profile, so two logons on the same profile run one
    ''' at a time. profile must already be set, because profile.Name is read first. loggedOn is set
    ''' by SessionLogon on success.
    ''' </summary>
    Public Function LogonMailbox(ByVal creds As System.Net.NetworkCredential) As OperationResult
        Dim result As OperationResult = Nothing
        Using SMutex As New EllerixMutex(profile.Name)
            ' create a session for the source mailbox to look at user contacts
            If Not cancelOperations Then
                result = CreateSession(profile, session)

                RaiseErrorEvent(result)
            Else
                Return New OperationResult(False, "LogonMailbox@CreateSession", "Operation was canceled.", Nothing)
            End If

            If Not cancelOperations Then
                ' logon to the source mailbox 
                result = SessionLogon(session, False, creds)

                RaiseErrorEvent(result)
            Else
                Return New OperationResult(False, "LogonMailbox@SessionLogon", "Operation was canceled.", Nothing)
            End If
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Returns a failed result for a null profile instead of throwing, so Logon and LogonMailbox
    ''' can report it through OperationException.
    ''' </summary>
    Private Function CreateSession(ByVal mapiProfile As Profiles.Profile, ByRef newSession As Mapi.NET.Session) As OperationResult
        If mapiProfile Is Nothing Then
            Return New OperationResult(False, "CreateSession", "Cannot create a session when the Profile is null", New ArgumentNullException("Profile"))
        Else
            Try
                newSession = mapiProfile.CreateSession()

                Return New OperationResult(True, "CreateSession", "Created a new Session object using the supplied profile", Nothing)
            Catch ex As Exception
                Return New OperationResult(False, "CreateSession", "An exception occurred when trying to create the session object", ex)
            End Try
        End If
    End Function

#Region " IDisposable Support "
    ''' <summary>
    ''' Set at the end of the first Dispose(Boolean) call, so repeated calls release nothing.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Each resource is released in its own Try with an empty Catch, so a failure on one does
        ' not stop the others. The session is logged off before it is disposed.
        If Not Me.disposedValue Then
            If disposing Then
                Try

                    If Me.IPMSubTree IsNot Nothing Then
                        Me.IPMSubTree.Dispose()
                    End If

                Catch
                End Try
                Try
                    If Me.store IsNot Nothing Then
                        Me.store.Dispose()
                    End If
                Catch

                End Try

                Try
                    If Me.session IsNot Nothing Then
                        Me.session.Logoff(0)
                        Me.session.Dispose()
                    End If
                Catch

                End Try
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Releases the MAPI objects and then tells the garbage collector that no finalization is
        ' needed.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


End Class

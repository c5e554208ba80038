' One recipient chosen for migration (source, matched target, state) and the package's list of them; kept here because the directory helpers (MatchUser, CreateUser2) fill them.
Imports System.DirectoryServices
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper

Namespace DomainObjects

    <Serializable>
    Public Class Recipient
        ''' <summary>
        ''' Every text field starts as "" rather than Nothing, so the rest of this code compares
        ''' with "" and splits strings without null checks.
        ''' </summary>
        Public DN As String = "", DisplayName As String = "", FirstName As String = "", LastName As String = "", SamAccountName As String = ""
        Public LegacyExchangeDN As String = "", Department As String = "", Office As String = "", Street As String = "", Manager As String = "", ManagerDisplayName As String = ""
        Public HomeServer As String = "", ObjectType As String = "", RecipientTypeDetails As String = "", UPN As String = ""
        Private _SourceServerName As String = ""
        Public SourceMailStore As String = "", SourceMailStoreDN As String = "", UserADLDSObjectDNPath As String = "", ROHSettings As String = ""
        Public Description As String = "", WebPage As String = "", POBox As String = "", City As String = "", Region As String = "", ZipCode As String = "", Country As String = "", SourcePath As String = ""
        Public TargetMailStore As String = "", TargetMailStoreDN As String = "", TargetServerName As String = "", TargetStorageGroup As String = ""
        Public TargetServeraddresses As String() = New String() {}
        Public HasDelegates, IsSourceOffice365based, UseROHForExchange, Is55Recipient, ISVIPUser As Boolean
        Public UserAccountControl As Integer
        Public MailboxSize As Long
        Public Delegates As ArrayList
        ''' <summary>
        ''' This total starts at -1, while the item and byte counters below start at 0.
        ''' </summary>
        Public TotalMailboxSize As Long = -1
        Public TotalItemsInMailbox, ItemsSkipped, ItemsMigrated, BytesMigrated As Long
        Public SourceMSOLUser, SourceMailboxUser As Object
        Public Ellerix_SourceMailboxStore As EXStore
        Public EmailAddresses As New ArrayList
        Public AdditionalProperties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' Because this entry is not serialized, a restored Recipient has no directory object, and
        ''' PrimarySmtp(True) then falls back to the stored address.
        ''' </summary>
        <NonSerialized> Private _DirObj As DirectoryEntry
        Private _PrimarySmtp As String = ""

        ' Unless set, the server of the mailbox: the last part of msExchHomeServerName (".../cn=Servers/cn=EX1").
        Public Property SourceServerName As String
            Get
                ' An explicit value wins, and setting "" brings back the derived one. For example,
                ' HomeServer "/o=Org/ou=Site/cn=Configuration/cn=Servers/cn=EX1" gives "EX1": the
                ' last '=' is found and everything after it is returned. A HomeServer with no '='
                ' gives -1 + 1 = 0, which is the whole string, and the default "" gives "".
                Return If(_SourceServerName <> "" OrElse HomeServer Is Nothing, _SourceServerName, HomeServer.Substring(HomeServer.LastIndexOf("="c) + 1))
            End Get
            Set(value As String)
                _SourceServerName = value
            End Set
        End Property

        Public Property CurrentDirectoryObject As DirectoryEntry
            Get
                Return _DirObj
            End Get
            Set(value As DirectoryEntry)
                _DirObj = value
            End Set
        End Property

        ''' <summary>
        ''' With FromDirectory True, the live "mail" attribute of the attached directory entry is
        ''' read. An empty attribute, or no entry at all, falls back to the value stored through the
        ''' setter, so the directory is never written.
        ''' </summary>
        Public Property PrimarySmtp(Optional FromDirectory As Boolean = False) As String
            Get
                If FromDirectory AndAlso _DirObj IsNot Nothing Then
                    Dim mail = GetStringProp(_DirObj, "mail", vbCr)
                    If mail <> "" Then Return mail
                End If
                Return _PrimarySmtp
            End Get
            Set(value As String)
                ' Storing Nothing as "" lets ParsedSMTP call Split without a null check.
                _PrimarySmtp = If(value, "")
            End Set
        End Property

        Public ReadOnly Property ParsedSMTP As String()
            Get
                Dim p = PrimarySmtp.Split("@"c)
                Return If(p.Length = 2, p, New String() {PrimarySmtp, ""})
            End Get
        End Property
    End Class

    <Serializable>
    Public Class SourceRecipient
        Inherits Recipient

        Public ReadOnly Property ParsedSMTPforSourceMods As String
            Get
                Return ParsedSMTP(0)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A target recipient carries every source field inherited from Recipient, plus the matched
    ''' target account, its mailbox placement and the reprovision placement.
    ''' </summary>
    <Serializable>
    Public Class TargetRecipient
        Inherits Recipient
        Public TargetDN As String = "", TargetDisplayName As String = "", TargetSamAccount As String = "", TargetUpn As String = "", TargetContainer As String = ""
        Public TargetLegacyExchangeDN As String = "", TargetMailboxAlias As String = "", TargetExchangeServerDN As String = "", TargetServerFQDN As String = ""
        Public TargetReprovisionMailStore As String = "", TargetReprovisionMailStoreDN As String = "", TargetReprovisionServerName As String = "", TargetReprovisionStorageGroup As String = ""
        Public TargetUserNativeADGuid As String = "", MailboxGuid As String = "", Ex2013ServerID As String = ""
        Public TargetProxyAddresses As String() = New String() {}, TargetExtensionAttributes As String() = New String() {}
        Public TargetMailEnabled, HasSourceContact, Is2010OrHigherTarget, IsOffice365Based As Boolean
        Public CASServer As EX2010Server
        Public Ellerix_TargetMailboxStore As EXStore
        ''' <summary>
        ''' This entry is not serialized either, so a restored TargetRecipient has no coexistence
        ''' object.
        ''' </summary>
        <NonSerialized> Private _CoexObj As DirectoryEntry

        Public Property CurrentCoexistanceObject As DirectoryEntry
            Get
                Return _CoexObj
            End Get
            Set(value As DirectoryEntry)
                _CoexObj = value
            End Set
        End Property
    End Class

    <Serializable>
    Public Class MigratedState
        ''' <summary>
        ''' A new state reads NotMigrated, and its date fields hold Date's default value until they
        ''' are set.
        ''' </summary>
        Public CurrentState As MigrationState = MigrationState.NotMigrated
        Public Migrated As Boolean
        Public DateFirstMigrated, DateLastMigrated, LastMigrationStartTime, LastMigrationEndTime, MapiStart, MapiStop As Date
        Public TotalMailboxSize, TotalMessages, TotalMigratedMessages As Long
        Public MigrationLogs As New List(Of String)
        Public MigErrors As New ArrayList
    End Class

    <Serializable>
    Public Class MigrationSelection
        ''' <summary>
        ''' Each selection creates its own source, target and state objects, so these are never
        ''' Nothing unless a caller assigns Nothing.
        ''' </summary>
        Public Property SourceRecipient As New SourceRecipient
        Public Property TargetRecipient As New TargetRecipient
        Public Property MigratedState As New MigratedState
        Public MailboxMergeState As MailboxState = MailboxState.Unassigned
        Public Matched, FailedOnceDueToTargetLimits As Boolean
        Public Tag As Object

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A DirectoryEntry is read attribute by attribute. Any other object is copied by member
        ''' name through late binding.
        ''' </summary>
        Public Sub New(Source As Object)
            If TypeOf Source Is DirectoryEntry Then
                Dim de = DirectCast(Source, DirectoryEntry)
                With SourceRecipient
                    .CurrentDirectoryObject = de
                    .DN = GetStringProp(de, "distinguishedName", vbCr)
                    .DisplayName = GetStringProp(de, "displayName", vbCr)
                    .FirstName = GetStringProp(de, "givenName", vbCr)
                    .LastName = GetStringProp(de, "sn", vbCr)
                    .SamAccountName = GetStringProp(de, "sAMAccountName", vbCr)
                    .LegacyExchangeDN = GetStringProp(de, "legacyExchangeDN", vbCr)
                    .Department = GetStringProp(de, "department", vbCr)
                    .Office = GetStringProp(de, "physicalDeliveryOfficeName", vbCr)
                    .Manager = GetStringProp(de, "manager", vbCr)
                    ' No FromDirectory argument is given, so this stores the address through the
                    ' setter, and Nothing becomes "".
                    .PrimarySmtp = GetStringProp(de, "mail", vbCr)
                    .SourceMailStoreDN = GetStringProp(de, "homeMDB", vbCr)
                    ' The raw msExchHomeServerName kept here is what SourceServerName derives the
                    ' server name from.
                    .HomeServer = GetStringProp(de, "msExchHomeServerName", vbCr)
                End With
            Else
                ' Only these nine members plus PrimarySmtp are copied, and all other fields keep
                ' their defaults. A member that the source lacks is skipped through
                ' MissingMemberException, while any other exception, such as a failed conversion,
                ' propagates to the caller.
                For Each name In {"DN", "DisplayName", "FirstName", "LastName", "SamAccountName", "LegacyExchangeDN", "Department", "Office", "Manager"}
                    Try
                        CallByName(SourceRecipient, name, CallType.Let, CStr(CallByName(Source, name, CallType.Get)))
                    Catch ex As MissingMemberException
                    End Try
                Next
                ' The primary address has its own Try, so a source without PrimarySmtp still keeps
                ' the nine members already copied.
                Try
                    SourceRecipient.PrimarySmtp = CStr(CallByName(Source, "PrimarySmtp", CallType.Get))
                Catch ex As MissingMemberException
                End Try
            End If
        End Sub

        Public Function GetParameterValues(Params As ParametersCollection) As String
            Dim de = SourceRecipient.CurrentDirectoryObject
            Return String.Concat(Params.Where(Function(p) p.Enabled).Select(Function(p) " """ & If(de Is Nothing, "", GetStringProp(de, p.ReplacementParameter, ";")) & """"))
        End Function
    End Class

    ''' <summary>
    ''' Source DN acts as the key of this list, compared without regard to case.
    ''' </summary>
    <Serializable>
    Public Class MigrationSelections
        Inherits List(Of MigrationSelection)

        ''' <summary>
        ''' The conversion copies the element references into a new ArrayList, so later adds or
        ''' removals on either list do not show in the other.
        ''' </summary>
        Public Shared Widening Operator CType(s As MigrationSelections) As ArrayList
            Return New ArrayList(s)
        End Operator

        Public Function ContainsSourceRecipientBySourceDN(SourceDN As String) As Boolean
            Return Me.Any(Function(s) String.Equals(s.SourceRecipient.DN, SourceDN, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' A selection whose source DN already exists, in any case, is dropped unless
        ''' ReplaceExisting is True. In that case it overwrites the entry in place and keeps its
        ''' position. Duplicates inside Selections are checked against the entries added just before
        ''' them, so only the first survives, or with replacement, the last. For example, adding
        ''' "CN=A" and "cn=a" gives one entry.
        ''' </summary>
        Public Overloads Sub AddRange(Selections As IEnumerable(Of MigrationSelection), Optional ReplaceExisting As Boolean = False)
            For Each s In Selections
                Dim i = FindIndex(Function(x) String.Equals(x.SourceRecipient.DN, s.SourceRecipient.DN, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then
                    Add(s)
                ElseIf ReplaceExisting Then
                    Me(i) = s
                End If
            Next
        End Sub

        ''' <summary>
        ''' The four named states map to fixed text, and any other value falls back to the enum's
        ''' own name.
        ''' </summary>
        Private Shared Function StateText(s As MailboxState) As String
            Select Case s
                Case MailboxState.Merge : Return "Merge"
                Case MailboxState.Reprovision : Return "Reprovision"
                Case MailboxState.Assigned : Return "Assigned"
                Case MailboxState.Unassigned : Return "Unassigned"
            End Select
            Return s.ToString
        End Function

        ''' <summary>
        ''' The row text is the display name, and Tag holds the selection itself, so a row picked in
        ''' a list view leads back to its MigrationSelection.
        ''' </summary>
        Private Shared Function Item(s As MigrationSelection, Values As Object()) As UltraListViewItem
            Dim li As New UltraListViewItem(s.SourceRecipient.DisplayName, Values)
            li.Tag = s
            Return li
        End Function

        ''' <summary>
        ''' The column order here is what both source views rely on: eleven values, starting with
        ''' server, DN and names.
        ''' </summary>
        Private Shared Function SourceValues(s As MigrationSelection) As Object()
            Dim r = s.SourceRecipient
            Return {r.SourceServerName, r.DN, r.FirstName, r.LastName, r.Department, r.Manager, r.Office, r.HasDelegates, r.TotalMailboxSize, r.ISVIPUser, r.SourceMailStore}
        End Function

        Public Function GetListViewItems_SourceSelections() As UltraListViewItem()
            Return Me.Select(Function(s) Item(s, SourceValues(s))).ToArray
        End Function

        Public Function GetListViewItems_UnMathcedView() As UltraListViewItem()
            ' Take(8) keeps the columns through HasDelegates and drops total mailbox size, VIP
            ' flag and source mail store from the unmatched view.
            Return Me.Where(Function(s) Not s.Matched).Select(Function(s) Item(s, SourceValues(s).Take(8).ToArray)).ToArray
        End Function

        Public Function GetListViewItems_MatchedView() As UltraListViewItem()
            ' Only matched selections appear, with target account columns after the source server
            ' name.
            Return Me.Where(Function(s) s.Matched).Select(Function(s) Item(s, {s.SourceRecipient.SourceServerName, s.TargetRecipient.TargetSamAccount, s.TargetRecipient.TargetDisplayName,
                s.TargetRecipient.TargetMailEnabled, s.TargetRecipient.TargetDN, s.TargetRecipient.TargetContainer, s.TargetRecipient.TargetUpn})).ToArray
        End Function

        Public Function GetListViewItems_TargetSelections(Optional Icon As Image = Nothing) As UltraListViewItem()
            Return Me.Where(Function(s) s.Matched).Select(Function(s)
                                                              Dim li = Item(s, {s.SourceRecipient.SourceServerName, s.SourceRecipient.DN, s.SourceRecipient.Department, s.SourceRecipient.Manager, s.SourceRecipient.Office,
                                                                  s.TargetRecipient.TargetMailStoreDN, s.TargetRecipient.TargetServerName, s.TargetRecipient.TargetMailStore, s.TargetRecipient.TargetStorageGroup,
                                                                  StateText(s.MailboxMergeState), s.SourceRecipient.ISVIPUser, s.SourceRecipient.SourceMailStore, If(s.TargetRecipient.AdditionalProperties.ContainsKey("O365LicenseToAssign"), s.TargetRecipient.AdditionalProperties("O365LicenseToAssign"), "")})
                                                              ' Without an Icon argument, the items keep their
                                                              ' default appearance image.
                                                              If Icon IsNot Nothing Then li.Appearance.Image = Icon
                                                              Return li
                                                          End Function).ToArray
        End Function
    End Class

End Namespace

Namespace DomainObjects

    <Serializable>
    Public Class ADLDSConnectionInfo
        Public Enabled As Boolean
        Public ServerName As String = "", UserName As String = "", Domain As String = "", Password As String = ""
        ''' <summary>
        ''' 389 is the standard LDAP port, and it is used in the paths built by ADLDSSettings.
        ''' </summary>
        Public Port As Integer = 389
    End Class

    <Serializable>
    Public Class ADLDSSettings
        Public ADLDSConnectionInfo As New ADLDSConnectionInfo
        ''' <summary>
        ''' The distinguished names are stored under their property names. A name never set reads as
        ''' "".
        ''' </summary>
        Private ReadOnly _DNs As New Dictionary(Of String, String)

        Private Function Path(d As Dictionary(Of String, String), Name As String, AsLdapPath As Boolean) As String
            Dim dn As String = ""
            d.TryGetValue(Name, dn)
            If AsLdapPath AndAlso dn <> "" Then Return "LDAP://" & ADLDSConnectionInfo.ServerName & ":" & ADLDSConnectionInfo.Port & "/" & dn
            Return If(dn, "")
        End Function

        ''' <summary>
        ''' As in the other five properties, the setter ignores AsLdapPath and always stores the
        ''' plain DN, with Nothing kept as "".
        ''' </summary>
        Public Property ADLDS_BatchDN(Optional AsLdapPath As Boolean = False) As String
            Get
                Return Path(_DNs, "ADLDS_BatchDN", AsLdapPath)
            End Get
            Set(value As String)
                _DNs("ADLDS_BatchDN") = If(value, "")
            End Set
        End Property

        Public Property ADLDS_ConsoleDN(Optional AsLdapPath As Boolean = False) As String
            Get
                Return Path(_DNs, "ADLDS_ConsoleDN", AsLdapPath)
            End Get
            Set(value As String)
                _DNs("ADLDS_ConsoleDN") = If(value, "")
            End Set
        End Property

        Public Property ADLDS_SourceADDn(Optional AsLdapPath As Boolean = False) As String
            Get
                Return Path(_DNs, "ADLDS_SourceADDn", AsLdapPath)
            End Get
            Set(value As String)
                _DNs("ADLDS_SourceADDn") = If(value, "")
            End Set
        End Property

        Public Property ADLDS_SourceORGDN(Optional AsLdapPath As Boolean = False) As String
            Get
                Return Path(_DNs, "ADLDS_SourceORGDN", AsLdapPath)
            End Get
            Set(value As String)
                _DNs("ADLDS_SourceORGDN") = If(value, "")
            End Set
        End Property

        Public Property ADLDS_TargetADDn(Optional AsLdapPath As Boolean = False) As String
            Get
                Return Path(_DNs, "ADLDS_TargetADDn", AsLdapPath)
            End Get
            Set(value As String)
                _DNs("ADLDS_TargetADDn") = If(value, "")
            End Set
        End Property

        Public Property ADLDS_TargetOrgDN(Optional AsLdapPath As Boolean = False) As String
            Get
                Return Path(_DNs, "ADLDS_TargetOrgDN", AsLdapPath)
            End Get
            Set(value As String)
                _DNs("ADLDS_TargetOrgDN") = If(value, "")
            End Set
        End Property
    End Class

End Namespace

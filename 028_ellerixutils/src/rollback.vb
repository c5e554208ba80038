' Finds directory accounts that a mailbox migration has changed and undoes those changes. The
' locator methods search Active Directory with the credentials held by a domain-controller
' argument and return UltraListViewItem rows for a list view. Each row's Key is the object's
' distinguished name and its Tag carries either the cleaned proxy-address list or a server name.
' LocateMailboxesForRollBack labels each row InterOrg, BackupMailboxUser or IntraOrg; the proxy
' list in its Tag has the same shape as the Proxys parameter of RollBackBackupMailboxUser and
' RollbackIntraOrgAccount, while RollbackAccount reads everything from the entry itself. Every
' rollback step appends timestamped lines to a shared log ArrayList and records failure in a
' status flag instead of throwing, so later steps still run.
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.HelperClass
Imports System.Drawing
Imports System.ComponentModel
Imports System.text
Imports System.Text.RegularExpressions
Imports System.DirectoryServices
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.TORRADORCommon
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports System.Runtime.InteropServices
Imports System.Security
Imports System
Imports System.IO
Imports Ellerix.CommonClasses
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinEditors
Imports Ellerix.Exchange2003
Imports Ellerix.TORRADORMigration.Base

''' <summary>
''' Instances hold no connection state: each locator and rollback method either binds again from its
''' domain-controller argument or works on a DirectoryEntry handed to it.
''' </summary>
Public Class rollback

#Region "Global Vars/Classes"

    ''' <summary>
    ''' Matches one component of a distinguished name: a one- or two-letter attribute name, '=',
    ''' then characters from space through ÿ, stopping just before a comma that starts the next
    ''' "xx=" component. For "CN=Smith, John,OU=Users" it yields "CN=Smith, John" and then
    ''' "OU=Users", because the comma after Smith is followed by a space rather than letters and
    ''' '='.
    ''' </summary>
    Private rxDN As New Regex("[a-z]{1,2}=(?:[ -ÿ](?!,[a-z]{1,2}=))*[ -ÿ]", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

    ''' <summary>
    ''' Pairs a contact's distinguished name with its cn so that the parent container can be derived
    ''' from the two without another directory lookup.
    ''' </summary>
    Private Class FoundContact
        Private _DirectoryName As String = String.Empty
        Property Path As String = String.Empty
        Property DirectoryName As String
            Get
                Return _DirectoryName
            End Get
            Set(value As String)
                _DirectoryName = value
            End Set
        End Property
        ''' <summary>
        ''' Derived on every read from Path and DirectoryName, so it always reflects the current
        ''' values of both.
        ''' </summary>
        ReadOnly Property Container As String
            Get
                ' If either part is empty the container can't be worked out, so an empty string is
                ' returned instead of a partial path.
                If _DirectoryName <> String.Empty AndAlso _Path <> String.Empty Then
                    ' Strips the leading "CN=<name>," component from the path. For example, Path
                    ' "CN=Jo,OU=Contacts,DC=x,DC=y" with DirectoryName "Jo" gives
                    ' "OU=Contacts,DC=x,DC=y". String.Replace is case-sensitive, so a path spelled
                    ' with a lower-case "cn=" comes back unchanged.
                    Return _Path.Replace("CN=" & _DirectoryName & ",", "")
                Else
                    Return String.Empty
                End If
            End Get
        End Property
    End Class

#End Region

#Region "Locator Functions"


    ''' <summary>
    ''' Builds one list row per mailbox-enabled user that carries a migration marker. It runs one
    ''' subtree search from the DC root and classifies each hit by its mailnickname prefix. When
    ''' ResolveAltRecips is set, it also reads the targetAddress of each altRecipient object to show
    ''' its mail domain. An empty list comes back when dc is Nothing. Bgw is used for progress text
    ''' on every result, so it must be non-null and allow progress reporting.
    ''' </summary>
    Public Function LocateMailboxesForRollBack(ByVal dc As EllerixDomainController, ByVal Image As Bitmap, ByVal ResolveAltRecips As Boolean, ByVal Bgw As BackgroundWorker) As ArrayList

        Dim Lvis As New ArrayList

        If dc Is Nothing Then

        Else

            ' DirectoryEntry binds lazily, so bad credentials or an unreachable server show up at
            ' the first search rather than here.
            Dim De As DirectoryEntry = New DirectoryEntry("LDAP://" & dc.DomainControllerName, dc.Domain & "\" & dc.UserName, dc.Password, DirectoryServices.AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind)

            If De Is Nothing Then

            Else

                Using Ds As DirectorySearcher = CommonClasses.LDAP.Common.CreateDirectorySearcher(True, De, SearchScope.Subtree)
                    With Ds
                        .PropertiesToLoad.Add("displayName")
                        .PropertiesToLoad.Add("distinguishedName")
                        .PropertiesToLoad.Add("proxyaddresses")
                        .PropertiesToLoad.Add("mailnickname")
                        .PropertiesToLoad.Add("altRecipient")
                        ' Selects person/user objects that have a home server or home database,
                        ' and either a mailnickname starting BKU_ or MIG$, or a proxy address
                        ' containing BLIntraPH or IntraOrg. LDAP attribute names are
                        ' case-insensitive, so the homeMdb and homeMDB clauses select the same
                        ' objects.
                        .Filter = "(|(&(objectCategory=person)(objectClass=user)(mailnickname=BKU_*)(msExchHomeServerName=*))(&(objectCategory=person)(objectClass=user)(mailnickname=MIG$*)(msExchHomeServerName=*))(&(objectCategory=person)(objectClass=user)(mailnickname=MIG$*)(homeMdb=*))(&(objectCategory=person)(objectClass=user)(mailnickname=MIG$*)(homeMDB=*))(&(objectCategory=person)(objectClass=user)(proxyaddresses=*BLIntraPH*)(homeMDB=*))(&(objectCategory=person)(objectClass=user)(proxyaddresses=*IntraOrg*)(homeMDB=*)))"

                        Using Drc As SearchResultCollection = .FindAll
                            ' Progress percentage is fixed at 11; only the message changes,
                            ' telling the user how many results came back.
                            Bgw.ReportProgress(11, "Found " & Drc.Count.ToString & " mailboxes")
                            If Drc Is Nothing Then

                            Else
                                ' One-based counter used only for the "Processing n of m" message.
                                Dim C As Int32 = 1

                                For Each Dr As SearchResult In Drc

                                    Bgw.ReportProgress(11, "Processing " & C.ToString & " of " & Drc.Count.ToString & " mailboxes")
                                    C += 1

                                    Dim UserProxys As New List(Of String)

                                    Try
                                        ' Splitting on a single bar leaves empty strings wherever
                                        ' two bars sit next to each other. The loop below calls
                                        ' Remove("") until it returns False, which drops every
                                        ' empty entry. If reading the property fails, the list
                                        ' stays empty and the row is handled as having no proxies.
                                        UserProxys.AddRange(GetSRStringProp(Dr, "proxyaddresses", "||").Split("|"))
                                        While UserProxys.Remove("")
                                        End While
                                    Catch ex As Exception

                                    End Try

                                    Dim MigrationType As String = String.Empty

                                    Try
                                        ' The MIG$ check comes first and needs no proxy addresses.
                                        ' The BKU_ case and the remaining case, which covers the
                                        ' proxy-address clauses of the filter, skip the object
                                        ' entirely when it has no proxies. If reading mailnickname
                                        ' throws, MigrationType stays empty and the object is
                                        ' dropped at the check below.
                                        If GetSRStringProp(Dr, "mailnickname").StartsWith("MIG$", StringComparison.InvariantCultureIgnoreCase) Then
                                            MigrationType = "InterOrg"
                                        ElseIf GetSRStringProp(Dr, "mailnickname").StartsWith("BKU_", StringComparison.InvariantCultureIgnoreCase) Then
                                            If UserProxys.Count = 0 Then
                                                Continue For
                                            Else
                                                MigrationType = "BackupMailboxUser"
                                            End If
                                        Else
                                            If UserProxys.Count = 0 Then
                                                Continue For
                                            Else
                                                MigrationType = "IntraOrg"
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    If MigrationType <> String.Empty Then

                                        ' Stays Nothing, shown as an empty column, unless the
                                        ' alternate recipient is resolved.
                                        Dim AltRecipNamespace As String = Nothing
                                        Dim AltRecip As String = GetSRStringProp(Dr, "altRecipient")

                                        If ResolveAltRecips AndAlso AltRecip <> String.Empty Then
                                            Try

                                                ' Binds to the alternate recipient by the
                                                ' distinguished name stored in altRecipient, using
                                                ' the same domain credentials.
                                                Using DeCo As DirectoryEntry = EllerixADHelper.GetAdObject("LDAP://" & AltRecip, dc.Domain, dc.UserName, dc.Password, False, False, Nothing)

                                                    If DeCo Is Nothing Then

                                                    Else
                                                        Dim targetAddress As String = CommonClasses.LDAP.Common.GetStringProp(DeCo, "targetAddress")

                                                        If targetAddress <> String.Empty AndAlso targetAddress.Contains("@") Then
                                                            AltRecipNamespace = "@" & targetAddress.Split("@")(1).Trim
                                                        End If

                                                    End If

                                                End Using
                                            Catch AltEX As Exception

                                                ' Errors are not raised; the message goes into the
                                                ' namespace column so the row is still listed.
                                                AltRecipNamespace = "Error trying to Resolve namespace"

                                            End Try
                                        End If

                                        If AltRecip = String.Empty Then

                                            ' Replaced only after the resolve step, so "N/A" is
                                            ' display text and is never looked up.
                                            AltRecip = "N/A"

                                        End If

                                        ' Column order is distinguished name, migration type,
                                        ' alternate recipient, then namespace; the item text is
                                        ' displayName.
                                        Dim lvi As New UltraListViewItem(Dr.Properties("displayName")(0), New String() {Dr.Properties("distinguishedName")(0).ToString, MigrationType, AltRecip, AltRecipNamespace})

                                        ' The distinguished name identifies the row, and the Tag
                                        ' holds the cleaned proxy list that the backup and
                                        ' IntraOrg rollback methods take as Proxys.
                                        lvi.Key = Dr.Properties("distinguishedName")(0)
                                        lvi.Tag = UserProxys

                                        If Image Is Nothing Then

                                        Else
                                            lvi.Appearance.Image = Image
                                        End If

                                        Lvis.Add(lvi)

                                    End If

                                Next

                            End If

                        End Using
                    End With

                End Using
            End If

        End If

        Return Lvis

    End Function

    ''' <summary>
    ''' Looks up the first organizationalPerson whose otherMailbox value equals the given x500
    ''' string. It returns Nothing when dc is Nothing, when nothing matches, or when the search
    ''' throws.
    ''' </summary>
    Private Function locateMixedMode55Object(ByVal dc As EllerixDomainController, ByVal x500 As String) As SearchResult

        If dc Is Nothing Then

        Else

            Dim De As DirectoryEntry = EllerixADHelper.GetAdObject("LDAP://" & dc.DomainControllerName, dc.Domain, dc.UserName, dc.Password, True, False, Nothing)

            If De Is Nothing Then

            Else

                Dim DS As New DirectorySearcher

                ' Results are paged 99 at a time. The server paging, server search and client wait
                ' are each capped at five minutes.
                DS.PageSize = 99
                DS.ServerPageTimeLimit = New TimeSpan(0, 5, 0)
                DS.ServerTimeLimit = New TimeSpan(0, 5, 0)
                DS.ClientTimeout = New TimeSpan(0, 5, 0)
                DS.SearchRoot = De
                DS.SearchScope = SearchScope.Subtree

                DS.PropertiesToLoad.Add("cn")
                DS.PropertiesToLoad.Add("Is-Deleted")
                DS.PropertiesToLoad.Add("distinguishedName")
                DS.PropertiesToLoad.Add("description")
                DS.PropertiesToLoad.Add("Home-MTA")
                ' The x500 text is inserted into the filter as given, so an exact otherMailbox
                ' value is required.
                DS.Filter = "(&(objectClass=organizationalPerson)(otherMailbox=" & x500 & "))"

                Try
                    Dim ThisAccount As SearchResult = DS.FindOne

                    If ThisAccount Is Nothing Then

                    Else
                        Return ThisAccount
                    End If

                Catch ex As Exception
                    ' Any search error is reported as "not found" rather than passed to the
                    ' caller.
                    Return Nothing
                End Try

                DS = Nothing

            End If

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Lists organizationalPerson objects whose uid starts with MIG$ in either case, skipping those
    ''' marked Is-Deleted. Objects that show coexistence markers (ADCNOREP in description, any
    ''' msExchADCGlobalNames value, or ADCREP in otherMailbox) are still listed but disabled unless
    ''' MixedmodeEnabled is set. An empty list comes back when dc is Nothing.
    ''' </summary>
    Public Function Locate55MailboxesForRollBack(ByVal dc As EllerixDomainController, ByVal Image As Bitmap, ByVal MixedmodeEnabled As Boolean) As ArrayList

        Dim Lvis As New ArrayList

        If dc Is Nothing Then

        Else

            Dim De As DirectoryEntry = EllerixADHelper.GetAdObject("LDAP://" & dc.DomainControllerName, dc.Domain, dc.UserName, dc.Password, True, False, Nothing)

            If De Is Nothing Then

            Else

                Using DS As DirectorySearcher = CommonClasses.LDAP.Common.CreateDirectorySearcher(False, De, SearchScope.Subtree)
                    With DS

                        .PropertiesToLoad.Add("cn")
                        .PropertiesToLoad.Add("Is-Deleted")
                        .PropertiesToLoad.Add("distinguishedName")
                        .PropertiesToLoad.Add("description")
                        .PropertiesToLoad.Add("Home-MTA")
                        .PropertiesToLoad.Add("msExchADCGlobalNames")
                        .PropertiesToLoad.Add("otherMailbox") 'CoEX Only
                        ' Both spellings of the prefix are listed explicitly in the filter.
                        .Filter = "(&(objectClass=organizationalPerson)(|(uid=MIG$*)(uid=mig$*)))"

                        Using Drc As SearchResultCollection = .FindAll
                            If Drc Is Nothing Then
                            Else
                                For Each Dr As SearchResult In Drc

                                    ' The row shows cn and has a single subitem holding the
                                    ' distinguished name.
                                    Dim lvi As New UltraListViewItem(Dr.Properties("cn")(0), New String() {Dr.Properties("distinguishedName")(0).ToString})
                                    lvi.Key = Dr.Properties("distinguishedName")(0)

                                    If Dr.Properties.Contains("Home-MTA") Then
                                        ' Keeps only the server name from the Home-MTA DN. For
                                        ' example, "cn=Microsoft MTA,cn=SRV1,cn=Servers,..."
                                        ' becomes "SRV1". The Replace is case-sensitive, so a
                                        ' differently cased prefix leaves the first component in
                                        ' place.
                                        lvi.Tag = Dr.Properties("Home-MTA")(0).ToString.Replace("cn=Microsoft MTA,cn=", "").Split(",")(0)
                                    End If

                                    If Image Is Nothing Then
                                    Else
                                        lvi.Appearance.Image = Image
                                    End If

                                    ' Deleted objects get no row at all, unlike flagged objects,
                                    ' which are kept but disabled.
                                    If Dr.Properties.Contains("Is-Deleted") AndAlso Dr.Properties("Is-Deleted")(0) = True Then
                                    Else

                                        If Dr.Properties.Contains("description") Then
                                            Dim CoexMb As String = Dr.Properties("description")(0).ToString

                                            ' ADCNOREP does not contain the text ADCREP, so this
                                            ' marker and the otherMailbox check below don't
                                            ' overlap.
                                            If CoexMb.Contains("ADCNOREP") Then
                                                If MixedmodeEnabled Then

                                                Else
                                                    lvi.Enabled = False
                                                End If
                                            End If
                                        End If

                                        ' Any value at all in msExchADCGlobalNames counts as a
                                        ' coexistence marker.
                                        If Dr.Properties.Contains("msExchADCGlobalNames") Then
                                            If Dr.Properties("msExchADCGlobalNames").Count > 0 Then
                                                If MixedmodeEnabled Then

                                                Else
                                                    lvi.Enabled = False
                                                End If
                                            End If
                                        End If

                                        Try
                                            If Dr.Properties.Contains("otherMailbox") Then
                                                ' Every otherMailbox value is joined with CR
                                                ' characters so a single search covers them all. A
                                                ' non-string value makes the conversion throw; the
                                                ' Catch leaves the row enabled.
                                                Dim CoexMbList As ArrayList = New ArrayList(Dr.Properties("otherMailbox"))
                                                Dim CoexMbJoined As String = String.Join(vbCr, CType(CoexMbList.ToArray(GetType(String)), String()))

                                                ' IndexOf with a string argument is case-sensitive
                                                ' here, so only upper-case ADCREP disables the row.
                                                If CoexMbJoined.IndexOf("ADCREP") >= 0 Then
                                                    If MixedmodeEnabled Then

                                                    Else
                                                        lvi.Enabled = False
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try

                                        ' Disabled rows are still returned; Enabled=False only
                                        ' stops them being chosen in the list.
                                        Lvis.Add(lvi)

                                    End If

                                Next

                            End If

                        End Using
                    End With

                End Using
            End If

        End If

        Return Lvis

    End Function

    ''' <summary>
    ''' Collects the rdn of each computer object whose distinguished name contains the site text and
    ''' whose serialNumber, lower-cased, contains "version 5.5". The site test is a case-sensitive
    ''' substring match. An empty list comes back when dc is Nothing or nothing qualifies.
    ''' </summary>
    Private Function Get55Servers(ByVal dc As EllerixDomainController, ByVal site As String) As ArrayList

        Dim serverNames As New ArrayList

        If dc Is Nothing Then

        Else

            Dim De As DirectoryEntry = EllerixADHelper.GetAdObject("LDAP://" & dc.DomainControllerName, dc.Domain, dc.UserName, dc.Password, True, False, Nothing)

            If De Is Nothing Then

            Else

                Using DS As DirectorySearcher = CommonClasses.LDAP.Common.CreateDirectorySearcher(False, De, SearchScope.Subtree)
                    With DS

                        .PropertiesToLoad.Add("rdn")
                        .PropertiesToLoad.Add("Is-Deleted")
                        .PropertiesToLoad.Add("distinguishedName")
                        .PropertiesToLoad.Add("serialNumber")
                        .Filter = "(objectClass=computer)"

                        Using Drc As SearchResultCollection = .FindAll
                            If Drc Is Nothing Then
                            Else
                                For Each Dr As SearchResult In Drc

                                    ' AndAlso short-circuits, so the DN must exist and contain the
                                    ' site before serialNumber is read.
                                    If Dr.Properties.Contains("distinguishedName") AndAlso Dr.Properties("distinguishedName")(0).ToString.Contains(site) AndAlso _
                                        Dr.Properties("serialNumber")(0).ToString.ToLower.Contains("version 5.5") AndAlso _
                                        Dr.Properties.Contains("rdn") Then

                                        serverNames.Add(Dr.Properties("rdn")(0))

                                    End If
                                Next
                            End If

                        End Using

                        .Dispose()

                    End With
                End Using
            End If

        End If

        Return serverNames

    End Function

#End Region

    ''' <summary>
    ''' Clears each attribute named in the reset list that is present on the user. It commits after
    ''' each one so that one failure doesn't stop the rest, and logs failures as warnings. It
    ''' returns True once the list has been walked. An empty or missing list reaches the end of the
    ''' function and yields the Boolean default, False, and an exception outside the inner Try
    ''' returns False.
    ''' </summary>
    Private Function ResetExchangeProps(ByVal Ouser As DirectoryEntry, ByRef log As ArrayList) As Boolean
        Dim ExchangeProps As ArrayList = Migration.GetEXResetProps(My.Application.IsOem)
        Try
            If ExchangeProps IsNot Nothing AndAlso _
               ExchangeProps.Count > 0 Then
                For Each prop As String In ExchangeProps
                    If GetProp(Ouser, prop, False) Is Nothing Then
                        ' Prop does not exist
                    Else
                        Try
                            Ouser.Properties(prop).Clear()
                            ' Committing per attribute means attributes cleared before a failure
                            ' stay cleared.
                            Ouser.CommitChanges()
                        Catch ex As Exception
                            log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Warning: Could not clear exchange prop " & prop & " on target object")
                        End Try
                    End If
                Next
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tests whether the list contains the value, ignoring case by comparing ToLower forms. For
    ''' example, {"mail","Title"} with "title" gives True. A null list, an empty search string or an
    ''' empty list gives False, and a null element in the list throws on ToLower.
    ''' </summary>
    Private Function SearchForValueInGenericStringArray(StringArray As List(Of String), ByVal StringValueToLocate As String) As Boolean

        If StringArray Is Nothing Then

            Return False

        End If

        If StringValueToLocate = "" Then
            Return False
        End If

        ' Presets the implicit return value, so finishing the loop without a match returns False.
        SearchForValueInGenericStringArray = False

        If StringArray.Count = 0 Then

            Return False

        Else

            For Each StringValue As String In StringArray
                If StringValue.ToLower = StringValueToLocate.ToLower Then
                    Return True
                End If
            Next

        End If

    End Function

    ''' <summary>
    ''' Turns a GUID string into the backslash-escaped byte form an LDAP filter needs to match the
    ''' binary objectGuid attribute. ToByteArray reverses the byte order of the first three groups.
    ''' So "00112233-4455-6677-8899-aabbccddeeff" becomes
    ''' "\33\22\11\00\55\44\77\66\88\99\aa\bb\cc\dd\ee\ff". Text that isn't a GUID makes the
    ''' constructor throw FormatException, which goes to the caller.
    ''' </summary>
    Private Function ConvertGuidToOctectString(ByVal objectGuid As String) As String
        Dim guid As New System.Guid(objectGuid)
        Dim byteGuid As Byte() = guid.ToByteArray()
        Dim queryGuid As String = ""

        For Each byteValue As Byte In byteGuid
            ' "x2" gives exactly two lower-case hex digits per byte, keeping leading zeros.
            queryGuid += "\" + byteValue.ToString("x2")
        Next

        Return queryGuid

    End Function

    ''' <summary>
    ''' Undoes a backup-mailbox-user migration. De is the backup account and Proxys is its proxy
    ''' list. The source account is found through the GUID stored in an SRCGUID: proxy, and the
    ''' configured attributes are copied from the backup onto the source. The source's address-book
    ''' settings are restored from the backup's url values, its targetAddress is removed, and the
    ''' MIG$ and MIGRATED markers are stripped. Finally the backup account is deleted. It returns
    ''' False when any logged step fails and True otherwise.
    ''' </summary>
    Public Function RollBackBackupMailboxUser(ByVal dc As EllerixDomainController, ByVal De As DirectoryEntry, ByVal Log As ArrayList, ByVal Proxys As List(Of String)) As Boolean

        Dim RollBackStatus As Boolean = True

        ' A null log is replaced by a local list; since Log is ByVal, the caller never sees those
        ' entries.
        If Log Is Nothing Then

            Log = New ArrayList

        End If

        If De Is Nothing Then

            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - No directory entry was provided.")

            RollBackStatus = False

        Else

            If Proxys Is Nothing Then

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - No proxyaddresses were found on the object, cant continue.")

                RollBackStatus = False

            Else

                Dim SrcGuid As String = String.Empty

                ' Uses the first SRCGUID: entry only; if there is none, SrcGuid stays empty and is
                ' still passed to the GUID conversion below.
                For Each Prox As String In Proxys

                    If Prox.StartsWith("SRCGUID:", StringComparison.InvariantCultureIgnoreCase) Then

                        SrcGuid = Prox.Replace("SRCGUID:", "")

                        Exit For

                    End If

                Next

                For Each Prox As String In Proxys

                    If Prox.StartsWith("RBMode:", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                        Prox.EndsWith("_O365BKU", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Needs to be rolled back - If this is not here it has been rolled back 

                        Exit For

                    End If


                Next

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Found source user GUID of " & SrcGuid)

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Attempting to locate source user AD object")

                Dim RootDc As DirectoryEntry = New DirectoryEntry("LDAP://" & dc.DomainControllerName, dc.Domain & "\" & dc.UserName, dc.Password, DirectoryServices.AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind)

                Dim SourceADObject As DirectoryEntry = Nothing

                If RootDc IsNot Nothing Then

                    Using DirSearch As DirectorySearcher = CommonClasses.LDAP.Common.CreateDirectorySearcher(False, RootDc, SearchScope.Subtree)

                        DirSearch.PropertiesToLoad.Add("distinguishedName")

                        ' The source user is matched on objectGuid, so the lookup still works
                        ' after the account has been renamed or moved.
                        DirSearch.Filter = String.Format("(&(ObjectCategory=user)(objectGuid={0}))", ConvertGuidToOctectString(SrcGuid))

                        Dim res As SearchResult = DirSearch.FindOne

                        If res IsNot Nothing Then

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Located source user AD object " & GetSRStringProp(res, "distinguishedName") & ", attempting to bind..")

                            ' Rebinds by distinguished name on the same server so that attributes
                            ' can be read and written on the source account.
                            SourceADObject = New DirectoryEntry("LDAP://" & dc.DomainControllerName & "/" & GetSRStringProp(res, "distinguishedName"), dc.Domain & "\" & dc.UserName, dc.Password, DirectoryServices.AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind)

                        Else

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Could not locate source users Windows account (it may have been deleted), cant continue.")

                            RollBackStatus = False

                            ' Returning here skips the property swap and leaves the backup account
                            ' in place.
                            Return RollBackStatus

                        End If

                    End Using

                Else

                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Could not bind to DC to search for Source AD users, cant continue.")

                    RollBackStatus = False

                    Return RollBackStatus

                End If

                If SourceADObject Is Nothing Then

                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Could not bind to the source Windows account, cant continue.")

                    RollBackStatus = False

                Else

                    ' Successful, can continue 

                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Starting property swap from backup Windows account to source mailbox. Once complete, this change will not take effect until at least " & DateTime.Now.Add(New TimeSpan(0, 4, 30)).ToLocalTime.ToString & ". Also, the Outlook client will need to be restated and configured to connect to the source mailbox, if applicable.")

                    ' Read before targetAddress is cleared below, so the same address can later be
                    ' removed from the source's proxyAddresses.
                    Dim TargetAddress As String = CommonClasses.LDAP.Common.GetStringProp(SourceADObject, "targetAddress")

                    Dim AttributesToCopy As New List(Of String)

                    ' The attribute list must contain at least one comma; a blank value or a
                    ' single name is rejected and nothing is copied. For example,
                    ' "mail,displayName" is accepted and splits into two attributes.
                    Dim BackupMailUserCopyProps As String = ObtainAppSetting("BackupMailUserCopyProps", 2, "Control", False, "")

                    ' This is a legacy, rolling key change...

                    If BackupMailUserCopyProps = String.Empty OrElse Not BackupMailUserCopyProps.Contains(",") Then

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Could not obtain the attribute list needed to rollback the co-existence object. If you have set the registry key BackupMailUserCopyProps incorrectly, please remove it to use the default properties of correct the value and try again")

                        RollBackStatus = False

                    Else

                        Dim SrcPropsToNotCopy As New List(Of String)

                        Try
                            ' If reading the exclusions fails, the error is logged and every
                            ' listed attribute is copied.
                            SrcPropsToNotCopy.AddRange(ObtainAppSetting("SourceAttributesToPreserveDuringCoexistence", 4, "Control", False, ""))

                        Catch ex As Exception

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error getting list of excluded properties from the registry. The error was: " & ex.Message)

                        End Try

                        Dim ExcludedPropReportString As New System.Text.StringBuilder

                        ExcludedPropReportString.AppendLine("The following list of attributes have been excluded from being copied to the co-existence object based on user request:")
                        ExcludedPropReportString.AppendLine("")

                        AttributesToCopy.AddRange(BackupMailUserCopyProps.Split(","))

                        ' Excluded attributes, matched without regard to case, are only added to
                        ' the report. Every other attribute is read from the backup and written to
                        ' the source when it has a value. Copy errors are swallowed, so one bad
                        ' attribute doesn't stop the others.
                        For Each AtTrib As String In AttributesToCopy

                            If Not SearchForValueInGenericStringArray(SrcPropsToNotCopy, AtTrib) Then

                                Try

                                    Dim PropValue As Object = CommonClasses.LDAP.Common.GetProp(De, AtTrib, True)

                                    If PropValue Is Nothing Then

                                    Else

                                        CommonClasses.LDAP.Common.SetProp(SourceADObject, AtTrib, PropValue)

                                    End If

                                Catch ex As Exception

                                Finally
                                    Try
                                        ' Reloads the backup entry's cache after each attribute so
                                        ' every read starts from server values; a failure here is
                                        ' ignored.
                                        De.RefreshCache()
                                    Catch ex As Exception
                                    End Try
                                End Try
                            Else

                                ExcludedPropReportString.AppendLine(AtTrib)

                            End If

                        Next

                        ' A non-zero count converts to True, so the report is logged whenever any
                        ' exclusions are configured, even if none of them were in the copy list.
                        If SrcPropsToNotCopy.Count Then

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - " & ExcludedPropReportString.ToString)

                        End If

                        Dim ShowInAB As New List(Of String)

                        Dim hideFromAddressLists As Boolean = False

                        ' The backup account's url values hold saved settings: "AB|<dn>" entries
                        ' collect the source's showInAddressBook list, and a "HideAB|<value>"
                        ' entry gives the hide flag. For example, "HideAB|True" sets
                        ' hideFromAddressLists to True; if several HideAB entries exist, the last
                        ' one wins.
                        Dim urls() As String = CommonClasses.LDAP.Common.GetStringArray(De, "url")

                        If urls Is Nothing OrElse urls.Length = 0 Then

                        Else

                            For Each v As String In urls

                                If v.StartsWith("AB|") Then
                                    ShowInAB.Add(v.Split("|")(1))
                                ElseIf v.StartsWith("HideAB|") Then
                                    hideFromAddressLists = v.Split("|")(1)
                                End If

                            Next

                        End If

                        ' showInAddressBook is written only when at least one AB entry was found.
                        ' The hide flag is always written, False by default.
                        If ShowInAB.Count = 0 Then

                        Else

                            Try
                                CommonClasses.LDAP.Common.SetProp(SourceADObject, "showInAddressBook", ShowInAB.ToArray)

                            Catch ex As Exception

                                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error: Could not restore the showInAddressBook property from the backup user to the original source user. The Error was: " & ex.ToString)

                            End Try

                        End If

                        Try
                            CommonClasses.LDAP.Common.SetProp(SourceADObject, "msExchHideFromAddressLists", hideFromAddressLists)

                        Catch ex As Exception

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error: Could not restore the msExchHideFromAddressLists property from the backup user to the original source user. The Error was: " & ex.ToString)

                        End Try

                        ' Clearing targetAddress and committing stores this change along with
                        ' anything still pending in the source entry's cache.
                        SourceADObject.Properties("targetAddress").Clear()

                        SourceADObject.CommitChanges()

                        ' Remove the targetaddress from the coexistence proxy addr...

                        Dim CoExUserProxyAddresses() As String = CommonClasses.LDAP.Common.GetStringArray(SourceADObject, "proxyAddresses")

                        If TargetAddress <> String.Empty AndAlso _
                            CoExUserProxyAddresses IsNot Nothing AndAlso _
                            CoExUserProxyAddresses.Length <> 0 Then

                            Dim NewCoExAddresses As New List(Of String)

                            For Each y As String In CoExUserProxyAddresses
                                If y.ToLower <> TargetAddress.ToLower Then
                                    NewCoExAddresses.Add(y)
                                End If
                            Next

                            ' We MUST have some remaining addresses...
                            If NewCoExAddresses IsNot Nothing AndAlso _
                                NewCoExAddresses.Count <> 0 Then

                                ' The list is written back only when at least one address is left,
                                ' so proxyAddresses is never emptied.
                                Try

                                    CommonClasses.LDAP.Common.SetProp(SourceADObject, "proxyAddresses", NewCoExAddresses.ToArray)

                                Catch ex As Exception

                                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error removing targetaddress " & TargetAddress & " from the source users proxyAddresses. You will need to remove this value manually.")

                                End Try

                            End If

                        End If

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Starting to roll back Alias")

                        If Not GetStringProp(SourceADObject, "mailNickname") = "" Then

                            Try
                                ' Replace with CompareMethod.Text removes every MIG$ in any case.
                                ' For example, "MIG$jdoe" becomes "jdoe".
                                If GetStringProp(SourceADObject, "mailNickname").StartsWith("MIG$", System.StringComparison.OrdinalIgnoreCase) Then

                                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Restoring alias from " & SourceADObject.Properties("mailNickname")(0).ToString & " to " & SourceADObject.Properties("mailNickname")(0).ToString.Replace("MIG$", ""))

                                    SourceADObject.Properties("mailNickname").Value = Replace(GetStringProp(SourceADObject, "mailNickname"), "MIG$", "", 1, -1, CompareMethod.Text)

                                    SourceADObject.CommitChanges()

                                End If
                            Catch ex As Exception

                                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error rolling back the Alias name (mailNickName). The error reported was: " & ex.ToString)

                                RollBackStatus = False

                            End Try

                        Else

                            ' A missing alias marks the rollback as failed, but the remaining
                            ' steps still run.
                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - This object does not contain an alias. This may be a problem and should be researched")

                            RollBackStatus = False

                        End If

                        ' Unset legacyexchangedn

                        SourceADObject.RefreshCache()

                        ' The suffix test ignores case, but Replace only removes the upper-case
                        ' text. For example, "/o=Org/cn=jdoeMIGRATED" becomes "/o=Org/cn=jdoe".
                        If GetStringProp(SourceADObject, "legacyexchangedn").ToLower.EndsWith("migrated") Then

                            SetProp(SourceADObject, "legacyexchangedn", GetStringProp(SourceADObject, "legacyexchangedn").Replace("MIGRATED", ""))

                        End If

                        ' The source entry is released before the backup account is deleted; it
                        ' isn't used after this point.
                        SourceADObject.Close()
                        SourceADObject.Dispose()

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Deleting backup user Windows account")

                        Try

                            ' The backup account is removed through its parent's Children
                            ' collection. A failure is logged with the path for manual cleanup but
                            ' does not change the returned status.
                            Dim DeParent As DirectoryEntry = De.Parent

                            DeParent.Children.Remove(De)
                            DeParent.CommitChanges()

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Backup Windows account deleted")

                            DeParent.Dispose()

                        Catch ex As Exception

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Could not delete the Back Windows account " & De.Path & ". You will need to remove it manually. Error: " & ex.ToString)

                        End Try

                    End If

                End If


            End If

        End If

        Return RollBackStatus

    End Function

    ''' <summary>
    ''' Undoes an IntraOrg migration on the source account De. It finds the placeholder account
    ''' through the GUID text in a BLIntraPH: or IntraOrgPH: proxy, then copies msExchMailboxGuid,
    ''' homeMDB and msExchHomeServerName from the placeholder onto De. After that it deletes the
    ''' placeholder and rewrites De's proxyaddresses without the marker entry. A failed copy ends
    ''' the method at once with False.
    ''' </summary>
    Public Function RollbackIntraOrgAccount(ByVal dc As EllerixDomainController, ByVal De As DirectoryEntry, ByVal Log As ArrayList, ByVal Proxys As List(Of String)) As Boolean

        Dim RollBackStatus As Boolean = True

        If Log Is Nothing Then
            Log = New ArrayList
        End If

        If De Is Nothing Then

            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - No directory entry was provided.")

            RollBackStatus = False

        Else

            If Proxys Is Nothing Then

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - No proxyaddresses were found on the object, cant continue.")

                RollBackStatus = False

            Else

                Dim PlaceHolder As String = String.Empty
                Dim PlaceHolderPH As String = String.Empty

                ' The first entry carrying either prefix wins. PlaceHolderPH keeps the whole proxy
                ' string so the exact value can be removed later.
                For Each Proxy As String In Proxys

                    If Proxy.StartsWith("BLIntraPH:", StringComparison.InvariantCultureIgnoreCase) Then
                        PlaceHolderPH = Proxy
                        PlaceHolder = Proxy.Replace("BLIntraPH:", "")
                        Exit For
                    ElseIf Proxy.StartsWith("IntraOrgPH:", StringComparison.InvariantCultureIgnoreCase) Then
                        PlaceHolderPH = Proxy
                        PlaceHolder = Proxy.Replace("IntraOrgPH:", "")
                        Exit For
                    End If

                Next

                If PlaceHolder = String.Empty Then

                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - No back link proxy address was found of type BLIntraPH, cant continue.")

                    RollBackStatus = False

                Else

                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Found placeholder GUID of " & PlaceHolder)
                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Attempting to locate IntraOrg PlaceHolder AD object")

                    Dim RootDc As DirectoryEntry = New DirectoryEntry("LDAP://" & dc.DomainControllerName, dc.Domain & "\" & dc.UserName, dc.Password, DirectoryServices.AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind)

                    Dim PHADObject As DirectoryEntry = Nothing

                    If RootDc IsNot Nothing Then

                        Using DirSearch As DirectorySearcher = CommonClasses.LDAP.Common.CreateDirectorySearcher(False, RootDc, SearchScope.Subtree)

                            DirSearch.PropertiesToLoad.Add("distinguishedName")

                            ' The placeholder text is put into the filter unchanged, so it must
                            ' already be in a form objectGuid can match; it does not go through
                            ' ConvertGuidToOctectString as the backup path does.
                            DirSearch.Filter = String.Format("(&(ObjectCategory=user)(objectGuid={0}))", PlaceHolder)

                            Dim res As SearchResult = DirSearch.FindOne

                            If res IsNot Nothing Then

                                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Located IntraOrg PlaceHolder AD object " & GetSRStringProp(res, "distinguishedName") & ", attempting to bind..")

                                PHADObject = New DirectoryEntry("LDAP://" & dc.DomainControllerName & "/" & GetSRStringProp(res, "distinguishedName"), dc.Domain & "\" & dc.UserName, dc.Password, DirectoryServices.AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind)

                            Else

                                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Could not locate placeholder windows account (it may have been deleted), cant continue.")

                                RollBackStatus = False

                                Return RollBackStatus

                            End If

                        End Using

                    Else

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Could not bind to DC to search for Placeholder, cant continue.")

                        RollBackStatus = False

                        Return RollBackStatus

                    End If

                    If PHADObject Is Nothing Then

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Could not bind to the placeholder windows account, cant continue.")

                        RollBackStatus = False

                    Else

                        ' Successful, can continue 

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Starting msExchMailboxGuid swap from placeholder account to source mailbox. Once complete, this change will not take effect until at least " & DateTime.Now.Add(New TimeSpan(0, 4, 30)).ToLocalTime.ToString & ". Also, the Outlook client will need to be restated and also cause the mailbox connected to the source windows account to be disconnected.")

                        Try

                            ' Each copy has its own Try. Exit Function returns False and leaves
                            ' earlier copies written and the placeholder undeleted, so a rerun can
                            ' still find it.
                            SetProp(De, "msExchMailboxGuid", PHADObject.Properties("msExchMailboxGuid").Value)

                            ' SECHANGE

                        Catch ex As Exception

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error during GUID swap, cant continue. Error: " & ex.ToString)

                            RollBackStatus = False

                            Exit Function

                        End Try

                        Try
                            SetProp(De, "homeMDB", PHADObject.Properties("homeMDB").Value)

                            ' SECHANGE

                        Catch ex As Exception

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error during GUID swap, cant continue. Error: " & ex.ToString)

                            RollBackStatus = False

                            Exit Function

                        End Try

                        Try
                            SetProp(De, "homeMDB", PHADObject.Properties("homeMDB").Value)

                            ' SECHANGE

                        Catch ex As Exception

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error during GUID swap, cant continue. Error: " & ex.ToString)

                            RollBackStatus = False

                            Exit Function

                        End Try

                        Try
                            SetProp(De, "msExchHomeServerName", PHADObject.Properties("msExchHomeServerName").Value)

                            ' SECHANGE

                        Catch ex As Exception

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error during GUID swap, cant continue. Error: " & ex.ToString)

                            RollBackStatus = False

                            Exit Function

                        End Try

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Completed msExchMailboxGuid swap from placeholder account to source mailbox.")
                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Deleting placeholder windows account")

                        Try

                            ' Deletion failure is logged with the path for manual removal but does
                            ' not change the returned status.
                            Dim DeParent As DirectoryEntry = PHADObject.Parent

                            DeParent.Children.Remove(PHADObject)
                            DeParent.CommitChanges()

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Placeholder windows account deleted")

                            DeParent.Dispose()

                        Catch ex As Exception

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Could not delete the placeholder windows account " & PHADObject.Path & ". You will need to remove it manually. Error: " & ex.ToString)

                        End Try

                        ' Remove the BLIntraPH proxy address

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Deleting BLIntraPH address " & PlaceHolderPH & " from the source windows account")

                        ' Proxys is the caller's list object, so removing the marker here also
                        ' changes that list, for example the Tag of the row it came from.
                        Proxys.Remove(PlaceHolderPH)

                        Try
                            ' The whole proxyaddresses value is replaced by the given list minus
                            ' the marker, not edited in place on the directory.
                            SetProp(De, "proxyaddresses", Proxys.ToArray)

                        Catch ex As Exception

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error during removal of the BLIntraPH address. You will need to remove it manually. Error: " & ex.ToString)

                        End Try

                    End If

                End If

            End If

        End If

        Return RollBackStatus

    End Function

    ''' <summary>
    ''' Rolls back a standard migration on De in fixed stages: addresses, alias, legacyExchangeDN,
    ''' hide flag, showInAddressBook, the alternate-recipient contact, the policy exclusion, account
    ''' enablement, and the MAPI and OWA blocks. Each stage has its own Try, logs failures and
    ''' clears success, so later stages still run. The legacyExchangeDN stage runs before the
    ''' contact stage because the contact is matched against the restored value.
    ''' </summary>
    Public Function RollbackAccount(ByVal dc As EllerixDomainController, ByVal De As DirectoryEntry, ByVal Log As ArrayList) As Boolean

        Dim success As Boolean = True

        If Log Is Nothing Then

            Log = New ArrayList

        End If

        If De Is Nothing Then

            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - No directory entry was provided.")

            success = False

        Else

#Region "Start RollBack Attempt"

#Region "RollBack EmailAddresses"

            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Attempting to roll back email addresses")

            ' A missing proxyAddresses value skips every address change and marks the rollback as
            ' failed.
            If Not GetStringProp(De, "proxyAddresses") = "" Then

                Dim addrs As PropertyValueCollection = Nothing
                Dim oldAgentMigratedAddr As String = System.String.Empty
                Dim deletedMigratedAddr As String = System.String.Empty

                Try

                    addrs = De.Properties("proxyAddresses")

                    Dim CurrentProxy As String = String.Empty

                    ' The first entry starting "$SMTP:" (case-sensitive) gives the current primary
                    ' address without its prefix.
                    For Indx As Integer = 0 To addrs.Count - 1

                        If addrs.Item(Indx).ToString.StartsWith("$SMTP:", StringComparison.InvariantCulture) Then
                            CurrentProxy = addrs.Item(Indx).ToString.Replace("$SMTP:", String.Empty)
                            Exit For
                        End If

                    Next

                    Dim CurrentNamespaceString As String = String.Empty

                    If CurrentProxy <> String.Empty Then

                        CurrentNamespaceString = CurrentProxy.Replace("@", ".")

                    End If

                    ' remove existing

                    For x As Integer = 0 To addrs.Count - 1

                        If addrs.Item(x).ToString.StartsWith("$") Then

                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Rolling back email address " & addrs.Item(x).ToString & " to " & addrs.Item(x).ToString.Replace("$", ""))

                            addrs.Item(x) = addrs.Item(x).ToString.Replace("$", "")

                        ElseIf addrs.Item(x).ToString.StartsWith("MIGRATED:") Then

                            oldAgentMigratedAddr = addrs.Item(x)

                        ElseIf addrs.Item(x).ToString.Contains("HasBeenMigratedTo.") Then

                            deletedMigratedAddr = addrs.Item(x)

                        ElseIf addrs.Item(x).ToString.Contains(CurrentNamespaceString) AndAlso _
                                CurrentNamespaceString <> String.Empty Then

                            deletedMigratedAddr = addrs.Item(x)

                        End If

                    Next

                    If deletedMigratedAddr <> String.Empty Then

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Removing migration created email address " & deletedMigratedAddr)

                        ' Removed from the same collection that addrs refers to, so the loop below
                        ' sees the list after removal.
                        De.Properties("proxyAddresses").Remove(deletedMigratedAddr)

                    End If

                    If oldAgentMigratedAddr <> String.Empty Then

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Removing migration created email address " & oldAgentMigratedAddr)

                        De.Properties("proxyAddresses").Remove(oldAgentMigratedAddr)

                    End If

                    For y As Integer = 0 To addrs.Count - 1

                        If addrs.Item(y).ToString.StartsWith("SMTP:", StringComparison.InvariantCulture) Then

                            De.Properties("mail").Value = addrs.Item(y).ToString.Replace("SMTP:", "")

                            Exit For

                        End If

                    Next

                    ' A single commit writes the restored addresses, the removals and mail
                    ' together, so an error writes none of them.
                    De.CommitChanges()

                Catch ex As Exception

                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error rolling back some or all email addresses. The error reported was: " & ex.ToString)

                    success = False

                End Try

            Else

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - This object does not contain any email addresses. This may be a problem and should be researched")

                success = False

            End If

#End Region

#Region "RollBack Alias"

            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Starting to roll back Alias")

            If Not GetStringProp(De, "mailNickname") = "" Then

                Try
                    If GetStringProp(De, "mailNickname").StartsWith("MIG$", System.StringComparison.OrdinalIgnoreCase) Then

                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Restoring alias from " & De.Properties("mailNickname")(0).ToString & " to " & De.Properties("mailNickname")(0).ToString.Replace("MIG$", ""))

                        ' CompareMethod.Text removes every MIG$ regardless of case.
                        De.Properties("mailNickname").Value = Replace(GetStringProp(De, "mailNickname"), "MIG$", "", 1, -1, CompareMethod.Text)

                        De.CommitChanges()

                    End If
                Catch ex As Exception

                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error rolling back the Alias name (mailNickName). The error reported was: " & ex.ToString)

                    success = False

                End Try

            Else

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - This object does not contain an alias. This may be a problem and should be researched")

                success = False

            End If

#End Region

#Region "RollBack legacyExchangeDN"

            Dim legacyExchangeDN As String = Nothing

            Try

                ' Length converts to Boolean, so an empty value skips this stage.
                If GetStringProp(De, "legacyExchangeDN").Length Then

                    legacyExchangeDN = GetStringProp(De, "legacyExchangeDN")

                    ' "$MIGRATED" is tested first so that its '$' goes too. For example,
                    ' "/o=Org/cn=jdoe$MIGRATED" becomes "/o=Org/cn=jdoe", while "...jdoeMIGRATED"
                    ' falls to the second branch.
                    If legacyExchangeDN.EndsWith("$MIGRATED", System.StringComparison.OrdinalIgnoreCase) Then
                        De.Properties("legacyExchangeDN").Value = legacyExchangeDN.Remove(legacyExchangeDN.IndexOf("$MIGRATED"))
                        De.CommitChanges()
                    ElseIf legacyExchangeDN.EndsWith("MIGRATED", System.StringComparison.OrdinalIgnoreCase) Then
                        De.Properties("legacyExchangeDN").Value = legacyExchangeDN.Remove(legacyExchangeDN.IndexOf("MIGRATED"))
                        De.CommitChanges()
                    End If
                End If

            Catch ex As Exception

                '
                ' non-critical error, no need to abort rollback process...
                '
                If legacyExchangeDN Is Nothing Then
                    ' Marks a failure that happened before the value was read, so the log doesn't
                    ' show a blank.
                    legacyExchangeDN = "<null>"
                End If
                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error rolling back the legacyExchangeDN.  The current value is: " & legacyExchangeDN & ", and may be incorrect.  If the legacyExchangeDN is incorrect, it could prevent mailbox logons to this mailbox. ERROR: " & ex.ToString.Replace(vbCrLf, ".  "))

                success = False

            End Try
#End Region

#Region "Rollback HideFromAddressBook"

            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Starting to roll back Hide from address book")

            Try
                Dim AccOtherAddrs() As String = CommonClasses.LDAP.Common.GetStringArray(De, "otherMailbox")

                Dim ValueFound As Boolean = False

                If AccOtherAddrs Is Nothing Then

                Else

                    For Each x As String In AccOtherAddrs

                        ' An "RBHFAL:<bool>" otherMailbox value holds the saved hide flag. For
                        ' example, "RBHFAL:True" sets msExchHideFromAddressLists to True.
                        If x.StartsWith("RBHFAL:") Then

                            ValueFound = True

                            CommonClasses.LDAP.Common.SetProp(De, "msExchHideFromAddressLists", CBool(x.Substring(x.IndexOf(":") + 1)))

                            Exit For

                        End If

                    Next

                End If

                If Not ValueFound Then

                    ' With no saved value the object is made visible in address lists.
                    CommonClasses.LDAP.Common.SetProp(De, "msExchHideFromAddressLists", False)

                End If

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Completed rolling back hide from address book")

            Catch ex As Exception

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error rolling back hide from address book setting. The error reported was: " & ex.ToString)

                success = False

            End Try

#End Region

#Region "Rollback showInAddressBook"

            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Starting to roll back 'showInAddressBooks'")

            Try
                Dim AccOtherAddrs() As String = CommonClasses.LDAP.Common.GetStringArray(De, "otherMailbox")

                Dim NewAccOtherAddrs As New List(Of String)(AccOtherAddrs)
                If AccOtherAddrs Is Nothing Then

                Else

                    For Each x As String In NewAccOtherAddrs

                        If x.StartsWith("RBSIAB:") Then

                            ' Seven is the length of "RBSIAB:". The rest is split on CR into the
                            ' saved showInAddressBook DNs. For example,
                            ' "RBSIAB:CN=A,...\rCN=B,..." restores two values.
                            CommonClasses.LDAP.Common.SetProp(De, "showInAddressBook", x.Substring(7).Split(New String() {vbCr}, StringSplitOptions.RemoveEmptyEntries))
                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Completed rolling back of 'showInAddressBook'")
                            NewAccOtherAddrs.Remove(x)

                            ' Leaving right after Remove avoids continuing a For Each over a list
                            ' that has just changed.
                            Exit For

                        End If

                    Next

                    Try
                        ' otherMailbox is rewritten without the RBSIAB entry; if none was found,
                        ' it is rewritten unchanged.
                        CommonClasses.LDAP.Common.SetProp(De, "otherMailbox", NewAccOtherAddrs.ToArray)
                    Catch ex As Exception
                        Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error removing backup value from 'otherMailbox'")
                    End Try

                End If

            Catch ex As Exception

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error rolling back 'showInAddressBook' setting. The error reported was: " & ex.ToString)

                success = False

            End Try

#End Region

#Region "Rollback altRecipient On Contact"

            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Checking if object has a contact to be removed")

            If GetStringProp(De, "altRecipient").Length Then

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Object has an altRecipient of " & GetStringProp(De, "altRecipient") & " and will be removed ONLY if it has an X500 address value of" & De.Properties("legacyExchangeDN").Value)

                Try

                    ' Binds to the contact named in altRecipient on the DC's LDAP port, with the
                    ' same credentials.
                    Using ProxyContact As New DirectoryEntry("LDAP://" & dc.DomainControllerName & ":" & dc.LdapPort & "/" & De.Properties("altRecipient")(0), dc.Domain & "\" & dc.UserName, dc.Password, DirectoryServices.AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind)

                        If GetStringProp(ProxyContact, "proxyAddresses").Length Then

                            Dim proxAddrs As String = GetStringProp(ProxyContact, "proxyAddresses")
                            Dim ldN2remove As String = GetStringProp(De, "legacyExchangeDN")

                            If Not String.IsNullOrEmpty(ldN2remove) Then

                                ' Wrapping the proxy text in CR characters lets the trailing CR in
                                ' the search text mark the end of a value, so "X500:/o=Org/cn=jo"
                                ' doesn't match "X500:/o=Org/cn=john". The comparison ignores
                                ' case.
                                If ("" & vbCr & proxAddrs & vbCr & "").IndexOf("X500:" & ldN2remove & vbCr, System.StringComparison.OrdinalIgnoreCase) >= 0 Then

                                    Using ParentCont As Object = ProxyContact.Parent

                                        If ParentCont Is Nothing OrElse ProxyContact Is Nothing Then
                                        Else

                                            ' Parent is typed Object, so Children.Remove and
                                            ' CommitChanges are late-bound calls.
                                            ParentCont.Children.Remove(ProxyContact)
                                            ParentCont.CommitChanges()
                                            ProxyContact.Close()

                                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Contact object removed")

                                        End If

                                    End Using

                                    ' altRecipient is cleared only when the contact matched the
                                    ' X500 address; otherwise both are left alone.
                                    De.Properties("altRecipient").Clear()

                                    De.CommitChanges()

                                End If
                            End If
                        End If

                    End Using

                Catch ex As Exception

                    Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error rolling back altRecipient. The error was: " & ex.ToString)

                    success = False

                End Try

            End If
#End Region

#Region "Rollback RUS Exclusion (msExchPoliciesExcluded)"

            Try

                If GetStringProp(De, "msExchPoliciesExcluded").Length Then

                    ' Removes only this one value from msExchPoliciesExcluded; any other
                    ' exclusions stay.
                    De.Properties("msExchPoliciesExcluded").Remove("{26491CFC-9E50-4857-861B-0CB8DF22B5D7}")

                    De.CommitChanges()

                End If

            Catch ex As Exception

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Error trying to remove value {26491CFC-9E50-4857-861B-0CB8DF22B5D7} from msExchPoliciesExcluded property. This is required to re-enable the RUS. The error was: " & ex.ToString)

                success = False

            End Try
#End Region

            Dim oExchange2003Administration As New Exchange2003Administration

#Region "Rollback Enable/Disable"

            Try

                ' Runs only for a disabled account that has otherMailbox values. An "EOR:TRUE"
                ' value triggers the account change, msExchUserAccountControl set to 0 and
                ' msExchMasterAccountSid cleared, with a commit after each step.
                If oExchange2003Administration.IsAccountDisabled(De) AndAlso _
                    GetStringProp(De, "otherMailbox").Length Then

                    Dim addrs As PropertyValueCollection = De.Properties("otherMailbox")
                    Dim iAddrs As Int32 = -1

                    For Each otherMailbox As String In addrs
                        iAddrs += 1
                        If otherMailbox.StartsWith("EOR:TRUE") Then
                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Accounts was enabled before migration.  Attempting to re-enable the account...")
                            oExchange2003Administration.DisableUserAccount(De, True)
                            De.Properties("msExchUserAccountControl").Value = 0
                            De.CommitChanges()
                            De.Properties("msExchMasterAccountSid").Clear()
                            De.CommitChanges()
                            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Account has been enabled.")
                            Exit For
                        End If
                    Next
                    ' iAddrs holds the matching index when the loop exited early, otherwise the
                    ' last index. The value is flipped to EOR:FALSE only if it still starts with
                    ' EOR:TRUE.
                    If iAddrs >= 0 AndAlso CStr(addrs(iAddrs)).StartsWith("EOR:TRUE") Then
                        addrs(iAddrs) = "EOR:FALSE"
                    End If
                    De.CommitChanges()
                End If
            Catch Ex As Exception
                ' Errors here are logged but leave success unchanged.
                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - An error occurred attempting to check/reset the accounts Enabled/Disabled status." & vbCr & Ex.ToString)
            End Try

#End Region

#Region "RollBack MAPI Block"

            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Rolling back MAPI block on object")

            Try

                If GetStringProp(De, "protocolSettings").Length Then

                    Dim ProtoCols As PropertyValueCollection = De.Properties("protocolSettings")


                    ' Walking backwards lets RemoveAt drop every value starting with "MAPI" (any
                    ' case) without shifting entries not yet visited.
                    For pI As Int32 = ProtoCols.Count - 1 To 0 Step -1

                        If TypeOf (ProtoCols.Item(pI)) Is String AndAlso _
                            CStr(ProtoCols.Item(pI)).StartsWith("MAPI", StringComparison.OrdinalIgnoreCase) Then
                            ProtoCols.RemoveAt(pI)
                        End If

                    Next
                End If
                ' Runs even when protocolSettings is empty, which also commits anything earlier
                ' stages left pending.
                De.CommitChanges()

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - MAPI block rolled back")

            Catch ex As Exception

                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Could not roll back MAPI block on object. You will need to clear this from the attribute protocolSettings on the object. The error was : " & ex.ToString)
                ' Discards uncommitted protocolSettings edits so the OWA stage's commit doesn't
                ' write them.
                De.RefreshCache()

                success = False

            End Try

#End Region

#Region "Rollback OWA Block"
            Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - Rolling back OWA block on object")
            Try
                ' MigrationType here names the imported enum type, not a string variable like the
                ' one in LocateMailboxesForRollBack. Both version values are passed, then one
                ' commit stores the result.
                oExchange2003Administration.SetEnableOWA(De, MigrationType.ExchangeVersion.Exchange2000)
                oExchange2003Administration.SetEnableOWA(De, MigrationType.ExchangeVersion.Exchange2003)
                De.CommitChanges()
                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - OWA block rolled back")
            Catch ex As Exception
                Log.Add(DateTime.Now.ToLongDateString & " " & DateTime.Now.ToLongTimeString & " - OWA block not rolled back MAPI block on object. You will need to clear this from the attribute protocolSettings on the object. The error was : " & ex.ToString)
                success = False
            End Try
#End Region

#End Region

        End If

        Return success

    End Function

    ''' <summary>
    ''' Searches the first global catalog in De's domain for a contact whose proxyAddresses contain
    ''' "x500:&lt;legacyExchangeDN&gt;". The leading and trailing wildcards make this a substring
    ''' match, so a shorter DN can match a longer address. It returns the first hit's DN and cn, and
    ''' returns Nothing for null arguments, no match or any search error.
    ''' </summary>
    Private Function SearchForContact(ByVal De As DirectoryEntry, ByVal Dc As EllerixDomainController, ByVal legacyExchangeDN As String) As FoundContact

        If De Is Nothing OrElse Dc Is Nothing OrElse legacyExchangeDN Is Nothing Then

            Return Nothing

        Else

            Dim FC As FoundContact = Nothing

            Try

                Using DirSearchControl As DirectorySearcher = CommonClasses.LDAP.Common.CreateDirectorySearcher(False, CommonClasses.LDAP.ActiveDirectory.GetFirstGCInDomain(De), SearchScope.Subtree, "(&(objectCategory=person)(objectClass=contact)(proxyAddresses=*x500:" & legacyExchangeDN & "*))", New String() {"cn", "distinguishedName"})

                    Dim DirControl As SearchResult = DirSearchControl.FindOne

                    If DirControl Is Nothing Then

                    Else

                        FC = New FoundContact
                        ' Filling both fields lets FoundContact.Container derive the contact's
                        ' parent path.
                        FC.Path = DirControl.Properties("distinguishedName")(0)
                        FC.DirectoryName = DirControl.Properties("cn")(0)

                        Return FC

                    End If

                End Using

            Catch ex As Exception

                Return Nothing

            End Try

        End If

    End Function

End Class

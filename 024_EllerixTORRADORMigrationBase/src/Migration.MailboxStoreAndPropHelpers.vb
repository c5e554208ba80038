#Region " Imports "

Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.HelperClass
Imports System.Text.RegularExpressions
Imports System.DirectoryServices
Imports System.IO

#End Region

Partial Class Migration
    Implements IDisposable

    ' Private instance
    ' Holds exceptions while we process multiple source domains, so we could skip 
    ' to the next domain and capture the exception(s).
    ' Holds ExDataBase objects
    ' This controls how the mailbox guids for intraorg instance migrations are flipped for migration
    ' It is initialized to false and keeps switching between true and false to ensure that each package
    ' object is given meshed guids

#Region " Methods "

    ''' <summary>
    ''' Returns a reference to the Exchange mailbox store (ExStoreDB) of the selection's source or target mailbox.
    ''' </summary>
    ''' <param name="SelectionType">Focus object type, either source or target</param>
    ''' <returns>ExStoreDB</returns>
    Private Function GetMailboxStore(ByVal Selection As MigrationSelection,
                                     ByVal DomainController As EllerixDomainController,
                                     ByVal SelectionType As FocusObject) As ExStoreDB

        If Selection Is Nothing OrElse DomainController Is Nothing Then Return Nothing

        Dim LdapPath As String

        'Set the source/target domain
        Dim MailStoreDN As String = String.Empty

        ' Only these three merge states resolve a store. Any other state returns Nothing
        ' without recording an exception.
        If Selection.MailboxMergeState = MailboxState.MailboxBound _
        OrElse Selection.MailboxMergeState = MailboxState.UserMailbox Then
            If SelectionType = FocusObject.Target Then

                ' An empty target store DN falls back to the reprovision DN.
                If Selection.TargetRecipient.TargetMailStoreDN = String.Empty Then
                    MailStoreDN = Selection.TargetRecipient.TargetReprovisionMailStoreDN
                Else
                    MailStoreDN = Selection.TargetRecipient.TargetMailStoreDN
                End If
            Else
                MailStoreDN = Selection.SourceRecipient.SourceMailStoreDN
            End If
        ElseIf Selection.MailboxMergeState = MailboxState.NewMailbox Then
            If SelectionType = FocusObject.Target Then

                If Selection.TargetRecipient.TargetMailStoreDN = String.Empty Then
                    MailStoreDN = Selection.TargetRecipient.TargetReprovisionMailStoreDN
                Else
                    MailStoreDN = Selection.TargetRecipient.TargetMailStoreDN
                End If
            Else
                MailStoreDN = Selection.SourceRecipient.SourceMailStoreDN
            End If

        Else
            Return Nothing
        End If

        Try
            ' if a link has already been made to the store return
            If SelectionType = FocusObject.Target Then
                ' Source and target share one table keyed by store DN, so a DN already
                ' resolved for either side is returned for both. Entries are only added after
                ' a store is fully resolved.
                If Not _ExDataBases.ContainsKey(MailStoreDN) Then
                    LdapPath = STR_LDAP & DomainController.DomainControllerName & ":" & DomainController.LdapPort & STR_LDAPPathSeperator & MailStoreDN
                Else

                    Try
                        ' Status reporting is wrapped so a failure there never aborts the
                        ' lookup.
                        StatusEvent(Selection,
                        STR_FoundExistingReferenceTo &
                        [Enum].GetName(GetType(FocusObject), SelectionType) &
                        STR_MailboxStore & MailStoreDN,
                        True, 200, Nothing)
                    Catch ex As Exception
                    End Try

                    Return CType(_ExDataBases.Item(MailStoreDN), ExStoreDB)

                End If
            Else
                If Not _ExDataBases.ContainsKey(MailStoreDN) Then
                    LdapPath = STR_LDAP & DomainController.DomainControllerName & ":" & DomainController.LdapPort & STR_LDAPPathSeperator & MailStoreDN
                Else
                    Try
                        StatusEvent(Selection,
                        STR_FoundExistingReferenceTo &
                        [Enum].GetName(GetType(FocusObject), SelectionType) &
                        STR_MailboxStore & MailStoreDN,
                        True, 200, Nothing)
                    Catch ex As Exception
                    End Try

                    ' On the source side, SourceMailStoreDN is the value held in MailStoreDN,
                    ' so this reads the same key that was just checked.
                    Return CType(_ExDataBases.Item(Selection.SourceRecipient.SourceMailStoreDN), ExStoreDB)
                End If
            End If

        Catch ex As Exception
            ' Errors are collected rather than thrown, so processing can move on to the next
            ' domain.
            _Exceptions.Add(ex)
            Return Nothing
        End Try

        Try
            StatusEvent(Selection, STR_Locating &
                 [Enum].GetName(GetType(FocusObject), SelectionType) &
                 STR_MailboxStore & LdapPath, True, 200, Nothing)
        Catch ex As Exception
        End Try


        'Locate & create the store.

        Dim DirEntry As DirectoryEntry = Nothing
        Try
            ' Credentials are passed only when both user name and domain are set; otherwise
            ' empty strings are passed.
            If DomainController.UserName <> String.Empty AndAlso DomainController.Domain <> String.Empty Then

                ' The two calls differ only in the fifth argument, which is True for an
                ' ExchangeInfopath source.
                If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.ExchangeInfopath _
                AndAlso SelectionType = FocusObject.Source Then
                    DirEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject(LdapPath,
                                                         DomainController.Domain,
                                                         DomainController.UserName,
                                                         DomainController.Password, True, False, Nothing)
                Else
                    DirEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject(LdapPath,
                                                         DomainController.Domain,
                                                         DomainController.UserName,
                                                         DomainController.Password, False, False, Nothing)
                End If
            Else
                DirEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject(LdapPath, "", "", "", False, False, Nothing)
            End If

            'If the DirectoryEntry is a joker (no connection) then don't try to retrieve properties - it will just fail.
            If SelectionType = FocusObject.Target OrElse _MigrationPackage.MigrationType.SourceExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.ExchangeInfopath Then
                ' Reading NativeGuid forces the DirectoryEntry to bind, so a bad path or bad
                ' credentials throws here and is recorded, instead of failing later in the
                ' attribute reads. It is skipped for an ExchangeInfopath source, whose entry
                ' cannot be read.
                Dim NativeGuid As String = DirEntry.NativeGuid

            End If

        Catch ex As Exception
            _Exceptions.Add(ex)
            If DirEntry IsNot Nothing Then DirEntry.Dispose()
            Return Nothing
        End Try

        Try

            StatusEvent(Selection, "Inspecting " &
                         [Enum].GetName(GetType(FocusObject), SelectionType) & STR_MailboxStore & LdapPath, True, 292, Nothing)
        Catch ex As Exception
        End Try

        Dim ExStoreDB As New ExStoreDB
        Try
            If SelectionType = FocusObject.Target OrElse _MigrationPackage.MigrationType.SourceExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.ExchangeInfopath Then
                ExStoreDB.Name = GetStringProp(DirEntry, "admindisplayName")

                If String.IsNullOrEmpty(ExStoreDB.Name) Then
                    ' Falls back to the relative name without its prefix, e.g. "CN=DB01" gives
                    ' "DB01".
                    ExStoreDB.Name = DirEntry.Name.Replace("CN=", "")
                End If
                ExStoreDB.DataBaseLocation = GetStringProp(DirEntry, "msExchEDBFile")
                ExStoreDB.msExchOwningServer = GetStringProp(DirEntry, "msExchOwningServer")
                ' GetProp returns Nothing for a missing attribute, and CType turns that into 0
                ' or False rather than failing.
                ExStoreDB.msExchMailboxRetentionPeriod = CType(GetProp(DirEntry, "msExchMailboxRetentionPeriod"), Integer)
                ExStoreDB.Installed = GetStringProp(DirEntry, "whenCreated")
                ExStoreDB.msExchDatabaseBeingRestored = CType(GetProp(DirEntry, "msExchDatabaseBeingRestored"), Boolean)
                ExStoreDB.msExchPatchMDB = CType(GetProp(DirEntry, "msExchPatchMDB"), Boolean)
                ExStoreDB.LegacyExchangeDn = GetStringProp(DirEntry, "legacyExchangeDN")


                If SelectionType = FocusObject.Target Then
                    ExStoreDB.IsStore2010 = _MigrationPackage.MigrationType.IsExchange2010OrHigherTarget(IntraOrgMailboxGUIDsFlipped)
                    If _MigrationPackage.MigrationType.IsExchange2010OrHigherTarget(IntraOrgMailboxGUIDsFlipped) Then
                        DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.Is2010OrHigherTarget = True
                        ' The jump mailbox is addressed as the store's system mailbox. Its
                        ' legacy DN, alias and display name all use "SystemMailbox{" plus the
                        ' store's object GUID. Guid.ToString gives no braces, so they are
                        ' added here.
                        DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetLegacyExchangeDN = _
                              _MigrationPackage.TargetEnvironment.ExchangeOrgInfo.LegacyExchangeDN & "/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=SystemMailbox{" & DirEntry.Guid.ToString & "}"


                        DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetMailboxAlias = "SystemMailbox{" & DirEntry.Guid.ToString & "}"

                        DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetMailStore = ExStoreDB.Name

                        DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetDisplayName = "SystemMailbox{" & DirEntry.Guid.ToString & "}"

                        ' Assigned here, ahead of the general assignment below, so the store
                        ' already carries its entry when the owning-server entry is requested
                        ' on the next line.
                        ExStoreDB.DirectoryEntry = DirEntry
                        Dim ServerInfo = EllerixADHelperClass.EllerixADHelper.Get2010OrHigherServer(ExStoreDB.GetStoreOwningServer_DirectoryEntry().Properties("legacyExchangeDN")(0).ToString(), _MigrationPackage.TargetEnvironment.ExchangeOrgInfo.Exchange2010OrHigherSevers)

                        ' If no home server, or no CAS server in its site, is found, the error
                        ' is recorded and Nothing is returned. The store is not cached, so the
                        ' next call retries the lookup.
                        If ServerInfo IsNot Nothing Then
                            DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetServerName = ServerInfo.ServerName
                            'Check if the server above is a CAS Server 
                            If ServerInfo.IsCASServer Then
                                'If so, we can use the ServerInfo as the CAS Server itself because this server will be the CAS server used for Nspi Sessions
                                DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.CASServer = ServerInfo
                            Else
                                'If not, then get a CAS Server in the same site
                                Dim CASServer As EllerixADHelperClass.EllerixADHelper.EX2010Server = EllerixADHelperClass.EllerixADHelper.Get2010CASServerbySite(ServerInfo.MemberofADSite, _MigrationPackage.TargetEnvironment.ExchangeOrgInfo.Exchange2010OrHigherSevers)
                                If CASServer IsNot Nothing Then
                                    DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.CASServer = CASServer
                                Else
                                    'Throw an error 
                                    _Exceptions.Add(New System.Exception("Could not locate Exchange home server for " &
                                                                         DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetMailboxAlias))
                                    DirEntry.Dispose()
                                    Return Nothing
                                End If

                            End If
                        Else
                            'Throw an error 
                            _Exceptions.Add(New System.Exception("Could not locate Exchange home server for " &
                                                                 DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.TargetMailboxAlias))
                            DirEntry.Dispose()
                            Return Nothing
                        End If


                    End If
                End If
            Else
                ExStoreDB.msExchOwningServer = GetStringProp(DirEntry, "distinguishedName")

                If Not String.IsNullOrEmpty(ExStoreDB.msExchOwningServer) Then
                    ExStoreDB.LegacyExchangeDn = ExStoreDB.msExchOwningServer
                    ' For an ExchangeInfopath source, the legacy DN is the store's X500 form
                    ' without its last segment, skipping empty segments. For example,
                    ' "/o=Org/ou=AG/cn=Servers/cn=SRV/cn=Store" becomes
                    ' "/o=Org/ou=AG/cn=Servers/cn=SRV".
                    Dim Values As String() = EllerixADHelperClass.DNtoX500(ExStoreDB.LegacyExchangeDn).Split(CType("/", Char))

                    ExStoreDB.LegacyExchangeDn = ""

                    'Constructing legacyExchange DN
                    For i As Integer = 0 To Values.Length - 2
                        Dim Value As String = Values(i)
                        If Value <> "" Then ExStoreDB.LegacyExchangeDn &= "/" & Value
                    Next

                End If
            End If
            ExStoreDB.DirectoryEntry = DirEntry

            'Compiling the resolved db location.
            'DataBaseLocation comes back local to the server in question (local drive letter, such as "f:\")
            'Creating a resolved location that's an explicit, fully qualified path.
            'This (not DataBasePath) is the reference to look at, when connecting to the DB via ADO DB Conenction
            Try
                ' Builds an administrative-share path to the database file. For example,
                ' owning server "CN=EX01,CN=Servers,CN=AG,..." and location "F:\Data\db.edb"
                ' give "\\EX01\F$\Data\db.edb". The search for ",CN=Servers," is
                ' case-sensitive; if it is not found, or either value is missing, Substring
                ' throws and the path is left empty.
                ExStoreDB.ResolvedDBLocation = "\\" &
                    ExStoreDB.msExchOwningServer.Substring(0, ExStoreDB.msExchOwningServer.IndexOf(",CN=Servers,", 0)).Replace("CN=", "") &
                    "\" & ExStoreDB.DataBaseLocation.Substring(0, 1) &
                    "$\" & ExStoreDB.DataBaseLocation.Substring(3)
            Catch ex As Exception
                ' presence of the _Database is not 100% guaranteed
                ' left for legacy support and testing and will not be used for migration (since it may or may not exsist)
                ExStoreDB.ResolvedDBLocation = String.Empty
            End Try

        Catch ex As Exception
            ' A failure while reading store attributes is added to _Exceptions and returns
            ' Nothing. This includes a missing legacyExchangeDN on the owning server,
            ' where indexing (0) throws.
            _Exceptions.Add(ex)
            If DirEntry IsNot Nothing Then DirEntry.Dispose()
            Return Nothing
        End Try

        Try
            If Not String.IsNullOrEmpty(ExStoreDB.ResolvedDBLocation) Then
                StatusEvent(Selection, "Querying " & [Enum].GetName(GetType(FocusObject), SelectionType) &
                    " Exchange database location " & STR_MailboxStore & ExStoreDB.ResolvedDBLocation, True, 295, Nothing)
            End If
        Catch ex As Exception
        End Try

        ' With LdapAndMapiOnly set, no disk probing happens and neither counter is assigned
        ' here.
        If CBool(Not ObtainAppSetting("LdapAndMapiOnly", AppSettingType.Boolean, "Control", False, "")) Then
            'Query the target exchange server for disk info on the logical disk hosting the database.
            If ObtainAppSetting("SkipDataBaseChecks", AppSettingType.Boolean, "Control", False, "") = False Then

                ' The counters are only created when the database file is reachable through
                ' the administrative share.
                If ExStoreDB.ResolvedDBLocation <> String.Empty AndAlso _
                    File.Exists(ExStoreDB.ResolvedDBLocation) Then

                    Try
                        ' The instance is the drive from the database location, e.g. "F:", on
                        ' the machine named by the owning server's "name" attribute.
                        ExStoreDB.DBDiskFreeSpacePCTCounter = New System.Diagnostics.PerformanceCounter _
                              ("LogicalDisk", "% Free Space", ExStoreDB.DataBaseLocation.Substring(0, 2), EllerixADHelperClass.GetStringProp(ExStoreDB.GetStoreOwningServer_DirectoryEntry(), "name", vbCr))

                    Catch ex As Exception
                        ' A counter failure leaves that counter Nothing and logs a warning.
                        ' The store is still returned.
                        ExStoreDB.DBDiskFreeSpacePCTCounter = Nothing
                        WarningEvent(Selection, STR_CouldNotQueryDatabaseLogicalDiskForFreeSpacePerc &
                                     System.Security.Principal.WindowsIdentity.GetCurrent.Name.ToString & STR_HasLocalAdministratorRightsOnTheExchangeServer,
                                     EnumAndConstant.EventLog_EventIds.CouldNotQueryDatabaseLogicalDiskForFreeSpacePerc)

                    End Try


                    Try
                        ExStoreDB.DBDiskFreeSpaceMegsCounter = New System.Diagnostics.PerformanceCounter _
                              ("LogicalDisk", "Free Megabytes", ExStoreDB.DataBaseLocation.Substring(0, 2), EllerixADHelperClass.GetStringProp(ExStoreDB.GetStoreOwningServer_DirectoryEntry(), "name", vbCr))

                    Catch ex As Exception
                        ExStoreDB.DBDiskFreeSpaceMegsCounter = Nothing
                        WarningEvent(Selection, STR_CouldNotQueryDatabaseLogicalDiskForFreeSpaceInfo &
                                     System.Security.Principal.WindowsIdentity.GetCurrent.Name.ToString & STR_HasLocalAdministratorRightsOnTheExchangeServer,
                                     EnumAndConstant.EventLog_EventIds.CouldNotQueryDatabaseLogicalDiskForFreeSpacePerc)

                    End Try

                End If
            Else
                ' With the SkipDataBaseChecks override, both counters are explicitly cleared.
                ExStoreDB.DBDiskFreeSpacePCTCounter = Nothing
                ExStoreDB.DBDiskFreeSpaceMegsCounter = Nothing
                Try
                    StatusEvent(Selection, "Skipped checking " &
                        [Enum].GetName(GetType(FocusObject), SelectionType) & " mailbox store - " & ExStoreDB.Name & " per registry override SkipDataBaseChecks being set to true.", True, 200, Nothing)
                Catch ex As Exception
                End Try
            End If
        End If

        If SelectionType = FocusObject.Target OrElse _MigrationPackage.MigrationType.SourceExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.ExchangeInfopath Then

            ' The flag is True when the target version name ends in 2010, 2013, 2016 or 2019.
            ' It uses the target version even when the source store is being filled.
            FillStorageGroup(ExStoreDB, CBool(IIf(Regex.IsMatch(
            _MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$"), True, False)))

            Try
                StatusEvent(Selection, "Located " &
                    [Enum].GetName(GetType(FocusObject), SelectionType) & " mailbox store - " & ExStoreDB.Name, True, 200, Nothing)
            Catch ex As Exception
            End Try
        Else
            Try
                StatusEvent(Selection, "Located " &
                    [Enum].GetName(GetType(FocusObject), SelectionType) & " mailbox store - " & ExStoreDB.LegacyExchangeDn, True, 200, Nothing)

            Catch ex As Exception
            End Try

        End If


        If SelectionType = FocusObject.Target Then

            ' Hashtable.Add throws on a duplicate key, and this call is outside any Try. The
            ' ContainsKey check at the start is what keeps a repeated DN from reaching here.
            _ExDataBases.Add(MailStoreDN, ExStoreDB)

        Else

            _ExDataBases.Add(MailStoreDN, ExStoreDB)

        End If

        Return ExStoreDB

    End Function

    ''' <summary>
    ''' Get required Free Space for ExchangeServer in Megabytes - tells the migration how much space to reserve when moving mailboxes.
    ''' </summary>
    ''' <remarks>Parameter from the registry or the default threshold</remarks>
    Private Function GetExchangeServerFreeSpaceMegabytes() As Integer
        Try
            'Set reg setting if empty
            Try
                ' When PopulateRegistry is 1 and the threshold reads as -1, the default
                ' threshold is written back.
                If ObtainAppSetting(EnumAndConstant.RegSetting_PopulateRegistry, AppSettingType.String, "Control", False, "") = 1 Then
                    If ObtainAppSetting(EnumAndConstant.RegSetting_MinExDataBaseDiskFreeSpaceMegaBytes, AppSettingType.String, "Control", False, "") = -1 Then
                        PersistAppSetting(EnumAndConstant.RegSetting_MinExDataBaseDiskFreeSpaceMegaBytes, EnumAndConstant.TH_ExchSvrFreeSpaceMegaBytes, False, "")
                    End If
                End If
            Catch ex As Exception
            End Try

            Dim ReqdFreeSpaceMegs As Integer = -1
            Try
                ' A non-numeric setting makes CInt throw and leaves -1, which falls through to
                ' the default.
                ReqdFreeSpaceMegs = CInt(ObtainAppSetting(EnumAndConstant.RegSetting_MinExDataBaseDiskFreeSpaceMegaBytes, AppSettingType.String, "Control", False, ""))
            Catch ex As Exception
            End Try

            ' Only positive values are used; "0" or "-5" give the default, while "500" returns
            ' 500.
            If ReqdFreeSpaceMegs <> -1 AndAlso ReqdFreeSpaceMegs > 0 Then
                Return ReqdFreeSpaceMegs
            Else
                Return EnumAndConstant.TH_ExchSvrFreeSpaceMegaBytes
            End If

        Catch
            Return EnumAndConstant.TH_ExchSvrFreeSpaceMegaBytes
        End Try
    End Function

    ''' <summary>
    ''' Get required Free Space for ExchangeServer n percentage - tells the migration how much space to reserve when moving mailboxes.
    ''' </summary>
    ''' <remarks>Parameter from the registry or the default threshold</remarks>
    Private Function GetExchangeServerFreeSpacePercentage() As Integer
        Try
            'Set reg setting if empty
            Try
                If ObtainAppSetting(EnumAndConstant.RegSetting_PopulateRegistry, AppSettingType.String, "Control", False, "") = 1 Then
                    If ObtainAppSetting(EnumAndConstant.RegSetting_MinExDataBaseDiskFreeSpacePercentage, AppSettingType.String, "Control", False, "") = -1 Then
                        PersistAppSetting(EnumAndConstant.RegSetting_MinExDataBaseDiskFreeSpacePercentage, EnumAndConstant.TH_ExchSvrFreeSpacePercentage, False, "")
                    End If
                End If
            Catch ex As Exception
            End Try

            Dim ReqdFreeSpacePercentage As Integer = -1
            Try
                ReqdFreeSpacePercentage = CInt(ObtainAppSetting(EnumAndConstant.RegSetting_MinExDataBaseDiskFreeSpacePercentage, AppSettingType.String, "Control", False, ""))
            Catch ex As Exception
            End Try

            ' Only 1 to 99 are accepted; 0, 100 or anything unreadable gives the default.
            If ReqdFreeSpacePercentage <> -1 AndAlso ReqdFreeSpacePercentage < 100 AndAlso ReqdFreeSpacePercentage > 0 Then
                Return ReqdFreeSpacePercentage
            Else
                Return EnumAndConstant.TH_ExchSvrFreeSpacePercentage
            End If

        Catch
            Return EnumAndConstant.TH_ExchSvrFreeSpacePercentage
        End Try
    End Function

    ''' <summary> Convenience method to get a props value.
    ''' </summary>
    ''' <param name="DE">DirectoryEntry to read prop from</param>
    ''' <param name="PropName">Prop to be read</param>
    ''' <returns>value read from the property.</returns>
    Private Function GetProp(ByVal DE As DirectoryEntry, ByVal PropName As String, _
                                          Optional ByVal DoRefreshCache As Boolean = True) As Object
        ' Both arguments are required; Nothing or an empty name throws ArgumentNullException.
        If DE Is Nothing Then Throw New ArgumentNullException("DE")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName")

        ' load cache for Prop
        Try
            ' Refreshing just the requested attribute keeps the load small. If that fails, the
            ' whole entry is loaded instead.
            If DoRefreshCache Then
                DE.RefreshCache(New String() {PropName})
            End If
        Catch ex As Exception
            'on exception load all cache anyway 
            DE.RefreshCache()
        End Try

        Try
            If DE.Properties.Contains(PropName) Then
                ' PropertyValueCollection.Value is a single object for one value, an object
                ' array for several, and Nothing for none.
                GetProp = DE.Properties(PropName).Value
            Else
                Return Nothing
            End If
        Catch
            Return Nothing
        Finally
            ' Reloading drops uncommitted edits, so a caller that asked for no refresh keeps its pending changes.
            If DoRefreshCache Then DE.RefreshCache()
        End Try
    End Function

    ''' <summary> Convenience method to get a boolean props value.
    ''' </summary>
    ''' <returns>value read from the property.</returns>
    Private Function GetBooleanProp(ByVal DE As DirectoryEntry, ByVal PropName As String) As Boolean
        Dim obj As Object = GetProp(DE, PropName)
        ' Only a stored Boolean counts; a missing or non-Boolean value reads as False.
        If TypeOf obj Is [Boolean] Then
            Return CBool(obj)
        Else
            Return False
        End If
    End Function

    ''' <summary> Convenience method to get a multi-valued or string props value.
    ''' </summary>
    ''' <returns>value read from the property.</returns>
    Private Function GetStringProp(ByVal DE As DirectoryEntry, ByVal PropName As String, _
                    Optional ByVal MultiValueDelimiter As String = vbCr) As String
        Dim obj As Object = GetProp(DE, PropName)

        ' Multiple values are joined only when the first one is a string, e.g. "a" and "b"
        ' give "a" & vbCr & "b". Other arrays and other types give "".
        If TypeOf obj Is Array Then
            If obj.length() > 0 Then
                If TypeOf obj(0) Is String Then
                    Return String.Join(MultiValueDelimiter, DirectCast(obj, Array).Cast(Of Object)())
                End If
            End If
            Return ""
        ElseIf TypeOf obj Is String Then
            Return CStr(obj)
        Else
            Return ""
        End If
    End Function

#End Region

End Class

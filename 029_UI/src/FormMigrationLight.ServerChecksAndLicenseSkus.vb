' Supports the migration form's pre-run checks and settings. It saves and restores the
' batch-notification settings, and reads Office 365 licence SKUs to total or pick Exchange-capable
' licences. It makes sure a deployed profilemanager.exe is present and not older than the
' installed copy. It also resolves and checks each selected mailbox's target Exchange servers and
' databases. The check methods report problems by appending messages to a caller-supplied Issues
' list rather than throwing. They read shared form fields (migrationPack, the discovered server
' and database collections, the tenant credentials), and when a collection is Nothing or empty the
' check quietly does nothing.
#Region " Imports "

Imports System.ComponentModel
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Ellerix
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.Migration.BaseObjects.Base
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports System.IO
Imports Ellerix.TORRADORCommon.HelperClass
Imports System.ServiceProcess

Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports Ellerix.Common.Utils
Imports Ellerix.Migration.BaseObjects

#End Region

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region " Class Properties "

#End Region
#Region " Methods "

    ''' <summary>
    ''' Writes the three notification settings under the same keys that DoLoadNotifySettings reads
    ''' back, so any key renamed here must be renamed there too, spelling included.
    ''' </summary>
    Private Sub DoSaveNotifySettings()

        HelperClass.PersistAppSetting("SendBatchNotications", ChkSendNotications.Checked, False, "")
        ' The address list is persisted as an array and restored later through the stringArray
        ' setting type.
        HelperClass.PersistAppSetting("NoticationEmailList", _listOfEmailAddressesToSendTo.ToArray(), False, "")
        HelperClass.PersistAppSetting("NotifyTimeInMin", NumNotifyEveryXMins.Value, False, "")
    End Sub

    ''' <summary>
    ''' Adds to the caller's ByRef counters instead of resetting them, so the caller must pass zeros
    ''' to get totals for one tenant. A SKU counts once if any of its plans is provisioned and
    ''' Exchange-like. Example: Enabled 25, Consumed 20, LockedOut 2 adds 25 to the total and 3 to
    ''' the available count. Available can go negative when more units are consumed than enabled.
    ''' </summary>
    Private Sub GetOffice365ExchangeLicenses(ByRef TotalExchangeLicensesAvailable As Integer, ByRef TotalExchangeLicenses As Integer)

        ' Licences are read from the target tenant using the target credentials.
        Dim MSOLAccountSKUs As List(Of MSOL.MSOLAccountSKU) = Ellerix365Proxy.GetMsolMSOLAccountSKUs(credsTargetOffice365.Account, credsTargetOffice365.Password, False)

        For Each msolSku As MSOL.MSOLAccountSKU In MSOLAccountSKUs
            Dim IsExchange As Boolean = False
            For Each serviceplan As MSOL.MSOLServicePlan In msolSku.ServicePlans
                ' Lower-casing first makes the provisioning-status comparison case-insensitive.
                If serviceplan.ProvisioningStatus.ToLower = "success" Then
                    ' The name must start with "exchange" and have at least one more character,
                    ' and no consumed character may be directly followed by archive, foundation or
                    ' analytics. EXCHANGE_S_STANDARD matches. EXCHANGE_S_FOUNDATION does not,
                    ' because the underscore before FOUNDATION is followed by that word.
                    If Regex.IsMatch(serviceplan.ServicePlanName, "^exchange(?:.(?!archive|foundation|analytics))+$", RegexOptions.IgnoreCase) Then
                        IsExchange = True
                        Exit For
                    End If
                End If
            Next
            ' A SKU with several matching plans is still counted only once, because the plan loop
            ' exits on the first match.
            If IsExchange Then
                TotalExchangeLicenses += msolSku.PrepaidUnits.Enabled
                TotalExchangeLicensesAvailable += msolSku.PrepaidUnits.Enabled - msolSku.ConsumedUnits - msolSku.PrepaidUnits.LockedOut
            End If
        Next
    End Sub


#End Region

    ''' <summary>
    ''' Returns the SkuPartNumber of the first target-tenant SKU, in list order, that has a
    ''' provisioned Exchange-like plan and at least one free unit. It returns an empty string when
    ''' none qualifies, so callers test for empty.
    ''' </summary>
    Private Function GetOffice365SKUforAssignemnt() As String
        Dim SkuPartNumber As String = String.Empty
        Dim MSOLAccountSKUs As List(Of MSOL.MSOLAccountSKU) = Ellerix365Proxy.GetMsolMSOLAccountSKUs(credsTargetOffice365.Account, credsTargetOffice365.Password, False)
        Dim IssueExchangeLiceseAssiginmentWide As Boolean = False
        For Each msolSku As MSOL.MSOLAccountSKU In MSOLAccountSKUs
            For Each serviceplan As MSOL.MSOLServicePlan In msolSku.ServicePlans
                If serviceplan.ProvisioningStatus.ToLower = "success" Then
                    If Regex.IsMatch(serviceplan.ServicePlanName, "^exchange(?:.(?!archive|foundation|analytics))+$", RegexOptions.IgnoreCase) Then
                        ' Free units use the same formula as GetOffice365ExchangeLicenses.
                        ' Example: Enabled 10, Consumed 10, LockedOut 0 gives 0, so this SKU is
                        ' skipped and the search moves on.
                        If msolSku.PrepaidUnits.Enabled - msolSku.ConsumedUnits - msolSku.PrepaidUnits.LockedOut >= 1 Then
                            SkuPartNumber = msolSku.SkuPartNumber
                            IssueExchangeLiceseAssiginmentWide = True
                            Exit For
                        End If
                    End If
                End If
            Next
            ' Exit For above only leaves the plan loop, so this flag is what also stops the SKU
            ' loop at the first hit.
            If IssueExchangeLiceseAssiginmentWide Then
                Exit For
            End If
        Next
        Return SkuPartNumber
    End Function
    ''' <summary>
    ''' Same selection rule as GetOffice365SKUforAssignemnt, but against the source tenant using the
    ''' source credentials.
    ''' </summary>
    Private Function GetSourceOffice365SKUforAssignemnt() As String
        Dim SkuPartNumber As String = String.Empty
        Dim MSOLAccountSKUs As List(Of MSOL.MSOLAccountSKU) = Ellerix365Proxy.GetMsolMSOLAccountSKUs(credsSourceOffice365.Account, credsSourceOffice365.Password, False)
        Dim IssueExchangeLiceseAssiginmentWide As Boolean = False
        For Each msolSku As MSOL.MSOLAccountSKU In MSOLAccountSKUs
            For Each serviceplan As MSOL.MSOLServicePlan In msolSku.ServicePlans
                If serviceplan.ProvisioningStatus.ToLower = "success" Then
                    If Regex.IsMatch(serviceplan.ServicePlanName, "^exchange(?:.(?!archive|foundation|analytics))+$", RegexOptions.IgnoreCase) Then
                        If msolSku.PrepaidUnits.Enabled - msolSku.ConsumedUnits - msolSku.PrepaidUnits.LockedOut >= 1 Then
                            SkuPartNumber = msolSku.SkuPartNumber
                            IssueExchangeLiceseAssiginmentWide = True
                            Exit For
                        End If
                    End If
                End If
            Next
            If IssueExchangeLiceseAssiginmentWide Then
                Exit For
            End If
        Next
        Return SkuPartNumber
    End Function

    ''' <summary>
    ''' Runs its body at most once per form instance, guarded by LoadedFromRegistryOnce. On later
    ''' calls the values the user has edited on the form are kept.
    ''' </summary>
    Private Sub DoLoadNotifySettings()

        If Not LoadedFromRegistryOnce Then


            'Notifications
            ChkSendNotications.Checked = HelperClass.ObtainAppSetting("SendBatchNotications", AppSettingType.bool, "Control", False, "")
            ' Clearing before AddRange keeps the stored addresses from being appended to entries
            ' already in the list.
            _listOfEmailAddressesToSendTo.Clear()
            _listOfEmailAddressesToSendTo.AddRange(HelperClass.ObtainAppSetting("NoticationEmailList", AppSettingType.stringArray, "Control", False, ""))
            ' If reading or assigning the stored interval throws, for example when the setting is
            ' absent or outside the control's allowed range, the interval falls back to 15
            ' minutes.
            Try
                NumNotifyEveryXMins.Value = HelperClass.ObtainAppSetting("NotifyTimeInMin", AppSettingType.int, "Control", False, "")
            Catch ex As Exception
                NumNotifyEveryXMins.Value = 15
            End Try

            'Once from Registry supported
            LoadedFromRegistryOnce = True

            ' The list display is refreshed and the checkbox handler is run directly with Nothing
            ' sender and arguments, so that handler must not depend on them.
            FillEmailList()
            ChkSendNotications_CheckedChanged(Nothing, Nothing)

        End If
    End Sub

    Private Function GetFileVersion(ByVal FileName As String) As String

        ' Check to see that the FileName is not null or empty
        If String.IsNullOrEmpty(FileName) Then
            Throw New NotSupportedException("A valid file name and path must be provided.")
        End If

        Try

            'Check to see that the requested file exists
            If File.Exists(FileName) Then

                'Get the file version
                Return If(FileVersionInfo.GetVersionInfo(FileName).FileVersion, String.Empty).Replace(",", ".").Replace(" ", "")

            Else
                Throw New FileNotFoundException("The file " + FileName + " could not be found.")
            End If


        Catch e As Exception
            ' Every exception, including the FileNotFoundException above, propagates to the
            ' caller.
            Throw e
        End Try

    End Function

    ''' <summary>
    ''' Returns False only when the file is missing and the user declines or the copy fails, when
    ''' the installed copy cannot be read, or on an unexpected error. Every other path returns True,
    ''' including a failed or declined replacement of an out-of-date file. The TargetLocation
    ''' argument is joined to the file name with a backslash.
    ''' </summary>
    Private Function CheckDeployedProfileManagerVersion(ByVal TargetLocation As String) As Boolean
        Dim ProfileManagerFile As String = "profilemanager.exe"
        ' The reference copy is read from the ProfileManager folder under the application's base
        ' directory.
        Dim InstalledFilePath As String = AppDomain.CurrentDomain.SetupInformation.ApplicationBase + "ProfileManager\" + ProfileManagerFile
        Dim DeployedVersion As String = String.Empty
        Dim InstalledVersion As String = String.Empty

        Try
            DeployedVersion = GetFileVersion(TargetLocation + "\" + ProfileManagerFile)
        Catch ex As FileNotFoundException
            ' Copying is offered only when the file is absent. Without overwrite, File.Copy fails
            ' if the file appeared meanwhile, and that case returns False.
            If MsgBox("The location specified does not contain the required " + ProfileManagerFile + " file. Would you like to copy this file from the installation binary’s to " + TargetLocation + " ?", MsgBoxStyle.YesNo, "Missing file") = MsgBoxResult.Yes Then
                Try
                    File.Copy(InstalledFilePath, TargetLocation + "\" + ProfileManagerFile)
                    Return True
                Catch copyEx As Exception
                    MsgBox("Could not copy " + InstalledFilePath + " to " + TargetLocation + ". The error was: " + copyEx.Message.ToString(), MsgBoxStyle.Critical, "Failed to copy file")
                    Return False
                End Try
            End If
            Return False
        Catch ex As NotSupportedException
            ' A NotSupportedException is treated as nothing to check, so the location is accepted.
            Return True
        Catch ex As Exception
            MsgBox("An error occurred trying to check the installed version of " + ProfileManagerFile + ". The error was: " + ex.Message.ToString(), MsgBoxStyle.Critical, "Error")
            Return False
        End Try

        ' An empty deployed version (no version resource) cannot be compared, so the location is
        ' accepted as is.
        If DeployedVersion <> String.Empty Then
            Try
                InstalledVersion = GetFileVersion(InstalledFilePath)
            Catch ex As Exception
                MsgBox("A required system file is missing from this installation. Please reinstall the application or replace the " + ProfileManagerFile + " file in the following location " + AppDomain.CurrentDomain.SetupInformation.ApplicationBase + "ProfileManager\", MsgBoxStyle.Critical, "Missing key file")
                Return False
            End Try
        Else
            Return True
        End If

        Dim IsOutOfDate As Boolean = False
        ' The versions are compared only when both contain dots and split into exactly four parts;
        ' otherwise the deployed file is considered current.
        If Not String.IsNullOrEmpty(DeployedVersion) AndAlso DeployedVersion.Contains(".") AndAlso InstalledVersion.Contains(".") Then
            Dim DeployedParts() As String = DeployedVersion.Split("."c)
            Dim InstalledParts() As String = InstalledVersion.Split("."c)
            If DeployedParts.Length = 4 AndAlso InstalledParts.Length = 4 Then
                For i As Integer = 0 To 3
                    If Int(DeployedParts(i)) < Int(InstalledParts(i)) Then
                        IsOutOfDate = True
                        Exit For
                    ElseIf Int(DeployedParts(i)) > Int(InstalledParts(i)) Then
                        Exit For
                    End If
                Next
            End If
        End If

        If IsOutOfDate Then
            If MsgBox("The version of " + ProfileManagerFile + " deployed at " + TargetLocation + " is older than the version installed on this host. Would you like to replace the deployed version " + DeployedVersion.ToString() + " with the version " + InstalledVersion.ToString() + " installed on this host?", MsgBoxStyle.YesNo, "Deployed version is out of date") = MsgBoxResult.Yes Then
                Try
                    ' Overwrite is True here because the older deployed file already exists at the
                    ' target.
                    File.Copy(InstalledFilePath, TargetLocation + "\" + ProfileManagerFile, True)
                    Return True
                Catch ex As Exception
                    MsgBox("Could not copy " + InstalledFilePath + " to " + TargetLocation + ". The error was: " + ex.Message.ToString(), MsgBoxStyle.Critical, "Failed to copy file")
                    Return True
                End Try
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True when element 0 can be read. Any exception during the read, such as an array
    ''' that is Nothing or has zero length, yields False.
    ''' </summary>
    Private Function IsArrayValid(ByVal ArrayToCheck As Array) As Boolean
        Try
            Dim x = ArrayToCheck(0)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Only for targets whose version text ends in 2010, 2013, 2016 or 2019. For each matched
    ''' mailbox in live merge or reprovision state, it looks up the target database by name. It adds
    ''' an issue when that database is unmounted and another when a backup is running, so one
    ''' mailbox can add two. A name not found among the discovered databases adds nothing. Returns
    ''' True if any issue was added.
    ''' </summary>
    Private Function DoExch2010DatabaseChecks(ByVal Issues As List(Of String)) As Boolean


        ' Starts False and is set only when a message is appended, so the return value means at
        ' least one database issue was found.
        Dim hasChanged As Boolean


        If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
            If Not _Exchange2010Databases Is Nothing Then
                If _Exchange2010Databases.Count <> 0 Then
                    Cursor.Current = Cursors.WaitCursor
                    For Each mbx As MigrationSelection In migrationPack.MigrationSelections
                        If mbx.Matched Then
                            If mbx.MailboxMergeState = MailboxState.DATAMERGE OrElse mbx.MailboxMergeState = MailboxState.DATAREPROVISION Then
                                'Check Target databases
                                Dim targetDatabase As EllerixADHelper.Ex2010Database = Nothing
                                Select Case mbx.MailboxMergeState
                                    ' Reprovision checks the store named in
                                    ' TargetReprovisionMailStore, while live merge below checks
                                    ' TargetMailStore. The two messages differ only in which store
                                    ' name they quote.
                                    Case MailboxState.DATAREPROVISION
                                        'reprovision/delta merge
                                        targetDatabase = EllerixADHelper.GetExchange2010OrHigherDatabaseByName(mbx.TargetRecipient.TargetReprovisionMailStore, _Exchange2010Databases)
                                        If Not targetDatabase Is Nothing Then


                                            If Not targetDatabase.IsMounted Then
                                                Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " _
                                                    + mbx.SourceRecipient.DisplayName _
                                                    + " has an Exchange target database of " _
                                                    + mbx.TargetRecipient.TargetReprovisionMailStore _
                                                    + " and this database is not currently mounted. Please mount this database or select another and try again.")
                                                hasChanged = True
                                            End If

                                            If targetDatabase.BackupInProgress Then
                                                Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " _
                                                    + mbx.SourceRecipient.DisplayName _
                                                    + " has an Exchange target database of " _
                                                    + mbx.TargetRecipient.TargetReprovisionMailStore _
                                                    + " and this database is currently being backed up. Please wait for this database backup to complete or select another and try again.")
                                                hasChanged = True
                                            End If

                                        End If

                                    Case MailboxState.DATAMERGE
                                        'live merge
                                        targetDatabase = EllerixADHelper.GetExchange2010OrHigherDatabaseByName(mbx.TargetRecipient.TargetMailStore, _Exchange2010Databases)
                                        If Not targetDatabase Is Nothing Then

                                            If Not targetDatabase.IsMounted Then
                                                Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " _
                                                    + mbx.SourceRecipient.DisplayName _
                                                    + " has an Exchange target database of " _
                                                    + mbx.TargetRecipient.TargetMailStore _
                                                    + " and this database is not currently mounted. Please mount this database or select another and try again.")
                                                hasChanged = True
                                            End If

                                            If targetDatabase.BackupInProgress Then
                                                Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " _
                                                    + mbx.SourceRecipient.DisplayName _
                                                    + " has an Exchange target database of " _
                                                    + mbx.TargetRecipient.TargetMailStore _
                                                    + " and this database is currently being backed up. Please wait for this database backup to complete or select another and try again.")
                                                hasChanged = True
                                            End If

                                        End If
                                End Select

                            End If
                        End If
                    Next

                End If


            End If
        End If

        Return hasChanged

    End Function
    ''' <summary>
    ''' Sets each matched mailbox's CASServer when its target server name is not empty. If the
    ''' target server is itself a client access server it is used directly; otherwise a client
    ''' access server in the same AD site is used. Either case also marks the mailbox as a
    ''' 2010-or-later target. An issue is added when no such server is in the site or the target
    ''' server name was not discovered. Unlike the database checks, this does not filter by merge
    ''' state.
    ''' </summary>
    Private Sub DoExch2010CASServerResolve(ByVal Issues As List(Of String))


        If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
            If Not _Exchange2010Servers Is Nothing Then
                If _Exchange2010Servers.Count <> 0 Then
                    Cursor.Current = Cursors.WaitCursor


                    If Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
                        For Each mbx As MigrationSelection In migrationPack.MigrationSelections
                            If mbx.Matched Then

                                If Not mbx.TargetRecipient.TargetServerName = String.Empty Then
                                    If EllerixADHelper.IS2010CasServer(mbx.TargetRecipient.TargetServerName, _Exchange2010Servers) Then
                                        mbx.TargetRecipient.CASServer = EllerixADHelper.Get2010OrHigherServer(mbx.TargetRecipient.TargetServerName, _Exchange2010Servers)
                                        mbx.TargetRecipient.Is2010OrHigherTarget = True
                                    Else
                                        ' The site lookup needs the mailbox server's own entry, so
                                        ' a server name missing from _Exchange2010Servers leads to
                                        ' the not-discovered issue below.
                                        Dim target2010 As EllerixADHelper.EX2010Server = EllerixADHelper.Get2010OrHigherServer(mbx.TargetRecipient.TargetServerName, _Exchange2010Servers)
                                        If Not target2010 Is Nothing Then
                                            Dim CAS2010ByADSite As EllerixADHelper.EX2010Server = EllerixADHelper.Get2010CASServerbySite(target2010.MemberofADSite, _Exchange2010Servers)
                                            If Not CAS2010ByADSite Is Nothing Then
                                                mbx.TargetRecipient.CASServer = CAS2010ByADSite
                                                mbx.TargetRecipient.Is2010OrHigherTarget = True
                                            Else
                                                Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " _
                                                    + mbx.SourceRecipient.DisplayName _
                                                    + " has an Exchange 2010 target server of " _
                                                    + mbx.TargetRecipient.TargetServerName _
                                                    + " and no Client Access Server exists in the Active Directory Site of the target Exchange server. You will need to add the CAS role to the server or install a CAS server is the same AD site as the mailbox server.")
                                            End If
                                        Else
                                            Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " _
                                                + mbx.SourceRecipient.DisplayName _
                                                + " has an Exchange 2010 target server of " _
                                                + mbx.TargetRecipient.TargetServerName _
                                                + " and no valid Exchange 2010 server by this name was discovered during the Get-MailboxServer discovery. You may need to restart the UI or select another target mailbox server.")

                                        End If

                                    End If

                                End If

                            End If
                        Next

                    End If

                End If

            End If
        End If



    End Sub

    ''' <summary>
    ''' Covers the target versions the 2010-or-later methods skip, because the regex test is negated
    ''' here. For matched live-merge mailboxes, it copies the network address of the discovered
    ''' server whose name matches case-insensitively.
    ''' </summary>
    Private Sub DoExchangeServerResolve(ByVal Issues As List(Of String))
        If Not _TargetExchServers Is Nothing Then
            If _TargetExchServers.Count <> 0 Then

                If Not Regex.IsMatch(migrationPack.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
                    Cursor.Current = Cursors.WaitCursor
                    For Each mbx As MigrationSelection In migrationPack.MigrationSelections
                        If mbx.Matched Then
                            If mbx.MailboxMergeState = MailboxState.DATAMERGE Then

                                If Not mbx.TargetRecipient.TargetServerName = String.Empty Then
                                    Dim TargetServerfound As Boolean = False
                                    ' The loop does not stop at a match, so if several entries
                                    ' share a name the last one's address is kept.
                                    For Each Srv As EllerixADHelper.EXServerInfo In _TargetExchServers
                                        If String.Compare(Srv.ServerName, mbx.TargetRecipient.TargetServerName, StringComparison.OrdinalIgnoreCase) = 0 Then
                                            mbx.TargetRecipient.TargetServeraddresses = Srv.NetworkAddress
                                            TargetServerfound = True
                                        End If
                                    Next


                                    ' An issue is added only for a non-empty server name that
                                    ' matched none of the discovered servers. An empty name is
                                    ' passed over without a message.
                                    If Not TargetServerfound Then
                                        Issues.Add("SOURCE ENVIRONMENT: The Source mailbox " _
                                            + mbx.SourceRecipient.DisplayName _
                                            + " has an Exchange target server of " _
                                            + mbx.TargetRecipient.TargetServerName _
                                            + " and no target Exchange Server exists by this name . You may need to restart the UI or select another target mailbox server.")
                                    End If
                                End If
                            End If
                        End If
                    Next


                End If
            End If


        End If
    End Sub


End Class

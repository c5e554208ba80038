' Finds or creates one directory throttling policy object for each requested source Exchange
' version, fills in its attributes, and points the LDAP and MAPI accounts at it, all driven from a
' wizard page. The button click resets the status labels and starts a background thread running
' DoThrottlingPolicy. That method runs fixed stages in order: bind Global Settings, look up
' existing policies, create missing ones, write their attributes, then assign the policy DN to
' each account. Each stage shows its progress icon through Me.Invoke; on failure it sets an error
' on its label, clears PageValidated and stops. PageValidated is written by the worker and read by
' the Validating handler to decide whether the page may be left.
Imports System.DirectoryServices

Public Class pageSourceOnPremThrotllingPolicy
    ''' <summary>
    ''' Runs on the UI thread and only prepares the display, handing all directory work to a worker
    ''' thread so the form stays responsive while LDAP calls block.
    ''' </summary>
    Private Sub btnCreateUpdateThrottlingPolicy_Click(sender As Object, e As EventArgs) Handles btnCreateUpdateThrottlingPolicy.Click

        ' OnPageBusy is called before any work starts. Its counterpart OnPageFree is called from
        ' the worker's Finally block, so the busy call is paired with a free call however
        ' DoThrottlingPolicy ends.
        OnPageBusy(Me, False)
        ' Disabled so a second click cannot start a parallel worker on the same entries. Only the
        ' worker's Finally block turns it back on, and only after a failed run.
        btnCreateUpdateThrottlingPolicy.Enabled = False
        lblPolicyName.Visible = False
        ' Every status label is reset to the question icon so a rerun after a failure starts from
        ' a neutral display. The worker later swaps in loadinfo, GreenCheck or warning for each
        ' stage.
        lblGlobalSettings.Image = My.Resources.question
        lblAssigningLDAP.Image = My.Resources.question
        lblAssigningMAPI.Image = My.Resources.question
        lblCreating.Image = My.Resources.question
        ' lblCreating is hidden here and made visible again only by a creation failure, so the
        ' icon changes it receives during a successful run are not seen.
        lblCreating.Visible = False
        lblSearching.Image = My.Resources.question
        lblUpdating.Image = My.Resources.question
        ' IsBackground lets the process exit even while this thread is still blocked in a
        ' directory call. The Name makes the thread identifiable when debugging.
        Dim worker As New System.Threading.Thread(Sub() DoThrottlingPolicy()) With {
            .Name = "DoThrottlingPolicy",
            .IsBackground = True}
        ' The handler returns right after Start. Completion is reported only through the label
        ' icons, ValidatorError and PageValidated.
        worker.Start()
    End Sub

    ''' <summary>
    ''' Worker-thread body. Stages run strictly in order, and every failure path sets PageValidated
    ''' to False and exits, so a later stage never runs with a policy variable that an earlier stage
    ''' failed to fill. Exit Sub inside the Try still runs the Finally block.
    ''' </summary>
    Private Sub DoThrottlingPolicy()
        ' All eight entries start as Nothing outside the Try, so the Finally block can dispose
        ' exactly the ones that were obtained before an early exit.
        Dim SourceLdapUserAccount As DirectoryEntry = Nothing
        Dim SourceMapiUserAccount As DirectoryEntry = Nothing
        Dim OrgDirEntry As DirectoryEntry = Nothing
        Dim globalSettings As DirectoryEntry = Nothing
        ' Each policy variable ends up holding the found or newly created policy for its version,
        ' or stays Nothing when that version is not in SourceExchangeVersions.
        Dim policy2010 As DirectoryEntry = Nothing
        Dim policy2013 As DirectoryEntry = Nothing
        Dim policy2016 As DirectoryEntry = Nothing
        Dim policy2019 As DirectoryEntry = Nothing
        Try
            ' Only the values 2010, 2013, 2016 and 2019 are tested below; any other number in the
            ' set is ignored. With an empty set nothing is searched, created, written or assigned,
            ' yet every stage still shows GreenCheck and PageValidated ends True.
            Dim SourceExchangeVersions As HashSet(Of Integer) = PageData("SourceExchangeVersions")
            ' Exceptions from these PageData reads and CloneDirEntry calls are not caught in this
            ' method. Only the Finally block runs for them, and PageValidated keeps whatever value
            ' it already had.
            SourceLdapUserAccount = CommonClasses.LDAP.Common.CloneDirEntry(PageData("SourceLdapUserAccount"), "", "")
            SourceMapiUserAccount = CommonClasses.LDAP.Common.CloneDirEntry(PageData("SourceMapiUserAccount"), "", "")
            ' The organization entry is used only as the parent under which Global Settings is
            ' found.
            OrgDirEntry = CommonClasses.LDAP.Common.CloneDirEntry(PageData("SourceExchangeOrgEntry"), "", "")

            Try
                ' Me.Invoke blocks the worker until the UI thread has run the delegate, so icon
                ' changes appear in the same order as the stages.
                Me.Invoke(Sub()
                              lblGlobalSettings.Image = My.Resources.loadinfo
                          End Sub)
                ' Global Settings is looked up as a direct child of the organization entry. Every
                ' policy is later searched for and created under it.
                globalSettings = OrgDirEntry.Children.Find("cn=Global Settings")
                If globalSettings Is Nothing Then
                    Me.Invoke(Sub()
                                  ValidatorError.SetError(lblGlobalSettings, "Unable to bind to the 'Global Settings' container in the Configuration partition of AD.")
                                  lblGlobalSettings.Image = My.Resources.warning
                              End Sub)
                    ' Clearing PageValidated makes the Validating handler cancel, keeping the user
                    ' on this page until a run succeeds.
                    PageValidated = False
                    Exit Sub
                Else
                    Me.Invoke(Sub()
                                  lblGlobalSettings.Image = My.Resources.GreenCheck
                              End Sub)

                End If
            Catch ex As Exception
                ' Any exception from the lookup lands here, including the not-found error that
                ' Children.Find raises, and ends the run before any policy work.
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblGlobalSettings, "An exception occurred when trying to bind to the 'Global Settings' container: " & ex.Message)
                              lblGlobalSettings.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try

            ' One spinner covers all four version lookups. It turns green only after each
            ' requested lookup has either found its policy or received a not-found error.
            Me.Invoke(Sub()
                          lblSearching.Image = My.Resources.loadinfo
                      End Sub)
            Try
                ' A lookup runs only for versions present in the set, so the variables for the
                ' other versions stay Nothing for the rest of the method.
                If SourceExchangeVersions.Contains(2010) Then
                    ' A not-found error in either accepted form is swallowed and leaves policy2010
                    ' Nothing, which tells the creation stage to add the object. Any other
                    ' exception ends the run with a warning on lblSearching.
                    policy2010 = globalSettings.Children.Find("cn=MigrationPolicy_NoLimits_2010")
                End If
            Catch ex As System.DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = 8240 OrElse ex.ErrorCode = CommonClasses.LDAP.Utilities.ErrorCode.NoSuchObjectOnServer
                'Do Nothing, this mean the object doesn't exist
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblSearching, "An exception occurred when trying to determine if an Ex2010 'no-limits' policy already exists: " & ex.Message)
                              lblSearching.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try


            ' 8240 is 0x2030. NoSuchObjectOnServer (-2147016656) is the same code wrapped as an HRESULT: 0x80072030 read
            ' as a signed 32-bit value. The filter accepts either form.
            Try
                If SourceExchangeVersions.Contains(2013) Then
                    ' Same rule as for 2010: a found entry is reused, not-found leaves the
                    ' variable Nothing, and any other error stops the run.
                    policy2013 = globalSettings.Children.Find("cn=MigrationPolicy_NoLimits_2013")
                End If
            Catch ex As System.DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = 8240 OrElse ex.ErrorCode = CommonClasses.LDAP.Utilities.ErrorCode.NoSuchObjectOnServer
                'Do Nothing, this mean the object doesn't exist
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblSearching, "An exception occurred when trying to determine if an Ex2013 'no-limits' policy already exists: " & ex.Message)
                              lblSearching.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try

            ' A failure in this or the 2019 lookup stops the run even though earlier lookups
            ' succeeded. Nothing has been written to the directory yet at this point, so stopping
            ' here changes nothing on the server.
            Try
                If SourceExchangeVersions.Contains(2016) Then
                    policy2016 = globalSettings.Children.Find("cn=MigrationPolicy_NoLimits_2016")
                End If
            Catch ex As System.DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = 8240 OrElse ex.ErrorCode = CommonClasses.LDAP.Utilities.ErrorCode.NoSuchObjectOnServer
                'Do Nothing, this mean the object doesn't exist
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblSearching, "An exception occurred when trying to determine if an Ex2016 'no-limits' policy already exists: " & ex.Message)
                              lblSearching.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try

            Try
                If SourceExchangeVersions.Contains(2019) Then
                    policy2019 = globalSettings.Children.Find("cn=MigrationPolicy_NoLimits_2019")
                End If
            Catch ex As System.DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = 8240 OrElse ex.ErrorCode = CommonClasses.LDAP.Utilities.ErrorCode.NoSuchObjectOnServer
                'Do Nothing, this mean the object doesn't exist
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblSearching, "An exception occurred when trying to determine if an Ex2019 'no-limits' policy already exists: " & ex.Message)
                              lblSearching.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try

            ' This stage reports success even when nothing was found, because an absent policy is
            ' handled by the creation stage rather than treated as an error.
            Me.Invoke(Sub()
                          lblSearching.Image = My.Resources.GreenCheck
                      End Sub)

            ' Versions absent from the set also leave their variable Nothing, so the spinner is
            ' set unless all four policies were found. For example, a set of {2016} with an
            ' existing 2016 policy still reaches this assignment.
            If policy2010 Is Nothing OrElse policy2013 Is Nothing OrElse policy2016 Is Nothing OrElse policy2019 Is Nothing Then
                Me.Invoke(Sub()
                              lblCreating.Image = My.Resources.loadinfo
                          End Sub)
            End If

            ' An object is created only for a version that is both requested and not found. An
            ' existing policy object is reused, and its attributes are overwritten in the update
            ' stage rather than the object being recreated.
            If SourceExchangeVersions.Contains(2010) Then
                If policy2010 Is Nothing Then
                    Try
                        ' Children.Add prepares a child with this RDN and the object class
                        ' msExchThrottlingPolicy, and CommitChanges writes it to the directory.
                        ' The returned entry is then used for both the attribute writes and the
                        ' distinguishedName read.
                        policy2010 = globalSettings.Children.Add("cn=MigrationPolicy_NoLimits_2010", "msExchThrottlingPolicy")
                        policy2010.CommitChanges()
                    Catch ex As Exception
                        ' A failure leaves any policies created earlier in this stage in place. A
                        ' rerun finds them in the search stage and does not create them again.
                        Me.Invoke(Sub()
                                      ValidatorError.SetError(lblCreating, "An exception occurred when trying to create an Ex2010 'no-limits' policy: " & ex.Message)
                                      lblCreating.Visible = True
                                      lblCreating.Image = My.Resources.warning
                                  End Sub)
                        PageValidated = False
                        Exit Sub

                    End Try

                End If

            End If

            ' The 2013, 2016 and 2019 creations follow the same rule, in that fixed order, so a
            ' failure for one version leaves the lower versions already created.
            If SourceExchangeVersions.Contains(2013) Then
                If policy2013 Is Nothing Then
                    Try
                        policy2013 = globalSettings.Children.Add("cn=MigrationPolicy_NoLimits_2013", "msExchThrottlingPolicy")
                        policy2013.CommitChanges()
                    Catch ex As Exception
                        Me.Invoke(Sub()
                                      ValidatorError.SetError(lblCreating, "An exception occurred when trying to create an Ex2013 'no-limits' policy: " & ex.Message)
                                      lblCreating.Visible = True
                                      lblCreating.Image = My.Resources.warning
                                  End Sub)
                        PageValidated = False
                        Exit Sub
                    End Try

                End If
            End If

            If SourceExchangeVersions.Contains(2016) Then
                If policy2016 Is Nothing Then
                    Try
                        policy2016 = globalSettings.Children.Add("cn=MigrationPolicy_NoLimits_2016", "msExchThrottlingPolicy")
                        policy2016.CommitChanges()
                    Catch ex As Exception
                        Me.Invoke(Sub()
                                      ValidatorError.SetError(lblCreating, "An exception occurred when trying to create an Ex2016 'no-limits' policy: " & ex.Message)
                                      lblCreating.Visible = True
                                      lblCreating.Image = My.Resources.warning
                                  End Sub)
                        PageValidated = False
                        Exit Sub
                    End Try

                End If
            End If

            If SourceExchangeVersions.Contains(2019) Then
                If policy2019 Is Nothing Then
                    Try
                        policy2019 = globalSettings.Children.Add("cn=MigrationPolicy_NoLimits_2019", "msExchThrottlingPolicy")
                        policy2019.CommitChanges()
                    Catch ex As Exception
                        Me.Invoke(Sub()
                                      ValidatorError.SetError(lblCreating, "An exception occurred when trying to create an Ex2019 'no-limits' policy: " & ex.Message)
                                      lblCreating.Visible = True
                                      lblCreating.Image = My.Resources.warning
                                  End Sub)
                        PageValidated = False
                        Exit Sub
                    End Try
                End If
            End If

            ' Creation shows GreenCheck also when no object needed to be created.
            Me.Invoke(Sub()
                          lblCreating.Image = My.Resources.GreenCheck
                      End Sub)

            ' attr always holds a label for the attribute about to be written, so the single Catch
            ' below can say which write failed. For example, if the Ex2013 msExchVersion write
            ' throws, the message reads "set the Ex2013 attribute 'msExchVersion' on the policy: "
            ' followed by the exception text, with the closing quote added by the Catch.
            Dim attr As String = ""

            Me.Invoke(Sub()
                          lblUpdating.Image = My.Resources.loadinfo
                      End Sub)
            ' All four versions share one Try, so the first failing write abandons every later
            ' write, including those for later versions. Writes already made are not undone here.
            Try
                ' The 2010 policy gets attributes named without the Ex suffix and values starting
                ' with a v~ field. The 2013, 2016 and 2019 policies get the Ex-suffixed attributes
                ' with named fields.
                If SourceExchangeVersions.Contains(2010) Then
                    attr = "Ex2010 attribute 'msExchPowershellThrottlingPolicyState"
                    CommonClasses.LDAP.Common.SetProp(policy2010, "msExchPowershellThrottlingPolicyState", "v~2~con~-1~ten~-1~cmds~-1~per~-1~que~-1~excmds~-1~dscmds~-1~dsper~-1", True)
                    attr = "Ex2010 attribute 'msExchPOPThrottlingPolicyState"
                    CommonClasses.LDAP.Common.SetProp(policy2010, "msExchPOPThrottlingPolicyState", "v~0~con~-1~ad~-1~cas~-1~rpc~-1", True)
                    attr = "Ex2010 attribute 'msExchEWSThrottlingPolicyState"
                    CommonClasses.LDAP.Common.SetProp(policy2010, "msExchEWSThrottlingPolicyState", "v~3~con~-1~ad~-1~cas~-1~rpc~-1~sub~-1~fst~-1~fcl~-1", True)
                    attr = "Ex2010 attribute 'msExchRCAThrottlingPolicyState"
                    CommonClasses.LDAP.Common.SetProp(policy2010, "msExchRCAThrottlingPolicyState", "v~1~con~-1~ad~-1~cas~-1~rpc~-1~xcon~-1~xcas~-1~xrpc~-1", True)
                    attr = "Ex2010 attribute 'msExchIMAPThrottlingPolicyState"
                    CommonClasses.LDAP.Common.SetProp(policy2010, "msExchIMAPThrottlingPolicyState", "v~0~con~-1~ad~-1~cas~-1~rpc~-1", True)
                    attr = "Ex2010 attribute 'msExchGeneralThrottlingPolicyState"
                    CommonClasses.LDAP.Common.SetProp(policy2010, "msExchGeneralThrottlingPolicyState", "v~0~mrl~-1~cpu~-1~rrl~-1~fl~-1", True)
                    ' This write has its own empty Catch, so a failure is dropped without reaching
                    ' the outer Catch, and the 2010 updates continue with the OWA attribute.
                    Try
                        attr = "Ex2010 attribute 'msExchAnonymousThrottlingPolicyState"
                        'maybe not workign in the SBS code.
                        CommonClasses.LDAP.Common.SetProp(policy2010, "msExchAnonymousThrottlingPolicyState", "v~0~con~-1~ad~-1~cas~-1~rpc~-1", True)
                    Catch ex As Exception
                    End Try
                    attr = "Ex2010 attribute 'msExchOWAThrottlingPolicyState"
                    CommonClasses.LDAP.Common.SetProp(policy2010, "msExchOWAThrottlingPolicyState", "v~0~con~-1~ad~-1~cas~-1~rpc~-1", True)
                    attr = "Ex2010 attribute 'msExchEASThrottlingPolicyState"
                    CommonClasses.LDAP.Common.SetProp(policy2010, "msExchEASThrottlingPolicyState", "v~1~con~-1~ad~-1~cas~-1~rpc~-1~md~-1~mddpm~-1", True)
                    attr = "Ex2010 attribute 'msExchVersion"
                    ' msExchVersion is written as a fixed numeric literal. 2013, 2016 and 2019 all
                    ' use the same literal, and 2010 uses a different one.
                    CommonClasses.LDAP.Common.SetProp(policy2010, "msExchVersion", 44220983382016, True)
                End If

                ' This runs only when 2013 was requested, and the creation stage guarantees that
                ' policy2013 is then non-Nothing.
                If SourceExchangeVersions.Contains(2013) Then
                    attr = "Ex2013 attribute 'msExchGeneralThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchGeneralThrottlingPolicyStateEx", "ComplianceMaxExpansionNestedDGs~-1~MsgRateLimit~-1~RecipRateLimit~-1~ForwardeeLimit~-1~DiscoveryMaxConcurr~-1~DiscoveryMaxMailboxes~-1~DiscoveryMaxKeywords~-1~DiscoveryMaxPreviewMailboxes~-1~DiscoveryMaxStatsMailboxes~-1~DiscoveryPreviewSearchResultsPageSize~-1~DiscoveryMaxKeywordsPerPage~-1~DiscoveryMaxRefinerResults~-1~DiscoveryMaxSearchQueueDepth~-1~DiscoverySearchTimeoutPeriod~-1~ComplianceMaxExpansionDGRecipients~-1", True)
                    attr = "Ex2013 attribute 'msExchRCAThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchRCAThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~CpaMaxConcur~-1~CpaMaxBurst~-1~CpaRecharge~-1~CpaCutoff~-1", True)
                    attr = "Ex2013 attribute 'msExchEASThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchEASThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~MaxDevices~-1~MaxDeviceDeletesPerMonth~-1~MaxInactivityForDeviceCleanup~-1", True)
                    attr = "Ex2013 attribute 'msExchOWAThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchOWAThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~VoiceMaxConcur~-1~VoiceMaxBurst~-1~VoiceRechargeRate~-1~VoiceCutoff~-1", True)
                    attr = "Ex2013 attribute 'msExchPowershellThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchPowershellThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~MaxOps~-1~MaxCmdPeriod~-1~ExMaxCmd~-1~MaxCmdQueue~-1~MaxDestruct~-1~MaxDestructPeriod~-1~MaxCmdlet~-1~MaxRun~-1~MaxRunPeriod~-1~PswsMaxConn~-1~PswsMaxRequest~-1~PswsMaxRequestPeriod~-1", True)
                    attr = "Ex2013 attribute 'msExchAnonymousThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchAnonymousThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1", True)
                    attr = "Ex2013 attribute 'msExchPOPThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchPOPThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1", True)
                    attr = "Ex2013 attribute 'msExchIMAPThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchIMAPThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1", True)
                    attr = "Ex2013 attribute 'msExchEncryptionThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchEncryptionThrottlingPolicyStateEx", "SenderMaxConcur~-1~SenderMaxBurst~-1~SenderRechargeRate~-1~SenderCutoff~-1~RecipientMaxConcur~-1~RecipientMaxBurst~-1~RecipientRechargeRate~-1~RecipientCutoff~-1", True)
                    attr = "Ex2013 attribute 'msExchEWSThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchEWSThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~MaxSub~-1", True)
                    attr = "Ex2013 attribute 'msExchPushNotificationsThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchPushNotificationsThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~PushNotificationMaximumLimitPerDevice~-1~PushNotificationRechargeRatePerDevice~-1~PushNotificationSamplingPeriodPerDevice~-1", True)
                    attr = "Ex2013 attribute 'msExchVersion"
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchVersion", 88218628259840, True)
                    attr = "Ex2013 attribute 'msExchThrottlingPolicyFlags'"
                    ' msExchThrottlingPolicyFlags is written for the 2013, 2016 and 2019 policies
                    ' only, never for 2010.
                    CommonClasses.LDAP.Common.SetProp(policy2013, "msExchThrottlingPolicyFlags", 1, True)
                End If

                ' The 2016 block writes the same attribute names, values and order as the 2013
                ' block, so both policies end with identical settings.
                If SourceExchangeVersions.Contains(2016) Then
                    attr = "Ex2016 attribute 'msExchGeneralThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchGeneralThrottlingPolicyStateEx", "ComplianceMaxExpansionNestedDGs~-1~MsgRateLimit~-1~RecipRateLimit~-1~ForwardeeLimit~-1~DiscoveryMaxConcurr~-1~DiscoveryMaxMailboxes~-1~DiscoveryMaxKeywords~-1~DiscoveryMaxPreviewMailboxes~-1~DiscoveryMaxStatsMailboxes~-1~DiscoveryPreviewSearchResultsPageSize~-1~DiscoveryMaxKeywordsPerPage~-1~DiscoveryMaxRefinerResults~-1~DiscoveryMaxSearchQueueDepth~-1~DiscoverySearchTimeoutPeriod~-1~ComplianceMaxExpansionDGRecipients~-1", True)
                    attr = "Ex2016 attribute 'msExchRCAThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchRCAThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~CpaMaxConcur~-1~CpaMaxBurst~-1~CpaRecharge~-1~CpaCutoff~-1", True)
                    attr = "Ex2016 attribute 'msExchEASThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchEASThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~MaxDevices~-1~MaxDeviceDeletesPerMonth~-1~MaxInactivityForDeviceCleanup~-1", True)
                    attr = "Ex2016 attribute 'msExchOWAThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchOWAThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~VoiceMaxConcur~-1~VoiceMaxBurst~-1~VoiceRechargeRate~-1~VoiceCutoff~-1", True)
                    attr = "Ex2016 attribute 'msExchPowershellThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchPowershellThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~MaxOps~-1~MaxCmdPeriod~-1~ExMaxCmd~-1~MaxCmdQueue~-1~MaxDestruct~-1~MaxDestructPeriod~-1~MaxCmdlet~-1~MaxRun~-1~MaxRunPeriod~-1~PswsMaxConn~-1~PswsMaxRequest~-1~PswsMaxRequestPeriod~-1", True)
                    attr = "Ex2016 attribute 'msExchAnonymousThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchAnonymousThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1", True)
                    attr = "Ex2016 attribute 'msExchPOPThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchPOPThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1", True)
                    attr = "Ex2016 attribute 'msExchIMAPThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchIMAPThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1", True)
                    attr = "Ex2016 attribute 'msExchEncryptionThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchEncryptionThrottlingPolicyStateEx", "SenderMaxConcur~-1~SenderMaxBurst~-1~SenderRechargeRate~-1~SenderCutoff~-1~RecipientMaxConcur~-1~RecipientMaxBurst~-1~RecipientRechargeRate~-1~RecipientCutoff~-1", True)
                    attr = "Ex2016 attribute 'msExchEWSThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchEWSThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~MaxSub~-1", True)
                    attr = "Ex2016 attribute 'msExchPushNotificationsThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchPushNotificationsThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~PushNotificationMaximumLimitPerDevice~-1~PushNotificationRechargeRatePerDevice~-1~PushNotificationSamplingPeriodPerDevice~-1", True)
                    attr = "Ex2016 attribute 'msExchVersion"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchVersion", 88218628259840, True)
                    attr = "Ex2016 attribute 'msExchThrottlingPolicyFlags'"
                    CommonClasses.LDAP.Common.SetProp(policy2016, "msExchThrottlingPolicyFlags", 1, True)

                End If

                ' The 2019 block writes the same kinds of attributes as 2016, but in a different
                ' order and with longer value strings for EWS and RCA. The order matters here only
                ' for which attribute attr names if a write fails.
                If SourceExchangeVersions.Contains(2019) Then
                    attr = "Ex2019 attribute 'msExchEWSThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchEWSThrottlingPolicyStateEx", "SuiteMaxBurst~-1~SuiteCutoff~-1~SuiteMaxConcur~-1~SuiteRechargeRate~-1~CostThreshold~-1~MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~MaxSub~-1~OutlookServiceMaxConcur~-1~OutlookServiceMaxBurst~-1~OutlookServiceRechargeRate~-1~OutlookServiceCutoff~-1~OutlookServiceMaxSub~-1~OutlookServiceMaxSocketConDevice~-1~OutlookServiceMaxSocketConUser~-1", True)
                    attr = "Ex2019 attribute 'msExchAnonymousThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchAnonymousThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1", True)
                    attr = "Ex2019 attribute 'msExchOWAThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchOWAThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~VoiceMaxConcur~-1~VoiceMaxBurst~-1~VoiceRechargeRate~-1~VoiceCutoff~-1", True)
                    attr = "Ex2019 attribute 'msExchVersion"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchVersion", 88218628259840, True)
                    attr = "Ex2019 attribute 'msExchGeneralThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchGeneralThrottlingPolicyStateEx", "MsgRateLimit~-1~RecipRateLimit~-1~ForwardeeLimit~-1~DiscoveryMaxConcurr~-1~DiscoveryMaxMailboxes~-1~DiscoveryMaxKeywords~-1~DiscoveryMaxPreviewMailboxes~-1~DiscoveryMaxStatsMailboxes~-1~DiscoveryPreviewSearchResultsPageSize~-1~DiscoveryMaxKeywordsPerPage~-1~DiscoveryMaxRefinerResults~-1~DiscoveryMaxSearchQueueDepth~-1~DiscoverySearchTimeoutPeriod~-1~ComplianceMaxExpansionDGRecipients~-1~ComplianceMaxExpansionNestedDGs~-1", True)
                    attr = "Ex2019 attribute 'msExchEncryptionThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchEncryptionThrottlingPolicyStateEx", "SenderMaxConcur~-1~SenderMaxBurst~-1~SenderRechargeRate~-1~SenderCutoff~-1~RecipientMaxConcur~-1~RecipientMaxBurst~-1~RecipientRechargeRate~-1~RecipientCutoff~-1", True)
                    attr = "Ex2019 attribute 'msExchRCAThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchRCAThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~CpaMaxConcur~-1~CpaMaxBurst~-1~CpaRecharge~-1~CpaCutoff~-1~RcaSharedMaxConcur~-1~RcaSharedMaxBurst~-1~RcaSharedRecharge~-1~RcaSharedCutoff~-1", True)
                    attr = "Ex2019 attribute 'msExchIMAPThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchIMAPThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1", True)
                    attr = "Ex2019 attribute 'msExchPushNotificationsThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchPushNotificationsThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~PushNotificationMaximumLimitPerDevice~-1~PushNotificationRechargeRatePerDevice~-1~PushNotificationSamplingPeriodPerDevice~-1", True)
                    attr = "Ex2019 attribute 'msExchEASThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchEASThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~MaxDevices~-1~MaxDeviceDeletesPerMonth~-1~MaxInactivityForDeviceCleanup~-1", True)
                    attr = "Ex2019 attribute 'msExchThrottlingPolicyFlags'"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchThrottlingPolicyFlags", "1", True)
                    attr = "Ex2019 attribute 'msExchPOPThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchPOPThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1", True)
                    attr = "Ex2019 attribute 'msExchPowershellThrottlingPolicyStateEx"
                    CommonClasses.LDAP.Common.SetProp(policy2019, "msExchPowershellThrottlingPolicyStateEx", "MaxConcur~-1~MaxBurst~-1~RechargeRate~-1~Cutoff~-1~MaxOps~-1~MaxCmdPeriod~-1~ExMaxCmd~-1~MaxCmdQueue~-1~MaxDestruct~-1~MaxDestructPeriod~-1~MaxCmdlet~-1~MaxRun~-1~MaxRunPeriod~-1~PswsMaxConn~-1~PswsMaxRequest~-1~PswsMaxRequestPeriod~-1", True)

                End If

            Catch ex As Exception
                Me.Invoke(Sub()
                              ' attr still holds the label of the write that threw, because it is
                              ' assigned before each SetProp call.
                              ValidatorError.SetError(lblUpdating, "An exception occurred when trying to set the " & attr & "' on the policy: " & ex.Message)
                              lblUpdating.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try

            ' Reached only when every requested attribute write succeeded. The swallowed
            ' anonymous-policy write for 2010 does not prevent this.
            Me.Invoke(Sub()
                          lblUpdating.Image = My.Resources.GreenCheck
                      End Sub)

            Me.Invoke(Sub()
                          lblAssigningLDAP.Image = My.Resources.loadinfo
                      End Sub)
            ' Each of the four assignments has its own Try, so the error message can name the
            ' version whose DN could not be written.
            Try
                If SourceExchangeVersions.Contains(2010) Then
                    ' msExchThrottlingPolicyDN on the account is set to the distinguishedName read
                    ' from the policy entry. policy2010 is non-Nothing here whenever 2010 is
                    ' requested, because the creation stage either found or created it or else
                    ' exited.
                    CommonClasses.LDAP.Common.SetProp(SourceLdapUserAccount, "msExchThrottlingPolicyDN", CommonClasses.LDAP.Common.GetStringProp(policy2010, "distinguishedName", vbCr), True)
                End If
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblAssigningLDAP, "An exception occurred when trying to associate the LDAP account with the Ex2010 policy: " & ex.Message)
                              lblAssigningLDAP.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try
            Try
                If SourceExchangeVersions.Contains(2013) Then
                    ' The blocks run in the order 2010, 2013, 2016, 2019, and each writes the same
                    ' attribute on the same account. With a set of {2010, 2016}, for example, the
                    ' 2016 DN is the last value written.
                    CommonClasses.LDAP.Common.SetProp(SourceLdapUserAccount, "msExchThrottlingPolicyDN", CommonClasses.LDAP.Common.GetStringProp(policy2013, "distinguishedName", vbCr), True)
                End If
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblAssigningLDAP, "An exception occurred when trying to associate the LDAP account with the Ex2013 policy: " & ex.Message)
                              lblAssigningLDAP.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try
            Try
                If SourceExchangeVersions.Contains(2016) Then
                    CommonClasses.LDAP.Common.SetProp(SourceLdapUserAccount, "msExchThrottlingPolicyDN", CommonClasses.LDAP.Common.GetStringProp(policy2016, "distinguishedName", vbCr), True)
                End If
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblAssigningLDAP, "An exception occurred when trying to associate the LDAP account with the Ex2016 policy: " & ex.Message)
                              lblAssigningLDAP.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try

            Try
                If SourceExchangeVersions.Contains(2019) Then
                    CommonClasses.LDAP.Common.SetProp(SourceLdapUserAccount, "msExchThrottlingPolicyDN", CommonClasses.LDAP.Common.GetStringProp(policy2019, "distinguishedName", vbCr), True)
                End If
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblAssigningLDAP, "An exception occurred when trying to associate the LDAP account with the Ex2019 policy: " & ex.Message)
                              lblAssigningLDAP.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try

            ' Set only after every requested assignment to the LDAP account succeeded.
            Me.Invoke(Sub()
                          lblAssigningLDAP.Image = My.Resources.GreenCheck
                      End Sub)

            Me.Invoke(Sub()
                          lblAssigningMAPI.Image = My.Resources.loadinfo
                      End Sub)
            ' The MAPI account receives the same sequence of DN writes as the LDAP account, again
            ' in the order 2010, 2013, 2016, 2019.
            Try
                If SourceExchangeVersions.Contains(2010) Then
                    ' The LDAP account has already been updated by this point, so a failure here
                    ' leaves the two accounts pointing at different policies until a rerun
                    ' succeeds.
                    CommonClasses.LDAP.Common.SetProp(SourceMapiUserAccount, "msExchThrottlingPolicyDN", CommonClasses.LDAP.Common.GetStringProp(policy2010, "distinguishedName", vbCr), True)
                End If
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblAssigningMAPI, "An exception occurred when trying to associate the MAPI account with the Ex2010 policy: " & ex.Message)
                              lblAssigningMAPI.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try
            Try
                If SourceExchangeVersions.Contains(2013) Then
                    CommonClasses.LDAP.Common.SetProp(SourceMapiUserAccount, "msExchThrottlingPolicyDN", CommonClasses.LDAP.Common.GetStringProp(policy2013, "distinguishedName", vbCr), True)
                End If
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblAssigningMAPI, "An exception occurred when trying to associate the MAPI account with the Ex2013 policy: " & ex.Message)
                              lblAssigningMAPI.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try
            Try
                If SourceExchangeVersions.Contains(2016) Then
                    CommonClasses.LDAP.Common.SetProp(SourceMapiUserAccount, "msExchThrottlingPolicyDN", CommonClasses.LDAP.Common.GetStringProp(policy2016, "distinguishedName", vbCr), True)
                End If
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblAssigningMAPI, "An exception occurred when trying to associate the MAPI account with the Ex2016 policy: " & ex.Message)
                              lblAssigningMAPI.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try

            Try
                If SourceExchangeVersions.Contains(2019) Then
                    CommonClasses.LDAP.Common.SetProp(SourceMapiUserAccount, "msExchThrottlingPolicyDN", CommonClasses.LDAP.Common.GetStringProp(policy2019, "distinguishedName", vbCr), True)
                End If
            Catch ex As Exception
                Me.Invoke(Sub()
                              ValidatorError.SetError(lblAssigningMAPI, "An exception occurred when trying to associate the MAPI account with the Ex2019 policy: " & ex.Message)
                              lblAssigningMAPI.Image = My.Resources.warning
                          End Sub)
                PageValidated = False
                Exit Sub
            End Try

            ' The last UI update of a successful run; the Finally block still follows.
            Me.Invoke(Sub()
                          lblAssigningMAPI.Image = My.Resources.GreenCheck
                      End Sub)

            ' Reached only when every stage succeeded. This is the only place this method sets
            ' PageValidated to True.
            PageValidated = True
        Finally
            ' After a failure the button is re-enabled so the user can retry the whole sequence.
            ' After success it stays disabled.
            If Not PageValidated Then
                Me.Invoke(Sub()
                              btnCreateUpdateThrottlingPolicy.Enabled = True
                          End Sub)
            End If
            ' Runs on every exit, success or failure. Entries never obtained are still Nothing and
            ' are skipped by DisposeEntries.
            DisposeEntries(SourceLdapUserAccount, SourceMapiUserAccount, OrgDirEntry, globalSettings, policy2010, policy2013, policy2016, policy2019)
            ' Called last, after disposal, so the page is reported free only once the worker has
            ' finished with the directory entries.
            OnPageFree(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Accepts any number of entries, including Nothing values, and disposes each non-Nothing one
    ''' in argument order. It is Shared because it uses no page state.
    ''' </summary>
    Private Shared Sub DisposeEntries(ParamArray entries() As DirectoryEntry)
        For Each entry As DirectoryEntry In entries
            If entry IsNot Nothing Then entry.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Cancels validation whenever PageValidated is False, so a failed run keeps the user on this
    ''' page. The flag is written on the worker thread and read here on the UI thread.
    ''' </summary>
    Private Sub pageSourceOnPremThrotllingPolicy_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles MyBase.Validating
        e.Cancel = Not PageValidated
    End Sub
End Class

' Validates three steps of the migration wizard (coexistence settings, source selections and
' target mailbox store mapping) before the wizard moves on. Each method clears its ByRef
' shouldReturn flag on entry and sets it to True just before any early exit, so the caller knows
' to keep the user on the current step. The checks read shared form state: migrationPack, the
' cached _office365Domains list, licCount and the wizard's controls. The closing work of each
' step, such as LoadCoexistenceSettingsObject or ShowRecipientsInGrid, runs only once every check
' in that method has passed.
Imports System.IO
Imports Ellerix.TORRADORCommon
Imports Ellerix.MSOL

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks run only when coexistence option index 1 is chosen, in this order: Exchange 5.5 mode,
    ''' SMTP fields, Office 365 domain validity, then the contact container. The first failure stops
    ''' the step.
    ''' </summary>
    Private Sub DoWizardCoexistence(ByRef shouldReturn As Boolean)
        shouldReturn = False
        'coexistence option validated
        If rdoCoexistoptions.CheckedIndex = 1 Then

            If migrationPack.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange55 Then


                ' With an Exchange 5.5 source, coexistence mode index 0 (the backup model in the
                ' message) is rejected outright.
                If Me.rdoCoexistenceMode.CheckedIndex = 0 Then

                    MsgBox("You cannot use the backup model with Exchange 5.5. You must use the custom recipient option with Exchange 5.5 as a source.", MsgBoxStyle.Exclamation, "Feature not supported with Exchange 5.5")
                    shouldReturn = True
                    Return
                End If


            End If

            ' If either field is blank, ObtainAdvancedContactSMTPOptionsFromUI gets a chance to
            ' fill them. If one is still blank afterwards, the step stops without a message of its
            ' own.
            If txtSMTPNamespace.TextLength = 0 OrElse txtContactAddressCreationType.TextLength = 0 Then
                ObtainAdvancedContactSMTPOptionsFromUI()
                If txtSMTPNamespace.TextLength = 0 OrElse txtContactAddressCreationType.TextLength = 0 Then
                    shouldReturn = True
                    Return
                End If
            End If


            '---->Office365 checks
            If migrationPack.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Office365 Then

                ' This is an exact, case-sensitive match on the lowercase value "samaccount".
                If txtContactAddressCreationType.Text = "samaccount" Then
                    MsgBox("You cannot use the target SamAccount option when migrating to Office 365. Please select another option and try again.", MsgBoxStyle.Exclamation, "Unsupported Office 365 option")
                    shouldReturn = True
                    Return
                End If

                ' A missing list and an empty list get separate messages, but both block the step.
                If _office365Domains Is Nothing Then
                    MsgBox("No registered domains were found on Office 365. Please check your connection and credentials and try again.", MsgBoxStyle.Exclamation, "No domains found")
                    shouldReturn = True
                    Return
                ElseIf _office365Domains.Count = 0 Then
                    MsgBox("Zero registered domains were found on Office 365. Please check your connection and credentials and try again.", MsgBoxStyle.Exclamation, "Zero domains found")
                    shouldReturn = True
                    Return
                End If

                Dim wasFoundAndValid As Boolean = False
                ' The namespace text carries a leading "@", so "@Example.com" matches a domain
                ' named "example.com" once both are lowercased. The first matching domain decides
                ' the outcome: either it is valid and the loop ends, or the step stops with a
                ' message.
                For Each domainInSearch As MSOLDomain In _office365Domains

                    If txtSMTPNamespace.Text.ToLower = "@" & domainInSearch.Name.ToLower Then

                        If domainInSearch.Status = MSOLDomain.DomainStatus.Verified Then

                            ' Capabilities is a flag set. The And keeps only the Email bit, so a
                            ' domain whose flags are Email plus others still passes.
                            If (domainInSearch.Capabilities And MSOLDomain.DomainCapabilities.Email) = MSOLDomain.DomainCapabilities.Email Then
                                wasFoundAndValid = True
                                Exit For
                            Else
                                MsgBox("The SMTP domain " & domainInSearch.Name & " is valid, however, its Capabilities do not support email routing. Please login to Office 365 and add this Capability in order to use this namespace.", MsgBoxStyle.Exclamation, "Unverified domain")
                                shouldReturn = True
                                Return
                            End If
                        Else
                            MsgBox("The SMTP domain " & domainInSearch.Name & " is valid, however, its in an unverified state. Please login to Office 365 and complete the domain verification process.", MsgBoxStyle.Exclamation, "Unverified domain")
                            shouldReturn = True
                            Return
                        End If
                    End If
                Next

                ' Reached with False only when no domain name matched the namespace, because every
                ' mismatch on status or capability has already returned.
                If wasFoundAndValid = False Then
                    MsgBox("The SMTP namespace you specified was not found as a configured domain in Office 365. Please add this domain to Office 365 or specify another.", MsgBoxStyle.Exclamation, "SMTP domain not found")
                    shouldReturn = True
                    Return
                End If
            End If
            '<----Office365 checks

            If rdoContactCreationOptions.CheckedIndex = 1 Then
                ' Contact creation option index 1 needs a target container. Both Nothing and an
                ' empty value are rejected.
                If txtContactCreateoption.Value Is Nothing OrElse txtContactCreateoption.Value = String.Empty Then
                    MessageBox.Show(EnumAndConstant.ContactContainerError, "Target container required", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    shouldReturn = True
                    Return
                End If
            End If
        End If

        ' An empty selection list does not block this step. It only resets the count label and
        ' disables the report button.
        If lstvSourceSelectionsLV.Items.Count = 0 Then
            lblRecipisSelectedforMig.Text = "0 recipients selected for migration"
            butReportSourceObjects.Enabled = False
        End If
        LoadCoexistenceSettingsObject()
    End Sub

    Private Sub DoWizardSourceSelections(ByRef shouldReturn As Boolean)
        shouldReturn = False
        ' Both limits must be exceeded to block: the licCount field parsed as an integer and the
        ' "licCount" value stored in the AppDomain. Integer.Parse throws if the field is not
        ' numeric.
        If migrationPack.MigrationSelections.Count > Integer.Parse(licCount) Then
            If migrationPack.MigrationSelections.Count > AppDomain.CurrentDomain.GetData("licCount") Then
                MsgBox("You have selected too many source objects.  Your current license count only allows you to migrate a total of " & licCount & " objects." & Chr(13) & "Please contact sales if you need more licenses.", MsgBoxStyle.Information, "Not Enough Licenses!")
                shouldReturn = True
                Return
            End If
        End If

        'check for disk space
        Dim expected As Long = migrationPack.MigrationSelections.Count * (15L * 1024)
        ' The space estimate is 15 KiB per selection; for example, 200 selections need 200 × 15360
        ' = 3,072,000 bytes. If the helper reports too little space but errdrive is still Nothing
        ' afterwards, the step is not blocked.
        Dim errdrive As DriveInfo = Nothing
        If HelperClass.DoesMigrationServerHaveFreeDiskSpace(errdrive, expected) = False Then
            If errdrive IsNot Nothing Then
                MsgBox("The current migration console hard disk drive (" & errdrive.Name & ") has a total of " & errdrive.AvailableFreeSpace.ToString() & " bytes free. Based on the total number of selected objects this host needs at a minimum " & expected.ToString() & " bytes free to track migration progress and state. Please free up some disk space and try again.", MsgBoxStyle.Critical, "Disk space too low")
                shouldReturn = True
                Return
            End If
        End If

        'taken in from panel one to move all this code in a friendly place
        ShowRecipientsInGrid(False)
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: merge descriptions, then duplicate targets (non-Office 365
    ''' only), then server and database resolution. Every problem after the first check is collected
    ''' in dupMerges and shown together at the end.
    ''' </summary>
    Private Sub DoWizardSetMailboxStore(ByRef shouldReturn As Boolean)
        shouldReturn = False
        Dim dupMerges As New List(Of String)
        ' The cursor is saved here and restored before any message box is shown.
        Dim previousCursor As Cursor = Cursor.Current
        'all selected objects are assigned to a descriptive category. Can't move on If any do not have a label
        For Each oneMigMbx As DomainObjects.MigrationSelection In migrationPack.MigrationSelections

            ' If any selection still lacks a merge category or description, the step stops with
            ' only a beep and no message.
            If oneMigMbx.MailboxMergeState = EnumAndConstant.MailboxState.MergeCategoryDescriptionNotSet Or _
                oneMigMbx.MailboxMergeState = EnumAndConstant.MailboxState.MergeDescriptionNotSet Then

                Beep()
                shouldReturn = True
                Return
            End If
        Next

        Dim selectionsByTargetGuid As Hashtable
        ' Office 365 targets skip the duplicate check. For other targets the table is keyed by
        ' each matched target's "GUID" property, and the first selection seen for a GUID is kept.
        ' If A and then B map to the same GUID, the issue is reported for B and names A as the
        ' existing owner.
        If migrationPack.IsOffice365BasedTarget = False Then
            selectionsByTargetGuid = New Hashtable
            'need to check if target accounts have been multi-mapped.
            For Each oneMigMbx As DomainObjects.MigrationSelection In migrationPack.MigrationSelections
                If oneMigMbx.Matched Then
                    If selectionsByTargetGuid.ContainsKey(oneMigMbx.TargetRecipient.AdditionalProperties.Item("GUID")) Then
                        Dim objFound As DomainObjects.MigrationSelection

                        objFound = CType(selectionsByTargetGuid(oneMigMbx.TargetRecipient.AdditionalProperties.Item("GUID")), DomainObjects.MigrationSelection)
                        dupMerges.Add("The mailbox " & oneMigMbx.SourceRecipient.DisplayName & " is matched to a duplicate target windows account with mailbox " & objFound.SourceRecipient.DisplayName & ". This needs to be corrected to avoid issues post migration.")
                    Else
                        selectionsByTargetGuid.Add(oneMigMbx.TargetRecipient.AdditionalProperties.Item("GUID"), oneMigMbx)
                    End If
                End If
            Next
            ' The table is used only for this check, so it is emptied once the scan finishes.
            selectionsByTargetGuid.Clear()
        End If

        '--->Validate ExchangeVersion
        Dim InvalidDatabaseFound As Boolean

        'checks that target server specified matched to pri mailbox can be resolved: 
        DoExchangeServerResolve(dupMerges)

        'check that target client-access-server for exchange 2010 can be resolved
        DoExch2010CASServerResolve(dupMerges)

        'if Exchange2010 or later, check that database needed for mailbox creation can be found
        ' All three resolve checks add their problems to dupMerges. Only the database check
        ' decides whether the re-query prompt is offered.
        InvalidDatabaseFound = DoExch2010DatabaseChecks(dupMerges)

        Cursor.Current = previousCursor
        ' The Count is used as a Boolean here, so any nonzero number of issues means failure.
        If dupMerges.Count Then
            'build a string to show to the user of selections which need to be corrected
            Dim issuesText As New System.Text.StringBuilder
            For Each issue As String In dupMerges
                issuesText.AppendLine(issue)
            Next

            MsgBox("The Following issues have been discovered with the target mailbox selections and need to be resolved in order to move forward:" & _
                vbCrLf & vbCrLf & issuesText.ToString, MsgBoxStyle.Exclamation, "Target Mailbox Selections")

            ' The re-query prompt is offered only when the database check found an invalid
            ' database. Issues from the server checks alone produce just the list.
            If InvalidDatabaseFound Then
                If MsgBox("Would you like the wizard to re-query the status of the databases?", MsgBoxStyle.YesNo, "Re-query?") = MsgBoxResult.Yes Then
                    Dim oldCursor As Cursor = Cursor.Current
                    ' A wait cursor is shown on the form while the databases are fetched, and the
                    ' earlier cursor is put back afterwards.
                    Me.Cursor = Cursors.WaitCursor
                    'give a path to an exhange server on the CAS server to run if on Exchange2016 else an empty value
                    Dim databasesResult As Boolean
                    DoGetExchange2010DataBases("", databasesResult)

                    Me.Cursor = oldCursor

                End If
            End If
            ' The step stays blocked even after a re-query. The user has to advance again so that
            ' all the checks run on the refreshed data.
            shouldReturn = True
            Return
        End If
    End Sub

End Class

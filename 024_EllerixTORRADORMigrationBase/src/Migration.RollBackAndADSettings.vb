' Copies address and display attributes from a source directory object onto a newly created
' contact, finds a primary SMTP address, undoes recorded property changes during rollback, and
' applies the logon script and profile path chosen in the UI settings to the target account.
' Errors are collected in the shared _Exceptions list, and most of them are also reported through
' StatusEvent, WarningEvent or ErrorEvent rather than stopping the run. Changes are committed one
' property at a time. After a failed commit, RefreshCache reloads the entry from the directory and
' drops the pending change, so the bad value does not travel with the next commit. Rollback reads
' the _RollBackProps stack, which is filled elsewhere in the class, and empties it completely.
Imports System.DirectoryServices
Imports System.IO
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EllerixADHelperClass

Imports DomainObjects = Ellerix.TORRADORCommon.DomainObjects

Partial Public Class Migration
    Implements IDisposable

#Region "UI SETTINGS ACCOMMODATION"
    ''' <summary>
    ''' The property map is chosen by the source Exchange version; Exchange5AndLegacy sources use
    ''' the 5.5 map. The loop stops with an exception on any error outside the commit step.
    ''' </summary>
    Private Sub DoPropsMigration_ContactCreate(ByVal Sde As DirectoryEntry, ByVal Tde As DirectoryEntry)
        Dim displayProps As ArrayList = Nothing
        If _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange5AndLegacy Then
            displayProps = GetContactDisplayProps55()
        Else
            displayProps = GetContactDisplayProps()
        End If

        ' When no map is available, nothing is copied and the target is left unchanged.
        If displayProps Is Nothing = False Then
            For Each DirProp As EllerixADHelper.DirectoryProperty In displayProps
                ' A mapping with either name empty is skipped, so such entries can act as
                ' placeholders without causing errors.
                If DirProp.TargetProp <> String.Empty AndAlso DirProp.SourceProp <> String.Empty Then
                    Try
                        If DirProp.SourceProp = "proxyAddresses" Then
                            ' Each non-empty string value is appended to the target's
                            ' proxyAddresses. The target's existing values are not cleared first,
                            ' and values that are not strings are skipped.
                            For Each PropVal As Object In Sde.Properties("proxyAddresses")
                                If TypeOf (PropVal) Is String Then
                                    If String.IsNullOrEmpty(DirectCast(PropVal, String)) = False Then
                                        Tde.Properties("proxyAddresses").Add(PropVal)
                                    End If
                                End If
                            Next
                        ElseIf DirProp.SourceProp <> "othermailbox" Then
                            ' An othermailbox mapping falls through both branches and is never
                            ' copied. Any other property is written only when the source has a
                            ' value, so a missing source value never blanks the target.
                            If GetProp(Sde, DirProp.SourceProp, False) Is Nothing = False Then
                                Tde.Properties(DirProp.TargetProp).Value = GetProp(Sde, DirProp.SourceProp, False)
                            End If
                        End If

                        Try
                            ' The entry is committed after every mapping. If a commit fails, it
                            ' loses only that mapping's change, not the changes already saved.
                            Tde.CommitChanges()
                        Catch ex As Exception
                            _Exceptions.Add(ex)

                            Try
                                ' Refreshing discards the failed pending change. A failure of the
                                ' refresh itself is ignored.
                                Tde.RefreshCache()
                            Catch ex2 As Exception

                            End Try
                        End Try

                    Catch ex As Exception
                        _Exceptions.Add(ex)
                        ' The original exception is wrapped in a plain Exception whose message is
                        ' the full ex.ToString text, so the caller receives the inner stack trace
                        ' only as text.
                        Throw New Exception(ex.ToString)
                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' A commit failure here is neither recorded nor reported. The refresh only clears the unsaved
    ''' mail value.
    ''' </summary>
    Private Sub AddPrimarySMTPAddressToMailAttribute_ContactCreate(ByVal Tde As DirectoryEntry, ByVal PrimarySMTP As String)
        'Set the public folders PrimarySMTP to the Mail Property
        Tde.Properties("mail").Value = PrimarySMTP
        Try
            Tde.CommitChanges()
        Catch ex As Exception
            Tde.RefreshCache()
        End Try
    End Sub

    ''' <summary>
    ''' Non-5.5 objects read proxyAddresses as one carriage-return-separated string. 5.5 objects
    ''' return rfc822Mailbox as is. Both paths return String.Empty when no address is found.
    ''' </summary>
    Private Function GetPrimarySMTPFromProxyAddresses(ByVal DE As DirectoryEntry, Optional ByVal Is55Object As Boolean = False) As String
        If Is55Object = False Then
            'Get the PrimarySMTP from the ProxyAddresses
            If GetStringProp(DE, "proxyAddresses", vbCr) <> "" Then
                For Each ProxyAddress As String In GetStringProp(DE, "proxyAddresses", vbCr).Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    If ProxyAddress.StartsWith("SMTP:") Then
                        Return ProxyAddress
                    End If
                Next
            End If
            Return String.Empty
        Else
            If GetStringProp(DE, "rfc822Mailbox", vbCr) <> "" Then
                Return GetStringProp(DE, "rfc822Mailbox", vbCr)
            Else : Return String.Empty
            End If
        End If
    End Function

    ''' <summary>
    ''' Coexistence cleanup runs first and only when coexistence is on and legacy contact mode is
    ''' off. After that, the recorded source and target properties are restored.
    ''' </summary>
    Private Sub DoRollBack(ByVal Selection As DomainObjects.MigrationSelection)

        'Rollback the Coexistence if any
        If MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence Then
            If MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance = False Then
                If Selection.TargetRecipient.CurrentCoexistanceObject Is Nothing = False Then
                    Dim CoexistanceContactPath As String = Selection.TargetRecipient.CurrentCoexistanceObject.Path
                    StatusEvent(Selection, "Attempting to remove Source co-existence object " + CoexistanceContactPath + " from the directory for rollback purposes", True, 200, Nothing)
                    Try
                        ' The coexistence object is removed through its parent's Children
                        ' collection, and the parent is committed. Using disposes the parent entry
                        ' afterwards.
                        Using DE As DirectoryEntry = Selection.TargetRecipient.CurrentCoexistanceObject.Parent
                            DE.Children.Remove(Selection.TargetRecipient.CurrentCoexistanceObject)
                            DE.CommitChanges()
                        End Using
                        StatusEvent(Selection, "Successfully removed Source co-existence object " + CoexistanceContactPath + " from the directory for rollback purposes", True, 200, Nothing)
                    Catch ex As Exception
                        ' A failed delete is reported as an error but does not stop the rest of
                        ' the rollback.
                        ErrorEvent(Selection, "Failed to successfully removed Source co-existence object " + CoexistanceContactPath + " from the directory for rollback purposes! You will need to delete this object manually.", ex, True)
                    End Try
                End If

                'remove the source backupuserinfo from the migpackage if rollback 
                Using Dat As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    ' The .dat file is loaded before the backup-user keys are removed, and it is
                    ' written once after all seven removals.
                    Dat.GetDatafromFile(False)
                    Dat.RemoveProp("UsingNewBackupUserForCoexistence")
                    Dat.RemoveProp("BackupUserGUIDSwappedDateTime")
                    Dat.RemoveProp("BRULEGDN")
                    Dat.RemoveProp("BRUInfo")
                    Dat.RemoveProp("BRUmailNickname")
                    Dat.RemoveProp("BRUProxys")
                    Dat.RemoveProp("BRUHideFromAB")
                    Dat.WriteDataToFIle()
                End Using
            End If
        End If

        'Rollback the source if needed beginning with the last first we are poping the top
        If _RollBackProps IsNot Nothing AndAlso _RollBackProps.Count <> 0 Then
            Dim Sde As DirectoryEntry = Selection.SourceRecipient.CurrentDirectoryObject
            Dim Tde As DirectoryEntry = Selection.TargetRecipient.CurrentDirectoryObject
            ' When either directory object is missing, nothing is restored and the stack keeps its
            ' entries.
            If Tde IsNot Nothing AndAlso Sde IsNot Nothing Then
                Try
                    ' Refreshing both entries first drops any uncommitted changes left over from
                    ' the migration. Refresh failures are ignored.
                    Tde.RefreshCache()
                Catch ex As Exception
                End Try
                Try
                    Sde.RefreshCache()
                Catch ex As Exception
                End Try
                ' Entries are popped newest first. For example, if a property was recorded as A
                ' and later as B, B is applied first and then A, so the oldest recorded value is
                ' what remains.
                While _RollBackProps.Count <> 0
                    Dim RBP As RollBackProp = _RollBackProps.Pop
                    ' Null entries are popped and skipped, and so are entries whose owner is
                    ' neither Source nor Target.
                    If RBP IsNot Nothing Then
                        If RBP.Owner = FocusObject.Source Then
                            ' A Nothing value restores the property to empty by clearing it.
                            If RBP.Value Is Nothing Then
                                Try
                                    Sde.Properties(RBP.PropName).Clear()
                                    Sde.CommitChanges()
                                Catch ex As Exception
                                    ' After a failed commit, the refresh keeps the rejected value
                                    ' out of the next property's commit. Warning 922 is raised and
                                    ' the loop continues.
                                    Sde.RefreshCache()
                                    _Exceptions.Add(ex)
                                    WarningEvent(Selection, EnumAndConstant.STR_CouldNotRollBackTheFollowingSourceProperty + RBP.PropName, 922)
                                End Try
                            Else
                                ' Multi-valued snapshots are detected by comparing the type name
                                ' with a constant. They are restored with Clear followed by
                                ' AddRange. Any other value is assigned as a single Value.
                                If RBP.Value.GetType.ToString = EnumAndConstant.Const_SystemDirectoryServicesPropertyValueCollection Then
                                    Try
                                        Sde.Properties(RBP.PropName).Clear()
                                        Sde.Properties(RBP.PropName).AddRange(RBP.Value)
                                        Sde.CommitChanges()
                                    Catch ex As Exception
                                        Sde.RefreshCache()
                                        _Exceptions.Add(ex)
                                        WarningEvent(Selection, EnumAndConstant.STR_CouldNotRollBackTheFollowingSourceProperty + RBP.PropName, 922)
                                    End Try
                                Else
                                    Try
                                        Sde.Properties(RBP.PropName).Value = RBP.Value
                                        Sde.CommitChanges()
                                    Catch ex As Exception
                                        Sde.RefreshCache()
                                        _Exceptions.Add(ex)
                                        WarningEvent(Selection, EnumAndConstant.STR_CouldNotRollBackTheFollowingSourceProperty + RBP.PropName, 922)
                                    End Try
                                End If
                            End If
                        ElseIf RBP.Owner = FocusObject.Target Then
                            ' The target branch repeats the source logic against Tde and uses the
                            ' target warning text.
                            If RBP.Value Is Nothing Then
                                Try
                                    Tde.Properties(RBP.PropName).Clear()
                                    Tde.CommitChanges()
                                Catch ex As Exception
                                    Tde.RefreshCache()
                                    _Exceptions.Add(ex)
                                    WarningEvent(Selection, EnumAndConstant.STR_CouldNotRollBackTheFollowingTargetProperty + RBP.PropName, 922)
                                End Try
                            Else
                                If RBP.Value.GetType.ToString = EnumAndConstant.Const_SystemDirectoryServicesPropertyValueCollection Then
                                    Try
                                        Tde.Properties(RBP.PropName).Clear()
                                        Tde.Properties(RBP.PropName).AddRange(RBP.Value)
                                        Tde.CommitChanges()
                                    Catch ex As Exception
                                        Tde.RefreshCache()
                                        _Exceptions.Add(ex)
                                        WarningEvent(Selection, EnumAndConstant.STR_CouldNotRollBackTheFollowingTargetProperty + RBP.PropName, 922)
                                    End Try
                                Else
                                    Try
                                        Tde.Properties(RBP.PropName).Value = RBP.Value
                                        Tde.CommitChanges()
                                    Catch ex As Exception
                                        Tde.RefreshCache()
                                        _Exceptions.Add(ex)
                                        WarningEvent(Selection, EnumAndConstant.STR_CouldNotRollBackTheFollowingTargetProperty + RBP.PropName, 922)
                                    End Try
                                End If
                            End If
                        End If
                    End If
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' The returned Hashtable is always empty because nothing is added to it. Each setting is
    ''' applied only when it is non-empty, and a failure in one setting does not prevent the other.
    ''' </summary>
    Private Function DoADSettings(ByVal Selection As DomainObjects.MigrationSelection) As Hashtable
        Dim RetHash As New Hashtable
        Dim TargetObject As DirectoryEntry = Selection.TargetRecipient.CurrentDirectoryObject
        Try
            ' A refresh failure is recorded but not reported, and the settings are still
            ' attempted.
            TargetObject.RefreshCache()

        Catch ex As Exception
            _Exceptions.Add(ex)
        End Try

        'Migrate t the Target  Active Directory  environemt the Settings specified ........

        StatusEvent(Selection, EnumAndConstant.STR_StartingActiveDirectoryUISettingsMigrationIfAny, True, 200, Nothing)
        With _MigrationPackage.UISettings.UITargetProperties.ActiveDirectorySettings.UserADProfileOptions
            'Set the Log-on script if Any
            If .LogOnScript <> String.Empty Then
                Try
                    StatusEvent(Selection, EnumAndConstant.STR_SettingTargetLogonScriptPerUISettingAsFollows + .LogOnScript, True, 200, Nothing)
                    ' The logon script is written to the scriptPath attribute, with the status
                    ' message sent before and after the write.
                    SetProp(TargetObject, "scriptPath", .LogOnScript, True)
                    StatusEvent(Selection, EnumAndConstant.STR_TargetLogonScriptSetPerUISetting, False, 200, Nothing)

                Catch ex As Exception
                    _Exceptions.Add(ex)
                    ErrorEvent(Selection, EnumAndConstant.STR_ErrorSettingTargetLogonScript, ex, True)
                End Try
            End If

            'Set the Profile Path if Any
            If .ProfilePath <> String.Empty Then
                Try
                    StatusEvent(Selection, EnumAndConstant.STR_SettingTargetProfilePathPerUISettingAsFollows + .ProfilePath, True, 200, Nothing)
                    ' A failure here is reported through ErrorEvent and also added to _Exceptions,
                    ' so the caller sees it twice, once in each place.
                    SetProp(TargetObject, "ProfilePath", .ProfilePath, True)
                    StatusEvent(Selection, EnumAndConstant.STR_TargetProfilePathSetPerUISetting, False, 200, Nothing)
                Catch ex As Exception
                    _Exceptions.Add(ex)
                    ErrorEvent(Selection, EnumAndConstant.STR_ErrorSettingTargetProfilePath, ex, True)
                End Try
            End If
        End With

        StatusEvent(Selection, EnumAndConstant.STR_CompletedActiveDirectoryUISettingsMigrationIfAny, True, 200, Nothing)
        Return RetHash
    End Function
#End Region
End Class

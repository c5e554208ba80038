' Part of the Migration class that copies, writes and clears Active Directory attributes on the
' source and target DirectoryEntry objects of a MigrationSelection. DoExchangeProps and
' DoMigDirectoryProps copy a list of source-to-target attribute pairs. DoResetExchangeProps clears
' a set of Exchange attributes on one side. All three push the prior value of each attribute they
' touch onto the shared _RollBackProps stack, so later rollback code can restore those values.
' They add caught exceptions to _Exceptions and report per-attribute failures through a
' PropsResult or Boolean rather than throwing. SetProp, HideFromAddressBook and LogErrors_HT are
' single-purpose helpers for writing one attribute, hiding a recipient from the address book, and
' reporting collected errors.
Imports ImSOnlineProxy
Imports Modioti
Imports Migration.Common.Domain.Logger
Imports Ellerix.TORRADORAcAuto
Imports Ellerix.TORRADORAcAuto.DomainObjects
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon._MigUserToolInterface
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.TORRADORCommon.EllerixADHelperClass

Imports Ellerix.TORRADORCommon.DomainObjects.MigrationType
Imports Ellerix.TORRADORCommon.MigLog
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper

Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Management.Automation
Imports System.Net.Mail
Imports System.ServiceProcess
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text
Imports UserManagement.Common.DomainObjects
Imports PowerShellBridge.Domain
Imports System.Data.SqlClient
Imports Migration.Common.Domain

Partial Public Class Migration
    Implements IDisposable

    ''' <summary>
    ''' Writes one attribute and commits only when Save is True. A missing entry, a Nothing value,
    ''' an empty property name or an empty string value makes it return without doing anything.
    ''' </summary>
    Private Sub SetProp(De As DirectoryEntry, PropertyName As String, Value As Object, Optional Save As Boolean = False)

        If De Is Nothing Then Exit Sub
        If Value Is Nothing Then Exit Sub
        If Not PropertyName = String.Empty Then

            ' Values that are not strings always pass this test. String values pass only when they
            ' are non-empty, so an empty string never overwrites an existing value.
            If Not TypeOf (Value) Is String OrElse Not Value = String.Empty Then

                Try
                    ' Reloads just this attribute before the write so the assignment replaces the
                    ' current directory value rather than a stale cached one. A failed reload is
                    ' ignored and the write still proceeds.
                    De.RefreshCache(New String() {PropertyName})
                Catch ex As Exception
                    'should do nothing
                End Try


                Try
                    De.Properties(PropertyName).Value = Value

                    If Save Then
                        de.CommitChanges()
                    End If
                Catch ex As Exception
                    Try
                        ' Reloading the whole cache discards the pending change before the
                        ' original exception is rethrown to the caller. A failure during the
                        ' reload is swallowed so that it does not hide the original exception.
                        De.RefreshCache()
                    Catch ex1 As Exception

                    End Try

                    Throw ex
                End Try
            End If

        End If


    End Sub

    Private Sub HideFromAddressBook(ByVal de As DirectoryEntry)
        ' For the Exchange_2016 target the attribute is emptied, and for every other version it is
        ' set to True. showInAddressBook is cleared in both cases, and the change is committed
        ' straight away.
        If _MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange_2016 Then
            de.Properties("msExchHideFromAddressLists").Clear()
        Else
            de.Properties("msExchHideFromAddressLists").Value = True
        End If
        de.Properties("showInAddressBook").Clear()
        de.CommitChanges()
    End Sub

    ''' <summary>
    ''' Gathers every key/value pair of HshErr into one message and reports it as a single non-fatal
    ''' error. An empty table still produces a report that contains only the header.
    ''' </summary>
    Private Sub LogErrors_HT(ByVal Selection As MigrationSelection, ByVal HshErr As Hashtable)
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("The following errors occurred while applying Exchange Settings:")
        sb.AppendLine(vbCrLf)

        Dim HTEach As IDictionaryEnumerator = HshErr.GetEnumerator()

        While HTEach.MoveNext()

            Dim oEach As Object = HTEach.Current
            sb.AppendLine("Setting: " & oEach.key & vbCrLf)
            sb.AppendLine("Error: " & oEach.value.ToString)
            sb.AppendLine(vbCrLf & vbCrLf)
        End While

        ' The text is wrapped in a new Exception so that ErrorEvent receives the full list as that
        ' exception's message.
        ErrorEvent(Selection, "LogErrors_HT had an error", New Exception(sb.ToString), False)

    End Sub

#Region "general: (one dir entry from migrated objects)"

    ''' <summary>
    ''' A Nothing list returns Failed, while an empty list returns OK with nothing changed. When at
    ''' least one pair fails, the result is SomeErrors and the other pairs are still written.
    ''' Failures are added to FailedProps only when the caller passes that list in.
    ''' </summary>
    Private Function DoExchangeProps(Selection As MigrationSelection, Props As ArrayList, Optional ByRef FailedProps As ArrayList = Nothing) As PropsResult

        If Props Is Nothing Then Return PropsResult.Failed
        If Props.Count = 0 Then Return PropsResult.OK

        If Selection.SourceRecipient.CurrentDirectoryObject Is Nothing OrElse Selection.TargetRecipient.CurrentDirectoryObject Is Nothing Then
            Return PropsResult.Failed
        End If

        Dim SomeErrors As Boolean = False

        Try

            Try
                ' Reading NativeGuid forces the entry to bind. If the bind throws, the source
                ' account must reach the Connected state before any attribute is copied. The
                ' target probe runs only inside this catch, so it is reached only when the source
                ' probe failed.
                Dim test = Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid
            Catch ex As Exception
                Try
                    If GetWindowsAccount(Selection, FocusObject.Source) <> WindowsAccountState.Connected Then
                        DoExchangeProps = PropsResult.Failed
                        Exit Function
                    End If
                Catch ex1 As Exception
                    _Exceptions.Add(ex1)
                    Return PropsResult.Failed
                End Try
                Try
                    Dim test = Selection.TargetRecipient.CurrentDirectoryObject.NativeGuid
                Catch ex2 As Exception
                    Try
                        If GetWindowsAccount(Selection, FocusObject.Target) <> WindowsAccountState.Connected Then
                            DoExchangeProps = PropsResult.Failed
                            Exit Function
                        End If
                    Catch ex3 As Exception
                        _Exceptions.Add(ex3)
                        Return PropsResult.Failed
                    End Try
                End Try
            End Try

            Dim SourceEntry As DirectoryEntry = Selection.SourceRecipient.CurrentDirectoryObject
            Dim TargetEntry As DirectoryEntry = Selection.TargetRecipient.CurrentDirectoryObject

            Try
                SourceEntry.RefreshCache() 'because two instances of de were created
            Catch ex As Exception
                _Exceptions.Add(ex)
            End Try

            ' Each pair is read, written and committed separately, so a failure on one attribute
            ' leaves the pairs already committed in place and does not stop the loop.
            For Each dp As Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.DirectoryProperty In Props

                If Not dp.TargetProp = String.Empty AndAlso Not dp.SourceProp = String.Empty Then

                    Try

                        ' Pairs whose source attribute has no value are skipped entirely. No
                        ' rollback entry is pushed for them and the target is not touched.
                        If Not GetProp(SourceEntry, dp.SourceProp, False) Is Nothing Then

                            'roll back props on Da itself
                            If Not GetProp(TargetEntry, dp.TargetProp, False) Is Nothing Then
                                ' The target's existing value is pushed before it is overwritten.
                                ' A target attribute with no current value gets no rollback entry.
                                Dim Rbp As New Migration.RollBackProp
                                Rbp.Owner = FocusObject.Target
                                Rbp.PropName = dp.TargetProp
                                Rbp.Value = GetProp(TargetEntry, dp.TargetProp, False)
                                _RollBackProps.Push(Rbp)
                            End If

                            Dim OValue = GetProp(SourceEntry, dp.SourceProp, False)

                            'check uid exchange value - cleanmailalias if greater than 64 chars

                            If dp.TargetProp = "uid" Or dp.TargetProp = "mailNickname" Then
                                ' Both uid and mailNickname pass through CleanMailAlias. An empty
                                ' result is treated as an oversized alias and turned into a
                                ' per-attribute failure for this pair only.
                                Dim NValue As String = OValue
                                Dim ExError As String = Nothing
                                OValue = CleanMailAlias(NValue, ExError)
                                If OValue = "" Then Throw New Exception("uid/mailNickname is larger than 64 characters")
                            End If

                            TargetEntry.Properties(dp.TargetProp).Value = OValue
                            TargetEntry.CommitChanges()

                        End If

                    Catch ex As Exception

                        _Exceptions.Add(ex)

                        SomeErrors = True

                        If FailedProps IsNot Nothing Then FailedProps.Add(New FailedProperty(dp, ex))

                    End Try

                End If

            Next
        Catch ex As Exception
            _Exceptions.Add(ex)
            Return PropsResult.Failed
        End Try

        Return If(SomeErrors, PropsResult.SomeErrors, PropsResult.OK)

    End Function

    ''' <summary>
    ''' Follows the same flow and result rules as DoExchangeProps, with three differences. The
    ''' source value is assigned without first checking that it is present. No alias cleaning is
    ''' done. Some attributes are skipped at write time.
    ''' </summary>
    Private Function DoMigDirectoryProps(Selection As MigrationSelection, Props As ArrayList, Optional ByRef FailedProps As ArrayList = Nothing) As PropsResult

        If Props Is Nothing Then Return PropsResult.Failed
        If Props.Count = 0 Then Return PropsResult.OK

        If Selection.SourceRecipient.CurrentDirectoryObject Is Nothing OrElse Selection.TargetRecipient.CurrentDirectoryObject Is Nothing Then
            Return PropsResult.Failed
        End If

        Dim SomeErrors As Boolean = False

        Try

            Try
                Dim Test = Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid
            Catch ex As Exception
                Try
                    If GetWindowsAccount(Selection, FocusObject.Source) <> WindowsAccountState.Connected Then
                        DoMigDirectoryProps = PropsResult.Failed
                        Exit Function
                    End If
                Catch ex1 As Exception
                    _Exceptions.Add(ex1)
                    Return PropsResult.Failed
                End Try
                Try
                    Dim test = Selection.TargetRecipient.CurrentDirectoryObject.NativeGuid
                Catch ex2 As Exception
                    Try
                        If GetWindowsAccount(Selection, FocusObject.Target) <> WindowsAccountState.Connected Then
                            DoMigDirectoryProps = PropsResult.Failed
                            Exit Function
                        End If
                    Catch ex3 As Exception
                        _Exceptions.Add(ex3)
                        Return PropsResult.Failed
                    End Try
                End Try
            End Try
            ' In dry-run mode displayName is not written. For example, a displayName pair in a dry
            ' run pushes a rollback entry but leaves the target unchanged.
            Dim IsDryBuild As Boolean = _MigrationPackage.IsDryRunMode

            Dim SourceEntry As DirectoryEntry = Selection.SourceRecipient.CurrentDirectoryObject
            Dim TargetEntry As DirectoryEntry = Selection.TargetRecipient.CurrentDirectoryObject

            Try
                SourceEntry.RefreshCache() 'because two instances of de were created
            Catch ex As Exception
                _Exceptions.Add(ex)
            End Try

            For Each dp As Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.DirectoryProperty In Props

                If Not dp.TargetProp = String.Empty AndAlso Not dp.SourceProp = String.Empty Then

                    Try

                        'roll back props on Da itself
                        If Not GetProp(TargetEntry, dp.TargetProp, False) Is Nothing Then
                            Dim Rbp As New Migration.RollBackProp
                            Rbp.Owner = FocusObject.Target
                            Rbp.PropName = dp.TargetProp
                            Rbp.Value = GetProp(TargetEntry, dp.TargetProp, False)
                            _RollBackProps.Push(Rbp)
                        End If

                        If Not IsDryBuild OrElse Not dp.TargetProp = "displayName" Then
                            ' description is never written by this method, whatever the mode.
                            If dp.TargetProp <> "description" Then
                                TargetEntry.Properties(dp.TargetProp).Value = GetProp(SourceEntry, dp.SourceProp, False)
                                TargetEntry.CommitChanges()
                            End If
                        End If

                    Catch ex As Exception

                        _Exceptions.Add(ex)

                        SomeErrors = True

                        If FailedProps IsNot Nothing Then FailedProps.Add(New FailedProperty(dp, ex))

                    End Try

                End If

            Next
        Catch ex As Exception
            _Exceptions.Add(ex)
            Return PropsResult.Failed
        End Try

        Return If(SomeErrors, PropsResult.SomeErrors, PropsResult.OK)

    End Function

    ''' <summary>
    ''' Clears the reset attribute list on the source or target entry that SelToUse selects. It
    ''' returns False when that entry is Nothing, when the list is Nothing or empty, when the commit
    ''' fails, or when anything in the clearing loop throws. It returns True only after a successful
    ''' commit.
    ''' </summary>
    Private Function DoResetExchangeProps(selection As MigrationSelection, SelToUse As FocusObject, Optional IsSourceNewBackupUserForOffice365 As Boolean = False) As Boolean
        Dim De As DirectoryEntry
        If SelToUse = FocusObject.Source Then
            If selection.SourceRecipient.CurrentDirectoryObject IsNot Nothing Then
                De = selection.SourceRecipient.CurrentDirectoryObject
            Else
                Return False
            End If
        Else
            If selection.TargetRecipient.CurrentDirectoryObject IsNot Nothing Then
                De = selection.TargetRecipient.CurrentDirectoryObject
            Else
                Return False
            End If
        End If

        ' The list of attributes to clear depends on whether the package is in OEM mode.
        Dim AttributeList As ArrayList = GetEXResetProps(_MigrationPackage.IsOem)
        Dim ExcludeAttributeList As New List(Of String)

        ' In coexistence mode, unless legacy contact mode is on, two multi-string settings add
        ' names of attributes to preserve. A failure reading either setting is reported as
        ' non-fatal and the reset continues with fewer exclusions.
        If _MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence AndAlso Not MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance Then
            Try
                'Need to get registry keys SourceAttributesToPreserveDuringCoexistence
                ExcludeAttributeList.AddRange(ObtainAppSetting("SourceAttributesToPreserveDuringCoexistence", AppSettingType.MultiString, "Control", False, ""))
            Catch ex As Exception
                ErrorEvent(selection, $"Error getting list of excluded properties from the registry. The error was: {ex.Message}", ex, True)
            End Try
        End If

        If _MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence AndAlso Not MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance Then
            Try
                'Need to get registry keys
                ExcludeAttributeList.AddRange(ObtainAppSetting("CoexAttributesPreservedOnBKUandUser", AppSettingType.MultiString, "Control", False, ""))
            Catch ex As Exception
                ErrorEvent(selection, $"Error getting list of excluded properties from the registry. The error was: {ex.Message}", ex, True)
            End Try
        End If

        ' A new backup user keeps its addressing attributes. Each name is added only when it is
        ' not already present, compared case-insensitively.
        If IsSourceNewBackupUserForOffice365 Then
            If Not ExcludeAttributeList.Contains("proxyAddresses", StringComparer.OrdinalIgnoreCase) Then
                ExcludeAttributeList.Add("proxyAddresses")
            End If
            If Not ExcludeAttributeList.Contains("mailNickname", StringComparer.OrdinalIgnoreCase) Then
                ExcludeAttributeList.Add("mailNickname")
            End If
            If Not ExcludeAttributeList.Contains("mail", StringComparer.OrdinalIgnoreCase) Then
                ExcludeAttributeList.Add("mail")
            End If
        End If

        Try
            If Not AttributeList Is Nothing AndAlso AttributeList.Count > 0 Then
                For Each ExAtt As String In AttributeList
                    ' Exclusions match regardless of case, so an excluded "ProxyAddresses" also
                    ' protects "proxyAddresses".
                    If ExcludeAttributeList.Contains(ExAtt, StringComparer.OrdinalIgnoreCase) Then
                        Continue For
                    End If

                    ' Only attributes that currently hold a value are captured and cleared, so the
                    ' rollback stack never receives entries for attributes that were already
                    ' empty.
                    Dim toRollBack As Boolean = GetProp(De, ExAtt, False) IsNot Nothing
                    If toRollBack Then
                        Dim Rbp As New Migration.RollBackProp() With {.Owner = SelToUse, .PropName = ExAtt}

                        Try
                            ' If reading the value fails, the attribute is still cleared and its
                            ' entry is still pushed, with Value left unset.
                            Rbp.Value = GetProp(De, ExAtt, False)
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                        End Try

                        De.Properties(ExAtt).Clear()
                        _RollBackProps.Push(Rbp)
                    End If
                Next

                Try
                    ' All the clears above are sent in this one commit, so the directory sees
                    ' either every clear or none of them.
                    De.CommitChanges()
                Catch ex As Exception
                    _Exceptions.Add(ex)
                    Try
                        ' After a failed commit, refreshing the whole cache drops the pending
                        ' clears so the entry matches the directory again. The method then
                        ' returns False whether or not the refresh succeeds.
                        De.RefreshCache()
                    Catch ex1 As Exception
                        _Exceptions.Add(ex1)
                    End Try
                    Return False
                End Try

                Return True
            End If
        Catch ex As Exception
            'if we cant read the attributeLists - we will not erase the attributes


            Return False
        End Try

    End Function

#End Region

End Class

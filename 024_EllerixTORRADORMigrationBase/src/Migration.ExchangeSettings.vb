' Migrates per-mailbox Exchange settings from a source directory object onto its target, following
' the package-wide general UI options. DoExchangeSettings refreshes both entries and applies
' storage limits. It then handles the sending and receiving size limits, the recipient limit and
' the X.400 downgrade flag. Last come per-user access switches for IMAP4, POP3, MAPI, Outlook
' Anywhere, ActiveSync and OWA. Most of these switches are rewritten as §-delimited entries in the
' multi-valued protocolSettings attribute, while ActiveSync flips one bit of
' msExchOmaAdminWirelessEnable. Storage, size, recipient and X.400 each run in their own Try and
' the protocol switches share one outer Try, so one failed setting does not stop the rest;
' failures are collected in _Exceptions and in the returned Hashtable, and several protocol
' failures are only reported through StatusEvent.
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant

Partial Public Class Migration
    Implements IDisposable

#Region "EXCHANGE UI SETTINGS"

    ''' <summary>
    ''' Returns a Hashtable that maps a setting name (for example "StorageLimits" or
    ''' "RecipientLimit") to the exception that stopped it. An empty table means no section recorded
    ''' a failure there, though protocol write errors may still have been reported as status
    ''' messages only. The options come from _MigrationPackage rather than from Selection, so every
    ''' selection passed in is handled with the same choices. The source and target Exchange
    ''' versions decide which attribute names are read and which features are skipped.
    ''' </summary>
    Private Function DoExchangeSettings(ByVal Selection As MigrationSelection) As Hashtable

        'HANDLE EXCHANGE GENERAL SETTINGS
        Dim failedSettings As New Hashtable
        ' de is the target entry and sde the source entry. Every write in this method goes to de,
        ' including clears, commits and protocolSettings rewrites, while sde is only read.
        Dim de As DirectoryEntry = Selection.TargetRecipient.CurrentDirectoryObject
        Dim sde As DirectoryEntry = Selection.SourceRecipient.CurrentDirectoryObject

        'REFRESH MAY NOT BE REQUIRED FOR BOTH

        Try
            ' Reloads both property caches so the reads below see current directory values and not
            ' values cached earlier in the migration. A refresh failure is recorded in _Exceptions
            ' only, never in failedSettings, and the method carries on with whatever the caches
            ' already hold.
            de.RefreshCache()
            sde.RefreshCache()
        Catch ex As Exception
            _Exceptions.Add(ex)
        End Try

        ' Every StatusEvent call in this method passes the selection, a message, True, 200 and
        ' Nothing; only the message text differs from call to call.
        StatusEvent(Selection, STR_StartingExchangeUISettingsMigrationIfAny, True, 200, Nothing)

        'STORAGE
        'the targetrecipient needs to go to the most restrictive attribute
        Try
            StatusEvent(Selection, STR_CheckingStorageLimits, True, 200, Nothing)
            ' Target goes first and source second. Any exception is stored under "StorageLimits"
            ' through the Hashtable indexer, which overwrites an existing key rather than
            ' throwing, so a repeated failure name cannot break the error path.
            SetStorageLimits(de, sde)
        Catch ex As Exception
            _Exceptions.Add(ex)
            failedSettings("StorageLimits") = ex
        End Try

        ' One settings object for the whole package; the Send, Receive and Recipient limits and
        ' the six access switches below are all read from it.
        Dim generalSettings As TORRADORCommon.DomainObjects.ExchangeGeneralProperties = _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings


        'GENERAL
        Try
            StatusEvent(Selection, STR_CheckingSendingMessageSizeLimits, True, 200, Nothing)
            ' UISetting selects one of three behaviours. With 0 the target mirrors the source: it
            ' gets the source value, or is cleared when the source has none. With 1 the target
            ' attribute is cleared. With 2 the target is set to SL.Maximum. Any other value falls
            ' through every branch and leaves the target untouched.
            Dim SL As TORRADORCommon.DomainObjects.SizeLimit = generalSettings.SendingMessageSizeLimit
            If SL.UISetting = 0 Then

                ' A 5.5 source keeps this limit under a different attribute name
                ' (Prop_SubmissionContLength55), while the target is always written under
                ' Prop_SubmissionContLength, so only the read side switches name.
                If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V55 Then
                    'DOES THIS ATTRIBUTE EXIST ON 5.5?
                    If EllerixADHelperClass.GetProp(sde, Prop_SubmissionContLength55, False) IsNot Nothing Then
                        ' The helper GetProp call with False serves only as an existence test. The
                        ' value actually copied is fetched again through GetProp with True and
                        ' written with False; it is staged on de and persisted by the
                        ' CommitChanges that follows the branch.
                        SetProp(de, Prop_SubmissionContLength, GetProp(sde, Prop_SubmissionContLength55, True), False)
                    Else
                        'CLEAR BECAUSE NOT PRESENT
                        de.Properties(Prop_SubmissionContLength).Clear()
                    End If
                Else
                    ' For sources newer than 5.5 the source and target share the attribute name.
                    ' The logic is otherwise the same: copy when present, clear when absent, so a
                    ' source with no limit removes any limit the target had.
                    If EllerixADHelperClass.GetProp(sde, Prop_SubmissionContLength, False) IsNot Nothing Then
                        SetProp(de, Prop_SubmissionContLength, GetProp(sde, Prop_SubmissionContLength, True), False)
                    Else
                        de.Properties(Prop_SubmissionContLength).Clear()
                    End If
                End If

                ' DirectoryEntry property edits, including Clear, stay in the local property cache
                ' by default until CommitChanges. This single commit therefore pushes whichever of
                ' the copy or clear paths ran above.
                de.CommitChanges()
            ElseIf SL.UISetting = 1 Then
                'CLEAR
                de.Properties(Prop_SubmissionContLength).Clear()
                de.CommitChanges()
            ElseIf SL.UISetting = 2 Then
                ' The Maximum value goes through CInt, so a value outside the Int32 range throws
                ' OverflowException. That exception is caught below and recorded as
                ' "SendingMessageSizeLimit". This branch calls SetProp with True and makes no
                ' CommitChanges call of its own, unlike the other two branches.
                SetProp(de, Prop_SubmissionContLength, CInt(SL.Maximum), True)
            End If
            ' Only the local reference is dropped; generalSettings and its SendingMessageSizeLimit
            ' object are unchanged.
            SL = Nothing
        Catch ex As Exception
            _Exceptions.Add(ex)
            ' Recorded under a fixed key through the indexer, so the caller can tell a size-limit
            ' failure apart from the other sections.
            failedSettings("SendingMessageSizeLimit") = ex
        End Try

        Try
            ' The receiving limit follows exactly the same three-way UISetting scheme as the
            ' sending limit, but with literal attribute names instead of shared constants.
            StatusEvent(Selection, STR_CheckingReceivingMessageSizeLimits, True, 200, Nothing)
            Dim SL As TORRADORCommon.DomainObjects.SizeLimit = generalSettings.ReceivingMessageSizeLimit
            Dim attr As String = "delivContLength"
            ' The hyphenated name is only used to read from a 5.5 source; writes always go to
            ' delivContLength.
            Dim attrs55 As String = "Deliv-Cont-Length"

            ' Worked example: with UISetting 0, a 2003 source holding delivContLength = 10240 and
            ' a target holding 5000, the target ends with 10240. If the source has no value, the
            ' target's 5000 is cleared.
            If SL.UISetting = 0 Then

                If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V55 Then
                    'DOES THIS ATTRIBUTE EXIST ON 5.5?
                    If EllerixADHelperClass.GetProp(sde, attrs55, False) IsNot Nothing Then
                        ' The 5.5 value is read under the hyphenated name and written under the
                        ' non-hyphenated target name, which converts between the two schemas.
                        SetProp(de, attr, GetProp(sde, attrs55, True), False)
                    Else
                        'CLEAR BECAUSE NOT PRESENT
                        de.Properties(attr).Clear()
                    End If
                Else
                    ' Same existence-test-then-copy pair as above, with the same attribute name on
                    ' both sides.
                    If EllerixADHelperClass.GetProp(sde, attr, False) IsNot Nothing Then
                        SetProp(de, attr, GetProp(sde, attr, True), False)
                    Else
                        de.Properties(attr).Clear()
                    End If
                End If

                ' The commit covers both the copy and the clear paths of setting 0; without it the
                ' cleared or copied value would stay only in the local cache.
                de.CommitChanges()
            ElseIf SL.UISetting = 1 Then
                'CLEAR
                de.Properties(attr).Clear()
                ' Setting 1 removes the receive limit on the target whatever the source holds.
                de.CommitChanges()
            ElseIf SL.UISetting = 2 Then
                ' A Maximum outside the Int32 range fails the CInt conversion, and the exception
                ' is stored as "ReceivingMessageSizeLimit".
                SetProp(de, attr, CInt(SL.Maximum), True)
            End If
            SL = Nothing
        Catch ex As Exception
            _Exceptions.Add(ex)
            ' Recorded with the indexer, so this key simply holds the latest exception for this
            ' section.
            failedSettings("ReceivingMessageSizeLimit") = ex
        End Try


        ' The whole recipient-limit section is skipped for a 5.5 source, including choices 1 and 2
        ' that do not read the source at all. A 5.5 migration therefore never touches
        ' msExchRecipLimit in this method.
        If _MigrationPackage.MigrationType.SourceExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V55 Then
            Try
                StatusEvent(Selection, STR_CheckingRecipientLimits, True, 200, Nothing)
                ' Although it is called a size limit, RecipientLimit uses the same SizeLimit
                ' shape, so UISetting and Maximum carry the same meanings as for the message
                ' sizes.
                Dim SL As TORRADORCommon.DomainObjects.SizeLimit = generalSettings.RecipientLimit
                Dim attr As String = "msExchRecipLimit"

                If SL.UISetting = 0 Then
                    If EllerixADHelperClass.GetProp(sde, attr, False) IsNot Nothing Then
                        ' Source and target share the attribute name here because 5.5 sources
                        ' never reach this block.
                        SetProp(de, attr, GetProp(sde, attr, True), False)
                    Else
                        de.Properties(attr).Clear()
                    End If
                    ' Commits the copy or the clear from setting 0; setting 2 relies on SetProp
                    ' called with True instead.
                    de.CommitChanges()
                ElseIf SL.UISetting = 1 Then
                    'CLEAR
                    de.Properties(attr).Clear()
                    de.CommitChanges()
                ElseIf SL.UISetting = 2 Then
                    ' Example: with UISetting 2 and Maximum 500, msExchRecipLimit on the target
                    ' becomes 500. A Maximum above Int32.MaxValue throws and lands under
                    ' "RecipientLimit".
                    SetProp(de, attr, CInt(SL.Maximum), True)
                End If
                SL = Nothing
            Catch ex As Exception
                _Exceptions.Add(ex)
                ' Only reached for non-5.5 sources, so the "RecipientLimit" key can only appear in
                ' the result for those migrations.
                failedSettings("RecipientLimit") = ex
            End Try
        End If


        'DOWNGRADE X400

        Try
            ' The downgrade handling runs for every target version except V2007, and a 2007 target
            ' is left completely untouched here.
            StatusEvent(Selection, STR_CheckingDowngradeX400, True, 200, Nothing)
            If _MigrationPackage.MigrationType.TargetExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V2007 Then
                'GET THE SECURITY PROTOCOLS VALUE FROM BOTH
                Dim source55Attribute As String = "security-Protocol"
                ' securityProtocol is the target attribute. A 5.5 source stores the same data
                ' under the hyphenated source55Attribute name, which is read only when copying
                ' from 5.5.
                Dim targetAttribute As String = "securityProtocol"
                ' This is an If chain with no final Else, so Leave_target_as_it_is and any other
                ' option value make no change to securityProtocol.
                If generalSettings.DowngradeHighPriorityMailBound = TORRADORCommon.DomainObjects.UIOptionsSet.Use_Source_Setting Then
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V55 Then
                        ' Copies the whole source value into the target attribute with the flag
                        ' set to True, as the trailing note on this line describes.
                        SetProp(de, targetAttribute, GetProp(sde, source55Attribute, True), True) 'PREVIOUSLY WAS FALSE, BUT THIS IS A LISTBINDING
                    Else
                        ' For non-5.5 sources the same attribute name is read and written,
                        ' replacing the target value wholesale.
                        SetProp(de, targetAttribute, GetProp(sde, targetAttribute, True), True)
                    End If

                ElseIf generalSettings.DowngradeHighPriorityMailBound = TORRADORCommon.DomainObjects.UIOptionsSet.Enable_on_target Then
                    Dim exist As System.Array
                    ' Works on the target's own current value rather than the source's. If the
                    ' value cannot be converted to an Array, CType throws and the failure is
                    ' recorded as "DowngradeX400".
                    exist = CType(GetProp(de, targetAttribute, True), System.Array)

                    ' The attribute is only changed when it has at least four elements. Otherwise,
                    ' including when it is missing and GetProp returns Nothing, the target is left
                    ' as it is, so this branch never creates the value.
                    If exist IsNot Nothing AndAlso exist.Length > 3 Then
                        ' Sets bit 0x80 of the fourth element and leaves the other bits alone.
                        ' Example: an element value of 5 becomes 133, and a value already at 133
                        ' stays 133.
                        exist(3) = exist(3) Or 128
                        SetProp(de, targetAttribute, exist, True)
                    End If
                ElseIf generalSettings.DowngradeHighPriorityMailBound = TORRADORCommon.DomainObjects.UIOptionsSet.Disable_on_target Then
                    ' SET THE PROPERTY VALUE TO OFF IF IT CURRENTLY IS ON ON THE TARGET
                    'UNLESS THERE ISN'T VALUE PRESENT ON THE TARGET. 
                    Dim exist As System.Array
                    ' Mirror of the enable branch: it reads the target's current value and changes
                    ' nothing when that value is absent or shorter than four elements.
                    exist = CType(GetProp(de, targetAttribute, True), System.Array)
                    If exist IsNot Nothing AndAlso exist.Length > 3 Then
                        ' Clears bit 0x80 and keeps the rest. Example: 133 becomes 5, and an
                        ' element already at 5 stays 5, so running this twice is harmless.
                        exist(3) = exist(3) And Not 128
                        SetProp(de, targetAttribute, exist, True)
                    End If
                End If
            End If

        Catch ex As Exception
            _Exceptions.Add(ex)
            ' The key covers every X.400 path, including a failed CType conversion or SetProp.
            failedSettings("DowngradeX400") = ex
        End Try


        'WAS M_IMAP4ENABLED ON TARGET?
        Try

            ' The six feature blocks from here on share one outer Try. An exception that no inner
            ' Try catches skips every later block and is recorded under STR_OutlookWebAccess, even
            ' when the block that raised it was IMAP4 or POP3. An example is an error while
            ' building the target list, or an index error on a target entry with no second field.
            StatusEvent(Selection, "Starting Mailbox Feature analysis", True, 200, Nothing)

            ' The four handled options are Use_Source_Setting, Disable_on_target,
            ' Leave_target_as_it_is and Enable_on_target. There is no Case Else, so any other
            ' value skips IMAP4 silently.
            Select Case generalSettings.SetIMAP4Access

                Case TORRADORCommon.DomainObjects.UIOptionsSet.Use_Source_Setting
                    ' A 5.5 source has no per-user protocol entries, so the copy request is only
                    ' reported and the target is not changed.
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V55 Then
                        'NOT SUPPORTED
                        StatusEvent(Selection, "Exchange 5.5 does not support per-user IMAP access.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    Else
                        ' This inner Try turns any failure while reading or rewriting the entries
                        ' into a status message only. Nothing is added to failedSettings, so the
                        ' caller's result does not show an IMAP4 copy failure.
                        Try
                            'IS PROTOCOLSETTINGS POPULATED IN SOURCE?
                            If Ellerix.CommonClasses.LDAP.Common.PropExists(sde, "protocolSettings") Then
                                'CYCLE THROUGH EACH PROTOCOL ENTRY IN SOURCE TO CHECK FOR IMAP4 SETTING
                                Dim psettings() As String = Ellerix.CommonClasses.LDAP.Common.GetStringArray(sde, "protocolSettings")
                                ' The target array is copied into a List so that an entry can be
                                ' replaced in place or a new one appended before the whole set is
                                ' written back. New List(Of String)(Nothing) throws
                                ' ArgumentNullException, and the inner catch reports that.
                                Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                                'IS IMAP4 CONFIGURED ON SOURCE?
                                Dim IMAPEnabled As Boolean = False
                                ' These two flags keep "the source has no IMAP4 entry" apart from
                                ' "the source has IMAP4 disabled", and "the target has an entry to
                                ' edit" apart from "an entry must be added".
                                Dim SourceIMAPFound As Boolean = False
                                Dim TargetIMAPFound As Boolean = False

                                ' Only the first source entry beginning with "IMAP4" is examined;
                                ' Exit For ignores any later duplicates.
                                For i = 0 To psettings.Length - 1
                                    If psettings(i).StartsWith("IMAP4") Then
                                        StatusEvent(Selection, "Source object's IMAP4 settings are: " & psettings(i), True, 200, Nothing)
                                        ' Entries are §-delimited, with the protocol name in field
                                        ' 0 and the on/off flag in field 1. Example: "IMAP4§0§..."
                                        ' gives Props(1) = "0" and leaves IMAPEnabled False, while
                                        ' "IMAP4§§..." or "IMAP4§1..." turn it on. A bare "IMAP4"
                                        ' with no separator yields one field, so Props(1) throws
                                        ' and the inner catch reports it.
                                        Dim Props() As String = psettings(i).Split("§")
                                        If String.IsNullOrEmpty(Props(1)) OrElse Props(1) = "1" Then  'FIELD IS blank because server protocol initial settings
                                            IMAPEnabled = True
                                        End If
                                        SourceIMAPFound = True
                                        Exit For
                                    End If
                                Next i

                                ' When the source has protocolSettings but no IMAP4 entry, the
                                ' target is left untouched rather than being forced on or off.
                                If Not SourceIMAPFound Then
                                    StatusEvent(Selection, "Source object does not have a value for IMAP4 feature...nothing to copy", True, 200, Nothing)
                                    ' Exit Try leaves this inner Try block entirely and resumes
                                    ' after its End Try, so the target list is never written.
                                    Exit Try
                                End If

                                ' Edits only the first target IMAP4 entry; any other entries in
                                ' the list are carried over unchanged when the list is written
                                ' back.
                                For z As Integer = 0 To tpsettings.Count - 1
                                    If tpsettings(z).StartsWith("IMAP4") Then
                                        TargetIMAPFound = True
                                        Dim Props() As String
                                        Props = tpsettings(z).Split("§")
                                        ' Short target entries are widened to 12 fields so that
                                        ' the rewritten entry has the full layout. Example:
                                        ' "IMAP4§1" splits into 2 fields; after padding, fields 2
                                        ' to 11 are Nothing, which String.Join writes as empty
                                        ' text, so the rejoined entry is "IMAP4§1" followed by ten
                                        ' more § separators.
                                        If Props.Length < 12 Then
                                            Dim New_Props(11) As String
                                            Array.Copy(Props, New_Props, Props.Length)
                                            Props = New_Props
                                        End If
                                        If IMAPEnabled = True Then
                                            Props(1) = "1"
                                        Else
                                            Props(1) = "0"
                                        End If
                                        ' Writes the rebuilt entry back into the same list slot so
                                        ' that its position among the other protocol entries is
                                        ' kept.
                                        tpsettings(z) = String.Join("§", Props)
                                        Exit For
                                    End If
                                Next

                                'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                                If Not TargetIMAPFound Then
                                    ' When the target has no IMAP4 entry, a full 12-field one is
                                    ' created with only the name and flag set. Example: with
                                    ' IMAPEnabled False the appended text is "IMAP4§0" followed by
                                    ' ten empty §-separated fields.
                                    Dim Props(11) As String
                                    Props(0) = "IMAP4" '2005 or greater
                                    If IMAPEnabled = True Then
                                        Props(1) = "1"
                                    Else
                                        Props(1) = "0"
                                    End If
                                    tpsettings.Add(String.Join("§", Props))
                                End If

                                'VALUES CONFIGURED, SET THE VALUE

                                Try
                                    ' On this path the list always has at least one element,
                                    ' either the edited IMAP4 entry or the appended one, so this
                                    ' check always passes here.
                                    If tpsettings.Count > 0 Then
                                        ' The whole multi-valued attribute is replaced with the
                                        ' edited list. Other protocols' entries on the target keep
                                        ' their text because they were copied into tpsettings
                                        ' unchanged.
                                        Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                                        StatusEvent(Selection, "Copied IMAP4 Access setting from source object.", True, 200, Nothing)
                                    End If
                                Catch ex As Exception
                                    ' A failed write is reported only through StatusEvent. The
                                    ' method moves on to POP3 and nothing is recorded in
                                    ' failedSettings.
                                    StatusEvent(Selection, "Failed to copy the IMAP Access setting from the source object. ERROR:" & ex.Message, True, 200, Nothing)
                                End Try

                            Else
                                ' The source has no protocolSettings at all, so the target is not
                                ' changed.
                                StatusEvent(Selection, "Source object does not contain a value for IMAP4...nothing to copy.", True, 200, Nothing)
                            End If
                        Catch ex As Exception
                            StatusEvent(Selection, "Failed to copy the IMAP4 Access setting from the source object. ERROR:" & ex.Message, True, 200, Nothing)
                        End Try

                    End If


                Case TORRADORCommon.DomainObjects.UIOptionsSet.Disable_on_target
                    ' Disable does not read the source. It edits the target's first IMAP4 entry,
                    ' or appends a disabled 12-field entry when there is none.
                    Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                    Dim TargetIMAPFound As Boolean = False
                    For z As Integer = 0 To tpsettings.Count - 1
                        If tpsettings(z).StartsWith("IMAP4") Then
                            TargetIMAPFound = True
                            Dim Props() As String
                            ' Unlike the source-copy path, the entry is not padded to 12 fields
                            ' first. Only field 1 is replaced and the other fields keep their
                            ' original text and count.
                            Props = tpsettings(z).Split("§")
                            Props(1) = "0"
                            tpsettings(z) = String.Join("§", Props)
                            Exit For
                        End If
                    Next
                    'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                    If Not TargetIMAPFound Then
                        Dim Props(11) As String
                        Props(0) = "IMAP4" '2005 or greater
                        Props(1) = "0"
                        ' The appended entry is "IMAP4§0" followed by ten empty fields, the same
                        ' layout the source-copy path builds.
                        tpsettings.Add(String.Join("§", Props))
                    End If
                    'CONFIGURED, SET THE VALUE
                    Try
                        If tpsettings.Count > 0 Then
                            ' Writes the whole list back, replacing every protocolSettings value
                            ' on the target; a failure is reported as a status message only.
                            Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                            StatusEvent(Selection, "Disabled IMAP4 Access on target object.", True, 200, Nothing)
                        End If
                    Catch ex As Exception
                        StatusEvent(Selection, "Failed to disable IMAP4 Access on the target object. ERROR:" & ex.Message, True, 200, Nothing)
                    End Try

                ' Reading and writing are both skipped; only the status message is sent.
                Case TORRADORCommon.DomainObjects.UIOptionsSet.Leave_target_as_it_is
                    'DO NOTHING
                    StatusEvent(Selection, "IMAP4 Access settings on target object will be left as-is.", True, 200, Nothing)

                Case TORRADORCommon.DomainObjects.UIOptionsSet.Enable_on_target
                    ' Enable reads only the target's list and sets field 1 of its first IMAP4
                    ' entry to "1", or appends an enabled entry when none exists.
                    Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                    Dim TargetIMAPFound As Boolean = False
                    For z As Integer = 0 To tpsettings.Count - 1
                        If tpsettings(z).StartsWith("IMAP4") Then
                            TargetIMAPFound = True
                            Dim Props() As String
                            Props = tpsettings(z).Split("§")
                            ' Example: "IMAP4§0§x" becomes "IMAP4§1§x"; any fields after the flag
                            ' are kept as they were.
                            Props(1) = "1"
                            tpsettings(z) = String.Join("§", Props)
                            Exit For
                        End If
                    Next
                    'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                    If Not TargetIMAPFound Then
                        Dim Props(11) As String
                        Props(0) = "IMAP4" '2005 or greater
                        Props(1) = "1"
                        ' The new entry is "IMAP4§1" followed by ten empty §-separated fields.
                        tpsettings.Add(String.Join("§", Props))
                    End If
                    'CONFIGURED, SET THE VALUE
                    Try
                        If tpsettings.Count > 0 Then
                            ' Any failure of this write goes only to the status stream and does
                            ' not reach failedSettings.
                            Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                            StatusEvent(Selection, "Enabled IMAP4 Access on target object.", True, 200, Nothing)
                        End If
                    Catch ex As Exception
                        StatusEvent(Selection, "Failed to enable IMAP4 Access on the target object. ERROR:" & ex.Message, True, 200, Nothing)
                    End Try

            End Select

            ' POP3 follows the IMAP4 scheme exactly: the entry prefix is "POP3", the flag is in
            ' field 1 and entries are widened to 12 fields.
            Select Case generalSettings.SetPOP3Access

                Case TORRADORCommon.DomainObjects.UIOptionsSet.Use_Source_Setting
                    ' 5.5 sources are skipped for POP3 as well, and the target is left as it is.
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V55 Then
                        'NOT SUPPORTED
                        StatusEvent(Selection, "Exchange 5.5 does not support per-user POP3 access.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    Else
                        ' As with IMAP4, errors inside this inner Try only produce a status
                        ' message and are not added to failedSettings.
                        Try
                            'IS PROTOCOLSETTINGS POPULATED IN SOURCE?
                            If Ellerix.CommonClasses.LDAP.Common.PropExists(sde, "protocolSettings") Then

                                Dim psettings() As String = Ellerix.CommonClasses.LDAP.Common.GetStringArray(sde, "protocolSettings")
                                ' The same target list is built again independently of the IMAP4
                                ' block; this block does not reuse the list that the IMAP4 block
                                ' edited.
                                Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                                'IS POP3 CONFIGURED ON SOURCE?
                                Dim POP3Enabled As Boolean = False
                                Dim SourcePOP3Found As Boolean = False
                                Dim TargetPOP3Found As Boolean = False
                                ' Only the first entry beginning with "POP3" on the source is
                                ' used.
                                For i = 0 To psettings.Length - 1
                                    If psettings(i).StartsWith("POP3") Then
                                        StatusEvent(Selection, "Source object's POP3 settings are: " & psettings(i), True, 200, Nothing)
                                        Dim Props() As String = psettings(i).Split("§")
                                        ' Example: "POP3§1§..." or "POP3§§..." mark POP3 enabled,
                                        ' while "POP3§0§..." leaves POP3Enabled False. An entry
                                        ' without a second field makes Props(1) throw, and the
                                        ' inner catch handles it.
                                        If String.IsNullOrEmpty(Props(1)) OrElse Props(1) = "1" Then  'FIELD IS blank because server protocol initial settings
                                            POP3Enabled = True
                                        End If
                                        SourcePOP3Found = True
                                        Exit For
                                    End If
                                Next i

                                If Not SourcePOP3Found Then
                                    StatusEvent(Selection, "Source object does not have POP3 settings...nothing to copy.", True, 200, Nothing)
                                    ' Leaves the inner Try without writing, so a source with no
                                    ' POP3 entry changes nothing on the target.
                                    Exit Try
                                End If


                                For z As Integer = 0 To tpsettings.Count - 1
                                    If tpsettings(z).StartsWith("POP3") Then
                                        TargetPOP3Found = True
                                        Dim Props() As String
                                        Props = tpsettings(z).Split("§")
                                        ' Example of widening: "POP3§0§a" has 3 fields; after the
                                        ' copy, fields 3 to 11 are Nothing and are joined as empty
                                        ' text, giving 12 fields in all.
                                        If Props.Length < 12 Then
                                            Dim New_Props(11) As String
                                            Array.Copy(Props, New_Props, Props.Length)
                                            Props = New_Props
                                        End If
                                        If POP3Enabled = True Then
                                            Props(1) = "1"
                                        Else
                                            Props(1) = "0"
                                        End If
                                        tpsettings(z) = String.Join("§", Props)
                                        Exit For
                                    End If
                                Next

                                'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                                If Not TargetPOP3Found Then
                                    ' The appended entry has the same 12-field layout as the IMAP4
                                    ' one, with "POP3" in field 0 and only the flag set.
                                    Dim Props(11) As String
                                    Props(0) = "POP3" '2005 or greater
                                    If POP3Enabled = True Then
                                        Props(1) = "1"
                                    Else
                                        Props(1) = "0"
                                    End If
                                    tpsettings.Add(String.Join("§", Props))
                                End If

                                'VALUES CONFIGURED, SET THE VALUE

                                Try
                                    ' Always true on this path because the list now contains
                                    ' either the edited or the appended POP3 entry.
                                    If tpsettings.Count > 0 Then
                                        ' Replaces every value of protocolSettings on the target
                                        ' with the list, which still carries the other protocols'
                                        ' entries.
                                        Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                                        StatusEvent(Selection, "Copied POP3 Access setting from source object.", True, 200, Nothing)
                                    End If
                                Catch ex As Exception
                                    StatusEvent(Selection, "Failed to copy the POP3 Access setting from the source object. ERROR:" & ex.Message, True, 200, Nothing)
                                End Try

                            Else
                                StatusEvent(Selection, "Source object does not contain a value for POP3...nothing to copy.", True, 200, Nothing)
                            End If
                        Catch ex As Exception
                            StatusEvent(Selection, "Failed to copy the POP3 Access setting from the source object. ERROR:" & ex.Message, True, 200, Nothing)
                        End Try
                    End If


                Case TORRADORCommon.DomainObjects.UIOptionsSet.Disable_on_target
                    ' Disable acts on the target alone: it sets field 1 of the first POP3 entry to
                    ' "0", or appends a disabled 12-field entry.
                    Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                    Dim TargetPOP3Found As Boolean = False
                    For z As Integer = 0 To tpsettings.Count - 1
                        If tpsettings(z).StartsWith("POP3") Then
                            TargetPOP3Found = True
                            Dim Props() As String
                            Props = tpsettings(z).Split("§")
                            ' Only the flag changes; no padding is applied, so the entry keeps its
                            ' original field count.
                            Props(1) = "0"
                            tpsettings(z) = String.Join("§", Props)
                            Exit For
                        End If
                    Next
                    'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                    If Not TargetPOP3Found Then
                        Dim Props(11) As String
                        Props(0) = "POP3" '2005 or greater
                        Props(1) = "0"
                        ' The new entry reads "POP3§0" followed by ten empty fields.
                        tpsettings.Add(String.Join("§", Props))
                    End If
                    'CONFIGURED, SET THE VALUE
                    Try
                        If tpsettings.Count > 0 Then
                            ' A failed write here appears only as a status message.
                            Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                            StatusEvent(Selection, "Disabled POP3 Access on target object.", True, 200, Nothing)
                        End If
                    Catch ex As Exception
                        StatusEvent(Selection, "Failed to disable POP3 Access on the target object. ERROR:" & ex.Message, True, 200, Nothing)
                    End Try

                Case TORRADORCommon.DomainObjects.UIOptionsSet.Leave_target_as_it_is
                    'DO NOTHING
                    StatusEvent(Selection, "POP3 Access settings on target object will be left as-is.", True, 200, Nothing)

                Case TORRADORCommon.DomainObjects.UIOptionsSet.Enable_on_target
                    ' Enable sets field 1 of the first POP3 entry to "1", or appends an enabled
                    ' entry when the target has none.
                    Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                    Dim TargetPOP3Found As Boolean = False
                    For z As Integer = 0 To tpsettings.Count - 1
                        If tpsettings(z).StartsWith("POP3") Then
                            TargetPOP3Found = True
                            Dim Props() As String
                            Props = tpsettings(z).Split("§")
                            ' Example: "POP3§0§§" becomes "POP3§1§§".
                            Props(1) = "1"
                            tpsettings(z) = String.Join("§", Props)
                            Exit For
                        End If
                    Next
                    'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                    If Not TargetPOP3Found Then
                        Dim Props(11) As String
                        Props(0) = "POP3" '2005 or greater
                        Props(1) = "1"
                        tpsettings.Add(String.Join("§", Props))
                    End If
                    'CONFIGURED, SET THE VALUE
                    Try
                        If tpsettings.Count > 0 Then
                            ' The write replaces the whole attribute; on failure only a status
                            ' message is sent and the outer loop continues to MAPI.
                            Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                            StatusEvent(Selection, "Enabled POP3 Access on target object.", True, 200, Nothing)
                        End If
                    Catch ex As Exception
                        StatusEvent(Selection, "Failed to enable POP3 Access on the target object. ERROR:" & ex.Message, True, 200, Nothing)
                    End Try

            End Select

            ' MAPI access uses the same on/off field 1, but MAPI entries are 9 fields wide instead
            ' of 12. The Outlook Anywhere block below edits the same MAPI entry at field 5.
            Select Case generalSettings.SetMapiAccess

                Case TORRADORCommon.DomainObjects.UIOptionsSet.Use_Source_Setting
                    ' A 5.5 source cannot supply a per-user MAPI flag, so the copy is reported and
                    ' skipped.
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V55 Then
                        'NOT SUPPORTED
                        StatusEvent(Selection, "Exchange 5.5 does not support per-user MAPI access.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    Else

                        ' Failures in this inner Try are reported as status messages only.
                        Try
                            'IS PROTOCOLSETTINGS POPULATED IN SOURCE?
                            If Ellerix.CommonClasses.LDAP.Common.PropExists(sde, "protocolSettings") Then

                                Dim psettings() As String = Ellerix.CommonClasses.LDAP.Common.GetStringArray(sde, "protocolSettings")
                                ' A fresh list of the target's current entries is built here,
                                ' independent of the lists from the IMAP4 and POP3 blocks.
                                Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))

                                'IS MAPI CONFIGURED ON SOURCE?
                                Dim MAPIEnabled As Boolean = False
                                Dim SourceMAPIFound As Boolean = False
                                Dim TargetMAPIFound As Boolean = False

                                ' Only the first source entry beginning with "MAPI" is read.
                                For i = 0 To psettings.Length - 1
                                    If psettings(i).StartsWith("MAPI") Then
                                        StatusEvent(Selection, "Source object's MAPI settings are: " & psettings(i), True, 200, Nothing)
                                        Dim Props() As String = psettings(i).Split("§")
                                        ' Example: "MAPI§1§..." or "MAPI§§..." count as enabled,
                                        ' and "MAPI§0§..." as disabled.
                                        If String.IsNullOrEmpty(Props(1)) OrElse Props(1) = "1" Then  'FIELD IS blank because server protocol initial settings
                                            MAPIEnabled = True
                                        End If
                                        SourceMAPIFound = True
                                        Exit For
                                    End If
                                Next i
                                If Not SourceMAPIFound Then
                                    StatusEvent(Selection, "Source object does not have MAPI feature settings configured...nothing to copy.", True, 200, Nothing)
                                    ' With no MAPI entry on the source, the target is not changed.
                                    Exit Try
                                End If

                                For z As Integer = 0 To tpsettings.Count - 1
                                    If tpsettings(z).StartsWith("MAPI") Then
                                        TargetMAPIFound = True
                                        Dim Props() As String
                                        Props = tpsettings(z).Split("§")
                                        ' MAPI entries are widened to 9 fields (indexes 0 to 8).
                                        ' Example: "MAPI§1" becomes "MAPI§1" followed by seven
                                        ' more empty §-separated fields.
                                        If Props.Length < 9 Then
                                            Dim New_Props(8) As String
                                            Array.Copy(Props, New_Props, Props.Length)
                                            Props = New_Props
                                        End If
                                        If MAPIEnabled = True Then
                                            Props(1) = "1"
                                        Else
                                            Props(1) = "0"
                                        End If
                                        ' The rebuilt entry replaces the original in place and
                                        ' keeps its position in the list.
                                        tpsettings(z) = String.Join("§", Props)
                                        Exit For
                                    End If
                                Next

                                'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                                If Not TargetMAPIFound Then
                                    ' The appended 9-field entry carries only the name and flag.
                                    ' Example: "MAPI§0§§§§§§§" when the source had MAPI disabled.
                                    Dim Props(8) As String
                                    Props(0) = "MAPI" '2005 or greater
                                    If MAPIEnabled = True Then
                                        Props(1) = "1"
                                    Else
                                        Props(1) = "0"
                                    End If
                                    tpsettings.Add(String.Join("§", Props))
                                End If

                                'VALUES CONFIGURED, SET THE VALUE

                                Try
                                    ' Always true here, because the MAPI entry was either edited
                                    ' or appended.
                                    If tpsettings.Count > 0 Then
                                        ' Replaces every value of protocolSettings on the target
                                        ' with the edited list.
                                        Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                                        StatusEvent(Selection, "Copied MAPI Access setting from source object.", True, 200, Nothing)
                                    End If
                                Catch ex As Exception
                                    StatusEvent(Selection, "Failed to copy the MAPI Access setting from the source object. ERROR:" & ex.Message, True, 200, Nothing)
                                End Try

                            Else
                                ' Reached when the source has no protocolSettings at all. The
                                ' target's MAPI entry is left untouched, and the message text
                                ' refers to Outlook Anywhere.
                                StatusEvent(Selection, "Source object does not contain a value for Outlook Anywhere...nothing to copy.", True, 200, Nothing)
                            End If
                        Catch ex As Exception
                            ' Any error while reading the source or editing the list is reported
                            ' here and is not added to failedSettings.
                            StatusEvent(Selection, "Failed to copy the MAPI Access setting from the source object. ERROR:" & ex.Message, True, 200, Nothing)
                        End Try
                    End If


                Case TORRADORCommon.DomainObjects.UIOptionsSet.Disable_on_target
                    ' Disable builds its list from the target only; the source is never consulted.
                    Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                    Dim TargetMAPIFound As Boolean = False
                    For z As Integer = 0 To tpsettings.Count - 1
                        If tpsettings(z).StartsWith("MAPI") Then
                            TargetMAPIFound = True
                            Dim Props() As String
                            Props = tpsettings(z).Split("§")
                            ' Sets only field 1 and does not pad the entry, so field 5 and any
                            ' other fields keep their existing text.
                            Props(1) = "0"
                            tpsettings(z) = String.Join("§", Props)
                            Exit For
                        End If
                    Next
                    'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                    If Not TargetMAPIFound Then
                        Dim Props(8) As String
                        Props(0) = "MAPI" '2005 or greater
                        Props(1) = "0"
                        ' The appended entry is "MAPI§0" followed by seven empty fields.
                        tpsettings.Add(String.Join("§", Props))
                    End If

                    'CONFIGURED, SET THE VALUE
                    Try
                        If tpsettings.Count > 0 Then
                            ' The whole attribute is rewritten; a failure is reported as a status
                            ' message only.
                            Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                            StatusEvent(Selection, "Disabled MAPI Access on target object.", True, 200, Nothing)
                        End If
                    Catch ex As Exception
                        StatusEvent(Selection, "Failed to disable MAPI Access on the target object. ERROR:" & ex.Message, True, 200, Nothing)
                    End Try

                ' Neither reads nor writes; only reports.
                Case TORRADORCommon.DomainObjects.UIOptionsSet.Leave_target_as_it_is
                    'DO NOTHING
                    StatusEvent(Selection, "MAPI Access settings on target object will be left as-is.", True, 200, Nothing)

                Case TORRADORCommon.DomainObjects.UIOptionsSet.Enable_on_target
                    ' Enable sets field 1 of the first target MAPI entry to "1", or appends an
                    ' enabled 9-field entry.
                    Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                    Dim TargetMAPIFound As Boolean = False
                    For z As Integer = 0 To tpsettings.Count - 1
                        If tpsettings(z).StartsWith("MAPI") Then
                            TargetMAPIFound = True
                            Dim Props() As String
                            Props = tpsettings(z).Split("§")
                            ' Example: "MAPI§0§§§§1§§§" becomes "MAPI§1§§§§1§§§", and the field-5
                            ' value is kept.
                            Props(1) = "1"
                            tpsettings(z) = String.Join("§", Props)
                            Exit For
                        End If
                    Next
                    'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                    If Not TargetMAPIFound Then
                        Dim Props(8) As String
                        Props(0) = "MAPI" '2005 or greater
                        Props(1) = "1"
                        ' The new entry is "MAPI§1" followed by seven empty fields, so its field 5
                        ' is empty.
                        tpsettings.Add(String.Join("§", Props))
                    End If

                    'CONFIGURED, SET THE VALUE
                    Try
                        If tpsettings.Count > 0 Then
                            ' The write failure path is status-only, as in the other enable
                            ' branches.
                            Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                            StatusEvent(Selection, "Enabled MAPI Access on target object.", True, 200, Nothing)
                        End If
                    Catch ex As Exception
                        StatusEvent(Selection, "Failed to enable MAPI Access on the target object. ERROR:" & ex.Message, True, 200, Nothing)
                    End Try

            End Select

            '************** OUTLOOK ANYWHERE PER USER SETTING ************** 
            Select Case generalSettings.SetOutlookAnywhere
                ' Outlook Anywhere shares the MAPI entry with the MAPI block but uses field 5 as
                ' its flag. This block re-reads the target list instead of reusing the list the
                ' MAPI block wrote.
                Case TORRADORCommon.DomainObjects.UIOptionsSet.Use_Source_Setting
                    ' The copy is skipped when the source is 5.5 or 2000, or when the target is
                    ' 2000. Each case gets its own status message and the target is not changed.
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V55 Then
                        'NOT SUPPORTED
                        StatusEvent(Selection, "Exchange 5.5 does not support RPC over HTTPs.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    ElseIf _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V2000 Then
                        'SOURCE 2000 NOT SUPPORTED
                        StatusEvent(Selection, "The source Exchange 2000 environment does not support RPC over HTTPs.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    ElseIf _MigrationPackage.MigrationType.TargetExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V2000 Then
                        'NOT SUPPORTED
                        StatusEvent(Selection, "Exchange 2000 does not support RPC over HTTPs.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    Else
                        ' Unlike the IMAP4, POP3 and MAPI copy paths, a failure in this inner Try
                        ' is added to failedSettings under "Outlook Anywhere", wrapped with
                        ' CouldNotSetProp.
                        Try
                            'IS PROTOCOLSETTINGS POPULATED IN SOURCE?
                            If Ellerix.CommonClasses.LDAP.Common.PropExists(sde, "protocolSettings") Then

                                Dim psettings() As String = Ellerix.CommonClasses.LDAP.Common.GetStringArray(sde, "protocolSettings")
                                ' The target's current entries are copied into a list, which fails
                                ' if the target returns Nothing.
                                Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                                'IS OutlookAnywhere CONFIGURED ON SOURCE?
                                Dim OAEnabled As Boolean = False
                                ' The names say MAPI because the Outlook Anywhere flag lives
                                ' inside the MAPI entry.
                                Dim SourceMAPIFound As Boolean = False
                                Dim TargetMAPIFound As Boolean = False


                                ' Only the first source entry beginning with "MAPI" is used.
                                For i = 0 To psettings.Length - 1
                                    If psettings(i).StartsWith("MAPI") Then
                                        StatusEvent(Selection, "Source object's MAPI (OA) settings are: " & psettings(i), True, 200, Nothing)
                                        Dim Props() As String = psettings(i).Split("§")
                                        ' Field 5 is only consulted when the entry has more than
                                        ' five fields. Example: "MAPI§1§§§§" has six fields with
                                        ' an empty field 5 and counts as enabled, while "MAPI§1"
                                        ' has only two fields and leaves OAEnabled False, so the
                                        ' target gets "0".
                                        If Props.Length > 5 Then
                                            If String.IsNullOrEmpty(Props(5)) OrElse Props(5) = "1" Then  'FIELD IS blank because server 2003? may not have this field
                                                OAEnabled = True
                                            End If
                                        End If

                                        ' SourceMAPIFound is set even when the entry is too short
                                        ' to hold field 5, so the copy still goes ahead and writes
                                        ' a disabled flag.
                                        SourceMAPIFound = True
                                        Exit For
                                    End If
                                Next i
                                If Not SourceMAPIFound Then
                                    StatusEvent(Selection, "Source object does not have any Outlook Anywhere settings configured...nothing to copy.", True, 200, Nothing)
                                    ' A source without any MAPI entry leaves the target untouched.
                                    Exit Try
                                End If

                                For z As Integer = 0 To tpsettings.Count - 1
                                    If tpsettings(z).StartsWith("MAPI") Then
                                        TargetMAPIFound = True
                                        Dim Props() As String
                                        Props = tpsettings(z).Split("§")
                                        ' Padding to 9 fields guarantees that index 5 exists
                                        ' before it is written. Example: "MAPI§1" becomes nine
                                        ' fields with field 1 still "1" and fields 2 to 8 empty.
                                        If Props.Length < 9 Then
                                            Dim New_Props(8) As String
                                            Array.Copy(Props, New_Props, Props.Length)
                                            Props = New_Props
                                        End If
                                        If OAEnabled = True Then
                                            Props(5) = "1"
                                        Else
                                            Props(5) = "0"
                                        End If
                                        ' Only field 5 is changed, so the MAPI access flag in
                                        ' field 1 keeps whatever the MAPI block or the directory
                                        ' left there.
                                        tpsettings(z) = String.Join("§", Props)
                                        Exit For
                                    End If
                                Next

                                'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                                If Not TargetMAPIFound Then
                                    ' With no MAPI entry on the target, a 9-field one is created
                                    ' with only field 5 set, and field 1 is left empty. Example:
                                    ' "MAPI§§§§§1§§§" when Outlook Anywhere is enabled.
                                    Dim Props(8) As String
                                    Props(0) = "MAPI" '2005 or greater
                                    If OAEnabled = True Then
                                        Props(5) = "1"
                                    Else
                                        Props(5) = "0"
                                    End If
                                    tpsettings.Add(String.Join("§", Props))
                                End If

                                'VALUES CONFIGURED, SET THE VALUE

                                Try
                                    ' Always true here because the MAPI entry was either edited or
                                    ' appended.
                                    If tpsettings.Count > 0 Then
                                        ' Rewrites the whole protocolSettings attribute on the
                                        ' target with the list.
                                        Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                                        StatusEvent(Selection, "Copied Outlook Anywhere setting from source object.", True, 200, Nothing)
                                    End If
                                Catch ex As Exception
                                    ' A failed write is reported only through StatusEvent; the
                                    ' failedSettings entry belongs solely to the outer catch of
                                    ' this inner Try.
                                    StatusEvent(Selection, "Failed to copy the Outlook Anywhere setting from the source object. ERROR:" & ex.Message, True, 200, Nothing)
                                End Try

                            Else
                                ' The source has no protocolSettings, so Outlook Anywhere is not
                                ' changed on the target.
                                StatusEvent(Selection, "Source object does not contain a value for Outlook Anywhere...nothing to copy.", True, 200, Nothing)
                            End If
                        Catch ex As Exception
                            ' Hashtable.Add throws ArgumentException if "Outlook Anywhere" is
                            ' already a key. That would leave this catch and be caught by the
                            ' outer catch of the feature section.
                            failedSettings.Add("Outlook Anywhere", New Exception(CouldNotSetProp, ex))
                        End Try

                    End If


                Case TORRADORCommon.DomainObjects.UIOptionsSet.Enable_on_target
                    ' Only a 2000 target is refused. The source version does not matter for
                    ' Enable, because the source is never read.
                    If _MigrationPackage.MigrationType.TargetExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V2000 Then
                        'NOT SUPPORTED
                        StatusEvent(Selection, "Cannot enable Outlook Anywhere on target object.  Exchange 2000 does not support this feature.", True, 200, Nothing)
                    Else
                        Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                        Dim TargetMAPIFound As Boolean = False
                        For z As Integer = 0 To tpsettings.Count - 1
                            If tpsettings(z).StartsWith("MAPI") Then
                                TargetMAPIFound = True
                                Dim Props() As String
                                Props = tpsettings(z).Split("§")
                                ' The entry is not padded first, so a target MAPI entry with fewer
                                ' than six fields raises an index error here, and only the outer
                                ' Try catches it.
                                Props(5) = "1"
                                tpsettings(z) = String.Join("§", Props)
                                Exit For
                            End If
                        Next
                        'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                        If Not TargetMAPIFound Then
                            Dim Props(8) As String
                            Props(0) = "MAPI" '2005 or greater
                            Props(5) = "1"
                            ' The new entry is "MAPI§§§§§1§§§", with field 1 left empty.
                            tpsettings.Add(String.Join("§", Props))
                        End If
                        'CONFIGURED, SET THE VALUE
                        Try
                            If tpsettings.Count > 0 Then
                                ' Writes the full list back; a failure is reported only as a
                                ' status message.
                                Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                                StatusEvent(Selection, "Enabled Outlook Anywhere on target object.", True, 200, Nothing)
                            End If
                        Catch ex As Exception
                            StatusEvent(Selection, "Failed to enable Outlook Anywhere on the target object. ERROR:" & ex.Message, True, 200, Nothing)
                        End Try
                    End If


                ' No read and no write; only a status message.
                Case TORRADORCommon.DomainObjects.UIOptionsSet.Leave_target_as_it_is
                    'DO NOTHING
                    StatusEvent(Selection, "Outlook Anywhere settings on target object will be left as-is.", True, 200, Nothing)

                Case TORRADORCommon.DomainObjects.UIOptionsSet.Disable_on_target
                    ' Disable refuses only a 2000 target; the message text reuses the enable
                    ' wording.
                    If _MigrationPackage.MigrationType.TargetExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V2000 Then
                        'NOT SUPPORTED
                        StatusEvent(Selection, "Cannot enable Outlook Anywhere on target object.  Exchange 2000 does not support this feature.", True, 200, Nothing)
                    Else
                        Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                        Dim TargetMAPIFound As Boolean = False
                        For z As Integer = 0 To tpsettings.Count - 1
                            If tpsettings(z).StartsWith("MAPI") Then
                                TargetMAPIFound = True
                                Dim Props() As String
                                Props = tpsettings(z).Split("§")
                                ' Clears only field 5; as in Enable, the entry must already have
                                ' at least six fields.
                                Props(5) = "0"
                                tpsettings(z) = String.Join("§", Props)
                                Exit For
                            End If
                        Next
                        'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                        If Not TargetMAPIFound Then
                            Dim Props(8) As String
                            Props(0) = "MAPI" '2005 or greater
                            ' The new entry is "MAPI§§§§§0§§§".
                            Props(5) = "0"
                            tpsettings.Add(String.Join("§", Props))
                        End If
                        'CONFIGURED, SET THE VALUE
                        Try
                            If tpsettings.Count > 0 Then
                                ' Rewrites the whole attribute; a failure is status-only.
                                Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                                StatusEvent(Selection, "Disabled Outlook Anywhere on target object.", True, 200, Nothing)
                            End If
                        Catch ex As Exception
                            StatusEvent(Selection, "Failed to disable Outlook Anywhere on the target object. ERROR:" & ex.Message, True, 200, Nothing)
                        End Try
                    End If

            End Select

            '************** EAS PER USER SETTING ************** 
            'a dword value of 4 means ActiveSync enabled.
            'a dword value of any other value does not impact the ActiveSync setting.
            Select Case generalSettings.SetEASAccess
                ' ActiveSync is a bit flag in msExchOmaAdminWirelessEnable, not a protocolSettings
                ' entry, so these branches never touch protocolSettings.
                Case TORRADORCommon.DomainObjects.UIOptionsSet.Use_Source_Setting
                    ' A 5.5 or 2000 source and a 2000 target each skip the copy with their own
                    ' message.
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V55 Then
                        'EXCHANGE 5.5 DOES NOT HAVE THIS FEATURE
                        StatusEvent(Selection, "Exchange 5.5 does not support ActiveSync.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    ElseIf _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V2000 Then
                        'SOURCE 2000 NOT SUPPORTED
                        StatusEvent(Selection, "The source Exchange 2000 environment does not support ActiveSync.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    ElseIf _MigrationPackage.MigrationType.TargetExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V2000 Then
                        'EXCHANGE 2000 DOES NOT HAVE THIS FEATURE
                        StatusEvent(Selection, "Exchange 2000 does not support ActiveSync.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    Else
                        ' A failure here is added to failedSettings under "ActiveSync", wrapped in
                        ' a CouldNotSetProp exception.
                        Try
                            'IS msExchOmaAdminWirelessEnable POPULATED IN SOURCE?
                            If Ellerix.CommonClasses.LDAP.Common.PropExists(sde, "msExchOmaAdminWirelessEnable") Then
                                'SET THE VALUE ON TARGET
                                Ellerix.CommonClasses.LDAP.Common.SetProp(de, "msExchOmaAdminWirelessEnable", Ellerix.CommonClasses.LDAP.Common.GetInt32Prop(sde, "msExchOmaAdminWirelessEnable"), True)
                                ' The whole integer is copied from the source, so every bit of the
                                ' source value replaces the target's, not just bit 4.
                                StatusEvent(Selection, "Copied ActiveSync setting from source object.", True, 200, Nothing)
                            Else
                                ' The source value is absent, so the target keeps its current
                                ' value.
                                StatusEvent(Selection, "Source object does not contain a value for ActiveSync...nothing to copy.", True, 200, Nothing)
                            End If
                        Catch ex As Exception
                            ' Add throws if "ActiveSync" is already a key; the outer catch would
                            ' then receive that exception.
                            failedSettings.Add("ActiveSync", New Exception(CouldNotSetProp, ex))
                        End Try
                    End If

                ' Disable refuses only a 2000 target; other target versions go on to clear the
                ' bit.
                Case TORRADORCommon.DomainObjects.UIOptionsSet.Disable_on_target
                    'SET THE DWORD VALUE OF 4 TO 0 IF IT EXISTS
                    'Ignore all other values
                    If _MigrationPackage.MigrationType.TargetExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V2000 Then
                        'NOT SUPPORTED
                        StatusEvent(Selection, "Cannot enable ActiveSync on target object.  Exchange 2000 does not support this feature.", True, 200, Nothing)
                    Else
                        ' Worked example: a current value of 7 becomes 3 after the mask, while 3
                        ' stays 3. Only the ActiveSync bit changes.
                        Dim dwValue As Integer
                        'get the current value from target
                        dwValue = Ellerix.CommonClasses.LDAP.Common.GetInt32Prop(de, "msExchOmaAdminWirelessEnable")
                        'Turn off the bit
                        dwValue = dwValue And Not 4
                        ' A write failure is reported by status message only; a failed read above
                        ' is not inside this Try and falls to the outer catch.
                        Try
                            Ellerix.CommonClasses.LDAP.Common.SetProp(de, "msExchOmaAdminWirelessEnable", dwValue, True)
                            StatusEvent(Selection, "Disabled ActiveSync on target object.", True, 200, Nothing)
                        Catch ex As Exception
                            ' The message names the attribute so the status log shows where the
                            ' write failed.
                            StatusEvent(Selection, "Cannot disable ActiveSync on the target object. Failed to set the value on msExchOmaAdminWirelessEnable. ERROR: " & ex.Message, True, 200, Nothing)
                        End Try
                    End If

                ' Neither reads nor writes msExchOmaAdminWirelessEnable; only reports.
                Case TORRADORCommon.DomainObjects.UIOptionsSet.Leave_target_as_it_is
                    'DO NOTHING
                    StatusEvent(Selection, "ActiveSync settings on target object will be left as-is.", True, 200, Nothing)

                ' Enable turns on only the bit valued 4 and keeps every other bit of the target's
                ' value.
                Case TORRADORCommon.DomainObjects.UIOptionsSet.Enable_on_target
                    'SET THE DWORD VALUE OF 4 ON IN THE VALUE
                    'Ignore all other values
                    If _MigrationPackage.MigrationType.TargetExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V2000 Then
                        'NOT SUPPORTED
                        StatusEvent(Selection, "Cannot enable ActiveSync on target object.  Exchange 2000 does not support this feature.", True, 200, Nothing)
                    Else
                        ' Worked example: a current value of 3 becomes 7, and a value already
                        ' holding the bit, such as 7, stays 7.
                        Dim dwValue As Integer
                        'get the current value from target
                        dwValue = Ellerix.CommonClasses.LDAP.Common.GetInt32Prop(de, "msExchOmaAdminWirelessEnable")
                        'Turn on the bit
                        dwValue = dwValue Or 4
                        ' As in Disable, only the write is guarded here; a failed read reaches the
                        ' outer catch.
                        Try
                            Ellerix.CommonClasses.LDAP.Common.SetProp(de, "msExchOmaAdminWirelessEnable", dwValue, True)
                            StatusEvent(Selection, "Enabled ActiveSync on target object.", True, 200, Nothing)
                        Catch ex As Exception
                            ' A failed write is reported as a status message and is not added to
                            ' failedSettings.
                            StatusEvent(Selection, "Cannot enable ActiveSync on the target object. Failed to set the value on msExchOmaAdminWirelessEnable. ERROR: " & ex.Message, True, 200, Nothing)
                        End Try
                    End If

            End Select

            '************** OWA PER USER SETTING ************** 
            Select Case generalSettings.SetOWAAccess
                ' OWA is controlled by two protocolSettings entries: an "HTTP" entry (9 fields,
                ' flag in field 1, with field 2 also set) and an "OWA" entry (2 fields, flag in
                ' field 1).
                Case TORRADORCommon.DomainObjects.UIOptionsSet.Use_Source_Setting
                    ' Only a 5.5 source is refused here. A 2000 source or target still goes
                    ' through the copy.
                    If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.V55 Then
                        'NOT SUPPORTED
                        StatusEvent(Selection, "Exchange 5.5 does not support Outlook Web Access.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    Else
                        ' Failures inside this inner Try are added to failedSettings under the
                        ' "Outlook Anywhere" key, not under an OWA key.
                        Try
                            'IS PROTOCOLSETTINGS POPULATED IN SOURCE?
                            If Ellerix.CommonClasses.LDAP.Common.PropExists(sde, "protocolSettings") Then

                                Dim psettings() As String = Ellerix.CommonClasses.LDAP.Common.GetStringArray(sde, "protocolSettings")
                                ' The target list is rebuilt from the directory once more,
                                ' independently of the earlier blocks' lists.
                                Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                                'IS OWA AND HTTP CONFIGURED ON SOURCE?
                                Dim OWAEnabled As Boolean = False

                                ' HTTP and OWA each get an enabled flag and a found flag, because
                                ' the two entries are read and written separately.
                                Dim HTTPEnabled As Boolean = False
                                Dim SourceOWA As Boolean = False
                                Dim SourceHTTPFound As Boolean = False
                                Dim TargetOWAFound As Boolean = False
                                Dim TargetHTTPFound As Boolean = False

                                ' This loop has no Exit For, so every HTTP and OWA entry on the
                                ' source is examined. If the source has several, the last one
                                ' whose flag is blank or "1" leaves the value True; a later "0"
                                ' cannot reset it.
                                For i = 0 To psettings.Length - 1
                                    If psettings(i).StartsWith("OWA") Then
                                        StatusEvent(Selection, "Source object's OWA Access feature is:  " & psettings(i), True, 200, Nothing)
                                        Dim Props() As String = psettings(i).Split("§")
                                        ' Example: "OWA§0" keeps OWAEnabled False, while "OWA§1"
                                        ' or "OWA§" set it True.
                                        If String.IsNullOrEmpty(Props(1)) OrElse Props(1) = "1" Then  'FIELD IS blank because server protocol initial settings
                                            OWAEnabled = True
                                        End If
                                        ' SourceOWA records that an OWA entry exists whatever its
                                        ' flag is, so that the defaulting below applies only when
                                        ' the entry is missing.
                                        SourceOWA = True
                                    ElseIf psettings(i).StartsWith("HTTP") Then
                                        ' The "HTTP" prefix is tested only when the entry does not
                                        ' start with "OWA", so each entry is counted once.
                                        StatusEvent(Selection, "Source object's HTTP Access feature is:  " & psettings(i), True, 200, Nothing)
                                        Dim Props() As String = psettings(i).Split("§")
                                        If String.IsNullOrEmpty(Props(1)) OrElse Props(1) = "1" Then  'FIELD IS blank because server protocol initial settings
                                            HTTPEnabled = True
                                        End If
                                        SourceHTTPFound = True
                                    End If
                                Next
                                ' Missing entries are treated as enabled. Example: a source with
                                ' an OWA entry "OWA§0" but no HTTP entry ends with HTTPEnabled
                                ' True and OWAEnabled False.
                                If Not SourceHTTPFound Then
                                    HTTPEnabled = True
                                End If
                                ' Likewise a missing source OWA entry is treated as enabled, the
                                ' opposite of the IMAP4, POP3 and MAPI copy paths, which leave the
                                ' target untouched when the source entry is absent.
                                If Not SourceOWA Then
                                    OWAEnabled = True
                                End If

                                ' Again there is no Exit For, so every HTTP and OWA entry on the
                                ' target is rewritten, not just the first.
                                For z As Integer = 0 To tpsettings.Count - 1
                                    If tpsettings(z).StartsWith("HTTP") Then
                                        TargetHTTPFound = True
                                        Dim Props() As String
                                        Props = tpsettings(z).Split("§")
                                        ' HTTP entries are widened to 9 fields before fields 1 and
                                        ' 2 are written. Example: "HTTP§0" becomes nine fields,
                                        ' and with HTTPEnabled True it is rejoined as "HTTP§1§1"
                                        ' followed by six empty fields.
                                        If Props.Length < 9 Then
                                            Dim New_Props(8) As String
                                            Array.Copy(Props, New_Props, Props.Length)
                                            Props = New_Props
                                        End If
                                        If HTTPEnabled = True Then
                                            Props(1) = "1"
                                            ' Field 2 is set to "1" in both outcomes, so only
                                            ' field 1 carries the copied on/off state.
                                            Props(2) = "1"
                                        Else
                                            Props(1) = "0"
                                            Props(2) = "1"
                                        End If
                                        tpsettings(z) = String.Join("§", Props)
                                    ElseIf tpsettings(z).StartsWith("OWA") Then
                                        TargetOWAFound = True
                                        Dim Props() As String
                                        Props = tpsettings(z).Split("§")
                                        If OWAEnabled = True Then
                                            Props(1) = "1"
                                        Else
                                            Props(1) = "0"
                                        End If
                                        tpsettings(z) = String.Join("§", Props)
                                    End If
                                Next

                                'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                                If Not TargetHTTPFound Then
                                    ' With no HTTP entry on the target, a 9-field one is appended.
                                    ' Example: "HTTP§1§1§§§§§§" when HTTPEnabled is True, or
                                    ' "HTTP§0§1§§§§§§" when it is False.
                                    Dim Props(8) As String
                                    Props(0) = "HTTP" '2005 or greater
                                    If HTTPEnabled = True Then
                                        Props(1) = "1"
                                        Props(2) = "1"
                                    Else
                                        Props(1) = "0"
                                        Props(2) = "1"
                                    End If
                                    tpsettings.Add(String.Join("§", Props))
                                End If
                                If Not TargetOWAFound Then
                                    ' A missing OWA entry is created with just two fields.
                                    ' Example: "OWA§1" or "OWA§0".
                                    Dim Props(1) As String
                                    Props(0) = "OWA" '2005 or greater
                                    If OWAEnabled = True Then
                                        Props(1) = "1"
                                    Else
                                        Props(1) = "0"
                                    End If
                                    tpsettings.Add(String.Join("§", Props))
                                End If

                                'VALUES CONFIGURED, SET THE VALUE

                                Try
                                    ' Always true here, because at least the HTTP and OWA entries
                                    ' were found or appended.
                                    If tpsettings.Count > 0 Then
                                        ' One write replaces the whole attribute, so the HTTP and
                                        ' OWA changes land together or not at all.
                                        Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                                        StatusEvent(Selection, "Copied Outlook Web Access setting from source object.", True, 200, Nothing)
                                    End If
                                Catch ex As Exception
                                    ' A failed write is reported as a status message only, even
                                    ' though other failures in this inner Try are recorded in
                                    ' failedSettings.
                                    StatusEvent(Selection, "Failed to copy the Outlook Web Access setting from the source object. ERROR:" & ex.Message, True, 200, Nothing)
                                End Try

                            Else
                                ' The source has no protocolSettings, so neither entry on the
                                ' target is changed.
                                StatusEvent(Selection, "Source object does not contain a value for Outlook Web Access...nothing to copy.", True, 200, Nothing)
                            End If
                        Catch ex As Exception
                            ' Uses the same "Outlook Anywhere" key as the Outlook Anywhere copy.
                            ' If that key is already present, Add throws ArgumentException, which
                            ' leaves this catch and reaches the outer catch.
                            failedSettings.Add("Outlook Anywhere", New Exception(CouldNotSetProp, ex))
                        End Try
                    End If


                Case TORRADORCommon.DomainObjects.UIOptionsSet.Disable_on_target
                    ' Disable reads only the target and switches off every HTTP and OWA entry on
                    ' it.
                    Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                    Dim TargetHTTPFound As Boolean = False
                    Dim TargetOWAFound As Boolean = False
                    For z As Integer = 0 To tpsettings.Count - 1
                        If tpsettings(z).StartsWith("HTTP") Then
                            TargetHTTPFound = True
                            Dim Props() As String
                            Props = tpsettings(z).Split("§")
                            ' Only field 1 is set; field 2 and the rest of an existing HTTP entry
                            ' are kept, and the entry is not padded.
                            Props(1) = "0"
                            tpsettings(z) = String.Join("§", Props)
                        ElseIf tpsettings(z).StartsWith("OWA") Then
                            TargetOWAFound = True
                            Dim Props() As String
                            Props = tpsettings(z).Split("§")
                            ' An existing OWA entry must already have a second field, or this
                            ' assignment throws and the outer catch handles it.
                            Props(1) = "0"
                            tpsettings(z) = String.Join("§", Props)
                        End If
                    Next
                    'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                    If Not TargetHTTPFound Then
                        ' A missing HTTP entry is created as "HTTP§0§1§§§§§§", with field 2 set to
                        ' "1" as in the copy path.
                        Dim Props(8) As String
                        Props(0) = "HTTP" '2005 or greater
                        Props(1) = "0"
                        Props(2) = "1"
                        tpsettings.Add(String.Join("§", Props))
                    End If
                    If Not TargetOWAFound Then
                        ' A missing OWA entry is appended as "OWA§0".
                        Dim Props(1) As String
                        Props(0) = "OWA" '2005 or greater
                        Props(1) = "0"

                        tpsettings.Add(String.Join("§", Props))
                    End If
                    'CONFIGURED, SET THE VALUE
                    Try
                        If tpsettings.Count > 0 Then
                            ' Both entries are written in one call that replaces the whole
                            ' attribute; a failure is reported as a status message only.
                            Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                            StatusEvent(Selection, "Disabled Outlook Web Access on target object.", True, 200, Nothing)
                        End If
                    Catch ex As Exception
                        StatusEvent(Selection, "Failed to disable Outlook Web Access on the target object. ERROR:" & ex.Message, True, 200, Nothing)
                    End Try

                ' No read and no write; only reports.
                Case TORRADORCommon.DomainObjects.UIOptionsSet.Leave_target_as_it_is
                    'DO NOTHING
                    StatusEvent(Selection, "Outlook Web Access settings on target object will be left as-is.", True, 200, Nothing)

                Case TORRADORCommon.DomainObjects.UIOptionsSet.Enable_on_target
                    ' Enable switches on every HTTP and OWA entry already on the target and
                    ' appends whichever of the two is missing.
                    Dim tpsettings As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(de, "protocolSettings"))
                    Dim TargetHTTPFound As Boolean = False
                    Dim TargetOWAFound As Boolean = False
                    For z As Integer = 0 To tpsettings.Count - 1
                        If tpsettings(z).StartsWith("HTTP") Then
                            TargetHTTPFound = True
                            Dim Props() As String
                            Props = tpsettings(z).Split("§")
                            ' Example: "HTTP§0§0§x" becomes "HTTP§1§0§x"; field 2 is left as it
                            ' was because only newly created entries get field 2 = "1".
                            Props(1) = "1"
                            tpsettings(z) = String.Join("§", Props)
                        ElseIf tpsettings(z).StartsWith("OWA") Then
                            TargetOWAFound = True
                            Dim Props() As String
                            Props = tpsettings(z).Split("§")
                            Props(1) = "1"
                            tpsettings(z) = String.Join("§", Props)
                        End If
                    Next
                    'NOW ADD PROTOCOL SETTINGS IF NOT FOUND
                    If Not TargetHTTPFound Then
                        ' A new HTTP entry is "HTTP§1§1§§§§§§".
                        Dim Props(8) As String
                        Props(0) = "HTTP" '2005 or greater
                        Props(1) = "1"
                        Props(2) = "1"
                        tpsettings.Add(String.Join("§", Props))
                    End If
                    If Not TargetOWAFound Then
                        ' A new OWA entry is the two-field "OWA§1".
                        Dim Props(1) As String
                        Props(0) = "OWA" '2005 or greater
                        Props(1) = "1"

                        tpsettings.Add(String.Join("§", Props))
                    End If
                    'CONFIGURED, SET THE VALUE
                    Try
                        If tpsettings.Count > 0 Then
                            ' Both changes go in one write of the whole list; on failure only a
                            ' status message is sent.
                            Ellerix.CommonClasses.LDAP.Common.SetProp(de, "protocolSettings", tpsettings.ToArray, True)
                            StatusEvent(Selection, "Enabled Outlook Web Access on target object.", True, 200, Nothing)
                        End If
                    Catch ex As Exception
                        StatusEvent(Selection, "Failed to enable Outlook Web Access on the target object. ERROR:" & ex.Message, True, 200, Nothing)
                    End Try
            End Select


        Catch ex As Exception
            ' Every exception that escapes the six feature blocks ends up here, whichever feature
            ' raised it. The remaining feature blocks are skipped for that selection.
            _Exceptions.Add(ex)
            ' This uses Add rather than the indexer. If a failedSettings key equal to
            ' STR_OutlookWebAccess were already present, Add would throw from inside this catch
            ' with no enclosing Try, so the exception would leave DoExchangeSettings.
            failedSettings.Add(STR_OutlookWebAccess, ex)
        End Try

        ' Drops only the local reference; the package's GeneralSettings object is not affected.
        generalSettings = Nothing

        ' Every section records its failures either in this table or through StatusEvent only, so
        ' the caller sees only the failures that were recorded here.
        Return failedSettings

    End Function

#End Region

End Class

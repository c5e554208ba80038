' Names, registry paths, counter names, message texts and state enums shared by every program of the suite.
Public Module EnumAndConstant

    ''' <summary>
    ''' CompnayName returns this text as the company name whenever it is called with IsOem True, so
    ''' it also becomes the company part of both file-dialog filters below.
    ''' </summary>
    Public Const strOEMName As String = "Application"
    ''' <summary>
    ''' This version is baked into ConsoleRegPathRoot, so changing it moves every console registry
    ''' path to a different key. For example, "6.7" yields a root ending in "Mailbox Migration
    ''' Manager 6.7".
    ''' </summary>
    Public Const ApplicationDisplayVersion As String = "6.7"
    ''' <summary>
    ''' Ends with a colon and a space so that an account name can be appended directly.
    ''' </summary>
    Public Const RunAS As String = "Running as: "
    ''' <summary>
    ''' Includes the leading dot, which matches the form returned by Path.GetExtension, so the two
    ''' can be compared without adding a dot.
    ''' </summary>
    Public Const DELEGATERESOLVERINSTRUCTIONPACKAGEEXT As String = ".drpkg"
    Public Const ALTEXCHANGENAME As String = "exmapi32.dll"
    ''' <summary>
    ''' This is vbCrLf, a carriage return followed by a line feed, so text joined with it starts a
    ''' new line.
    ''' </summary>
    Public Const EvtLogSpace As String = vbCrLf
    Public Const JoinDelimiter As String = ";"
    ''' <summary>
    ''' Upper-case prefix, colon included. Prepending it to a DN gives an address of the form
    ''' "X500:" followed by that DN.
    ''' </summary>
    Public Const Str_Ucase_X500 As String = "X500:"

    ''' <summary>
    ''' Reads the "IsOem" application setting through HelperClass.ObtainAppSetting, asking for the
    ''' Boolean setting type, and converts the result with CBool. CBool turns Nothing into False and
    ''' throws InvalidCastException for a value it cannot convert. None of the name functions below
    ''' call this method. Each of them defaults IsOem to False, so a caller that wants OEM names
    ''' must pass GetOEMStatus() itself.
    ''' </summary>
    Public Function GetOEMStatus() As Boolean
        Return CBool(HelperClass.ObtainAppSetting("IsOem", HelperClass.AppSettingType.Boolean))
    End Function

    ''' <summary>
    ''' Root of the product naming: EventLogName and both performance category names are built from
    ''' this result, so changing either string renames all of them. For example,
    ''' ApplicationName(True) gives "Migration Manager" and ApplicationName() gives "Mailbox
    ''' Migration Manager".
    ''' </summary>
    Public Function ApplicationName(Optional IsOem As Boolean = False) As String
        Return If(IsOem, "Migration Manager", "Mailbox Migration Manager")
    End Function

    ''' <summary>
    ''' The name is spelled as it stands and callers use that spelling. With IsOem True it returns
    ''' strOEMName, otherwise the fixed company text.
    ''' </summary>
    Public Function CompnayName(Optional IsOem As Boolean = False) As String
        Return If(IsOem, strOEMName, "Ellerix")
    End Function

    ''' <summary>
    ''' Returns exactly ApplicationName(IsOem), so the event log name always matches the application
    ''' name for the same flag.
    ''' </summary>
    Public Function EventLogName(Optional IsOem As Boolean = False) As String
        Return ApplicationName(IsOem)
    End Function

    ''' <summary>
    ''' Appends " General" to the application name. For example, PerfCategory_General(True) gives
    ''' "Migration Manager General".
    ''' </summary>
    Public Function PerfCategory_General(Optional IsOem As Boolean = False) As String
        Return ApplicationName(IsOem) & " General"
    End Function

    ''' <summary>
    ''' Appends " Performance" to the application name. With the default flag it gives "Mailbox
    ''' Migration Manager Performance".
    ''' </summary>
    Public Function PerfCategory_Performance(Optional IsOem As Boolean = False) As String
        Return ApplicationName(IsOem) & " Performance"
    End Function

    ''' <summary>
    ''' Computed once, when the module is first used, with both name functions at their default
    ''' IsOem False. The path therefore never follows the OEM setting: it is always
    ''' "SOFTWARE\Ellerix\Mailbox Migration Manager 6.7". The fields below read this one. Module
    ''' fields initialize in declaration order, so moving a dependent field above it would
    ''' concatenate Nothing, which VB treats as an empty string. ConsoleRegPath would then become
    ''' just "\Console".
    ''' </summary>
    Public ReadOnly ConsoleRegPathRoot As String = "SOFTWARE\" & CompnayName() & "\" & ApplicationName() & " " & ApplicationDisplayVersion
    ''' <summary>
    ''' Built from ConsoleRegPathRoot, so it must stay declared after it. With the default names it
    ''' is "SOFTWARE\Ellerix\Mailbox Migration Manager 6.7\Console".
    ''' </summary>
    Public ReadOnly ConsoleRegPath As String = ConsoleRegPathRoot & "\Console"
    ''' <summary>
    ''' One level below ConsoleRegPath, ending in "\Console\Batches". It relies on the same
    ''' declaration order as the field above.
    ''' </summary>
    Public ReadOnly ConsoleRegBatchPath As String = ConsoleRegPath & "\Batches"
    Public Const ConsoleSlotReaderName As String = "MigConsole"
    ''' <summary>
    ''' In an ordinal or alphabetical sort, a name carrying this prefix sorts after names that begin
    ''' with digits or with the letters before z, which places it at the end of a sorted list.
    ''' </summary>
    Public Const BottomOfQueuePrefix As String = "zzz_"
    ''' <summary>
    ''' Environment.MachineName is read once, at module initialization, and joined after
    ''' "MigConsole/", the same text as ConsoleSlotReaderName. On a host named SRV1 the value is
    ''' "MigConsole/SRV1", and it does not change for the life of the process.
    ''' </summary>
    Public ReadOnly MigConsoleWCFSPN As String = "MigConsole/" & Environment.MachineName

    ''' <summary>
    ''' Fixed counter names. The category functions above vary with IsOem, but these strings do not.
    ''' The byte, MB and rate variants are separate names, so each unit is its own counter.
    ''' </summary>
    Public Const PerfCounter_TotalLicenses As String = "Total Licenses"
    Public Const PerfCounter_TotalScripts As String = "Total Scripts"
    Public Const PerfCounter_TotalPending As String = "Total Pending"
    Public Const PerfCounter_TotalProvisioned As String = "Total Provisioned"
    Public Const PerfCounter_TotalUsers As String = "Total Users"
    Public Const PerfCounter_TotalFailed As String = "Total Failed"
    Public Const PerfCounter_TotalThreads As String = "Total Threads"
    Public Const PerfCounter_TotalMessages As String = "Total Messages"
    Public Const PerfCounter_TotalSkipMessages As String = "Total Skipped Messages"
    Public Const PerfCounter_TotalSize As String = "Total Size"
    Public Const PerfCounter_TotalSizeBytes As String = "Total Size Bytes"
    Public Const PerfCounter_TotalSizeMB As String = "Total Size MB"
    Public Const PerfCounter_TotalSizeBytesMigrated As String = "Total Size Bytes Migrated"
    Public Const PerfCounter_TotalSizeMBMigrated As String = "Total Size MB Migrated"
    Public Const PerfCounter_PercentComplete As String = "Percent Complete"
    Public Const PerfCounter_TotalItems As String = "Total Items"
    Public Const PerfCounter_MessagesMigrated As String = "Messages Migrated"
    Public Const PerfCounter_MessagesSkipped As String = "Messages Skipped"
    Public Const PerfCounterMessagesPerSec As String = "Messages/sec"
    Public Const PerfCounterBitsPerSec As String = "Bits/sec"
    Public Const PerfCounterKBitsPerSec As String = "KBits/sec"
    Public Const PerfCounterMbitsrSec As String = "MBits/sec"
    Public Const PerfCounterGBperHr As String = "GB/hr"

    ''' <summary>
    ''' Registry value names. Where a constant's name and its text differ, only the text is what
    ''' gets read or written. For example, RegSetting_ResetPerCounter holds "RecreatePerfCounters"
    ''' and RegSetting_ExRestProps holds "ExResetProps".
    ''' </summary>
    Public Const RegSetting_PopulateRegistry As String = "PopulateRegistry"
    Public Const RegSetting_ResetPerCounter As String = "RecreatePerfCounters"
    Public Const RegSetting_MinExDataBaseDiskFreeSpaceMegaBytes As String = "MinExDataBaseDiskFreeSpaceMegaBytes"
    Public Const RegSetting_MinExDataBaseDiskFreeSpacePercentage As String = "MinExDataBaseDiskFreeSpacePercentage"
    Public Const RegSetting_DefaultExProps As String = "DefaultExProps"
    Public Const RegSetting_DefaultEx55Props As String = "DefaultEx55Props"
    Public Const RegSetting_ExRestProps As String = "ExResetProps"
    Public Const RegSetting_UseExPropsFromRegistry As String = "UseExPropsFromRegistry"
    Public Const RegSetting_UseExRestPropsFromRegistry As String = "UseExResetPropsFromRegistry"
    ''' <summary>
    ''' Fixed thresholds, in the units their names give: megabytes here and a percentage below.
    ''' </summary>
    Public Const TH_ExchSvrFreeSpaceMegaBytes As Integer = 1024
    Public Const TH_ExchSvrFreeSpacePercentage As Integer = 10

    ''' <summary>
    ''' Directory attribute names in the forms the directory uses. Prop_SubmissionContLength55 is
    ''' the hyphenated form of the same attribute name, and both forms appear paired in
    ''' Props_E55ExProps.
    ''' </summary>
    Public Const Prop_ProxyAddresses As String = "proxyAddresses"
    Public Const Prop_LegacyExchangeDN As String = "legacyExchangeDN"
    Public Const Prop_HomeMDB As String = "homeMDB"
    Public Const Prop_SubmissionContLength As String = "submissionContLength"
    Public Const Prop_SubmissionContLength55 As String = "Submission-Cont-Length"
    Public Const SobdBlCacheProp As String = "extensionAttribute15"
    ''' <summary>
    ''' One comma-separated string with no spaces, which splits on "," into 23 attribute names:
    ''' extensionAttribute1 to extensionAttribute14, then nine more. Adding a name needs only a
    ''' comma, and a space after a comma would become part of the next name.
    ''' </summary>
    Public Const Props_ExProps As String = "extensionAttribute1,extensionAttribute2,extensionAttribute3,extensionAttribute4,extensionAttribute5,extensionAttribute6,extensionAttribute7,extensionAttribute8,extensionAttribute9,extensionAttribute10,extensionAttribute11,extensionAttribute12,extensionAttribute13,extensionAttribute14,msExchHideFromAddressLists,submissionContLength,delivContLength,authOrig,unauthOrig,dLMemSubmitPerms,dLMemRejectPerms,altRecipient,deliverAndRedirect"
    ''' <summary>
    ''' Each comma-separated entry is a pair, with the hyphenated name on the left of ":" and the
    ''' attribute name on the right. For example,
    ''' "Hide-From-Address-Book:msExchHideFromAddressLists" splits into those two parts. There are
    ''' 13 pairs, and every right-hand name also appears in Props_ExProps.
    ''' </summary>
    Public Const Props_E55ExProps As String = "Extension-Attribute-1:extensionAttribute1,Extension-Attribute-2:extensionAttribute2,Extension-Attribute-3:extensionAttribute3,Extension-Attribute-4:extensionAttribute4,Extension-Attribute-5:extensionAttribute5,Extension-Attribute-6:extensionAttribute6,Extension-Attribute-7:extensionAttribute7,Extension-Attribute-8:extensionAttribute8,Extension-Attribute-9:extensionAttribute9,Extension-Attribute-10:extensionAttribute10,Hide-From-Address-Book:msExchHideFromAddressLists,Submission-Cont-Length:submissionContLength,Deliv-Cont-Length:delivContLength"
    ''' <summary>
    ''' Sixteen comma-separated attribute names. It repeats the texts of Prop_HomeMDB,
    ''' Prop_LegacyExchangeDN and Prop_ProxyAddresses as literals, so renaming one of those
    ''' constants does not change this list.
    ''' </summary>
    Public Const Props_ResetExchange As String = "homeMDB,homeMTA,msExchHomeServerName,mDBUseDefaults,msExchMailboxGuid,msExchMailboxSecurityDescriptor,msExchRecipientTypeDetails,msExchRecipientDisplayType,msExchVersion,mailNickname,legacyExchangeDN,proxyAddresses,textEncodedORAddress,targetAddress,showInAddressBook,mail"
    ''' <summary>
    ''' Sixteen comma-separated attribute names. The first nine are exactly the right-hand names of
    ''' Props_E55ContactDefaultDisplay, in the same order.
    ''' </summary>
    Public Const Props_ContactDefaultDisplay As String = "displayName,givenName,sn,initials,title,department,company,physicalDeliveryOfficeName,telephoneNumber,mobile,facsimileTelephoneNumber,streetAddress,l,st,postalCode,co"
    ''' <summary>
    ''' Same "left:right" pair format as Props_E55ExProps, with 9 pairs. For example,
    ''' "Given-Name:givenName" maps the hyphenated name to givenName.
    ''' </summary>
    Public Const Props_E55ContactDefaultDisplay As String = "cn:displayName,Given-Name:givenName,Surname:sn,Initials:initials,Title:title,Department:department,Company:company,Physical-Delivery-Office-Name:physicalDeliveryOfficeName,Telephone-Number:telephoneNumber"
    Public Const Const_MsExchangePoliciesExcludedGUID As String = "{26491CFC-9E50-4857-861B-0CB8DF22B5D7}"
    ''' <summary>
    ''' Full namespace-qualified name of the .NET PropertyValueCollection class. It equals that
    ''' type's Type.FullName, so it can be compared with a value's type name as text.
    ''' </summary>
    Public Const Const_SystemDirectoryServicesPropertyValueCollection As String = "System.DirectoryServices.PropertyValueCollection"
    Public Const DefaultPasswordCreatedAccounts As String = "P@ssw0rd-Migrated1"
    Public Const MatchUsersDataSetName As String = "MatchUsers"

    Public Const Office365JumpMailboxDisplayName As String = "Migration Jump Mailbox"
    Public Const Office365JumpMailboxUserName As String = "MigrationJumpMailbox"
    ''' <summary>
    ''' Composite format string. String.Format(Office365MailboxServiceAccountDisplayName, 3) gives
    ''' "Migration Service Account 3".
    ''' </summary>
    Public Const Office365MailboxServiceAccountDisplayName As String = "Migration Service Account {0}"
    Public Const Office365ServiceAccountGroupDisplayName As String = "Migration Service Accounts"
    Public Const Office365ServiceAccountGroupUserName As String = "MigrationServiceAccounts"
    Public Const Office365ServiceAccountWarning As String = "Used by the migration; do not delete"
    Public Const Office365LinkAttributeUserDisplay As String = "Migration Calendar Link Account"

    ''' <summary>
    ''' The messages below that contain {0} are String.Format templates with a single argument. For
    ''' example, String.Format(RecipientsAssigned, 12) gives "12 recipients assigned". Passing no
    ''' argument makes String.Format throw FormatException.
    ''' </summary>
    Public Const RecipientSelectedForMigration As String = "Recipients selected for migration: {0}"
    Public Const RecipientsAssigned As String = "{0} recipients assigned"
    Public Const MatchedRecipients As String = "Matched Recipients ({0})"
    Public Const UnmatchedRecipients As String = "Unmatched Recipients ({0})"
    Public Const ProgressBarAutoScanTotal As String = "Total: {0}"
    Public Const ProgressBarAutoScanSuccessCount As String = "Success: {0}"
    Public Const ProgressBarAutoScanFailureCount As String = "Failure: {0}"
    ''' <summary>
    ''' ProgressBarUserCreationTotal and ProgressBarUserPurgeTotal hold identical text but are
    ''' separate constants, so editing one does not change the other.
    ''' </summary>
    Public Const ProgressBarUserCreationTotal As String = "Total users : {0}"
    Public Const ProgressBarUserFailureCount As String = "Total users that could not be created : {0}"
    Public Const ProgressBarUsersSuccessCount As String = "Total users that created successfully : {0}"
    Public Const ProgressBarUserPurgeTotal As String = "Total users : {0}"
    Public Const ProgressBarUserFailurePurge As String = "Total users that could not be purged : {0}"
    Public Const ProgressBarUsersSuccessPurge As String = "Total users that purged successfully : {0}"
    ''' <summary>
    ''' Takes the user's name as {0}. For example, "jsmith" gives "The user jsmith is already
    ''' matched."
    ''' </summary>
    Public Const AlreadyMatchedUserError As String = "The user {0} is already matched."
    Public Const UnmatchedFromOpenPickerError As String = "Only unmatched recipients can be matched from the picker."
    Public Const ConcurrentMessage As String = "Number of mailboxes migrated concurrently"
    Public Const Office365ConcurrentMessage As String = "Number of Office 365 mailboxes migrated concurrently"
    Public Const ContactContainerError As String = "Please select a target container for the contacts."
    Public Const ControlFileLocation As String = "Please select the location of the profile control file."
    Public Const CouldNotGetExchangeOrgInfo As String = "Could not get the Exchange organization information."
    Public Const CreateUsersPreMessage As String = "The selected recipients have no matching target users. Do you want to create them?"
    Public Const HostNameNotProvidedCaption As String = "Host name not provided"
    Public Const UseHostNameInsteadOfIPAddress As String = "Please use a host name instead of an IP address."
    ''' <summary>
    ''' Plain message without a placeholder. UnableToLocateSettingFile below takes the missing file
    ''' name as {0}.
    ''' </summary>
    Public Const InvalidPmsmFile As String = "The file is not a valid migration selections manifest (PMSM) file."
    Public Const InvalidSettingFile As String = "The file is not a valid setting file."
    Public Const UnableToLocateSettingFile As String = "Unable to locate the setting file {0}."
    Public Const SettingsFileDialogTitle As String = "Select a setting file"
    Public Const LDAPIncorrectlySet As String = "The LDAP port is incorrectly set."
    Public Const LDAPPortCaption As String = "LDAP port"
    Public Const SourceAndTargetOrgsMatchError As String = "The source and target Exchange organizations are the same."
    Public Const SourceAndTargetOrgsMatchErrorO365 As String = "The source and target Office 365 tenants are the same."
    Public Const TimePassed As String = "The time for this migration option has passed. Do you want to continue?"
    Public Const UnableToFindScriptApplication As String = "Unable to find the script application."
    Public Const ValidationChecked As String = "The domain controller failed the validation checks."
    Public Const ValidationCheckedCaption As String = "DC failed checks"
    Public Const ValidationChecked55 As String = "The Exchange 5.5 server failed the validation checks. Please verify the user name and domain."
    Public Const VerifyUserNameandDomainError As String = "Please verify the user name and domain."
    Public Const VerifyUserNameandDomainCaption As String = "Domain and user name"
    Public Const VerifyUserNameandDomainErrorEx55 As String = "Please verify the Exchange 5.5 user name and domain."
    Public Const VerifyUserNameandDomainCaptionEx55 As String = "Exchange 5.5 domain and user name"
    Public Const strmerge As String = "Merge Mailbox"
    Public Const txtRepromailbox As String = "Reprovision Mailbox"

    ''' <summary>
    ''' Message pieces for logs and dialogs. Most end with a trailing space so the next piece or an
    ''' error text can follow directly. Pieces that begin with a space are meant to follow other
    ''' text. For example, STR_MailboxStore &amp; "DB1" &amp;
    ''' STR_IsOfflineOrARestoreIsCurrentlyActiveAtThisTime would read "Mailbox store DB1 is offline
    ''' or a restore is currently active at this time."
    ''' </summary>
    Public Const STR_AMajorExceptionOccurredDuringTheMigrationPleaseC As String = "A major exception occurred during the migration. Please check the logs for details."
    Public Const STR_AddedTargetAddressOfTheSourceContact As String = "Added target address of the source contact. "
    Public Const STR_AddingSourceLegacyExchangeDN As String = "Adding source legacy Exchange DN. "
    Public Const STR_AddingX500Address As String = "Adding X500 address. "
    Public Const STR_AreYouSureThatYouWantToChangeTheStateBackToMerge As String = "Are you sure that you want to change the state back to merge. "
    Public Const STR_AreYouSureYouWantToCloseTheApplicationAnyUnsaved As String = "Are you sure you want to close the application? Any unsaved changes will be lost."
    Public Const STR_AsAnX500AddressOnTheTarget As String = " as an X500 address on the target."
    Public Const STR_AttemptingToAddNewContactToAllDistributionGroups As String = "Attempting to add new contact to all distribution groups. "
    Public Const STR_AttemptingToDisableTheSourceWindowsAccountAsPerU As String = "Attempting to disable the source Windows account as per UI setting."
    Public Const STR_ChangeState As String = "Change state"
    Public Const STR_CheckingDowngradeX400 As String = "Checking downgrade X400. "
    Public Const STR_CheckingReceivingMessageSizeLimits As String = "Checking receiving message size limits. "
    Public Const STR_CheckingRecipientLimits As String = "Checking recipient limits. "
    Public Const STR_CheckingSendingMessageSizeLimits As String = "Checking sending message size limits. "
    Public Const STR_CheckingStorageLimits As String = "Checking storage limits. "
    Public Const STR_CompletedActiveDirectoryUISettingsMigrationIfAny As String = "Completed Active Directory UI settings migration if any. "
    Public Const STR_CompletedAddingContactToDistributionGroups As String = "Completed adding contact to distribution groups. "
    Public Const STR_CompletedAddingContactToTheFollowingDistribution As String = "Completed adding the contact to the following distribution groups: "
    Public Const STR_CompletedAddingOfX500Address As String = "Completed adding of X500 address. "
    Public Const STR_CompletedBuildOfContactInSourceDirectory As String = "Completed build of contact in source Directory. "
    Public Const STR_CompletedEmailAddressMigrationTargetObjectsCurre As String = "Completed email address migration. Target object's current addresses: "
    Public Const STR_CompletedExchangeUISettingsMigrationIfAny As String = "Completed Exchange UI settings migration if any. "
    Public Const STR_CompletedExportOfSOBDelegates As String = "Completed export of SOB delegates. "
    Public Const STR_CompletedMigrationOfActiveDirectroyDisplayAttrib As String = "Completed migration of Active Directory display attributes."
    Public Const STR_CompletedMigrationOfExchangeRelatedAttributes As String = "Completed migration of Exchange related attributes. "
    Public Const STR_CompletedRollBackActions As String = "Completed roll back actions. "
    Public Const STR_CompletedSourceAccountDisabling As String = "Completed source account disabling. "
    Public Const STR_ConfirmClose As String = "Confirm close"
    Public Const STR_CouldDisableOWAAccessForSourceObjectYouMayNeedTo As String = "Could not disable OWA access for the source object. You may need to disable it manually."
    ''' <summary>
    ''' Ends in "Error: " so that the error text can be appended to complete the sentence.
    ''' </summary>
    Public Const STR_CouldNotAddNewContactObjectToTargetContainerPlas As String = "Could not add the new contact object to the target container. Please make sure you have the required permissions. Error: "
    Public Const STR_CouldNotBindToTargetContainerToCreateContactObje As String = "Could not bind to the target container to create the contact object. Error: "
    Public Const STR_CouldNotBindToTargetContainerToCreateContactObje55 As String = "Could not bind to the target Exchange 5.5 container to create the contact object. Error: "
    Public Const STR_CouldNotBuildTheSourceContactObject As String = "Could not build the source contact object. "
    Public Const STR_CouldNotDisableEmailAddressGenerationForSourceOb As String = "Could not disable email address generation for the source object. Error: "
    Public Const STR_CouldNotDisableSourceWindowsAccoutPerUISettingYo As String = "Could not disable the source Windows account per UI setting. You may need to disable it manually. Error: "
    Public Const STR_CouldNotLocateTheSourceMailboxStorePleaseMakeSur As String = "Could not locate the source mailbox store. Please make sure it is online. "
    Public Const STR_CouldNotLocateTheTargetMailboxStorePleaseMakeSur As String = "Could not locate the target mailbox store. Please make sure it is online. "
    Public Const STR_CouldNotQueryDatabaseLogicalDiskForFreeSpaceInfo As String = "Could not query the database logical disk for free space information. "
    Public Const STR_CouldNotQueryDatabaseLogicalDiskForFreeSpacePerc As String = "Could not query the database logical disk for the free space percentage. "
    Public Const STR_CouldNotRemoveDuplicateContactFromDirectoryYouSh As String = "Could not remove the duplicate contact from the directory. You should remove it manually. Error: "
    Public Const STR_CouldNotResolveTrusteToCreateLinkedMailboxPlease As String = "Could not resolve the trustee to create the linked mailbox. Please check the source account. "
    Public Const STR_CouldNotAlternateRecipientForSourceObjectToItsTa As String = "Could not set the alternate recipient of the source object to its target. "
    Public Const STR_CouldNotClearTheShowInAddressBookPropertyForTheS As String = "Could not clear the showInAddressBook property for the source object. "
    Public Const STR_CouldNotModifyAliasForSourceObjectYouMayNeedToSe As String = "Could not modify the alias for the source object. You may need to set it manually. "
    Public Const STR_CouldNotModifyEmailAddressesForSourceObjectYouWI As String = "Could not modify the email addresses for the source object. You will need to change them manually. "
    Public Const STR_CouldNotModifyTheSourceAccountsLegacyExchangeDNV As String = "Could not modify the source account's legacyExchangeDN value. "
    Public Const STR_CouldNotRollBackTheFollowingSourceProperty As String = "Could not roll back the following source property: "
    Public Const STR_CouldNotRollBackTheFollowingTargetProperty As String = "Could not roll back the following target property: "
    Public Const STR_CouldNotSetHideFromAddressBookToTRUEForSourceObj As String = "Could not set hide from address book to TRUE for the source object. Error: "
    ''' <summary>
    ''' A function, not a constant, because the company part depends on IsOem. The result uses the
    ''' file-dialog filter format "description|pattern". With IsOem True it gives "Application
    ''' Migration Selections Manifest Files (*.pmsm)|*.pmsm", despite the company name in the
    ''' method's name.
    ''' </summary>
    Public Function STR_EllerixMigrationSelectionsManifestFilesPMSMPMSM(Optional IsOem As Boolean = False) As String
        Return String.Format("{0} Migration Selections Manifest Files (*.pmsm)|*.pmsm", CompnayName(IsOem))
    End Function
    ''' <summary>
    ''' Same filter format and OEM switch as the manifest filter above, for *.mmp files. With the
    ''' default flag the description begins with "Ellerix".
    ''' </summary>
    Public Function STR_EllerixMigrationsPackageFilesMMPMMP(Optional IsOem As Boolean = False) As String
        Return String.Format("{0} Migrations Package Files (*.mmp)|*.mmp", CompnayName(IsOem))
    End Function
    Public Const STR_EmailAddressesFailedToMigrate As String = "Email addresses failed to migrate. "
    Public Const STR_ErrorAddingX500AddressToTarget As String = "Error adding X500 address to target. "
    Public Const STR_ErrorAttemptingToHideTheTargetMailbox As String = "Error attempting to hide the target mailbox. "
    Public Const STR_ErrorCollectingSOBDelegates As String = "Error collecting SOB delegates. "
    Public Const STR_ErrorSettingSourceObjectToPostmigrationState As String = "Error setting source object to postmigration state. "
    Public Const STR_ErrorSettingTargetLogonScript As String = "Error setting target logon script. "
    Public Const STR_ErrorSettingTargetProfilePath As String = "Error setting target profile path. "
    Public Const STR_EventAppliesTo As String = "Event applies to: "
    Public Const STR_ExportOfMailboxDelegatesSkippedPerUISetting As String = "Export of mailbox delegates skipped per UI setting. "
    Public Const STR_ExportOfSendOnBehalfOfDelegatesSkippedPerUISetti As String = "Export of send on behalf of delegates skipped per UI setting."
    Public Const STR_FailedToAddTheTargetAddress As String = "Failed to add the target address. "
    Public Const STR_FailedToConnectToSourceWindowsAccountPleaseMakeS As String = "Failed to connect to the source Windows account. Please make sure it exists and you have the required permissions. "
    Public Const STR_FailedToConnectToTargetWindowsAccountPleaseMakeS As String = "Failed to connect to the target Windows account. Please make sure it exists and you have the required permissions. "
    Public Const STR_FailedToSetTargetActiveDirectorySettingPerUI As String = "Failed to set target Active Directory setting per UI. "
    ''' <summary>
    ''' Starts with "%" so that it follows a number directly, as in 8 &amp; STR_ForTheMailboxStore
    ''' &amp; "DB1" giving "8% for the mailbox store DB1". STR_MbForTheMailboxStore does the same
    ''' for a megabyte figure, with its own leading space.
    ''' </summary>
    Public Const STR_ForTheMailboxStore As String = "% for the mailbox store "
    Public Const STR_FoundExistingObjectInDirectoryAttemptingToRemov As String = "Found an existing object in the directory, attempting to remove it: "
    Public Const STR_FoundExistingReferenceTo As String = "Found existing reference to "
    Public Const STR_HasLocalAdministratorRightsOnTheExchangeServer As String = " has local administrator rights on the Exchange server."
    Public Const STR_InTheFollowingLocation As String = " in the following location: "
    Public Const STR_InspectingTargetAndMakingSureAccountIsReadyForMi As String = "Inspecting the target and making sure the account is ready for migration."
    Public Const STR_InspectingTargetWindowsAccountForMailboxAssignme As String = "Inspecting the target Windows account for mailbox assignment."
    Public Const STR_IsOfflineOrARestoreIsCurrentlyActiveAtThisTime As String = " is offline or a restore is currently active at this time."
    Public Const STR_ItsCurrentStateIsNotCorrectForTheApplicationToCr As String = " Its current state is not correct for the application to create a mailbox."
    Public Const STR_LDAP As String = "LDAP://"
    Public Const STR_LDAPPathSeperator As String = "/"
    Public Const STR_LegacyExchangeDNNotFoundOnSourceMailbox As String = "Legacy Exchange DN not found on source mailbox. "
    Public Const STR_Locating As String = "Locating "
    Public Const STR_MailboxEnablingOfTargetWindowsAccountFailed As String = "Mailbox enabling of target Windows account failed. "
    Public Const STR_MailboxEnablingTargetWindowsAccount As String = "Mailbox enabling target Windows account. "
    Public Const STR_MailboxEnablingTargetWindowsAccountComplete As String = "Mailbox enabling target Windows account complete. "
    Public Const STR_MailboxRightsAssignmentFailed As String = "Mailbox rights assignment failed. "
    Public Const STR_MailboxStore As String = "Mailbox store "
    Public Const STR_MatchedUsersGroupingError As String = "Matched users grouping error. "
    Public Const STR_MbForTheMailboxStore As String = " MB for the mailbox store "
    Public Const STR_MigrationFailed As String = "Migration failed. "
    Public Const STR_MigrationJobCompleted As String = "Migration job completed. "
    Public Const STR_MigrationJobFailed As String = "Migration job failed. "
    Public Const STR_MigrationJobFailedWithRollBack As String = "Migration job failed with roll back. "
    Public Const STR_MigrationJobHasStarted As String = "Migration job has started. "
    Public Const STR_NewContactCreatedWithTheTargetaddressOf As String = "New contact created with the targetAddress of "
    Public Const STR_NoValidMailboxStoreAvailableToCheckAtThisTime As String = "No valid mailbox store available to check at this time. "
    Public Const STR_OutlookWebAccess As String = "Outlook Web Access"
    Public Const STR_PleaseMakeSureThatTheADCFilterStringsHaveBeenImp As String = "Please make sure that the ADC filter strings have been implemented. "
    Public Const STR_PleaseMakeSureYouHaveTheRequiredPermissionsError As String = " Please make sure you have the required permissions. Error: "
    Public Const STR_PostMailboxScriptFailedToExecute As String = "Post mailbox script failed to execute. "
    Public Const STR_PreMailboxScriptFailedToExecute As String = "Pre mailbox script failed to execute. "
    Public Const STR_RemovedDuplicateObjectFromDirectory As String = "Removed duplicate object from Directory. "
    Public Const STR_RollBackActionsFailed As String = "Roll back actions failed. "
    ''' <summary>
    ''' Filter string holding two entries, each a "description|patterns" pair joined by "|". The
    ''' patterns within one entry are separated by ";", so the first entry offers four script
    ''' extensions and the second offers every file.
    ''' </summary>
    Public Const STR_ScriptDialogFilter As String = "Script files (*.vbs;*.ps1;*.bat;*.cmd)|*.vbs;*.ps1;*.bat;*.cmd|All files (*.*)|*.*"
    Public Const STR_SearchingForestForExistingcoexistenceWithLegacyExcha As String = "Searching the forest for existing coexistence with legacy Exchange."
    Public Const STR_SelectionMustBeValidInTheCollection As String = "Selection must be valid in the collection. "
    Public Const STR_SettingSourceObjectToPostmigrationState As String = "Setting source object to postmigration state. "
    Public Const STR_SettingTargetLogonScriptPerUISettingAsFollows As String = "Setting target logon script per UI setting as follows. "
    Public Const STR_SettingTargetProfilePathPerUISettingAsFollows As String = "Setting target profile path per UI setting as follows. "
    Public Const STR_SkippingMigrationOfActiveDirectroyDisplayAttribu As String = "Skipping migration of Active Directory display attributes."
    Public Const STR_SourceAccountDoesNotHaveSOBDelegates As String = "Source account does not have SOB delegates. "
    Public Const STR_SourceMailboxStoreFailedVerification As String = "Source mailbox store failed verification. "
    Public Const STR_SourceObjectDoesNotHaveAnyEmailAddressForMigrati As String = "The source object does not have any email address for migration."
    Public Const STR_SourceUser As String = "Source user: "
    Public Const STR_SourceWindowsAccountFailedVerification As String = "Source Windows account failed verification. "
    Public Const STR_SourceWindowsAccountFailedVerification55 As String = "Source Windows account failed verification55. "
    Public Const STR_StartingActiveDirectoryUISettingsMigrationIfAny As String = "Starting Active Directory UI settings migration if any. "
    Public Const STR_StartingBuildOfContactInSourceDirectory As String = "Starting build of contact in source Directory. "
    Public Const STR_StartingBuildOfContactInSourceDirectory55 As String = "Starting build of contact in source directory55. "
    Public Const STR_StartingExchangeUISettingsMigrationIfAny As String = "Starting Exchange UI settings migration if any. "
    Public Const STR_StartingExportOfSOBDelegates As String = "Starting export of SOB delegates. "
    Public Const STR_StartingMailboxRightsAssignment As String = "Starting mailbox rights assignment. "
    Public Const STR_StartingMigrationOfActiveDirectroyDisplayAttribu As String = "Starting migration of Active Directory display attributes."
    Public Const STR_StartingMigrationOfExchangeRelatedAttributes As String = "Starting migration of Exchange related attributes. "
    Public Const STR_StartingRollBackActions As String = "Starting roll back actions. "
    Public Const STR_StartingSourceEmailAddressMigrationSourceObjects As String = "Starting source email address migration. Source object's addresses: "
    Public Const STR_StartingVerifyOf As String = "Starting verify of "
    Public Const STR_SuccessfullySetSourceObjectSetToPostmigrationSta As String = "Successfully set the source object to the post-migration state."
    Public Const STR_TargetLogonScriptSetPerUISetting As String = "Target logon script set per UI setting. "
    Public Const STR_TargetMailboxExistsAndWillBeMergedWithTheSourceP As String = "The target mailbox exists and will be merged with the source per UI setting."
    Public Const STR_TargetMailboxStoreFailedVerification As String = "Target mailbox store failed verification. "
    Public Const STR_TargetProfilePathSetPerUISetting As String = "Target profile path set per UI setting. "
    Public Const STR_TargetUser As String = "Target user: "
    Public Const STR_TargetUserAlreadyHasATargetExchangeMailboxTheTar As String = "The target user already has a target Exchange mailbox. The target mailbox is "
    Public Const STR_TargetWindowsAccountFailedVerification As String = "Target Windows account failed verification. "
    Public Const STR_TaskID As String = "Task ID: "
    Public Const STR_ThatDoesNotMatchTheTargetMailboxSpecfiyedByTheWi As String = " that does not match the target mailbox specified by the wizard."
    Public Const STR_TheContactCouldNotBeAddedTotTheFollowGroup As String = "The contact could not be added to the following group: "
    ''' <summary>
    ''' STR_TheCurrentAvailableFreeDiskSpaceIs and STR_TheCurrentAvailableFreeDiskSpaceIs1 hold the
    ''' same text, and both expect the free-space figure to be appended.
    ''' </summary>
    Public Const STR_TheCurrentAvailableFreeDiskSpaceIs As String = "The current available free disk space is "
    Public Const STR_TheCurrentAvailableFreeDiskSpaceIs1 As String = "The current available free disk space is "
    Public Const STR_TheCurrentAvailableLogDiskFreeDiskSpaceIs As String = "The current available log disk free space is "
    Public Const STR_TheCurrentTargetMailbox As String = "The current target mailbox "
    Public Const STR_TheFollowingActiveDirectoryDisplayAttributesFail As String = "The following Active Directory display attributes failed to migrate: "
    Public Const STR_TheFollowingExchangeRelatedAttributesFailedToMig As String = "The following Exchange related attributes failed to migrate: "
    Public Const STR_TheMailboxstore As String = "The mailbox store "
    Public Const STR_TheObjectHasAlreadyBeenMigrated As String = "The object has already been migrated. "
    Public Const STR_TheSourceLegacyExchangeDNCouldNotBeSetAsAnX500Ad As String = "The source legacyExchangeDN could not be set as an X500 address on the target. Error: "
    ''' <summary>
    ''' Ends with an open parenthesis, so text built from it must supply its own closing ")".
    ''' </summary>
    Public Const STR_TheSourceMailboxHasChangedItCurrentlyLocatedOn As String = "The source mailbox has changed. It is currently located on ("
    Public Const STR_TheSourceMailboxNoLongerExistsThisCouldBeCausedB As String = "The source mailbox no longer exists. This could be caused by "
    Public Const STR_TheTargetAccountAlreadyHasAMailbox As String = "The target account already has a mailbox. "
    Public Const STR_ThisCouldBeCausedByAnotherAdminMakingChangesToTh As String = " This could be caused by another admin making changes to the mailbox."
    Public Const STR_ThisCouldBeCausedByAnotherAdminMakingChangesToTh1 As String = " This could be caused by another admin making changes to the mailbox while it was selected for migration."
    Public Const STR_ToTheTargetWindowsAccountAsASecondaryEmailAddres As String = " to the target Windows account as a secondary email address."
    ''' <summary>
    ''' The unresolved trustee is appended after the colon. The "55" variant names Exchange 5.5 but
    ''' keeps the same shape.
    ''' </summary>
    Public Const STR_TrusteCouldNotBeResolvedTargetRightsWereNotAssig As String = "The trustee could not be resolved; target rights were not assigned: "
    Public Const STR_TrusteCouldNotBeResolvedTargetRightsWereNotAssig55 As String = "The Exchange 5.5 trustee could not be resolved; target rights were not assigned: "
    Public Const STR_UnmatchedRecipientRemovedFromMigration As String = "Unmatched recipient removed from migration. "
    Public Const STR_UnmatchedUsersGroupingError As String = "Unmatched users grouping error. "
    Public Const STR_WindowsAccount As String = " Windows account"
    ''' <summary>
    ''' Both texts start with a space and follow a name, as in "User A" &amp;
    ''' STR_WithFullMailboxRightsToTheTargetExchange2007Mail.
    ''' </summary>
    Public Const STR_WithFullMailboxRightsToTheTargetExchange20002003 As String = " with full mailbox rights to the target Exchange 2000/2003 mailbox."
    Public Const STR_WithFullMailboxRightsToTheTargetExchange2007Mail As String = " with full mailbox rights to the target Exchange 2007 mailbox."

    Public Const CouldNotSetProp As String = "Could not set the property on the target object. "
    ''' <summary>
    ''' Ends with ": " so that the delegate's name can be appended.
    ''' </summary>
    Public Const SobCantBind As String = "Could not bind to the send-on-behalf delegate: "

    ''' <summary>
    ''' Explicit event identifier 7001. Its member name matches the message constant
    ''' STR_CouldNotQueryDatabaseLogicalDiskForFreeSpacePerc.
    ''' </summary>
    Public Enum EventLog_EventIds
        CouldNotQueryDatabaseLogicalDiskForFreeSpacePerc = 7001
    End Enum

    ''' <summary>
    ''' Other has the explicit value 200, separate from the 7001 above.
    ''' </summary>
    Public Enum EventLogID
        Other = 200
    End Enum

    ''' <summary>
    ''' Its only member has no initializer, so it takes the value 0, which is also the default of an
    ''' uninitialized variable of this type.
    ''' </summary>
    Public Enum Office365AdditionalInfo
        MsolCalendarAccountLinkAttribute
    End Enum

    ''' <summary>
    ''' Members without an initializer take the previous member's value plus one, including when the
    ''' previous member is an alias. That gives Unknown 0, None 1, Unassigned 2 and NotYetSpecified
    ''' 3. Inserting a new member in the middle shifts every later implicit value, so any state
    ''' stored or compared as a number would then name a different member. An uninitialized variable
    ''' holds Unknown, which is 0.
    ''' </summary>
    Public Enum MailboxState
        Unknown
        None
        Unassigned
        ''' <summary>
        ''' An alias shares the value 2 with Unassigned. When two names share a value, Enum.ToString
        ''' and Enum.GetName may return either name, so text round-trips are not guaranteed to give
        ''' back the name that was set.
        ''' </summary>
        UnassignedMailbox = Unassigned
        NotYetSpecified
        Assigned
        AutoAssign
        SmartMatched
        Unmatched
        NewlyCreated
        JustMailboxCreated
        JustMailUserCreated
        Present
        TargetMailboxPickedBySystem
        ''' <summary>
        ''' Merge is 13, and MailboxMerge, MergeMailbox and DATAMERGE are the same value. A Select
        ''' Case with separate branches for two of these names can only ever reach the first one.
        ''' </summary>
        Merge
        MailboxMerge = Merge
        MergeMailbox = Merge
        DATAMERGE = Merge
        ''' <summary>
        ''' Counting resumes after the alias DATAMERGE (13), so MailboxReadyForMerge is 14 and
        ''' MergeCategoryDescriptionNotSet is 20.
        ''' </summary>
        MailboxReadyForMerge
        AlreadyMerged
        NotMerged
        NoMergeOverwrite
        StubAttachMerge
        MergeDescriptionNotSet
        MergeCategoryDescriptionNotSet
        ''' <summary>
        ''' Reprovision is 21 and DATAREPROVISION equals it. Counting then resumes with
        ''' Reprovisioned at 22 and runs through TypelessObject at 42.
        ''' </summary>
        Reprovision
        DATAREPROVISION = Reprovision
        Reprovisioned
        Recreated
        ConvertAlias
        AssociateAndSkip
        DontMigrateMailBox
        DoInitialSync
        Either
        Forbidden
        Processing
        PreMigrated
        PostMigrated
        ReadyForMigration
        ReadyForRemigration
        NoActionRequired
        Mailbox_No_Changes_Needed
        ConnectedToSource
        ConnectedToTarget
        UseExportInfo
        UsePSTExportInfo
        AddedViaCsvOnBoarding
        TypelessObject
        ' The wizards' selection states and the engine's names for them: Unassigned = the target user has no mailbox and waits for a store on the store page; Assigned = the target user is prepared and gets a new mailbox on TargetMailStore;
        ' Merge = the data goes into the target's existing mailbox (no clean-up, no create); Reprovision = the target's mailbox is cleared and re-created on TargetReprovisionMailStore.
        NotSelected = Unassigned
        ''' <summary>
        ''' Every member from here to the end has an explicit initializer, so none of them adds a
        ''' new value. MergeWithMaster, like NotSelected, equals Unassigned (2).
        ''' </summary>
        MergeWithMaster = Unassigned
        ''' <summary>
        ''' All of these equal Assigned (4). For example, MailboxState.HasNoExchangeMailbox =
        ''' MailboxState.Assigned evaluates True.
        ''' </summary>
        Create = Assigned
        FreshProvision = Assigned
        StubExists = Assigned
        MailboxMerged = Assigned
        NewMailbox = Assigned
        AutoAssignPendingO365Licence = Assigned
        HasNoExchangeMailbox = Assigned
        ''' <summary>
        ''' All of these equal Merge (13), so the engine cannot tell them apart from Merge or from
        ''' its other aliases.
        ''' </summary>
        TargetExists = Merge
        TargetAlreadyExists = Merge
        AlreadyExists = Merge
        MailboxBound = Merge
        Mailboxenabled = Merge
        SourceMailboxNoTargetMailbox = Merge
        ''' <summary>
        ''' All of these equal Reprovision (21). A value stored as, say, TargetHasMailbox is
        ''' indistinguishable from Reprovision.
        ''' </summary>
        StubOnly = Reprovision
        ReprovisionandMerge = Reprovision
        UserMailbox = Reprovision
        HasExchangeMailboxButNotLinked = Reprovision
        TargetHasMailbox = Reprovision
    End Enum

    ''' <summary>
    ''' Members number from NotMigrated 0 upward, which makes NotMigrated the default of an
    ''' uninitialized variable. Provisioned is 18 and StateProvisioned shares it. Counting continues
    ''' at 19 with MailboxCreatedOnHybridTargetAndRiused and ends with
    ''' UserMigrationFailedWithRollBack at 28.
    ''' </summary>
    Public Enum MigrationState
        NotMigrated
        Pending
        Mapi
        Migrated
        MigrationErrors
        RemovedFromMigration
        Backfill
        SecondaryPass
        StageOneStarted
        StageOneFailed
        StageTwoCompleted
        StageTwoFailed
        AutoRestart
        MappedMigration
        DataOnlyBackFillReady
        DataOnlyBackfillMigrationComplete
        ObjectProvisioningPending
        ObjectProvisioningFailed
        Provisioned
        StateProvisioned = Provisioned
        MailboxCreatedOnHybridTargetAndRiused
        ActionComplete
        MailboxRemovedOUMigration
        Retired
        Complete
        UserMigrationReady
        UserMigrationComplete
        BackFillUserMigrationComplete
        UserMigrationFailed
        UserMigrationFailedWithRollBack
    End Enum

    ''' <summary>
    ''' Staged is 0, so it is the default. IntraOrg and MailContactBased share that value,
    ''' CoExistence and CoExistance share 1, DataOnly is 2, and Office365 and all four of its
    ''' aliases are 3.
    ''' </summary>
    Public Enum MigrationScenario
        Staged
        IntraOrg = Staged
        CoExistence
        CoExistance = CoExistence
        DataOnly
        Office365
        CrossPremToO365 = Office365
        O365Migration = Office365
        ExchangeOnPremises_To_Office365 = Office365
        MailContactBased = Staged
        DirSyncBased = Office365
        ''' <summary>
        ''' The value comes from the member just above: DirSyncBased is 3, so SharePointExchange is
        ''' 4 and OfflineMask ends at 8. If MailContactBased (0) were moved to sit directly above
        ''' this line, SharePointExchange would become 1 and collide with CoExistence.
        ''' </summary>
        SharePointExchange
        TargetPreMigration
        KeepMailboxButConvertToUser
        CloudMoveOfflineData
        OfflineMask
    End Enum

End Module

''' <summary>
''' Holds the scope catalogue: the Scopes enum used to pick permissions in code, and a private map
''' from each member to its exact permission string. The class keeps no instance state; everything
''' is reached through the shared function.
''' </summary>
Public Class OAuthScopes
    ''' <summary>
    ''' Members take implicit integer values from their position, starting at 0 for
    ''' AccessReview_Read_All. Inserting or reordering members shifts the number of every member
    ''' after that point. Any integer form of these values kept outside the running process would
    ''' then name a different scope. Adding new members at the end keeps existing numbers stable,
    ''' and each new member also needs its string in scopeMap.
    ''' </summary>
    Public Enum Scopes
        ''' <summary>
        ''' The three AccessReview members take the values 0 to 2. The third one ends in Membership
        ''' rather than All, and its map string keeps that word as the last dotted segment.
        ''' Selecting all three with a comma delimiter gives
        ''' "AccessReview.Read.All,AccessReview.ReadWrite.All,AccessReview.ReadWrite.Membership".
        ''' </summary>
        AccessReview_Read_All
        AccessReview_ReadWrite_All
        AccessReview_ReadWrite_Membership
        AdministrativeUnit_Read_All
        AdministrativeUnit_ReadWrite_All
        ''' <summary>
        ''' Analytics_Read is 5 and has only two segments, so its string is "Analytics.Read" with no
        ''' trailing ".All". Two-part and three-part names sit side by side in the enum. The map
        ''' spells out each one instead of adding a suffix by rule.
        ''' </summary>
        Analytics_Read
        AppCatalog_Read_All
        AppCatalog_ReadWrite_All
        AppCatalog_Submit
        Application_Read_All
        Application_ReadWrite_All
        AppRoleAssignment_ReadWrite_All
        ''' <summary>
        ''' DelegatedPermissionGrant_ReadWrite_All is 12. It sits between
        ''' AppRoleAssignment_ReadWrite_All (11) and Application_ReadWrite_OwnedBy (13), so the list
        ''' is not alphabetical. Moving this member into sorted position would change the number of
        ''' every member it passes over.
        ''' </summary>
        DelegatedPermissionGrant_ReadWrite_All
        Application_ReadWrite_OwnedBy
        AuditLog_Read_All
        ''' <summary>
        ''' EventListener_Read_All (15) and EventListener_ReadWrite_All (16) come after
        ''' AuditLog_Read_All (14), again out of alphabetical order. Their strings are
        ''' "EventListener.Read.All" and "EventListener.ReadWrite.All".
        ''' </summary>
        EventListener_Read_All
        EventListener_ReadWrite_All
        ''' <summary>
        ''' BitlockerKey_ReadBasic_All is 17 and BitlockerKey_Read_All is 18. The map splits only
        ''' where the member has an underscore, not at the capital B, so the string is
        ''' "BitlockerKey.ReadBasic.All".
        ''' </summary>
        BitlockerKey_ReadBasic_All
        BitlockerKey_Read_All
        Bookings_Read_All
        ''' <summary>
        ''' BookingsAppointment_ReadWrite_All (20) sits between Bookings_Read_All (19) and
        ''' Bookings_ReadWrite_All (21). Its string begins with "BookingsAppointment." as one word,
        ''' so it is its own map entry and not a Bookings name split by a dot.
        ''' </summary>
        BookingsAppointment_ReadWrite_All
        Bookings_ReadWrite_All
        Bookings_Manage_All
        BrowserSiteLists_Read_All
        BrowserSiteLists_ReadWrite_All
        ''' <summary>
        ''' The four BusinessScenarioConfig members run from 25 to 28, and the two
        ''' BusinessScenarioData members are 29 and 30. OwnedBy is the last segment, so
        ''' BusinessScenarioConfig_Read_OwnedBy becomes "BusinessScenarioConfig.Read.OwnedBy".
        ''' </summary>
        BusinessScenarioConfig_Read_All
        BusinessScenarioConfig_Read_OwnedBy
        BusinessScenarioConfig_ReadWrite_All
        BusinessScenarioConfig_ReadWrite_OwnedBy
        BusinessScenarioData_Read_OwnedBy
        BusinessScenarioData_ReadWrite_OwnedBy
        ''' <summary>
        ''' Calendars_Read is 31. Calendars_Read, Calendars_ReadWrite and Calendars_ReadBasic have
        ''' two segments, while the Shared and All variants add a third. Each variant has its own
        ''' value and string, so asking for Calendars_Read and Calendars_Read_Shared sends both
        ''' names, not one merged scope.
        ''' </summary>
        Calendars_Read
        Calendars_Read_Shared
        Calendars_ReadWrite
        Calendars_ReadWrite_Shared
        Calendars_ReadBasic
        Calendars_ReadBasic_All
        ''' <summary>
        ''' Calls_Initiate_All is 37, and the Calls members here run from 37 to 41.
        ''' Calls_AccessMedia_Chat and Calls_JoinGroupCalls_Chat come much later, at 83 and 84, so
        ''' members that share a prefix are not always kept together.
        ''' </summary>
        Calls_Initiate_All
        Calls_InitiateGroupCall_All
        Calls_JoinGroupCall_All
        Calls_JoinGroupCallasGuest_All
        Calls_AccessMedia_All
        ''' <summary>
        ''' CallRecords_Read_All is 42 and uses the plural CallRecords. The next member, 43, uses
        ''' the singular CallRecord with a hyphenated string. Both strings are sent from the map
        ''' unchanged, so the plural and singular forms must stay as written.
        ''' </summary>
        CallRecords_Read_All
        ''' <summary>
        ''' The permission name has a hyphen after CallRecord, not a dot. The underscore in the
        ''' member name stands for both separators, which is why each string is mapped by hand.
        ''' </summary>
        CallRecord_PstnCalls_Read_All
        ''' <summary>
        ''' Channel_ReadBasic_All is 44, the first value after the hyphenated CallRecord member.
        ''' Channel_Create (45) has only two segments and maps to "Channel.Create".
        ''' </summary>
        Channel_ReadBasic_All
        Channel_Create
        Channel_Delete_All
        ''' <summary>
        ''' Teamwork_Migrate_All is 47 and breaks into the Channel and ChannelMember run; its string
        ''' is "Teamwork.Migrate.All". Its prefix differs from TeamworkAppSettings, TeamworkDevice
        ''' and TeamworkTag, which appear near the end from 386 onward.
        ''' </summary>
        Teamwork_Migrate_All
        ChannelMember_Read_All
        ChannelMember_ReadWrite_All
        ChannelMessage_Read_All
        ChannelMessage_Send
        ''' <summary>
        ''' ChannelMessage_UpdatePolicyViolation_All is 52. Its middle segment is one word, so the
        ''' string has exactly two dots: "ChannelMessage.UpdatePolicyViolation.All".
        ''' Chat_UpdatePolicyViolation_All (63) follows the same pattern.
        ''' </summary>
        ChannelMessage_UpdatePolicyViolation_All
        ChannelSettings_Read_All
        ChannelSettings_ReadWrite_All
        ''' <summary>
        ''' The Chat members here span 55 to 65. Chat_Read, Chat_ReadBasic and Chat_ReadWrite are
        ''' two-part names, and their WhereInstalled and All variants add a third segment. For
        ''' example, Chat_Read_WhereInstalled (59) gives "Chat.Read.WhereInstalled".
        ''' </summary>
        Chat_Read
        Chat_ReadBasic
        Chat_ReadWrite
        ''' <summary>
        ''' Chat_ManageDeletion_All is 58 and sits between Chat_ReadWrite (57) and
        ''' Chat_Read_WhereInstalled (59). Its string is "Chat.ManageDeletion.All".
        ''' </summary>
        Chat_ManageDeletion_All
        Chat_Read_WhereInstalled
        Chat_Read_All
        Chat_ReadBasic_WhereInstalled
        Chat_ReadBasic_All
        Chat_UpdatePolicyViolation_All
        Chat_ReadWrite_WhereInstalled
        Chat_ReadWrite_All
        ''' <summary>
        ''' The ChatMember members here take 66 to 71. ChatMember_Read (66) and ChatMember_Read_Chat
        ''' (75, below) differ only by the Chat suffix. They are still separate values with separate
        ''' strings, "ChatMember.Read" and "ChatMember.Read.Chat".
        ''' </summary>
        ChatMember_Read
        ChatMember_ReadWrite
        ChatMember_Read_WhereInstalled
        ChatMember_Read_All
        ChatMember_ReadWrite_WhereInstalled
        ChatMember_ReadWrite_All
        ''' <summary>
        ''' Every member from ChatSettings_Read_Chat (72) through TeamsActivity_Send_Chat (85) ends
        ''' in Chat, and the map keeps that word as the last dotted segment. ChatMessage_Send (86),
        ''' right after, breaks the run and has no Chat suffix.
        ''' </summary>
        ChatSettings_Read_Chat
        ChatSettings_ReadWrite_Chat
        ChatMessage_Read_Chat
        ChatMember_Read_Chat
        ''' <summary>
        ''' Chat_Manage_Chat (76) has Chat both as the first and the last segment, giving
        ''' "Chat.Manage.Chat".
        ''' </summary>
        Chat_Manage_Chat
        TeamsTab_Read_Chat
        TeamsTab_Create_Chat
        TeamsTab_Delete_Chat
        TeamsTab_ReadWrite_Chat
        TeamsAppInstallation_Read_Chat
        ''' <summary>
        ''' OnlineMeeting_ReadBasic_Chat is 82 and uses the singular OnlineMeeting. The
        ''' OnlineMeetings members from 233 onward use the plural, and the map keeps each form as
        ''' written.
        ''' </summary>
        OnlineMeeting_ReadBasic_Chat
        Calls_AccessMedia_Chat
        ''' <summary>
        ''' Calls_JoinGroupCalls_Chat (84) spells JoinGroupCalls with an s, while
        ''' Calls_JoinGroupCall_All (39) has none. Each string is copied exactly, so renaming one to
        ''' match the other would change the name that is sent.
        ''' </summary>
        Calls_JoinGroupCalls_Chat
        TeamsActivity_Send_Chat
        ChatMessage_Send
        ''' <summary>
        ''' CloudPC_Read_All is 87. The capital PC stays inside one segment: "CloudPC.Read.All".
        ''' </summary>
        CloudPC_Read_All
        CloudPC_ReadWrite_All
        ConsentRequest_Read_All
        ConsentRequest_ReadWrite_All
        ''' <summary>
        ''' The four CrossTenantUserProfileSharing members take 91 to 94 and alternate between
        ''' two-part and All forms. For example, (" ", CrossTenantUserProfileSharing_Read,
        ''' CrossTenantUserProfileSharing_Read_All) gives "CrossTenantUserProfileSharing.Read
        ''' CrossTenantUserProfileSharing.Read.All".
        ''' </summary>
        CrossTenantUserProfileSharing_Read
        CrossTenantUserProfileSharing_Read_All
        CrossTenantUserProfileSharing_ReadWrite
        CrossTenantUserProfileSharing_ReadWrite_All
        Contacts_Read
        Contacts_Read_Shared
        Contacts_ReadWrite
        Contacts_ReadWrite_Shared
        ''' <summary>
        ''' CustomAuthenticationExtension takes 99 and 100, CustomSecAttributeAssignment 101 and
        ''' 102, and CustomSecAttributeDefinition 103 and 104. Each has a Read_All and a
        ''' ReadWrite_All form.
        ''' </summary>
        CustomAuthenticationExtension_Read_All
        CustomAuthenticationExtension_ReadWrite_All
        CustomSecAttributeAssignment_Read_All
        CustomSecAttributeAssignment_ReadWrite_All
        CustomSecAttributeDefinition_Read_All
        CustomSecAttributeDefinition_ReadWrite_All
        ''' <summary>
        ''' DeviceLocalCredential_ReadBasic_All is 105 and comes before
        ''' DeviceLocalCredential_Read_All (106). This is the same ReadBasic-then-Read order as
        ''' BitlockerKey.
        ''' </summary>
        DeviceLocalCredential_ReadBasic_All
        DeviceLocalCredential_Read_All
        ''' <summary>
        ''' DelegatedAdminRelationship takes 107 and 108 and is placed after DeviceLocalCredential,
        ''' though it sorts before it. Position, not spelling, fixes these numbers.
        ''' </summary>
        DelegatedAdminRelationship_Read_All
        DelegatedAdminRelationship_ReadWrite_All
        Device_Read
        Device_Read_All
        ''' <summary>
        ''' Device_Command is 111, a two-part name between Device_Read_All (110) and
        ''' Device_ReadWrite_All (112). Its string is "Device.Command".
        ''' </summary>
        Device_Command
        Device_ReadWrite_All
        Directory_Read_All
        Directory_ReadWrite_All
        ''' <summary>
        ''' Directory_AccessAsUser_All (115) and Directory_Write_Restricted (116) follow the Read
        ''' and ReadWrite pair. Restricted takes the place of All as the last segment, giving
        ''' "Directory.Write.Restricted".
        ''' </summary>
        Directory_AccessAsUser_All
        Directory_Write_Restricted
        DirectoryRecommendations_Read_All
        DirectoryRecommendations_ReadWrite_All
        ''' <summary>
        ''' Domain_Read_All is 119 and Domain_ReadWrite_All is 120, so the eDiscovery member below
        ''' takes 121.
        ''' </summary>
        Domain_Read_All
        Domain_ReadWrite_All
        ''' <summary>
        ''' The leading lowercase e is part of the permission name. The map strings keep each name's
        ''' exact casing, as also in Calls.JoinGroupCallasGuest.All.
        ''' </summary>
        eDiscovery_Read_All
        ''' <summary>
        ''' eDiscovery_ReadWrite_All is 122 and maps to "eDiscovery.ReadWrite.All".
        ''' </summary>
        eDiscovery_ReadWrite_All
        ''' <summary>
        ''' The Edu members come in two blocks of eleven. The first, 123 to 133, has two-part names
        ''' such as "EduRoster.Read"; the second, 134 to 144, repeats the same order with a trailing
        ''' All. Each All member is therefore exactly 11 above its partner, for example
        ''' EduAdministration_Read at 123 and EduAdministration_Read_All at 134.
        ''' </summary>
        EduAdministration_Read
        EduAdministration_ReadWrite
        EduAssignments_ReadBasic
        ''' <summary>
        ''' EduAssignments_ReadWriteBasic (126) keeps ReadWriteBasic as one segment, giving
        ''' "EduAssignments.ReadWriteBasic". Its All partner is 137.
        ''' </summary>
        EduAssignments_ReadWriteBasic
        EduAssignments_Read
        EduAssignments_ReadWrite
        EduCurricula_Read
        EduCurricula_ReadWrite
        EduRoster_ReadBasic
        EduRoster_Read
        EduRoster_ReadWrite
        EduAdministration_Read_All
        EduAdministration_ReadWrite_All
        EduAssignments_ReadBasic_All
        EduAssignments_ReadWriteBasic_All
        EduAssignments_Read_All
        EduAssignments_ReadWrite_All
        EduCurricula_Read_All
        EduCurricula_ReadWrite_All
        EduRoster_ReadBasic_All
        EduRoster_Read_All
        EduRoster_ReadWrite_All
        ''' <summary>
        ''' LearningContent_Read_All is 145. The Learning members that follow, up to 154, are not
        ''' alphabetical. LearningAssignedCourse and LearningSelfInitiatedCourse alternate: Read
        ''' first, then Read_All, then ReadWrite_All.
        ''' </summary>
        LearningContent_Read_All
        LearningContent_ReadWrite_All
        LearningProvider_Read
        LearningProvider_ReadWrite
        LearningAssignedCourse_Read
        LearningSelfInitiatedCourse_Read
        LearningAssignedCourse_Read_All
        LearningSelfInitiatedCourse_Read_All
        LearningAssignedCourse_ReadWrite_All
        LearningSelfInitiatedCourse_ReadWrite_All
        ''' <summary>
        ''' EntitlementManagement_ReadWrite_All (155) comes before EntitlementManagement_Read_All
        ''' (156). That is the reverse of the Files pairs just below, where Read_All comes first.
        ''' Only the values depend on this order; the strings do not.
        ''' </summary>
        EntitlementManagement_ReadWrite_All
        EntitlementManagement_Read_All
        ''' <summary>
        ''' Files_Read (157) through Files_ReadWrite_All (160) alternate two-part and All forms.
        ''' Financials_ReadWrite_All (161) follows and has no Read counterpart in this enum.
        ''' </summary>
        Files_Read
        Files_Read_All
        Files_ReadWrite
        Files_ReadWrite_All
        Financials_ReadWrite_All
        Group_Read_All
        Group_ReadWrite_All
        ''' <summary>
        ''' GroupMember_Read_All (164) and GroupMember_ReadWrite_All (165) differ from
        ''' Group_Read_All (162) only in the first segment: "GroupMember.Read.All" versus
        ''' "Group.Read.All".
        ''' </summary>
        GroupMember_Read_All
        GroupMember_ReadWrite_All
        ''' <summary>
        ''' UnifiedGroupMember_Read_AsGuest is 166 and ends in AsGuest rather than All:
        ''' "UnifiedGroupMember.Read.AsGuest". Group_Create (167), right after, is two-part:
        ''' "Group.Create".
        ''' </summary>
        UnifiedGroupMember_Read_AsGuest
        Group_Create
        IdentityProvider_Read_All
        IdentityProvider_ReadWrite_All
        ''' <summary>
        ''' IdentityRiskEvent_Read_All is 170 and has no ReadWrite form. IdentityRiskyUser and
        ''' IdentityRiskyServicePrincipal each have a Read and a ReadWrite member, 171 to 174. The
        ''' difference between Risk and Risky is carried into the strings.
        ''' </summary>
        IdentityRiskEvent_Read_All
        IdentityRiskyUser_Read_All
        IdentityRiskyUser_ReadWrite_All
        IdentityRiskyServicePrincipal_Read_All
        IdentityRiskyServicePrincipal_ReadWrite_All
        IdentityUserFlow_Read_All
        IdentityUserFlow_ReadWrite_All
        ''' <summary>
        ''' SecurityIncident_Read_All (177) and SecurityIncident_ReadWrite_All (178) sit among the
        ''' Identity and IndustryData members. SecurityActions, SecurityAlert and SecurityEvents
        ''' come much later, at 320 to 325.
        ''' </summary>
        SecurityIncident_Read_All
        SecurityIncident_ReadWrite_All
        IndustryData_ReadBasic_All
        ''' <summary>
        ''' The IndustryData-... names are joined by a hyphen, while IndustryData_ReadBasic_All
        ''' above uses a dot; the member names alone cannot tell the two forms apart.
        ''' </summary>
        IndustryData_DataConnector_Read_All
        ''' <summary>
        ''' IndustryData_DataConnector_ReadWrite_All is 181, one above the hyphenated member before
        ''' it. For example, a comma-joined pair (IndustryData_ReadBasic_All,
        ''' IndustryData_DataConnector_Read_All) gives
        ''' "IndustryData.ReadBasic.All,IndustryData-DataConnector.Read.All".
        ''' </summary>
        IndustryData_DataConnector_ReadWrite_All
        ''' <summary>
        ''' IndustryData_DataConnector_Upload (182) has no All segment:
        ''' "IndustryData-DataConnector.Upload". The hyphen joins the first two name parts, and a
        ''' single dot then separates Upload.
        ''' </summary>
        IndustryData_DataConnector_Upload
        IndustryData_InboundFlow_Read_All
        IndustryData_InboundFlow_ReadWrite_All
        IndustryData_ReferenceDefinition_Read_All
        ''' <summary>
        ''' IndustryData_Run_Read_All is 186. Run is joined to the prefix by a hyphen, so its string
        ''' is "IndustryData-Run.Read.All", not "IndustryData.Run.Read.All".
        ''' </summary>
        IndustryData_Run_Read_All
        IndustryData_SourceSystem_Read_All
        IndustryData_SourceSystem_ReadWrite_All
        IndustryData_TimePeriod_Read_All
        IndustryData_TimePeriod_ReadWrite_All
        ''' <summary>
        ''' InformationProtectionPolicy_Read (191) is two-part and
        ''' InformationProtectionPolicy_Read_All (192) adds All. From here the strings return to
        ''' plain dotted names after the hyphenated IndustryData run.
        ''' </summary>
        InformationProtectionPolicy_Read
        InformationProtectionPolicy_Read_All
        ''' <summary>
        ''' The DeviceManagement members take 193 to 203. Each keeps its whole prefix as one
        ''' segment, so DeviceManagementServiceConfig_ReadWrite_All becomes
        ''' "DeviceManagementServiceConfig.ReadWrite.All", with only two dots.
        ''' </summary>
        DeviceManagementApps_Read_All
        DeviceManagementApps_ReadWrite_All
        DeviceManagementConfiguration_Read_All
        DeviceManagementConfiguration_ReadWrite_All
        ''' <summary>
        ''' DeviceManagementManagedDevices_PrivilegedOperations_All is 197. PrivilegedOperations
        ''' takes the place where other members have Read or ReadWrite.
        ''' </summary>
        DeviceManagementManagedDevices_PrivilegedOperations_All
        DeviceManagementManagedDevices_Read_All
        DeviceManagementManagedDevices_ReadWrite_All
        ''' <summary>
        ''' DeviceManagementRBAC_Read_All is 200, and the uppercase RBAC is kept in
        ''' "DeviceManagementRBAC.Read.All".
        ''' </summary>
        DeviceManagementRBAC_Read_All
        DeviceManagementRBAC_ReadWrite_All
        DeviceManagementServiceConfig_Read_All
        DeviceManagementServiceConfig_ReadWrite_All
        ''' <summary>
        ''' LifecycleWorkflows_Read_All is 204 and spells Lifecycle with a lowercase c.
        ''' User_LifeCycleInfo near the end (461 and 462) uses a capital C and a hyphen. The two
        ''' spellings are separate strings in the map.
        ''' </summary>
        LifecycleWorkflows_Read_All
        LifecycleWorkflows_ReadWrite_All
        ''' <summary>
        ''' The Mail members take 206 to 211: Mail_Read, Mail_ReadWrite, their Shared forms, then
        ''' Mail_Send and Mail_Send_Shared. For example, (" ", Mail_Read, Mail_Send) yields
        ''' "Mail.Read Mail.Send".
        ''' </summary>
        Mail_Read
        Mail_ReadWrite
        Mail_Read_Shared
        Mail_ReadWrite_Shared
        Mail_Send
        Mail_Send_Shared
        ''' <summary>
        ''' MailboxSettings_Read (212) and MailboxSettings_ReadWrite (213) are two-part names:
        ''' "MailboxSettings.Read" and "MailboxSettings.ReadWrite".
        ''' </summary>
        MailboxSettings_Read
        MailboxSettings_ReadWrite
        ''' <summary>
        ''' IMAP_AccessAsUser_All (214), POP_AccessAsUser_All (215) and SMTP_Send (216) keep their
        ''' uppercase prefixes in the strings. SMTP_Send is two-part: "SMTP.Send".
        ''' </summary>
        IMAP_AccessAsUser_All
        POP_AccessAsUser_All
        SMTP_Send
        ''' <summary>
        ''' ManagedTenants_Read_All is 217 and ManagedTenants_ReadWrite_All is 218.
        ''' </summary>
        ManagedTenants_Read_All
        ManagedTenants_ReadWrite_All
        ''' <summary>
        ''' Member_Read_Hidden is 219. Member_Read_Group, much later at 405, also starts with
        ''' Member.Read but ends in Group; the two are separate values.
        ''' </summary>
        Member_Read_Hidden
        ''' <summary>
        ''' The MultiTenantOrganization members take 220 to 222, in ReadBasic, Read, ReadWrite
        ''' order.
        ''' </summary>
        MultiTenantOrganization_ReadBasic_All
        MultiTenantOrganization_Read_All
        MultiTenantOrganization_ReadWrite_All
        ''' <summary>
        ''' NetworkAccessPolicy and NetworkAccessBranch interleave: Policy_Read_All is 223,
        ''' Branch_Read_All 224, Policy_ReadWrite_All 225 and Branch_ReadWrite_All 226.
        ''' </summary>
        NetworkAccessPolicy_Read_All
        NetworkAccessBranch_Read_All
        NetworkAccessPolicy_ReadWrite_All
        NetworkAccessBranch_ReadWrite_All
        ''' <summary>
        ''' The Notes members run from 227 to 231. Notes_Create (228) is a two-part name placed
        ''' between Notes_Read and Notes_ReadWrite.
        ''' </summary>
        Notes_Read
        Notes_Create
        Notes_ReadWrite
        Notes_Read_All
        Notes_ReadWrite_All
        ''' <summary>
        ''' Notifications_ReadWrite_CreatedByApp is 232 and ends in CreatedByApp.
        ''' UserActivity_ReadWrite_CreatedByApp (463) uses the same last segment.
        ''' </summary>
        Notifications_ReadWrite_CreatedByApp
        ''' <summary>
        ''' OnlineMeetings_Read (233) and OnlineMeetings_ReadWrite (234) are two-part.
        ''' OnlineMeetings_Read_All (238) and OnlineMeetings_ReadWrite_All (239) come after three
        ''' singular OnlineMeeting members, 235 to 237.
        ''' </summary>
        OnlineMeetings_Read
        OnlineMeetings_ReadWrite
        OnlineMeetingArtifact_Read_All
        OnlineMeetingRecording_Read_All
        OnlineMeetingTranscript_Read_All
        OnlineMeetings_Read_All
        OnlineMeetings_ReadWrite_All
        ''' <summary>
        ''' OnPremDirectorySynchronization (240, 241) and OnPremisesPublishingProfiles (242) use
        ''' different prefixes, OnPrem and OnPremises, each copied exactly. The four OpenID Connect
        ''' scopes then take 243 to 246.
        ''' </summary>
        OnPremDirectorySynchronization_Read_All
        OnPremDirectorySynchronization_ReadWrite_All
        OnPremisesPublishingProfiles_ReadWrite_All
        ''' <summary>
        ''' These four are OpenID Connect scopes rather than Graph permission names. They are
        ''' lowercase with no dots, and offline_access keeps its underscore in the string sent.
        ''' </summary>
        email
        offline_access
        ''' <summary>
        ''' openid is 245 and profile is 246; email is 243. With a space delimiter, (" ", openid,
        ''' profile, email) gives "openid profile email", in the order the scopes were passed.
        ''' </summary>
        openid
        profile
        ''' <summary>
        ''' Organization_Read_All (247) resumes the dotted permission names after the lowercase
        ''' OpenID Connect scopes.
        ''' </summary>
        Organization_Read_All
        Organization_ReadWrite_All
        OrgContact_Read_All
        ''' <summary>
        ''' People_Read (250) is two-part. People_Read_All (251) and the PeopleSettings pair (252,
        ''' 253) follow it.
        ''' </summary>
        People_Read
        People_Read_All
        PeopleSettings_Read_All
        PeopleSettings_ReadWrite_All
        ''' <summary>
        ''' PrivilegedAccess_ReadWrite ends in AzureAD (254), AzureADGroup (255) or AzureResources
        ''' (256), and that word is the last segment of each string. The Read counterparts come
        ''' later, at 261 to 263.
        ''' </summary>
        PrivilegedAccess_ReadWrite_AzureAD
        PrivilegedAccess_ReadWrite_AzureADGroup
        PrivilegedAccess_ReadWrite_AzureResources
        ''' <summary>
        ''' PrivilegedAssignmentSchedule and PrivilegedEligibilitySchedule alternate from 257 to
        ''' 260, Read before ReadWrite. All four end in AzureADGroup.
        ''' </summary>
        PrivilegedAssignmentSchedule_Read_AzureADGroup
        PrivilegedEligibilitySchedule_Read_AzureADGroup
        PrivilegedAssignmentSchedule_ReadWrite_AzureADGroup
        PrivilegedEligibilitySchedule_ReadWrite_AzureADGroup
        PrivilegedAccess_Read_AzureAD
        PrivilegedAccess_Read_AzureADGroup
        PrivilegedAccess_Read_AzureResources
        ''' <summary>
        ''' Place_Read_All is 264 and Place_ReadWrite_All is 265.
        ''' </summary>
        Place_Read_All
        Place_ReadWrite_All
        ''' <summary>
        ''' The Policy members run from 266 to 280. Only Policy_Read_All ends in All; the rest end
        ''' in a word such as ConditionalAccess. So Policy_ReadWrite_ConditionalAccess (273) becomes
        ''' "Policy.ReadWrite.ConditionalAccess".
        ''' </summary>
        Policy_Read_All
        Policy_Read_PermissionGrant
        Policy_ReadWrite_AccessReview
        Policy_ReadWrite_ApplicationConfiguration
        Policy_ReadWrite_AuthenticationFlows
        Policy_ReadWrite_AuthenticationMethod
        Policy_ReadWrite_Authorization
        Policy_ReadWrite_ConditionalAccess
        Policy_ReadWrite_ConsentRequest
        Policy_ReadWrite_CrossTenantAccess
        Policy_ReadWrite_FeatureRollout
        Policy_ReadWrite_PermissionGrant
        Policy_ReadWrite_SecurityDefaults
        Policy_ReadWrite_TrustFramework
        Policy_ReadWrite_MobilityManagement
        ''' <summary>
        ''' The Presence members take 281 to 284: Read, Read_All, ReadWrite and ReadWrite_All.
        ''' </summary>
        Presence_Read
        Presence_Read_All
        Presence_ReadWrite
        Presence_ReadWrite_All
        ''' <summary>
        ''' ProgramControl (285, 286), RecordsManagement (287, 288) and Reports_Read_All (289) are
        ''' plain three-part names.
        ''' </summary>
        ProgramControl_Read_All
        ProgramControl_ReadWrite_All
        RecordsManagement_Read_All
        RecordsManagement_ReadWrite_All
        Reports_Read_All
        ''' <summary>
        ''' The Role members span 290 to 304, with all Read forms first (290 to 297) and then the
        ''' ReadWrite forms (298 to 304). Most end in Directory, with AzureADGroup and Exchange
        ''' forms mixed in. RoleManagement_Read_All (292) is the only one that ends in All.
        ''' </summary>
        RoleAssignmentSchedule_Read_Directory
        RoleEligibilitySchedule_Read_Directory
        RoleManagement_Read_All
        RoleManagement_Read_Directory
        RoleManagementAlert_Read_Directory
        RoleManagementPolicy_Read_Directory
        RoleManagementPolicy_Read_AzureADGroup
        RoleManagement_Read_Exchange
        RoleAssignmentSchedule_ReadWrite_Directory
        RoleEligibilitySchedule_ReadWrite_Directory
        RoleManagement_ReadWrite_Directory
        RoleManagementAlert_ReadWrite_Directory
        RoleManagementPolicy_ReadWrite_Directory
        RoleManagementPolicy_ReadWrite_AzureADGroup
        RoleManagement_ReadWrite_Exchange
        ''' <summary>
        ''' Schedule_ReadWrite_All (305) comes before Schedule_Read_All (306).
        ''' </summary>
        Schedule_ReadWrite_All
        Schedule_Read_All
        ''' <summary>
        ''' ExternalConnection (307 to 309) and ExternalItem (310 to 312) each have Read_All,
        ''' ReadWrite_All and ReadWrite_OwnedBy, in that order.
        ''' </summary>
        ExternalConnection_Read_All
        ExternalConnection_ReadWrite_All
        ExternalConnection_ReadWrite_OwnedBy
        ExternalItem_Read_All
        ExternalItem_ReadWrite_All
        ExternalItem_ReadWrite_OwnedBy
        ''' <summary>
        ''' Acronym_Read_All (313), Bookmark_Read_All (314) and QnA_Read_All (315) have only a
        ''' Read_All form. QnA keeps its mixed case: "QnA.Read.All".
        ''' </summary>
        Acronym_Read_All
        Bookmark_Read_All
        QnA_Read_All
        ''' <summary>
        ''' SearchConfiguration_Read_All is 316 and SearchConfiguration_ReadWrite_All is 317.
        ''' </summary>
        SearchConfiguration_Read_All
        SearchConfiguration_ReadWrite_All
        ''' <summary>
        ''' AttackSimulation_Read_All is 318 and AttackSimulation_ReadWrite_All is 319. The three
        ''' Security pairs follow at 320 to 325.
        ''' </summary>
        AttackSimulation_Read_All
        AttackSimulation_ReadWrite_All
        SecurityActions_Read_All
        SecurityActions_ReadWrite_All
        SecurityAlert_Read_All
        SecurityAlert_ReadWrite_All
        SecurityEvents_Read_All
        SecurityEvents_ReadWrite_All
        ''' <summary>
        ''' ThreatIndicators_ReadWrite_OwnedBy (326) comes before ThreatIndicators_Read_All (327).
        ''' ThreatAssessment, ThreatHunting and ThreatIntelligence are far below, at 426 to 429.
        ''' </summary>
        ThreatIndicators_ReadWrite_OwnedBy
        ThreatIndicators_Read_All
        ''' <summary>
        ''' ServiceHealth_Read_All (328) and ServiceMessage_Read_All (329) are followed by
        ''' ServiceMessageViewpoint_Write (330), a two-part name: "ServiceMessageViewpoint.Write".
        ''' </summary>
        ServiceHealth_Read_All
        ServiceMessage_Read_All
        ServiceMessageViewpoint_Write
        ''' <summary>
        ''' The ShortNotes members take 331 to 334. ShortNotes is one segment and is separate from
        ''' the Notes members at 227 to 231.
        ''' </summary>
        ShortNotes_Read
        ShortNotes_ReadWrite
        ShortNotes_Read_All
        ShortNotes_ReadWrite_All
        ''' <summary>
        ''' The Sites members take 335 to 339. Sites_Selected (339) has only two segments,
        ''' "Sites.Selected", while the others end in All, such as "Sites.FullControl.All" (338).
        ''' </summary>
        Sites_Read_All
        Sites_ReadWrite_All
        Sites_Manage_All
        Sites_FullControl_All
        Sites_Selected
        ''' <summary>
        ''' Synchronization_Read_All is 340 and Synchronization_ReadWrite_All is 341. The hyphenated
        ''' SynchronizationData member then takes 342.
        ''' </summary>
        Synchronization_Read_All
        Synchronization_ReadWrite_All
        ''' <summary>
        ''' Maps to a hyphenated name, SynchronizationData-User.Upload, not a dotted one.
        ''' </summary>
        SynchronizationData_User_Upload
        ''' <summary>
        ''' SubjectRightsRequest_Read_All is 343, the first value after the hyphenated
        ''' synchronization member.
        ''' </summary>
        SubjectRightsRequest_Read_All
        SubjectRightsRequest_ReadWrite_All
        ''' <summary>
        ''' The Tasks members take 345 to 348 and alternate two-part and All forms. TermStore
        ''' follows at 349 and 350.
        ''' </summary>
        Tasks_Read
        Tasks_ReadWrite
        Tasks_Read_All
        Tasks_ReadWrite_All
        TermStore_Read_All
        TermStore_ReadWrite_All
        ''' <summary>
        ''' Team_ReadBasic_All (351) and Team_Create (352) use the singular Team. TeamTemplates,
        ''' TeamSettings, TeamMember and the Teams members each have their own prefix and their own
        ''' strings.
        ''' </summary>
        Team_ReadBasic_All
        Team_Create
        TeamTemplates_Read
        TeamTemplates_Read_All
        TeamSettings_Read_All
        TeamSettings_ReadWrite_All
        ''' <summary>
        ''' TeamsActivity_Read is 357, TeamsActivity_Send 358 and TeamsActivity_Read_All 359.
        ''' TeamsActivity.Send also appears with Chat (85), Group (407) and User (468) suffixes, and
        ''' all four are separate values with separate strings.
        ''' </summary>
        TeamsActivity_Read
        TeamsActivity_Send
        TeamsActivity_Read_All
        ''' <summary>
        ''' The TeamsAppInstallation members come in two blocks of thirteen in the same order, each
        ''' ending with a ResourceSpecificPermissionGrant member. The first block is 360 to 372
        ''' without All and the second is 373 to 385 with All. Each All form is therefore 13 above
        ''' its partner, for example ReadForUser at 360 and ReadForUser_All at 373.
        ''' </summary>
        TeamsAppInstallation_ReadForUser
        TeamsAppInstallation_ReadWriteForUser
        TeamsAppInstallation_ReadWriteSelfForUser
        TeamsAppInstallation_ReadForTeam
        TeamsAppInstallation_ReadWriteForTeam
        TeamsAppInstallation_ReadWriteSelfForTeam
        ''' <summary>
        ''' TeamsAppInstallation_ReadWriteAndConsentForChat is 366. ReadWriteAndConsentForChat stays
        ''' one segment, giving "TeamsAppInstallation.ReadWriteAndConsentForChat" with a single dot.
        ''' </summary>
        TeamsAppInstallation_ReadWriteAndConsentForChat
        TeamsAppInstallation_ReadWriteAndConsentForTeam
        TeamsAppInstallation_ReadWriteAndConsentSelfForChat
        TeamsAppInstallation_ReadWriteAndConsentSelfForTeam
        TeamsAppInstallation_ReadWriteAndConsentForUser
        TeamsAppInstallation_ReadWriteAndConsentSelfForUser
        ''' <summary>
        ''' ResourceSpecificPermissionGrant_ReadForUser is 372, the last member of the first block.
        ''' Its All partner is 385, at the end of the second block.
        ''' </summary>
        ResourceSpecificPermissionGrant_ReadForUser
        TeamsAppInstallation_ReadForUser_All
        TeamsAppInstallation_ReadWriteForUser_All
        TeamsAppInstallation_ReadWriteSelfForUser_All
        TeamsAppInstallation_ReadForTeam_All
        TeamsAppInstallation_ReadWriteForTeam_All
        TeamsAppInstallation_ReadWriteSelfForTeam_All
        TeamsAppInstallation_ReadWriteAndConsentForChat_All
        TeamsAppInstallation_ReadWriteAndConsentForTeam_All
        TeamsAppInstallation_ReadWriteAndConsentSelfForChat_All
        TeamsAppInstallation_ReadWriteAndConsentSelfForTeam_All
        TeamsAppInstallation_ReadWriteAndConsentForUser_All
        TeamsAppInstallation_ReadWriteAndConsentSelfForUser_All
        ResourceSpecificPermissionGrant_ReadForUser_All
        ''' <summary>
        ''' TeamworkAppSettings (386, 387) and TeamworkDevice (388, 389) are plain Read_All and
        ''' ReadWrite_All pairs.
        ''' </summary>
        TeamworkAppSettings_Read_All
        TeamworkAppSettings_ReadWrite_All
        TeamworkDevice_Read_All
        TeamworkDevice_ReadWrite_All
        ''' <summary>
        ''' TeamMember_Read_All is 390 and TeamMember_ReadWrite_All is 391.
        ''' </summary>
        TeamMember_Read_All
        TeamMember_ReadWrite_All
        ''' <summary>
        ''' Every member from TeamSettings_Read_Group (392) to TeamsActivity_Send_Group (407) ends
        ''' in Group. TeamSettings_Read_Group and TeamSettings_Read_All (355) are different values
        ''' with different strings.
        ''' </summary>
        TeamSettings_Read_Group
        TeamSettings_ReadWrite_Group
        ChannelSettings_Read_Group
        ChannelSettings_ReadWrite_Group
        ''' <summary>
        ''' Channel_Create_Group (396) and Channel_Delete_Group (397) differ from Channel_Create
        ''' (45) and Channel_Delete_All (46) only in the last segment.
        ''' </summary>
        Channel_Create_Group
        Channel_Delete_Group
        ChannelMessage_Read_Group
        TeamsAppInstallation_Read_Group
        TeamsTab_Read_Group
        TeamsTab_Create_Group
        TeamsTab_ReadWrite_Group
        TeamsTab_Delete_Group
        TeamMember_Read_Group
        Member_Read_Group
        ''' <summary>
        ''' Owner_Read_Group is 406 and has a one-word prefix: "Owner.Read.Group".
        ''' </summary>
        Owner_Read_Group
        TeamsActivity_Send_Group
        ''' <summary>
        ''' TeamsTab_Read_All (408), TeamsTab_ReadWrite_All (409) and TeamsTab_Create (410) follow
        ''' the Group block. TeamsTab_Create is two-part.
        ''' </summary>
        TeamsTab_Read_All
        TeamsTab_ReadWrite_All
        TeamsTab_Create
        ''' <summary>
        ''' The TeamsTab ReadWriteSelf members take 411 to 416. The three two-part forms for Chat,
        ''' Team and User come first, then the same three with All.
        ''' </summary>
        TeamsTab_ReadWriteSelfForChat
        TeamsTab_ReadWriteSelfForTeam
        TeamsTab_ReadWriteSelfForUser
        TeamsTab_ReadWriteSelfForChat_All
        TeamsTab_ReadWriteSelfForTeam_All
        TeamsTab_ReadWriteSelfForUser_All
        ''' <summary>
        ''' TeamworkTag_ReadWrite (417) comes before TeamworkTag_Read (418). The All pair follows in
        ''' the same ReadWrite-first order at 419 and 420.
        ''' </summary>
        TeamworkTag_ReadWrite
        TeamworkTag_Read
        TeamworkTag_ReadWrite_All
        TeamworkTag_Read_All
        ''' <summary>
        ''' CrossTenantInformation_ReadBasic_All is 421. Its first segment differs from
        ''' CrossTenantUserProfileSharing (91 to 94).
        ''' </summary>
        CrossTenantInformation_ReadBasic_All
        ''' <summary>
        ''' Agreement takes 422 and 423, and AgreementAcceptance takes 424 and 425.
        ''' AgreementAcceptance_Read is two-part.
        ''' </summary>
        Agreement_Read_All
        Agreement_ReadWrite_All
        AgreementAcceptance_Read
        AgreementAcceptance_Read_All
        ''' <summary>
        ''' ThreatAssessment_ReadWrite_All (426) comes before ThreatAssessment_Read_All (427).
        ''' ThreatHunting_Read_All (428) and ThreatIntelligence_Read_All (429) have no ReadWrite
        ''' form here.
        ''' </summary>
        ThreatAssessment_ReadWrite_All
        ThreatAssessment_Read_All
        ThreatHunting_Read_All
        ThreatIntelligence_Read_All
        ''' <summary>
        ''' Printer_Create (430) is two-part. Printer_FullControl_All (431) ends in All, like
        ''' Sites_FullControl_All (338).
        ''' </summary>
        Printer_Create
        Printer_FullControl_All
        Printer_Read_All
        Printer_ReadWrite_All
        ''' <summary>
        ''' The PrinterShare members take 434 to 436, in ReadBasic, Read, ReadWrite order.
        ''' </summary>
        PrinterShare_ReadBasic_All
        PrinterShare_Read_All
        PrinterShare_ReadWrite_All
        ''' <summary>
        ''' The PrintJob members from 437 to 445 alternate two-part and All forms.
        ''' PrintJob_Manage_All is placed apart, at 450, after the PrintConnector and PrintSettings
        ''' pairs.
        ''' </summary>
        PrintJob_Create
        PrintJob_Read
        PrintJob_Read_All
        PrintJob_ReadBasic
        PrintJob_ReadBasic_All
        PrintJob_ReadWrite
        PrintJob_ReadWrite_All
        PrintJob_ReadWriteBasic
        PrintJob_ReadWriteBasic_All
        PrintConnector_Read_All
        PrintConnector_ReadWrite_All
        PrintSettings_Read_All
        PrintSettings_ReadWrite_All
        PrintJob_Manage_All
        ''' <summary>
        ''' PrintTaskDefinition_ReadWrite_All is 451, the last of the print members.
        ''' </summary>
        PrintTaskDefinition_ReadWrite_All
        ''' <summary>
        ''' User_Read (452) and User_ReadWrite (453) are two-part, and User_ReadBasic_All (454) and
        ''' User_Read_All (455) follow. "User.Read.All" is also the literal that
        ''' GetSelectedScopesAsString returns for a Nothing array.
        ''' </summary>
        User_Read
        User_ReadWrite
        User_ReadBasic_All
        User_Read_All
        User_ReadWrite_All
        User_Invite_All
        ''' <summary>
        ''' User_EnableDisableAccount_All is 458 and keeps EnableDisableAccount as one segment.
        ''' </summary>
        User_EnableDisableAccount_All
        User_Export_All
        ''' <summary>
        ''' User_ManageIdentities_All is 460, the last member mapped to a "User." string before the
        ''' hyphenated LifeCycleInfo pair at 461 and 462.
        ''' </summary>
        User_ManageIdentities_All
        ''' <summary>
        ''' These two map to User-LifeCycleInfo with a hyphen, unlike the other User_ members, which
        ''' map to User. with a dot.
        ''' </summary>
        User_LifeCycleInfo_Read_All
        ''' <summary>
        ''' User_LifeCycleInfo_ReadWrite_All is 462 and maps to "User-LifeCycleInfo.ReadWrite.All".
        ''' </summary>
        User_LifeCycleInfo_ReadWrite_All
        ''' <summary>
        ''' UserActivity_ReadWrite_CreatedByApp is 463. UserActivity is a single segment, unlike the
        ''' hyphenated User-LifeCycleInfo just above.
        ''' </summary>
        UserActivity_ReadWrite_CreatedByApp
        ''' <summary>
        ''' The UserAuthenticationMethod members take 464 to 467 and alternate two-part and All
        ''' forms.
        ''' </summary>
        UserAuthenticationMethod_Read
        UserAuthenticationMethod_Read_All
        UserAuthenticationMethod_ReadWrite
        UserAuthenticationMethod_ReadWrite_All
        ''' <summary>
        ''' TeamsActivity_Send_User (468) sits apart from the other TeamsActivity members. Its
        ''' string is "TeamsActivity.Send.User".
        ''' </summary>
        TeamsActivity_Send_User
        ''' <summary>
        ''' VirtualEvent_Read is 469 and VirtualEvent_Read_All is 470.
        ''' </summary>
        VirtualEvent_Read
        VirtualEvent_Read_All
        ''' <summary>
        ''' WindowsUpdates_ReadWrite_All is 471, the highest value, so the enum has 472 members. A
        ''' member added after it would take 472 and would need its own map entry.
        ''' </summary>
        WindowsUpdates_ReadWrite_All
    End Enum

    ''' <summary>
    ''' Every member of Scopes needs exactly one entry here. A missing member still compiles, but
    ''' selecting it makes GetSelectedScopesAsString throw KeyNotFoundException. A member listed
    ''' twice makes the initializer's Add throw ArgumentException while this shared field is being
    ''' set up. That surfaces as a TypeInitializationException the first time any shared member of
    ''' the class is used. The strings go out as written, so their casing and punctuation must match
    ''' the permission names exactly. They cannot be built from the member names by turning
    ''' underscores into dots, because some names use a hyphen and offline_access keeps its
    ''' underscore.
    ''' </summary>
    Private Shared ReadOnly scopeMap As New Dictionary(Of Scopes, String) From {
        {Scopes.AccessReview_Read_All, "AccessReview.Read.All"},
        {Scopes.AccessReview_ReadWrite_All, "AccessReview.ReadWrite.All"},
        {Scopes.AccessReview_ReadWrite_Membership, "AccessReview.ReadWrite.Membership"},
        {Scopes.AdministrativeUnit_Read_All, "AdministrativeUnit.Read.All"},
        {Scopes.AdministrativeUnit_ReadWrite_All, "AdministrativeUnit.ReadWrite.All"},
        {Scopes.Analytics_Read, "Analytics.Read"},
        {Scopes.AppCatalog_Read_All, "AppCatalog.Read.All"},
        {Scopes.AppCatalog_ReadWrite_All, "AppCatalog.ReadWrite.All"},
        {Scopes.AppCatalog_Submit, "AppCatalog.Submit"},
        {Scopes.Application_Read_All, "Application.Read.All"},
        {Scopes.Application_ReadWrite_All, "Application.ReadWrite.All"},
        {Scopes.AppRoleAssignment_ReadWrite_All, "AppRoleAssignment.ReadWrite.All"},
        {Scopes.DelegatedPermissionGrant_ReadWrite_All, "DelegatedPermissionGrant.ReadWrite.All"},
        {Scopes.Application_ReadWrite_OwnedBy, "Application.ReadWrite.OwnedBy"},
        {Scopes.AuditLog_Read_All, "AuditLog.Read.All"},
        {Scopes.EventListener_Read_All, "EventListener.Read.All"},
        {Scopes.EventListener_ReadWrite_All, "EventListener.ReadWrite.All"},
        {Scopes.BitlockerKey_ReadBasic_All, "BitlockerKey.ReadBasic.All"},
        {Scopes.BitlockerKey_Read_All, "BitlockerKey.Read.All"},
        {Scopes.Bookings_Read_All, "Bookings.Read.All"},
        {Scopes.BookingsAppointment_ReadWrite_All, "BookingsAppointment.ReadWrite.All"},
        {Scopes.Bookings_ReadWrite_All, "Bookings.ReadWrite.All"},
        {Scopes.Bookings_Manage_All, "Bookings.Manage.All"},
        {Scopes.BrowserSiteLists_Read_All, "BrowserSiteLists.Read.All"},
        {Scopes.BrowserSiteLists_ReadWrite_All, "BrowserSiteLists.ReadWrite.All"},
        {Scopes.BusinessScenarioConfig_Read_All, "BusinessScenarioConfig.Read.All"},
        {Scopes.BusinessScenarioConfig_Read_OwnedBy, "BusinessScenarioConfig.Read.OwnedBy"},
        {Scopes.BusinessScenarioConfig_ReadWrite_All, "BusinessScenarioConfig.ReadWrite.All"},
        {Scopes.BusinessScenarioConfig_ReadWrite_OwnedBy, "BusinessScenarioConfig.ReadWrite.OwnedBy"},
        {Scopes.BusinessScenarioData_Read_OwnedBy, "BusinessScenarioData.Read.OwnedBy"},
        {Scopes.BusinessScenarioData_ReadWrite_OwnedBy, "BusinessScenarioData.ReadWrite.OwnedBy"},
        {Scopes.Calendars_Read, "Calendars.Read"},
        {Scopes.Calendars_Read_Shared, "Calendars.Read.Shared"},
        {Scopes.Calendars_ReadWrite, "Calendars.ReadWrite"},
        {Scopes.Calendars_ReadWrite_Shared, "Calendars.ReadWrite.Shared"},
        {Scopes.Calendars_ReadBasic, "Calendars.ReadBasic"},
        {Scopes.Calendars_ReadBasic_All, "Calendars.ReadBasic.All"},
        {Scopes.Calls_Initiate_All, "Calls.Initiate.All"},
        {Scopes.Calls_InitiateGroupCall_All, "Calls.InitiateGroupCall.All"},
        {Scopes.Calls_JoinGroupCall_All, "Calls.JoinGroupCall.All"},
        {Scopes.Calls_JoinGroupCallasGuest_All, "Calls.JoinGroupCallasGuest.All"},
        {Scopes.Calls_AccessMedia_All, "Calls.AccessMedia.All"},
        {Scopes.CallRecords_Read_All, "CallRecords.Read.All"},
        {Scopes.CallRecord_PstnCalls_Read_All, "CallRecord-PstnCalls.Read.All"},
        {Scopes.Channel_ReadBasic_All, "Channel.ReadBasic.All"},
        {Scopes.Channel_Create, "Channel.Create"},
        {Scopes.Channel_Delete_All, "Channel.Delete.All"},
        {Scopes.Teamwork_Migrate_All, "Teamwork.Migrate.All"},
        {Scopes.ChannelMember_Read_All, "ChannelMember.Read.All"},
        {Scopes.ChannelMember_ReadWrite_All, "ChannelMember.ReadWrite.All"},
        {Scopes.ChannelMessage_Read_All, "ChannelMessage.Read.All"},
        {Scopes.ChannelMessage_Send, "ChannelMessage.Send"},
        {Scopes.ChannelMessage_UpdatePolicyViolation_All, "ChannelMessage.UpdatePolicyViolation.All"},
        {Scopes.ChannelSettings_Read_All, "ChannelSettings.Read.All"},
        {Scopes.ChannelSettings_ReadWrite_All, "ChannelSettings.ReadWrite.All"},
        {Scopes.Chat_Read, "Chat.Read"},
        {Scopes.Chat_ReadBasic, "Chat.ReadBasic"},
        {Scopes.Chat_ReadWrite, "Chat.ReadWrite"},
        {Scopes.Chat_ManageDeletion_All, "Chat.ManageDeletion.All"},
        {Scopes.Chat_Read_WhereInstalled, "Chat.Read.WhereInstalled"},
        {Scopes.Chat_Read_All, "Chat.Read.All"},
        {Scopes.Chat_ReadBasic_WhereInstalled, "Chat.ReadBasic.WhereInstalled"},
        {Scopes.Chat_ReadBasic_All, "Chat.ReadBasic.All"},
        {Scopes.Chat_UpdatePolicyViolation_All, "Chat.UpdatePolicyViolation.All"},
        {Scopes.Chat_ReadWrite_WhereInstalled, "Chat.ReadWrite.WhereInstalled"},
        {Scopes.Chat_ReadWrite_All, "Chat.ReadWrite.All"},
        {Scopes.ChatMember_Read, "ChatMember.Read"},
        {Scopes.ChatMember_ReadWrite, "ChatMember.ReadWrite"},
        {Scopes.ChatMember_Read_WhereInstalled, "ChatMember.Read.WhereInstalled"},
        {Scopes.ChatMember_Read_All, "ChatMember.Read.All"},
        {Scopes.ChatMember_ReadWrite_WhereInstalled, "ChatMember.ReadWrite.WhereInstalled"},
        {Scopes.ChatMember_ReadWrite_All, "ChatMember.ReadWrite.All"},
        {Scopes.ChatSettings_Read_Chat, "ChatSettings.Read.Chat"},
        {Scopes.ChatSettings_ReadWrite_Chat, "ChatSettings.ReadWrite.Chat"},
        {Scopes.ChatMessage_Read_Chat, "ChatMessage.Read.Chat"},
        {Scopes.ChatMember_Read_Chat, "ChatMember.Read.Chat"},
        {Scopes.Chat_Manage_Chat, "Chat.Manage.Chat"},
        {Scopes.TeamsTab_Read_Chat, "TeamsTab.Read.Chat"},
        {Scopes.TeamsTab_Create_Chat, "TeamsTab.Create.Chat"},
        {Scopes.TeamsTab_Delete_Chat, "TeamsTab.Delete.Chat"},
        {Scopes.TeamsTab_ReadWrite_Chat, "TeamsTab.ReadWrite.Chat"},
        {Scopes.TeamsAppInstallation_Read_Chat, "TeamsAppInstallation.Read.Chat"},
        {Scopes.OnlineMeeting_ReadBasic_Chat, "OnlineMeeting.ReadBasic.Chat"},
        {Scopes.Calls_AccessMedia_Chat, "Calls.AccessMedia.Chat"},
        {Scopes.Calls_JoinGroupCalls_Chat, "Calls.JoinGroupCalls.Chat"},
        {Scopes.TeamsActivity_Send_Chat, "TeamsActivity.Send.Chat"},
        {Scopes.ChatMessage_Send, "ChatMessage.Send"},
        {Scopes.CloudPC_Read_All, "CloudPC.Read.All"},
        {Scopes.CloudPC_ReadWrite_All, "CloudPC.ReadWrite.All"},
        {Scopes.ConsentRequest_Read_All, "ConsentRequest.Read.All"},
        {Scopes.ConsentRequest_ReadWrite_All, "ConsentRequest.ReadWrite.All"},
        {Scopes.CrossTenantUserProfileSharing_Read, "CrossTenantUserProfileSharing.Read"},
        {Scopes.CrossTenantUserProfileSharing_Read_All, "CrossTenantUserProfileSharing.Read.All"},
        {Scopes.CrossTenantUserProfileSharing_ReadWrite, "CrossTenantUserProfileSharing.ReadWrite"},
        {Scopes.CrossTenantUserProfileSharing_ReadWrite_All, "CrossTenantUserProfileSharing.ReadWrite.All"},
        {Scopes.Contacts_Read, "Contacts.Read"},
        {Scopes.Contacts_Read_Shared, "Contacts.Read.Shared"},
        {Scopes.Contacts_ReadWrite, "Contacts.ReadWrite"},
        {Scopes.Contacts_ReadWrite_Shared, "Contacts.ReadWrite.Shared"},
        {Scopes.CustomAuthenticationExtension_Read_All, "CustomAuthenticationExtension.Read.All"},
        {Scopes.CustomAuthenticationExtension_ReadWrite_All, "CustomAuthenticationExtension.ReadWrite.All"},
        {Scopes.CustomSecAttributeAssignment_Read_All, "CustomSecAttributeAssignment.Read.All"},
        {Scopes.CustomSecAttributeAssignment_ReadWrite_All, "CustomSecAttributeAssignment.ReadWrite.All"},
        {Scopes.CustomSecAttributeDefinition_Read_All, "CustomSecAttributeDefinition.Read.All"},
        {Scopes.CustomSecAttributeDefinition_ReadWrite_All, "CustomSecAttributeDefinition.ReadWrite.All"},
        {Scopes.DeviceLocalCredential_ReadBasic_All, "DeviceLocalCredential.ReadBasic.All"},
        {Scopes.DeviceLocalCredential_Read_All, "DeviceLocalCredential.Read.All"},
        {Scopes.DelegatedAdminRelationship_Read_All, "DelegatedAdminRelationship.Read.All"},
        {Scopes.DelegatedAdminRelationship_ReadWrite_All, "DelegatedAdminRelationship.ReadWrite.All"},
        {Scopes.Device_Read, "Device.Read"},
        {Scopes.Device_Read_All, "Device.Read.All"},
        {Scopes.Device_Command, "Device.Command"},
        {Scopes.Device_ReadWrite_All, "Device.ReadWrite.All"},
        {Scopes.Directory_Read_All, "Directory.Read.All"},
        {Scopes.Directory_ReadWrite_All, "Directory.ReadWrite.All"},
        {Scopes.Directory_AccessAsUser_All, "Directory.AccessAsUser.All"},
        {Scopes.Directory_Write_Restricted, "Directory.Write.Restricted"},
        {Scopes.DirectoryRecommendations_Read_All, "DirectoryRecommendations.Read.All"},
        {Scopes.DirectoryRecommendations_ReadWrite_All, "DirectoryRecommendations.ReadWrite.All"},
        {Scopes.Domain_Read_All, "Domain.Read.All"},
        {Scopes.Domain_ReadWrite_All, "Domain.ReadWrite.All"},
        {Scopes.eDiscovery_Read_All, "eDiscovery.Read.All"},
        {Scopes.eDiscovery_ReadWrite_All, "eDiscovery.ReadWrite.All"},
        {Scopes.EduAdministration_Read, "EduAdministration.Read"},
        {Scopes.EduAdministration_ReadWrite, "EduAdministration.ReadWrite"},
        {Scopes.EduAssignments_ReadBasic, "EduAssignments.ReadBasic"},
        {Scopes.EduAssignments_ReadWriteBasic, "EduAssignments.ReadWriteBasic"},
        {Scopes.EduAssignments_Read, "EduAssignments.Read"},
        {Scopes.EduAssignments_ReadWrite, "EduAssignments.ReadWrite"},
        {Scopes.EduCurricula_Read, "EduCurricula.Read"},
        {Scopes.EduCurricula_ReadWrite, "EduCurricula.ReadWrite"},
        {Scopes.EduRoster_ReadBasic, "EduRoster.ReadBasic"},
        {Scopes.EduRoster_Read, "EduRoster.Read"},
        {Scopes.EduRoster_ReadWrite, "EduRoster.ReadWrite"},
        {Scopes.EduAdministration_Read_All, "EduAdministration.Read.All"},
        {Scopes.EduAdministration_ReadWrite_All, "EduAdministration.ReadWrite.All"},
        {Scopes.EduAssignments_ReadBasic_All, "EduAssignments.ReadBasic.All"},
        {Scopes.EduAssignments_ReadWriteBasic_All, "EduAssignments.ReadWriteBasic.All"},
        {Scopes.EduAssignments_Read_All, "EduAssignments.Read.All"},
        {Scopes.EduAssignments_ReadWrite_All, "EduAssignments.ReadWrite.All"},
        {Scopes.EduCurricula_Read_All, "EduCurricula.Read.All"},
        {Scopes.EduCurricula_ReadWrite_All, "EduCurricula.ReadWrite.All"},
        {Scopes.EduRoster_ReadBasic_All, "EduRoster.ReadBasic.All"},
        {Scopes.EduRoster_Read_All, "EduRoster.Read.All"},
        {Scopes.EduRoster_ReadWrite_All, "EduRoster.ReadWrite.All"},
        {Scopes.LearningContent_Read_All, "LearningContent.Read.All"},
        {Scopes.LearningContent_ReadWrite_All, "LearningContent.ReadWrite.All"},
        {Scopes.LearningProvider_Read, "LearningProvider.Read"},
        {Scopes.LearningProvider_ReadWrite, "LearningProvider.ReadWrite"},
        {Scopes.LearningAssignedCourse_Read, "LearningAssignedCourse.Read"},
        {Scopes.LearningSelfInitiatedCourse_Read, "LearningSelfInitiatedCourse.Read"},
        {Scopes.LearningAssignedCourse_Read_All, "LearningAssignedCourse.Read.All"},
        {Scopes.LearningSelfInitiatedCourse_Read_All, "LearningSelfInitiatedCourse.Read.All"},
        {Scopes.LearningAssignedCourse_ReadWrite_All, "LearningAssignedCourse.ReadWrite.All"},
        {Scopes.LearningSelfInitiatedCourse_ReadWrite_All, "LearningSelfInitiatedCourse.ReadWrite.All"},
        {Scopes.EntitlementManagement_ReadWrite_All, "EntitlementManagement.ReadWrite.All"},
        {Scopes.EntitlementManagement_Read_All, "EntitlementManagement.Read.All"},
        {Scopes.Files_Read, "Files.Read"},
        {Scopes.Files_Read_All, "Files.Read.All"},
        {Scopes.Files_ReadWrite, "Files.ReadWrite"},
        {Scopes.Files_ReadWrite_All, "Files.ReadWrite.All"},
        {Scopes.Financials_ReadWrite_All, "Financials.ReadWrite.All"},
        {Scopes.Group_Read_All, "Group.Read.All"},
        {Scopes.Group_ReadWrite_All, "Group.ReadWrite.All"},
        {Scopes.GroupMember_Read_All, "GroupMember.Read.All"},
        {Scopes.GroupMember_ReadWrite_All, "GroupMember.ReadWrite.All"},
        {Scopes.UnifiedGroupMember_Read_AsGuest, "UnifiedGroupMember.Read.AsGuest"},
        {Scopes.Group_Create, "Group.Create"},
        {Scopes.IdentityProvider_Read_All, "IdentityProvider.Read.All"},
        {Scopes.IdentityProvider_ReadWrite_All, "IdentityProvider.ReadWrite.All"},
        {Scopes.IdentityRiskEvent_Read_All, "IdentityRiskEvent.Read.All"},
        {Scopes.IdentityRiskyUser_Read_All, "IdentityRiskyUser.Read.All"},
        {Scopes.IdentityRiskyUser_ReadWrite_All, "IdentityRiskyUser.ReadWrite.All"},
        {Scopes.IdentityRiskyServicePrincipal_Read_All, "IdentityRiskyServicePrincipal.Read.All"},
        {Scopes.IdentityRiskyServicePrincipal_ReadWrite_All, "IdentityRiskyServicePrincipal.ReadWrite.All"},
        {Scopes.IdentityUserFlow_Read_All, "IdentityUserFlow.Read.All"},
        {Scopes.IdentityUserFlow_ReadWrite_All, "IdentityUserFlow.ReadWrite.All"},
        {Scopes.SecurityIncident_Read_All, "SecurityIncident.Read.All"},
        {Scopes.SecurityIncident_ReadWrite_All, "SecurityIncident.ReadWrite.All"},
        {Scopes.IndustryData_ReadBasic_All, "IndustryData.ReadBasic.All"},
        {Scopes.IndustryData_DataConnector_Read_All, "IndustryData-DataConnector.Read.All"},
        {Scopes.IndustryData_DataConnector_ReadWrite_All, "IndustryData-DataConnector.ReadWrite.All"},
        {Scopes.IndustryData_DataConnector_Upload, "IndustryData-DataConnector.Upload"},
        {Scopes.IndustryData_InboundFlow_Read_All, "IndustryData-InboundFlow.Read.All"},
        {Scopes.IndustryData_InboundFlow_ReadWrite_All, "IndustryData-InboundFlow.ReadWrite.All"},
        {Scopes.IndustryData_ReferenceDefinition_Read_All, "IndustryData-ReferenceDefinition.Read.All"},
        {Scopes.IndustryData_Run_Read_All, "IndustryData-Run.Read.All"},
        {Scopes.IndustryData_SourceSystem_Read_All, "IndustryData-SourceSystem.Read.All"},
        {Scopes.IndustryData_SourceSystem_ReadWrite_All, "IndustryData-SourceSystem.ReadWrite.All"},
        {Scopes.IndustryData_TimePeriod_Read_All, "IndustryData-TimePeriod.Read.All"},
        {Scopes.IndustryData_TimePeriod_ReadWrite_All, "IndustryData-TimePeriod.ReadWrite.All"},
        {Scopes.InformationProtectionPolicy_Read, "InformationProtectionPolicy.Read"},
        {Scopes.InformationProtectionPolicy_Read_All, "InformationProtectionPolicy.Read.All"},
        {Scopes.DeviceManagementApps_Read_All, "DeviceManagementApps.Read.All"},
        {Scopes.DeviceManagementApps_ReadWrite_All, "DeviceManagementApps.ReadWrite.All"},
        {Scopes.DeviceManagementConfiguration_Read_All, "DeviceManagementConfiguration.Read.All"},
        {Scopes.DeviceManagementConfiguration_ReadWrite_All, "DeviceManagementConfiguration.ReadWrite.All"},
        {Scopes.DeviceManagementManagedDevices_PrivilegedOperations_All, "DeviceManagementManagedDevices.PrivilegedOperations.All"},
        {Scopes.DeviceManagementManagedDevices_Read_All, "DeviceManagementManagedDevices.Read.All"},
        {Scopes.DeviceManagementManagedDevices_ReadWrite_All, "DeviceManagementManagedDevices.ReadWrite.All"},
        {Scopes.DeviceManagementRBAC_Read_All, "DeviceManagementRBAC.Read.All"},
        {Scopes.DeviceManagementRBAC_ReadWrite_All, "DeviceManagementRBAC.ReadWrite.All"},
        {Scopes.DeviceManagementServiceConfig_Read_All, "DeviceManagementServiceConfig.Read.All"},
        {Scopes.DeviceManagementServiceConfig_ReadWrite_All, "DeviceManagementServiceConfig.ReadWrite.All"},
        {Scopes.LifecycleWorkflows_Read_All, "LifecycleWorkflows.Read.All"},
        {Scopes.LifecycleWorkflows_ReadWrite_All, "LifecycleWorkflows.ReadWrite.All"},
        {Scopes.Mail_Read, "Mail.Read"},
        {Scopes.Mail_ReadWrite, "Mail.ReadWrite"},
        {Scopes.Mail_Read_Shared, "Mail.Read.Shared"},
        {Scopes.Mail_ReadWrite_Shared, "Mail.ReadWrite.Shared"},
        {Scopes.Mail_Send, "Mail.Send"},
        {Scopes.Mail_Send_Shared, "Mail.Send.Shared"},
        {Scopes.MailboxSettings_Read, "MailboxSettings.Read"},
        {Scopes.MailboxSettings_ReadWrite, "MailboxSettings.ReadWrite"},
        {Scopes.IMAP_AccessAsUser_All, "IMAP.AccessAsUser.All"},
        {Scopes.POP_AccessAsUser_All, "POP.AccessAsUser.All"},
        {Scopes.SMTP_Send, "SMTP.Send"},
        {Scopes.ManagedTenants_Read_All, "ManagedTenants.Read.All"},
        {Scopes.ManagedTenants_ReadWrite_All, "ManagedTenants.ReadWrite.All"},
        {Scopes.Member_Read_Hidden, "Member.Read.Hidden"},
        {Scopes.MultiTenantOrganization_ReadBasic_All, "MultiTenantOrganization.ReadBasic.All"},
        {Scopes.MultiTenantOrganization_Read_All, "MultiTenantOrganization.Read.All"},
        {Scopes.MultiTenantOrganization_ReadWrite_All, "MultiTenantOrganization.ReadWrite.All"},
        {Scopes.NetworkAccessPolicy_Read_All, "NetworkAccessPolicy.Read.All"},
        {Scopes.NetworkAccessBranch_Read_All, "NetworkAccessBranch.Read.All"},
        {Scopes.NetworkAccessPolicy_ReadWrite_All, "NetworkAccessPolicy.ReadWrite.All"},
        {Scopes.NetworkAccessBranch_ReadWrite_All, "NetworkAccessBranch.ReadWrite.All"},
        {Scopes.Notes_Read, "Notes.Read"},
        {Scopes.Notes_Create, "Notes.Create"},
        {Scopes.Notes_ReadWrite, "Notes.ReadWrite"},
        {Scopes.Notes_Read_All, "Notes.Read.All"},
        {Scopes.Notes_ReadWrite_All, "Notes.ReadWrite.All"},
        {Scopes.Notifications_ReadWrite_CreatedByApp, "Notifications.ReadWrite.CreatedByApp"},
        {Scopes.OnlineMeetings_Read, "OnlineMeetings.Read"},
        {Scopes.OnlineMeetings_ReadWrite, "OnlineMeetings.ReadWrite"},
        {Scopes.OnlineMeetingArtifact_Read_All, "OnlineMeetingArtifact.Read.All"},
        {Scopes.OnlineMeetingRecording_Read_All, "OnlineMeetingRecording.Read.All"},
        {Scopes.OnlineMeetingTranscript_Read_All, "OnlineMeetingTranscript.Read.All"},
        {Scopes.OnlineMeetings_Read_All, "OnlineMeetings.Read.All"},
        {Scopes.OnlineMeetings_ReadWrite_All, "OnlineMeetings.ReadWrite.All"},
        {Scopes.OnPremDirectorySynchronization_Read_All, "OnPremDirectorySynchronization.Read.All"},
        {Scopes.OnPremDirectorySynchronization_ReadWrite_All, "OnPremDirectorySynchronization.ReadWrite.All"},
        {Scopes.OnPremisesPublishingProfiles_ReadWrite_All, "OnPremisesPublishingProfiles.ReadWrite.All"},
        {Scopes.email, "email"},
        {Scopes.offline_access, "offline_access"},
        {Scopes.openid, "openid"},
        {Scopes.profile, "profile"},
        {Scopes.Organization_Read_All, "Organization.Read.All"},
        {Scopes.Organization_ReadWrite_All, "Organization.ReadWrite.All"},
        {Scopes.OrgContact_Read_All, "OrgContact.Read.All"},
        {Scopes.People_Read, "People.Read"},
        {Scopes.People_Read_All, "People.Read.All"},
        {Scopes.PeopleSettings_Read_All, "PeopleSettings.Read.All"},
        {Scopes.PeopleSettings_ReadWrite_All, "PeopleSettings.ReadWrite.All"},
        {Scopes.PrivilegedAccess_ReadWrite_AzureAD, "PrivilegedAccess.ReadWrite.AzureAD"},
        {Scopes.PrivilegedAccess_ReadWrite_AzureADGroup, "PrivilegedAccess.ReadWrite.AzureADGroup"},
        {Scopes.PrivilegedAccess_ReadWrite_AzureResources, "PrivilegedAccess.ReadWrite.AzureResources"},
        {Scopes.PrivilegedAssignmentSchedule_Read_AzureADGroup, "PrivilegedAssignmentSchedule.Read.AzureADGroup"},
        {Scopes.PrivilegedEligibilitySchedule_Read_AzureADGroup, "PrivilegedEligibilitySchedule.Read.AzureADGroup"},
        {Scopes.PrivilegedAssignmentSchedule_ReadWrite_AzureADGroup, "PrivilegedAssignmentSchedule.ReadWrite.AzureADGroup"},
        {Scopes.PrivilegedEligibilitySchedule_ReadWrite_AzureADGroup, "PrivilegedEligibilitySchedule.ReadWrite.AzureADGroup"},
        {Scopes.PrivilegedAccess_Read_AzureAD, "PrivilegedAccess.Read.AzureAD"},
        {Scopes.PrivilegedAccess_Read_AzureADGroup, "PrivilegedAccess.Read.AzureADGroup"},
        {Scopes.PrivilegedAccess_Read_AzureResources, "PrivilegedAccess.Read.AzureResources"},
        {Scopes.Place_Read_All, "Place.Read.All"},
        {Scopes.Place_ReadWrite_All, "Place.ReadWrite.All"},
        {Scopes.Policy_Read_All, "Policy.Read.All"},
        {Scopes.Policy_Read_PermissionGrant, "Policy.Read.PermissionGrant"},
        {Scopes.Policy_ReadWrite_AccessReview, "Policy.ReadWrite.AccessReview"},
        {Scopes.Policy_ReadWrite_ApplicationConfiguration, "Policy.ReadWrite.ApplicationConfiguration"},
        {Scopes.Policy_ReadWrite_AuthenticationFlows, "Policy.ReadWrite.AuthenticationFlows"},
        {Scopes.Policy_ReadWrite_AuthenticationMethod, "Policy.ReadWrite.AuthenticationMethod"},
        {Scopes.Policy_ReadWrite_Authorization, "Policy.ReadWrite.Authorization"},
        {Scopes.Policy_ReadWrite_ConditionalAccess, "Policy.ReadWrite.ConditionalAccess"},
        {Scopes.Policy_ReadWrite_ConsentRequest, "Policy.ReadWrite.ConsentRequest"},
        {Scopes.Policy_ReadWrite_CrossTenantAccess, "Policy.ReadWrite.CrossTenantAccess"},
        {Scopes.Policy_ReadWrite_FeatureRollout, "Policy.ReadWrite.FeatureRollout"},
        {Scopes.Policy_ReadWrite_PermissionGrant, "Policy.ReadWrite.PermissionGrant"},
        {Scopes.Policy_ReadWrite_SecurityDefaults, "Policy.ReadWrite.SecurityDefaults"},
        {Scopes.Policy_ReadWrite_TrustFramework, "Policy.ReadWrite.TrustFramework"},
        {Scopes.Policy_ReadWrite_MobilityManagement, "Policy.ReadWrite.MobilityManagement"},
        {Scopes.Presence_Read, "Presence.Read"},
        {Scopes.Presence_Read_All, "Presence.Read.All"},
        {Scopes.Presence_ReadWrite, "Presence.ReadWrite"},
        {Scopes.Presence_ReadWrite_All, "Presence.ReadWrite.All"},
        {Scopes.ProgramControl_Read_All, "ProgramControl.Read.All"},
        {Scopes.ProgramControl_ReadWrite_All, "ProgramControl.ReadWrite.All"},
        {Scopes.RecordsManagement_Read_All, "RecordsManagement.Read.All"},
        {Scopes.RecordsManagement_ReadWrite_All, "RecordsManagement.ReadWrite.All"},
        {Scopes.Reports_Read_All, "Reports.Read.All"},
        {Scopes.RoleAssignmentSchedule_Read_Directory, "RoleAssignmentSchedule.Read.Directory"},
        {Scopes.RoleEligibilitySchedule_Read_Directory, "RoleEligibilitySchedule.Read.Directory"},
        {Scopes.RoleManagement_Read_All, "RoleManagement.Read.All"},
        {Scopes.RoleManagement_Read_Directory, "RoleManagement.Read.Directory"},
        {Scopes.RoleManagementAlert_Read_Directory, "RoleManagementAlert.Read.Directory"},
        {Scopes.RoleManagementPolicy_Read_Directory, "RoleManagementPolicy.Read.Directory"},
        {Scopes.RoleManagementPolicy_Read_AzureADGroup, "RoleManagementPolicy.Read.AzureADGroup"},
        {Scopes.RoleManagement_Read_Exchange, "RoleManagement.Read.Exchange"},
        {Scopes.RoleAssignmentSchedule_ReadWrite_Directory, "RoleAssignmentSchedule.ReadWrite.Directory"},
        {Scopes.RoleEligibilitySchedule_ReadWrite_Directory, "RoleEligibilitySchedule.ReadWrite.Directory"},
        {Scopes.RoleManagement_ReadWrite_Directory, "RoleManagement.ReadWrite.Directory"},
        {Scopes.RoleManagementAlert_ReadWrite_Directory, "RoleManagementAlert.ReadWrite.Directory"},
        {Scopes.RoleManagementPolicy_ReadWrite_Directory, "RoleManagementPolicy.ReadWrite.Directory"},
        {Scopes.RoleManagementPolicy_ReadWrite_AzureADGroup, "RoleManagementPolicy.ReadWrite.AzureADGroup"},
        {Scopes.RoleManagement_ReadWrite_Exchange, "RoleManagement.ReadWrite.Exchange"},
        {Scopes.Schedule_ReadWrite_All, "Schedule.ReadWrite.All"},
        {Scopes.Schedule_Read_All, "Schedule.Read.All"},
        {Scopes.ExternalConnection_Read_All, "ExternalConnection.Read.All"},
        {Scopes.ExternalConnection_ReadWrite_All, "ExternalConnection.ReadWrite.All"},
        {Scopes.ExternalConnection_ReadWrite_OwnedBy, "ExternalConnection.ReadWrite.OwnedBy"},
        {Scopes.ExternalItem_Read_All, "ExternalItem.Read.All"},
        {Scopes.ExternalItem_ReadWrite_All, "ExternalItem.ReadWrite.All"},
        {Scopes.ExternalItem_ReadWrite_OwnedBy, "ExternalItem.ReadWrite.OwnedBy"},
        {Scopes.Acronym_Read_All, "Acronym.Read.All"},
        {Scopes.Bookmark_Read_All, "Bookmark.Read.All"},
        {Scopes.QnA_Read_All, "QnA.Read.All"},
        {Scopes.SearchConfiguration_Read_All, "SearchConfiguration.Read.All"},
        {Scopes.SearchConfiguration_ReadWrite_All, "SearchConfiguration.ReadWrite.All"},
        {Scopes.AttackSimulation_Read_All, "AttackSimulation.Read.All"},
        {Scopes.AttackSimulation_ReadWrite_All, "AttackSimulation.ReadWrite.All"},
        {Scopes.SecurityActions_Read_All, "SecurityActions.Read.All"},
        {Scopes.SecurityActions_ReadWrite_All, "SecurityActions.ReadWrite.All"},
        {Scopes.SecurityAlert_Read_All, "SecurityAlert.Read.All"},
        {Scopes.SecurityAlert_ReadWrite_All, "SecurityAlert.ReadWrite.All"},
        {Scopes.SecurityEvents_Read_All, "SecurityEvents.Read.All"},
        {Scopes.SecurityEvents_ReadWrite_All, "SecurityEvents.ReadWrite.All"},
        {Scopes.ThreatIndicators_ReadWrite_OwnedBy, "ThreatIndicators.ReadWrite.OwnedBy"},
        {Scopes.ThreatIndicators_Read_All, "ThreatIndicators.Read.All"},
        {Scopes.ServiceHealth_Read_All, "ServiceHealth.Read.All"},
        {Scopes.ServiceMessage_Read_All, "ServiceMessage.Read.All"},
        {Scopes.ServiceMessageViewpoint_Write, "ServiceMessageViewpoint.Write"},
        {Scopes.ShortNotes_Read, "ShortNotes.Read"},
        {Scopes.ShortNotes_ReadWrite, "ShortNotes.ReadWrite"},
        {Scopes.ShortNotes_Read_All, "ShortNotes.Read.All"},
        {Scopes.ShortNotes_ReadWrite_All, "ShortNotes.ReadWrite.All"},
        {Scopes.Sites_Read_All, "Sites.Read.All"},
        {Scopes.Sites_ReadWrite_All, "Sites.ReadWrite.All"},
        {Scopes.Sites_Manage_All, "Sites.Manage.All"},
        {Scopes.Sites_FullControl_All, "Sites.FullControl.All"},
        {Scopes.Sites_Selected, "Sites.Selected"},
        {Scopes.Synchronization_Read_All, "Synchronization.Read.All"},
        {Scopes.Synchronization_ReadWrite_All, "Synchronization.ReadWrite.All"},
        {Scopes.SynchronizationData_User_Upload, "SynchronizationData-User.Upload"},
        {Scopes.SubjectRightsRequest_Read_All, "SubjectRightsRequest.Read.All"},
        {Scopes.SubjectRightsRequest_ReadWrite_All, "SubjectRightsRequest.ReadWrite.All"},
        {Scopes.Tasks_Read, "Tasks.Read"},
        {Scopes.Tasks_ReadWrite, "Tasks.ReadWrite"},
        {Scopes.Tasks_Read_All, "Tasks.Read.All"},
        {Scopes.Tasks_ReadWrite_All, "Tasks.ReadWrite.All"},
        {Scopes.TermStore_Read_All, "TermStore.Read.All"},
        {Scopes.TermStore_ReadWrite_All, "TermStore.ReadWrite.All"},
        {Scopes.Team_ReadBasic_All, "Team.ReadBasic.All"},
        {Scopes.Team_Create, "Team.Create"},
        {Scopes.TeamTemplates_Read, "TeamTemplates.Read"},
        {Scopes.TeamTemplates_Read_All, "TeamTemplates.Read.All"},
        {Scopes.TeamSettings_Read_All, "TeamSettings.Read.All"},
        {Scopes.TeamSettings_ReadWrite_All, "TeamSettings.ReadWrite.All"},
        {Scopes.TeamsActivity_Read, "TeamsActivity.Read"},
        {Scopes.TeamsActivity_Send, "TeamsActivity.Send"},
        {Scopes.TeamsActivity_Read_All, "TeamsActivity.Read.All"},
        {Scopes.TeamsAppInstallation_ReadForUser, "TeamsAppInstallation.ReadForUser"},
        {Scopes.TeamsAppInstallation_ReadWriteForUser, "TeamsAppInstallation.ReadWriteForUser"},
        {Scopes.TeamsAppInstallation_ReadWriteSelfForUser, "TeamsAppInstallation.ReadWriteSelfForUser"},
        {Scopes.TeamsAppInstallation_ReadForTeam, "TeamsAppInstallation.ReadForTeam"},
        {Scopes.TeamsAppInstallation_ReadWriteForTeam, "TeamsAppInstallation.ReadWriteForTeam"},
        {Scopes.TeamsAppInstallation_ReadWriteSelfForTeam, "TeamsAppInstallation.ReadWriteSelfForTeam"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentForChat, "TeamsAppInstallation.ReadWriteAndConsentForChat"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentForTeam, "TeamsAppInstallation.ReadWriteAndConsentForTeam"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentSelfForChat, "TeamsAppInstallation.ReadWriteAndConsentSelfForChat"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentSelfForTeam, "TeamsAppInstallation.ReadWriteAndConsentSelfForTeam"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentForUser, "TeamsAppInstallation.ReadWriteAndConsentForUser"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentSelfForUser, "TeamsAppInstallation.ReadWriteAndConsentSelfForUser"},
        {Scopes.ResourceSpecificPermissionGrant_ReadForUser, "ResourceSpecificPermissionGrant.ReadForUser"},
        {Scopes.TeamsAppInstallation_ReadForUser_All, "TeamsAppInstallation.ReadForUser.All"},
        {Scopes.TeamsAppInstallation_ReadWriteForUser_All, "TeamsAppInstallation.ReadWriteForUser.All"},
        {Scopes.TeamsAppInstallation_ReadWriteSelfForUser_All, "TeamsAppInstallation.ReadWriteSelfForUser.All"},
        {Scopes.TeamsAppInstallation_ReadForTeam_All, "TeamsAppInstallation.ReadForTeam.All"},
        {Scopes.TeamsAppInstallation_ReadWriteForTeam_All, "TeamsAppInstallation.ReadWriteForTeam.All"},
        {Scopes.TeamsAppInstallation_ReadWriteSelfForTeam_All, "TeamsAppInstallation.ReadWriteSelfForTeam.All"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentForChat_All, "TeamsAppInstallation.ReadWriteAndConsentForChat.All"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentForTeam_All, "TeamsAppInstallation.ReadWriteAndConsentForTeam.All"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentSelfForChat_All, "TeamsAppInstallation.ReadWriteAndConsentSelfForChat.All"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentSelfForTeam_All, "TeamsAppInstallation.ReadWriteAndConsentSelfForTeam.All"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentForUser_All, "TeamsAppInstallation.ReadWriteAndConsentForUser.All"},
        {Scopes.TeamsAppInstallation_ReadWriteAndConsentSelfForUser_All, "TeamsAppInstallation.ReadWriteAndConsentSelfForUser.All"},
        {Scopes.ResourceSpecificPermissionGrant_ReadForUser_All, "ResourceSpecificPermissionGrant.ReadForUser.All"},
        {Scopes.TeamworkAppSettings_Read_All, "TeamworkAppSettings.Read.All"},
        {Scopes.TeamworkAppSettings_ReadWrite_All, "TeamworkAppSettings.ReadWrite.All"},
        {Scopes.TeamworkDevice_Read_All, "TeamworkDevice.Read.All"},
        {Scopes.TeamworkDevice_ReadWrite_All, "TeamworkDevice.ReadWrite.All"},
        {Scopes.TeamMember_Read_All, "TeamMember.Read.All"},
        {Scopes.TeamMember_ReadWrite_All, "TeamMember.ReadWrite.All"},
        {Scopes.TeamSettings_Read_Group, "TeamSettings.Read.Group"},
        {Scopes.TeamSettings_ReadWrite_Group, "TeamSettings.ReadWrite.Group"},
        {Scopes.ChannelSettings_Read_Group, "ChannelSettings.Read.Group"},
        {Scopes.ChannelSettings_ReadWrite_Group, "ChannelSettings.ReadWrite.Group"},
        {Scopes.Channel_Create_Group, "Channel.Create.Group"},
        {Scopes.Channel_Delete_Group, "Channel.Delete.Group"},
        {Scopes.ChannelMessage_Read_Group, "ChannelMessage.Read.Group"},
        {Scopes.TeamsAppInstallation_Read_Group, "TeamsAppInstallation.Read.Group"},
        {Scopes.TeamsTab_Read_Group, "TeamsTab.Read.Group"},
        {Scopes.TeamsTab_Create_Group, "TeamsTab.Create.Group"},
        {Scopes.TeamsTab_ReadWrite_Group, "TeamsTab.ReadWrite.Group"},
        {Scopes.TeamsTab_Delete_Group, "TeamsTab.Delete.Group"},
        {Scopes.TeamMember_Read_Group, "TeamMember.Read.Group"},
        {Scopes.Member_Read_Group, "Member.Read.Group"},
        {Scopes.Owner_Read_Group, "Owner.Read.Group"},
        {Scopes.TeamsActivity_Send_Group, "TeamsActivity.Send.Group"},
        {Scopes.TeamsTab_Read_All, "TeamsTab.Read.All"},
        {Scopes.TeamsTab_ReadWrite_All, "TeamsTab.ReadWrite.All"},
        {Scopes.TeamsTab_Create, "TeamsTab.Create"},
        {Scopes.TeamsTab_ReadWriteSelfForChat, "TeamsTab.ReadWriteSelfForChat"},
        {Scopes.TeamsTab_ReadWriteSelfForTeam, "TeamsTab.ReadWriteSelfForTeam"},
        {Scopes.TeamsTab_ReadWriteSelfForUser, "TeamsTab.ReadWriteSelfForUser"},
        {Scopes.TeamsTab_ReadWriteSelfForChat_All, "TeamsTab.ReadWriteSelfForChat.All"},
        {Scopes.TeamsTab_ReadWriteSelfForTeam_All, "TeamsTab.ReadWriteSelfForTeam.All"},
        {Scopes.TeamsTab_ReadWriteSelfForUser_All, "TeamsTab.ReadWriteSelfForUser.All"},
        {Scopes.TeamworkTag_ReadWrite, "TeamworkTag.ReadWrite"},
        {Scopes.TeamworkTag_Read, "TeamworkTag.Read"},
        {Scopes.TeamworkTag_ReadWrite_All, "TeamworkTag.ReadWrite.All"},
        {Scopes.TeamworkTag_Read_All, "TeamworkTag.Read.All"},
        {Scopes.CrossTenantInformation_ReadBasic_All, "CrossTenantInformation.ReadBasic.All"},
        {Scopes.Agreement_Read_All, "Agreement.Read.All"},
        {Scopes.Agreement_ReadWrite_All, "Agreement.ReadWrite.All"},
        {Scopes.AgreementAcceptance_Read, "AgreementAcceptance.Read"},
        {Scopes.AgreementAcceptance_Read_All, "AgreementAcceptance.Read.All"},
        {Scopes.ThreatAssessment_ReadWrite_All, "ThreatAssessment.ReadWrite.All"},
        {Scopes.ThreatAssessment_Read_All, "ThreatAssessment.Read.All"},
        {Scopes.ThreatHunting_Read_All, "ThreatHunting.Read.All"},
        {Scopes.ThreatIntelligence_Read_All, "ThreatIntelligence.Read.All"},
        {Scopes.Printer_Create, "Printer.Create"},
        {Scopes.Printer_FullControl_All, "Printer.FullControl.All"},
        {Scopes.Printer_Read_All, "Printer.Read.All"},
        {Scopes.Printer_ReadWrite_All, "Printer.ReadWrite.All"},
        {Scopes.PrinterShare_ReadBasic_All, "PrinterShare.ReadBasic.All"},
        {Scopes.PrinterShare_Read_All, "PrinterShare.Read.All"},
        {Scopes.PrinterShare_ReadWrite_All, "PrinterShare.ReadWrite.All"},
        {Scopes.PrintJob_Create, "PrintJob.Create"},
        {Scopes.PrintJob_Read, "PrintJob.Read"},
        {Scopes.PrintJob_Read_All, "PrintJob.Read.All"},
        {Scopes.PrintJob_ReadBasic, "PrintJob.ReadBasic"},
        {Scopes.PrintJob_ReadBasic_All, "PrintJob.ReadBasic.All"},
        {Scopes.PrintJob_ReadWrite, "PrintJob.ReadWrite"},
        {Scopes.PrintJob_ReadWrite_All, "PrintJob.ReadWrite.All"},
        {Scopes.PrintJob_ReadWriteBasic, "PrintJob.ReadWriteBasic"},
        {Scopes.PrintJob_ReadWriteBasic_All, "PrintJob.ReadWriteBasic.All"},
        {Scopes.PrintConnector_Read_All, "PrintConnector.Read.All"},
        {Scopes.PrintConnector_ReadWrite_All, "PrintConnector.ReadWrite.All"},
        {Scopes.PrintSettings_Read_All, "PrintSettings.Read.All"},
        {Scopes.PrintSettings_ReadWrite_All, "PrintSettings.ReadWrite.All"},
        {Scopes.PrintJob_Manage_All, "PrintJob.Manage.All"},
        {Scopes.PrintTaskDefinition_ReadWrite_All, "PrintTaskDefinition.ReadWrite.All"},
        {Scopes.User_Read, "User.Read"},
        {Scopes.User_ReadWrite, "User.ReadWrite"},
        {Scopes.User_ReadBasic_All, "User.ReadBasic.All"},
        {Scopes.User_Read_All, "User.Read.All"},
        {Scopes.User_ReadWrite_All, "User.ReadWrite.All"},
        {Scopes.User_Invite_All, "User.Invite.All"},
        {Scopes.User_EnableDisableAccount_All, "User.EnableDisableAccount.All"},
        {Scopes.User_Export_All, "User.Export.All"},
        {Scopes.User_ManageIdentities_All, "User.ManageIdentities.All"},
        {Scopes.User_LifeCycleInfo_Read_All, "User-LifeCycleInfo.Read.All"},
        {Scopes.User_LifeCycleInfo_ReadWrite_All, "User-LifeCycleInfo.ReadWrite.All"},
        {Scopes.UserActivity_ReadWrite_CreatedByApp, "UserActivity.ReadWrite.CreatedByApp"},
        {Scopes.UserAuthenticationMethod_Read, "UserAuthenticationMethod.Read"},
        {Scopes.UserAuthenticationMethod_Read_All, "UserAuthenticationMethod.Read.All"},
        {Scopes.UserAuthenticationMethod_ReadWrite, "UserAuthenticationMethod.ReadWrite"},
        {Scopes.UserAuthenticationMethod_ReadWrite_All, "UserAuthenticationMethod.ReadWrite.All"},
        {Scopes.TeamsActivity_Send_User, "TeamsActivity.Send.User"},
        {Scopes.VirtualEvent_Read, "VirtualEvent.Read"},
        {Scopes.VirtualEvent_Read_All, "VirtualEvent.Read.All"},
        {Scopes.WindowsUpdates_ReadWrite_All, "WindowsUpdates.ReadWrite.All"}
    }

    ''' <summary>
    ''' Turns the chosen scopes into one delimited string. Output order follows argument order, and
    ''' nothing is sorted or de-duplicated. Returns "User.Read.All" when the array is Nothing.
    ''' Throws KeyNotFoundException for any scope with no entry in scopeMap.
    ''' </summary>
    Public Shared Function GetSelectedScopesAsString(delimiter As String, ParamArray selectedScopes() As Scopes) As String
        ' Only an explicit Nothing for the array reaches this branch. A call that lists no scopes
        ' gets an empty array from ParamArray, skips this check, and returns an empty string from
        ' the Join below. This fallback returns before the delimiter default is applied, so the
        ' delimiter argument is ignored here; a single scope needs none.
        If selectedScopes Is Nothing Then
            ' The literal is written out here rather than read from scopeMap, so it stays
            ' "User.Read.All" even if the map entry for User_Read_All (455) changes. It is never
            ' split or joined, so with a delimiter of ";" and a Nothing array the result is still
            ' this single name.
            Return "User.Read.All"
        End If

        ' Scopes are looked up in the order given and duplicates are kept, so (Mail_Read,
        ' Mail_Read) becomes "Mail.Read,Mail.Read". A value outside the enum, such as CType(9999,
        ' Scopes), has no entry and throws KeyNotFoundException here, before the delimiter is
        ' checked. ToArray runs the lookups at once, so any failure surfaces inside this call
        ' rather than later.
        Dim selectedScopeStrings() As String = selectedScopes.Select(Function(scope) scopeMap(scope)).ToArray()

        ' Only Nothing or "" falls back to a comma; any other string, including a single space, is
        ' used unchanged. OAuth 2.0 requests separate scopes with spaces, so a caller building
        ' such a request passes " " itself: (" ", User_Read, offline_access) gives "User.Read
        ' offline_access".
        If String.IsNullOrEmpty(delimiter) Then
            ' The delimiter parameter is not declared ByRef, so it is passed by value and
            ' reassigning it here changes only the local copy; the caller's variable keeps its
            ' Nothing or "". A delimiter of several characters is used whole: (", ", Mail_Read,
            ' Mail_Send) gives "Mail.Read, Mail.Send".
            delimiter = ","
        End If

        ' With one scope the delimiter never appears, and with an empty array the result is "".
        ' Example: (Nothing, Mail_Read, Mail_Send) gives "Mail.Read,Mail.Send".
        Return String.Join(delimiter, selectedScopeStrings)
    End Function
End Class

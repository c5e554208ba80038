// Migration choices of the wizard (mailbox type, scripts, rights, start time) and the Office 365 account types it keeps.
using System;

namespace Ellerix.TORRADORCommon.DomainObjects
{
    [Serializable]
    public class MigrationOptions
    {
        public enum MailboxCreateType
        {
            /// <summary>
            /// MailUser repeats MailEnabledUser's value 3, so MailEnabledContact continues at 4 and
            /// Equipment ends at 9. Inserting a member shifts every later value saved in existing
            /// package files.
            /// </summary>
            None, Legacy, MailboxEnabledUser, MailEnabledUser, MailUser = MailEnabledUser, MailEnabledContact,
            AssociatedExternalMailbox, LinkedMailboxDisabledAccount, Room, Share, Equipment
        }

        /// <summary>
        /// New options start at Legacy rather than None.
        /// </summary>
        public MailboxCreateType CreateMailboxAsType { get; set; } = MailboxCreateType.Legacy;
        public bool CreateLinkedMailboxes, MigrationStartTimeSet;
        public bool AssignSourceWindowsAccountRighttoTarget { get; set; }
        public bool CreateAssociatedMailboxes { get; set; }
        public bool DisableSourceWindowsAccountPostMigration { get; set; }
        public bool InstallPerformanceCounter { get; set; }
        public bool MigrateMailboxAccessRights { get; set; }
        public bool MigrateSendAsPermissions { get; set; }
        public bool ModifySourceLegacyDNWhenCoexisting { get; set; }
        public bool PreserveExchangeDNonTargetObject { get; set; }
        public bool PreserveTargetPrimaryEmailAddress { get; set; }
        public bool UseExistingAssociatedExternalAccount { get; set; }
        /// <summary>
        /// Without an initializer this stays DateTime.MinValue until it is set.
        /// </summary>
        public DateTime MigrationStartTime;
        public object DefaultLanguage;
        public ADEnvironment AssociatedExternalAccountDomainInfo;
        /// <summary>
        /// The four script slots are created with each instance, so a new options object never
        /// holds null for them.
        /// </summary>
        public ScriptOptions PreBatchScript { get; set; } = new ScriptOptions();
        public ScriptOptions PreMailboxScript { get; set; } = new ScriptOptions();
        public ScriptOptions PostMailboxScript { get; set; } = new ScriptOptions();
        public ScriptOptions FinalizationScript { get; set; } = new ScriptOptions();
    }

    [Serializable]
    public class ScriptOptions
    {
        public bool RunScript, WaitForScript;
        /// <summary>
        /// Defaults are empty strings rather than null, and a parameter collection is created with
        /// each instance.
        /// </summary>
        public string ScriptFile = "", ScriptEngine = "", ScriptParameters = "";
        public ParametersCollection ScriptParameterCollection = new ParametersCollection();
    }

    [Serializable]
    public class Office365UserCreateOptions
    {
        public string CountryCode = "", NewPassword = "", Office365SelectedUPNDomain = "";
        public bool MakeUserChangePassword, UseAutoPassword;
        public string GetCountryCode() => CountryCode;
    }

    [Serializable]
    public class EllerixOffice365ServiceAccount
    {
        /// <summary>
        /// DispalyName keeps its spelling as a serialized field name, and Username simply returns
        /// UPN.
        /// </summary>
        public string ID, DispalyName, UPN, Guid, Password;
        public string Username => UPN;
        public EllerixOffice365ServiceAccount() { }
        /// <summary>
        /// Arguments are assigned in the order id, display name, UPN, GUID, password.
        /// </summary>
        public EllerixOffice365ServiceAccount(string id, string displayName, string upn, string guid, string password)
        {
            ID = id; DispalyName = displayName; UPN = upn; Guid = guid; Password = password;
        }
    }
}

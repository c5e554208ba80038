// Migration choices of the wizard (mailbox type, scripts, rights, start time) and the Office 365 account types it keeps.
using System;

namespace Ellerix.TORRADORCommon.DomainObjects
{
    [Serializable]
    public class MigrationOptions
    {
        public enum MailboxCreateType
        {
            None, Legacy, MailboxEnabledUser, MailEnabledUser, MailUser = MailEnabledUser, MailEnabledContact,
            AssociatedExternalMailbox, LinkedMailboxDisabledAccount, Room, Share, Equipment
        }

        public MailboxCreateType CreateMailboxAsType = MailboxCreateType.Legacy;
        public bool AssignSourceWindowsAccountRighttoTarget, CreateAssociatedMailboxes, CreateLinkedMailboxes, DisableSourceWindowsAccountPostMigration,
            InstallPerformanceCounter, MigrateMailboxAccessRights, MigrateSendAsPermissions, MigrationStartTimeSet, ModifySourceLegacyDNWhenCoexisting,
            PreserveExchangeDNonTargetObject, PreserveTargetPrimaryEmailAddress, UseExistingAssociatedExternalAccount;
        public DateTime MigrationStartTime;
        public object DefaultLanguage;
        public ADEnvironment AssociatedExternalAccountDomainInfo;
        public ScriptOptions PreBatchScript = new ScriptOptions(), PreMailboxScript = new ScriptOptions(), PostMailboxScript = new ScriptOptions(), FinalizationScript = new ScriptOptions();
    }

    [Serializable]
    public class ScriptOptions
    {
        public bool RunScript, WaitForScript;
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
        public string ID, DispalyName, UPN, Guid, Password;
        public EllerixOffice365ServiceAccount() { }
        public EllerixOffice365ServiceAccount(string id, string displayName, string upn, string guid, string password)
        {
            ID = id; DispalyName = displayName; UPN = upn; Guid = guid; Password = password;
        }
    }
}

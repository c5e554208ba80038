// A migration batch as the wizard builds it and the console and worker read it: environments, versions, UI settings, Office 365 accounts and the selections; saved to and loaded from a file.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using static Ellerix.TORRADORCommon.EnumAndConstant;

namespace Ellerix.TORRADORCommon.DomainObjects
{
    /// <summary>
    /// SaveToFile writes the whole object graph with BinaryFormatter, so every object reachable
    /// from a serialized field must be serializable or the save throws.
    /// </summary>
    [Serializable]
    public class MigrationPackage
    {
        public Version PackageVersion;
        public string BatchName, CreatedBy, WizardHostDNPath, SettingFilePath;
        public Guid BatchGUID, WorkstationGuid;
        /// <summary>
        /// The creation time is stamped when the object is constructed. BinaryFormatter does not
        /// run initializers on load, so a loaded package keeps its saved stamp.
        /// </summary>
        public DateTime DateCreatedUTC = DateTime.UtcNow;
        public bool IsDryRunMode, IsExpress, IsOem, ProvisionandPause, UseBackgroundMigrator, BatchInCloud, EnableO365DirSyncAfterProvisioning, UseDefaultSettingsOnEachLoad;
        public int OriginalBatchCount;
        public MigrationScenario CurrentMigrationScenario;
        public MigrationType MigrationType = new MigrationType();
        public ADEnvironment SourceEnvironment = new ADEnvironment(), TargetEnvironment = new ADEnvironment();
        public Office365Info SourceOffice365Info = new Office365Info(), TargetOffice365Info = new Office365Info();
        public ADLDSSettings ADLDSSettings = new ADLDSSettings();
        public UISettings UISettings = new UISettings();
        public List<string> ExchangeServersForLatencyTests = new List<string>();
        public MigrationSelections MigrationSelections = new MigrationSelections();
        /// <summary>
        /// These fields are skipped by serialization and come back null after LoadFromFile.
        /// </summary>
        [NonSerialized] public object SourceActiveDirectory, TargetActiveDirectory;

        public Version PackageVersionConstantInternal => new Version(6, 7, 0, 0);

        private bool? _o365Source, _o365Target;
        /// <summary>
        /// Until set, each flag follows MigrationType's version; for example, a source version of
        /// Office365 reads true. Once assigned, the stored value wins even if MigrationType
        /// changes, and it is saved with the package.
        /// </summary>
        public bool IsOffice365BasedSource { get => _o365Source ?? MigrationType.SourceExchangeVersion == MigrationType.ExchangeVersion.Office365; set => _o365Source = value; }
        public bool IsOffice365BasedTarget { get => _o365Target ?? MigrationType.TargetExchangeVersion == MigrationType.ExchangeVersion.Office365; set => _o365Target = value; }

        public void SaveToFile(string path)
        {
            // FileMode.Create overwrites any existing file, and FileShare.None blocks other
            // openers while the write runs.
            using (var fs = new FileStream(path, FileMode.Create, FileAccess.Write, FileShare.None))
                new BinaryFormatter().Serialize(fs, this);
        }

        public static MigrationPackage LoadFromFile(string path)
        {
            // The cast throws when the file holds some other type; other readers may have the file
            // open at the same time.
            using (var fs = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read))
                return (MigrationPackage)new BinaryFormatter().Deserialize(fs);
        }
    }

    [Serializable]
    public class UISettings
    {
        public UICOExistence UICOExistenceSettings = new UICOExistence();
        public ClientProfileProvisioning UIClientProfileProvision = new ClientProfileProvisioning();
        public DataMigrationOptions UIDataMigrationOptions = new DataMigrationOptions();
        public MigrationOptions UIMigrationOptions = new MigrationOptions();
        public TargetProperties UITargetProperties = new TargetProperties();
    }

    [Serializable]
    public class TargetProperties
    {
        public ActiveDirectorySettings ActiveDirectorySettings = new ActiveDirectorySettings();
        public ExchangeSettings ExchangeSettings = new ExchangeSettings();
    }

    [Serializable]
    public class ActiveDirectorySettings
    {
        public AccountOptions AccountOptions = new AccountOptions();
        public UserADProfileOptions UserADProfileOptions = new UserADProfileOptions();
    }

    [Serializable]
    public class AccountOptions { public bool MigrateDisplayAttributes; }

    [Serializable]
    public class UserADProfileOptions { public string LogOnScript = "", ProfilePath = ""; }

    [Serializable]
    public class Office365Info
    {
        public string Office365UserName, Office365Password, DefaultOffice365UsageLocation;
        public int MaxServiceAccounts;
        public List<EllerixOffice365ServiceAccount> ServiceAccounts = new List<EllerixOffice365ServiceAccount>();
        public O365JumpMailbox JumpMailbox = new O365JumpMailbox();
        public O365SecurityGroup Office365SecurityGroup = new O365SecurityGroup();

        public void SetOffice365Password(string password) { Office365Password = password; }

        /// <summary>
        /// Returns the service accounts' UPNs in list order, including any null ones.
        /// </summary>
        public List<string> GetListOFServiceAccountForGroupMembership() => ServiceAccounts.Select(a => a.UPN).ToList();
    }

    /// <summary>
    /// Both members are typed loosely, so whatever is assigned must itself be serializable for the
    /// package to save.
    /// </summary>
    [Serializable]
    public class O365JumpMailbox { public IO365JumpMailboxUser JumpMailbox; public object AutoDiscoverInfo; }

    // The tenant user that serves as the jump mailbox (010's MsolUser): the members its callers read.
    public interface IO365JumpMailboxUser
    {
        string DisplayName { get; }
        string ID { get; }
        string UserPrincipalName { get; }
        List<string> ProxyAddresses { get; }
    }

    /// <summary>
    /// Group is an untyped object and needs the same serializable object for SaveToFile to succeed.
    /// </summary>
    [Serializable]
    public class O365SecurityGroup { public object Group; }
}

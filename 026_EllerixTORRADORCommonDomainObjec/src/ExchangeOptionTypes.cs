// Option types the Exchange UI settings hold (size and storage limits, UM, ActiveSync and MRM choices).
using System;
using static Ellerix.TORRADORCommon.EllerixADHelperClass;

namespace Ellerix.TORRADORCommon.DomainObjects
{
    // The numbers are the wizard's option sets (DataValue): 0 "Dont change", 1 "Copy setting from source",
    // 2 "Enable on target", 3 "Disable on target". The Office 365 paths call the copy PlugIn_Specific.
    public enum UIOptionsSet
    {
        /// <summary>
        /// Aliases share one underlying value, so they compare equal, and turning a value back into
        /// a name yields just one of its aliases.
        /// </summary>
        Leave_target_as_it_is,
        Use_Source_Setting, CopyFromSource = Use_Source_Setting, PlugIn_Specific = Use_Source_Setting,
        Enable_on_target, On = Enable_on_target, Yes = Enable_on_target, Set = Enable_on_target,
        Disable_on_target, Off = Disable_on_target, No = Disable_on_target
    }

    public enum UISizeLimitOption
    {
        /// <summary>
        /// Off and DoNotModify are both 0, UseDefault is 1, and Custom and its aliases are 2. The
        /// Maximum member here is an enum alias, separate from SizeLimit.Maximum.
        /// </summary>
        DoNotModify, Off = DoNotModify,
        UseDefault,
        Custom, CustomSettings = Custom, SizeCommand = Custom, Maximum = Custom
    }

    [Serializable]
    public class SizeLimit
    {
        public UISizeLimitOption UISetting;
        public int Maximum;
    }

    [Serializable]
    public class StorageLimit
    {
        public UISizeLimitOption UISetting;
        public bool IssueWarning, ProhibitSend, ProhibitSendAndReceive;
        /// <summary>
        /// The limit values are longs, and each sits beside a bool of the matching name in the same
        /// object.
        /// </summary>
        public long IssueWarningAtKB, ProhibitSendAtKB, ProhibitSendAndReceiveAtKB;
    }

    [Serializable]
    public class UMOptions
    {
        public bool EnableMigratedUsersForUM, DisableMigratedUsersForUM, AssignMailboxExtensions, GenerateMailboxExtensions, LogAssignedExtensions, UsePhoneValueFromSourceBusinessField, UsePhoneValueFromTargetBusinessField;
        public string BaseNumbersForExtensions, UMMailboxPolicy;
        /// <summary>
        /// Each options class holds a policy both as a name string and as a helper object; nothing
        /// here keeps the two in step.
        /// </summary>
        public EllerixADHelper.ExUMmBxPolicy UMMailboxPolicyObject;
    }

    [Serializable]
    public class ActiveSyncOptions
    {
        public bool EnableActiveSyncSupportForTarget, DisableActiveSyncSupportForTarget, AssignMailboxPolicy;
        public string ActiveMailboxPolicy;
        public EllerixADHelper.ExActiveSyncPolicy ActiveSynchMailboxPolicyObject;
    }

    [Serializable]
    public class Mrm
    {
        public bool EnableMrmForAllRecipients, DisableMrmForAllRecipients;
        public string MrmPolicy;
        public EllerixADHelper.ExMgmtPolicy MrMPolicyObject;
    }

    [Serializable]
    public class SmtpNamespaceOptions
    {
        public bool GenerateNewGuid, SourceAlias, UseTargetSamAccountName, SameAsSource, AddTargetAddressAsSecondaryEmail;
        public string SmtpNamespace;
    }
}

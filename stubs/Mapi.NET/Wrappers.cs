// Stand-in for the Mapi.NET library: table rows, permissions, rules and address-book entries.
using System;
using System.Collections.Generic;
using System.Linq;
using Mapi.NET.EIDs;
using Mapi.NET.Enums;
using Mapi.NET.Flags;

namespace Mapi.NET.Enums
{
    /// <summary>
    /// Imitates Mapi.NET with plain data classes: table rows and recipients keep their values in
    /// the inherited property store keyed by tag, folder permissions take their member name from a
    /// Disk lookup by X500, and rules hold their actions and restriction trees as settable
    /// properties.
    /// </summary>
    public enum ActionType { MoveToFolder = 1, CopyToFolder, Reply, OofReply, Defer, ForwardTo = 7 }
    public enum RuleUpdateOperation { UnmodifiedRule, CreateNewRule, ModifyRuleOrDeleteAndReaddRule, DeleteRule }
}

namespace Mapi.NET.COM
{
    public interface IAddrBook : IDisposable { }
    public interface IABContainer : IAddrBook { }
    public interface IMAPISession { string GETLASTERROR(); }
}

namespace Mapi.NET.Wrappers
{
    [Serializable]
    public class TableRow : MapiProps
    {
        readonly EntryID id;
        internal TableRow(Message m) { P = m.P; id = m.EntryID; }
        public override EntryID EntryID => id;
    }

    [Serializable]
    public class MessageRow : TableRow
    {
        internal MessageRow(Message m) : base(m) { }
        public string MessageClass => StringProp[0x001A001F];
    }

    // One folder permission; the default entry has an empty X500, the anonymous one "Anonymous".
    [Serializable]
    public class AccessControlEntry
    {
        public AccessControlEntry(string legacyExchangeDN, AddrEntryDisplayType type, FolderRights rights) { EntryID = AddressBookEntryID.Make(legacyExchangeDN ?? ""); Rights = rights; }
        public AddressBookEntryID EntryID { get; }
        public FolderRights Rights { get; set; }
        public string X500 => EntryID.X500;
        public string MemberName => IsDefault ? "Default" : Disk.Find(X500)?[5] ?? X500;
        public bool IsDefault => X500 == "";
        public bool IsAnonymous => X500 == "Anonymous";
        public static implicit operator AccessControlEntry((EntryID, FolderRights) t) => new AccessControlEntry(t.Item1 is AddressBookEntryID a ? a.X500 : t.Item1.AsAddressBookEntryID.X500, AddrEntryDisplayType.DT_MAILUSER, t.Item2);
    }

    [Serializable]
    public class TreeNode<T> : List<TreeNode<T>>
    {
        public T Value { get; set; }
        public Dictionary<string, object> Properties { get; } = new Dictionary<string, object>();
    }

    [Serializable]
    public class Restriction
    {
        public TreeNode<RestrictionTypes> FirstNode { get; set; }
        public override string ToString() => FirstNode?.Value.ToString() ?? "";
    }

    [Serializable]
    public class Rule
    {
        public long? ID { get; set; }
        public byte[] InstanceKey { get; set; }
        public string Name { get; set; } = "";
        public string ProviderName { get; set; } = "";
        public int SequenceNumber { get; set; }
        public int State { get; set; }
        public int UserFlags { get; set; }
        public int Level { get; set; }
        public RuleAction[] RuleActions { get; set; }
        public Restriction Condition { get; set; }
        public RuleUpdateOperation RuleUpdateOperation { get; set; }
    }

    [Serializable]
    public class RuleAction
    {
        public virtual ActionType ActionType { get; set; }
        public int ActionFlavor { get; set; }
        public int Flags { get; set; }
        public Restriction ActionRestriction { get; set; }
        public PropValue[] ActionProps { get; set; }
    }

    [Serializable] public class MoveAction : RuleAction { public EntryID FolderID { get; set; } public EntryID StoreID { get; set; } }
    [Serializable] public class CopyAction : MoveAction { }
    [Serializable] public class ForwardAction : RuleAction { public Recipient[] Addresses { get; set; } = new Recipient[0]; }
    [Serializable] public class ReplyAction : RuleAction { public EntryID ReplyID { get; set; } public Guid ReplyTemplateID { get; set; } }
    [Serializable] public class OOFReplyAction : ReplyAction { public override ActionType ActionType { get; set; } = ActionType.OofReply; }

    public class GALCollection : List<COM.IABContainer>, IDisposable { public void Dispose() { } }
}

namespace Mapi.NET
{
    // An address-book entry: a mailbox of the store index, or a recipient of a rule.
    [Serializable]
    public class Recipient : MapiProps
    {
        public Recipient(string x500, string displayName, string smtp)
        {
            Set(0x0FFF0102, AddressBookEntryID.Make(x500).ToByteArray());
            Set(0x3001001F, displayName); Set(0x3003001F, x500); Set(0x3002001F, "EX");
            Set(0x800F101F, new[] { "SMTP:" + smtp, "X500:" + x500 });
        }
        public override EntryID EntryID => EntryID.FromBytes(P.TryGetValue(K(0x0FFF0102), out var v) ? (byte[])v : null);
        public string DisplayName => StringProp[0x3001001F];
        public string EmailAddress => StringProp[0x3003001F];
        public string AddressType => StringProp[0x3002001F];
        public PR_OBJECT_TYPE ObjectType => PR_OBJECT_TYPE.MAPI_MAILUSER;
        public AddrEntryDisplayType DisplayType => AddrEntryDisplayType.DT_MAILUSER;
        public bool IsMailbox => Disk.Find(EmailAddress) != null;
    }
}

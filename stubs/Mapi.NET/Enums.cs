// Stand-in for the Mapi.NET library: the enums, flags and property tags the suite uses (values as in MAPI).
using System;
[assembly: System.Reflection.AssemblyFileVersion("16.0.0.0")]

namespace Mapi.NET
{
    public enum Tags : uint
    {
        PR_NULL = 0x00000001, PR_MESSAGE_CLASS = 0x001A001E, PR_MESSAGE_CLASS_W = 0x001A001F, PR_SUBJECT_W = 0x0037001F,
        PR_BODY = 0x1000001F, PR_DISPLAY_NAME = 0x3001001E, PR_ENTRYID = 0x0FFF0102, PR_RECORD_KEY = 0x0FF90102,
        PR_FREEBUSY_ENTRYIDS = 0x36E41102,
    }

    namespace TagTypes
    {
        public enum Strings : uint { PR_MESSAGE_CLASS = 0x001A001E, PR_DISPLAY_NAME = 0x3001001E }
        public enum UniStrings : uint { }
        public enum Booleans : uint { }
        public enum Binaries : uint { PR_OOF_TEMPLATE = 0x68410102 }
        public enum EntryIDs : uint { PR_ENTRYID = 0x0FFF0102 }
        public enum MV_Ansi : uint { }
        public enum MV_Binary : uint { }
        public enum MV_Uni : uint { PR_EMS_AB_PROXY_ADDRESSES = 0x800F101F }
    }
}

namespace Mapi.NET.Enums
{
    public enum PROP_TYPE : uint { PT_I2 = 2, PT_LONG = 3, PT_BOOLEAN = 0xB, PT_I8 = 0x14, PT_STRING8 = 0x1E, PT_UNICODE = 0x1F, PT_SYSTIME = 0x40 }
    public enum MAPITypes : uint { PT_BINARY = 0x102 }
    public enum Mapi_Error { MAPI_E_INVALID_PARAMETER = unchecked((int)0x80070057), MAPI_E_NOT_FOUND = unchecked((int)0x8004010F), MAPI_E_LOGON_FAILED = unchecked((int)0x80040111), MAPI_E_COLLISION = unchecked((int)0x80040604), MAPI_E_HAS_FOLDERS = unchecked((int)0x80040609), MAPI_E_HAS_MESSAGES = unchecked((int)0x8004060A), MAPI_E_NO_SUPPORT = unchecked((int)0x80040102) }
    public enum ABResolveResults { NoMatch, SingleMatch }
    public enum AddrEntryDisplayType { DT_MAILUSER = 0, DT_DISTLIST = 1 }
    public enum ContactAddressBookEntryIDEmailIndex : byte { Email1, Email2, Email3, FaxBusiness, FaxHome, FaxOther }
    public enum RestrictionTypes { AND, OR, NOT, SUBRESTRICTION = 9, COMMENT = 10 }
}

namespace Mapi.NET.Flags
{
    [Flags] public enum StoreOpenEntryFlags : uint { Modify = 1, DeferredErrors = 8, BestAccess = 0x10, MAPI_BEST_ACCESS = 0x10, NoCache = 0x200, LoadHintedObjects = 0x400, EmsABOneOffMap = 0x800, IpmEntry = 0x1000 }
    [Flags] public enum ContainerOpenEntryFlags : uint { Modify = 1, MAPI_MODIFY = 1, BestAccess = 0x10, MAPI_BEST_ACCESS = 0x10 }
    [Flags] public enum SessionOpenEntryFlags : uint { BestAccess = 0x10 }
    [Flags] public enum CreateFolderFlags : uint { CreateFolderMapiDeferredErrors = 8, OpenIfExists = 1, Unicode = 0x80000000 }
    [Flags] public enum CreateMessageFlags : uint { Associated = 0x40 }
    [Flags] public enum DeleteFolderFlags : uint { DeleteMessages = 8, DeleteSubFolders = 4, Recursive = 0xC }
    [Flags] public enum DeleteMsgFlags : uint { DeleteHard = 0x10, HardDelete = 0x10 }
    [Flags] public enum AdviseFlags : uint { NewMail = 2, ObjectCreated = 4, ObjectMoved = 0x20 }
    [Flags] public enum SearchStateFlags : uint { Recursive = 4 }
    [Flags] public enum SetSearchCriteriaFlags : uint { RecursiveSearch = 4, BackgroundSearch = 0x20000 }
    [Flags] public enum FolderRights : uint { }
    public enum PR_OBJECT_TYPE { MAPI_MAILUSER = 6 }
    [Flags] public enum PR_PROFILE_OPEN_FLAGS : uint { EC_OPEN_DEFAULT_STORE_AS_ADMIN = 1, MDB_ONLINE = 0x100, MDB_TEMPORARY = 0x20 }
    [Flags] public enum OpenMsgStoreFlags : uint { MDB_WRITE = 4, MDB_NO_DIALOG = 1, MDB_EXPLICIT_OFFLINE_FLAGS = 0x100, Public = 0x2000, NoAdminAttachments = 0x10000, NoCatchup = 0x80000 }
    [Flags] public enum MapiLogonFlags : uint { MAPI_LOGON_UI = 1, MAPI_NEW_SESSION = 2, NewSession = 2, MAPI_ALLOW_OTHERS = 8, MAPI_EXPLICIT_PROFILE = 0x10, MAPI_EXTENDED = 0x20, MultiValue = 0x20, MAPI_NO_MAIL = 0x8000, NoMail = 0x8000, MAPI_NT_SERVICE = 0x10000, DoNotNotify = 0x40000, DoNotShowDialog = 0x80000 }
    [Flags] public enum OpenAddressBookFlags : uint { NoDialog = 1 }
    [Flags] public enum PR_MESSAGE_FLAGS : uint { MSGFLAG_READ = 1, MSGFLAG_UNMODIFIED = 2, MSGFLAG_UNSENT = 8, MSGFLAG_EVERREAD = 0x400 }
    [Flags]
    public enum PR_ROH_FLAGS : uint
    {
        CONNECT_FLAGS_ENABLED = 1, ROH_USE_ROH = 1, ROH_CONFIGURED = 1, CONNECT_FLAGS_PROXY_SSL = 2, ROH_SSL_ONLY = 2, PR_ROH_USE_SSL = 2,
        CONNECT_FLAGS_PROXY_USE_CERTIFICATE_PRINCIPAL_NAME = 4, CONNECT_FLAGS_BASIC_CONNECTION = 8, ROH_HTTP_FIRST_ON_FAST = 8,
        CONNECT_FLAGS_MOH_CONNECTION = 0x20, ROH_HTTP_FIRST_ON_SLOW = 0x20, PR_ROH_ENABLE_NEGOTIATE = 0x80, PR_ROH_SEND_RPC_DIR = 0x100, PR_ROH_SKIP_DNS_LOOKUP = 0x200,
    }
    public enum PR_ROH_PROXY_AUTH_SCHEME : uint { BASIC = 1, ROH_AUTH_BASIC = 1, NTLM = 2, ROH_AUTH_NTLM = 2, ROH_AUTH_NEGOTIATE = 0x10 }
}

// Stand-in for the Mapi.NET library: entry IDs, property values and the property bag kept in the store files.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using Mapi.NET.EIDs;
using Mapi.NET.Enums;
using Mapi.NET.Flags;
using Mapi.NET.Structs;
using Mapi.NET.Wrappers;

namespace Mapi.NET
{
    public class MapiException : Exception
    {
        public MapiException(string message, Mapi_Error error) : base(message) { HResult = (int)error; }
        public MapiErrorCode Error => new MapiErrorCode { V = HResult };
        public string ErrorString => $"{(Mapi_Error)HResult} (0x{HResult:X8}): {Message}";
        internal static MapiException NotFound(string what) => new MapiException(what + " was not found", Mapi_Error.MAPI_E_NOT_FOUND);
    }

    // Compares equal to the code written as a signed (&H8004010F) or unsigned (&H8004010FUI) number.
    public struct MapiErrorCode
    {
        internal int V;
        public static bool operator ==(MapiErrorCode a, int b) => a.V == b;
        public static bool operator !=(MapiErrorCode a, int b) => a.V != b;
        public static bool operator ==(MapiErrorCode a, uint b) => (uint)a.V == b;
        public static bool operator !=(MapiErrorCode a, uint b) => (uint)a.V != b;
        public override bool Equals(object o) => o is MapiErrorCode c && c.V == V;
        public override int GetHashCode() => V;
        public override string ToString() => ((Mapi_Error)V).ToString();
    }

    [Serializable]
    public class ByteArrayWrapper
    {
        internal byte[] B;
        public ByteArrayWrapper(byte[] bytes) { B = bytes ?? new byte[0]; }
        public int Length => B.Length;
        public Guid Guid => new Guid(B.Skip(B.Length >= 20 ? 4 : 0).Take(16).ToArray());
        public override string ToString() => BitConverter.ToString(B).Replace("-", "");
    }

    // Layout: 4 flag bytes (byte 3 = kind), then the kind's data. Objects: store GUID + object GUID.
    [Serializable]
    public class EntryID : ByteArrayWrapper
    {
        public EntryID(byte[] bytes) : base(bytes) { }
        internal static EntryID Make(byte kind, params byte[][] parts) => FromBytes(new byte[] { 0, 0, 0, kind }.Concat(parts.SelectMany(p => p)).ToArray());
        internal static EntryID Obj(Guid store, Guid obj) => Make(1, store.ToByteArray(), obj.ToByteArray());
        internal Guid ObjectGuid => new Guid(B.Skip(20).Take(16).ToArray());
        internal string Text => Encoding.UTF8.GetString(B, 4, B.Length - 4);
        public static EntryID FromBytes(byte[] b)
        {
            if (b == null) return null;
            // The kind is read from the fourth flag byte, a layout used only by this stub; a real
            // MAPI entry ID follows its four flag bytes with a 16-byte provider UID that names the
            // provider.
            switch (b.Length > 3 ? b[3] : 0)
            {
                case 2: return new MailboxStoreEntryID(b);
                case 4: return new AddressBookEntryID(b);
                case 5: return new OneOffAddressEntryID(b);
                case 6: return new ContactAddressBookEntryID(b);
                default: return new EntryID(b);
            }
        }
        public EntryIDTypes EntryIDType => (EntryIDTypes)(B.Length > 3 ? B[3] : 0);
        public EntryID Converters => this;
        public MailboxStoreEntryID AsMailboxStoreEntryID => new MailboxStoreEntryID(B);
        public AddressBookEntryID AsAddressBookEntryID => new AddressBookEntryID(B);
        public ContactAddressBookEntryID AsContactAddressBookEntryID => new ContactAddressBookEntryID(B);
        public byte[] ToByteArray() => B;
        public override bool Equals(object o) => o is ByteArrayWrapper w && w.B.SequenceEqual(B);
        public override int GetHashCode() => ToString().GetHashCode();
        public static bool operator ==(EntryID a, EntryID b) => ReferenceEquals(a, null) ? ReferenceEquals(b, null) : a.Equals(b);
        public static bool operator !=(EntryID a, EntryID b) => !(a == b);
        public static implicit operator EntryID(byte[] b) => FromBytes(b);
        public static implicit operator byte[](EntryID e) => e?.B;
        public static implicit operator EntryID(string hex) => hex == null ? null : FromBytes(Enumerable.Range(0, hex.Length / 2).Select(i => Convert.ToByte(hex.Substring(i * 2, 2), 16)).ToArray());
        public static implicit operator string(EntryID e) => e?.ToString();
    }

    public class PropAccessor<T>
    {
        readonly MapiProps o;
        internal PropAccessor(MapiProps o) { this.o = o; }
        public T this[uint tag] { get => (T)o.Convert(o.Get(tag), typeof(T)); set => o.Set(tag, value is EntryID e ? (object)e.ToByteArray() : value); }
    }

    // Properties of a store, folder, message, attachment or table row; keys are "0x" + tag (string tags kept as Unicode).
    [Serializable]
    public abstract class MapiProps : IDisposable, IEnumerable<PropValue>
    {
        /// <summary>
        /// Properties live only in this dictionary, not in a MAPI store, so no MAPI provider ever
        /// sees a value set here.
        /// </summary>
        internal Dictionary<string, object> P = new Dictionary<string, object>();
        internal static uint Norm(uint tag) => (tag & 0xFFFF) == 0x1E || (tag & 0xFFFF) == 0x101E ? tag + 1 : tag;
        internal static string K(uint tag) => "0x" + Norm(tag).ToString("X8");
        internal object Get(uint tag) => Norm(tag) == 0x0FFF0102 ? EntryID?.ToByteArray() : P.TryGetValue(K(tag), out var v) ? v : null;
        internal void Set(uint tag, object v) { if (v == null) P.Remove(K(tag)); else P[K(tag)] = v; Changed(); }
        internal virtual void Changed() { }
        internal object Convert(object v, Type t)
        {
            if (v == null || t.IsInstanceOfType(v)) return v ?? (t.IsValueType ? Activator.CreateInstance(t) : null);
            if (t == typeof(string)) return v is byte[] b ? Encoding.Unicode.GetString(b) : v.ToString();
            if (t == typeof(EntryID)) return EntryID.FromBytes((byte[])v);
            return System.Convert.ChangeType(v, t);
        }
        public virtual EntryID EntryID => null;
        public PropValue Prop(Tags tag) { var v = Get((uint)tag); return v == null ? null : new PropValue((uint)tag, v); }
        public PropValue PropByID(PropTag tag) => Prop((Tags)tag.ID);
        public bool HasProp(Tags tag, bool x = false) => Get((uint)tag) != null;
        public bool HasPropID(PropTag tag) => Get(tag.ID) != null;
        public PropAccessor<string> StringProp => new PropAccessor<string>(this);
        public PropAccessor<string> TextProp => StringProp;
        public PropAccessor<bool> BooleanProp => new PropAccessor<bool>(this);
        public PropAccessor<byte[]> BinaryProp => new PropAccessor<byte[]>(this);
        public PropAccessor<string[]> AnsiArrayProp => new PropAccessor<string[]>(this);
        public PropAccessor<string[]> StringArrayProp => AnsiArrayProp;
        public PropAccessor<byte[][]> BinaryArrayProp => new PropAccessor<byte[][]>(this);
        public PropAccessor<EntryID> EntryIDProp => new PropAccessor<EntryID>(this);
        public void SetMultipleProps(params PropValue[] values) { foreach (var v in values) Set(v.PropTag.ID, v.Value()); }
        public void DeleteProps(params Tags[] tags) { foreach (var t in tags) Set((uint)t, null); }
        public MapiStream PropStream(Tags tag, bool create) => new MapiStream(this, (uint)tag, create);
        /// <summary>
        /// This base method is empty, so objects that do not override it commit nothing, whereas
        /// MAPI SaveChanges writes pending changes to the store.
        /// </summary>
        public virtual void SaveChanges(bool KeepOpen = false) { }
        public virtual void Dispose() { }
        public IEnumerator<PropValue> GetEnumerator() => P.Keys.ToList().Where(k => k.StartsWith("0x")).Select(k => new PropValue(System.Convert.ToUInt32(k, 16), P[k])).GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    // The text files of the store: one "key<TAB>type<TAB>value" line per property, sections start with "[name]".
    internal static class Bag
    {
        static string Esc(string s) => s.Replace("\\", "\\\\").Replace("\n", "\\n").Replace("\r", "\\r").Replace("\t", "\\t");
        static string Unesc(string s) => System.Text.RegularExpressions.Regex.Replace(s, @"\\(.)", m => m.Groups[1].Value == "n" ? "\n" : m.Groups[1].Value == "r" ? "\r" : m.Groups[1].Value == "t" ? "\t" : m.Groups[1].Value);
        static string B64(byte[] b) => System.Convert.ToBase64String(b);
        static byte[] Un64(string s) => System.Convert.FromBase64String(s);
        internal static string Line(string k, object v)
        {
            switch (v)
            {
                case string s: return k + "\ts\t" + Esc(s);
                case bool b: return k + "\tb\t" + b;
                case int i: return k + "\ti\t" + i;
                case long l: return k + "\tl\t" + l;
                case DateTime d: return k + "\tt\t" + d.ToUniversalTime().Ticks;
                case byte[] x: return k + "\tx\t" + B64(x);
                case string[] a: return k + "\tS\t" + string.Join(",", a.Select(s => B64(Encoding.UTF8.GetBytes(s ?? ""))));
                case byte[][] a: return k + "\tX\t" + string.Join(",", a.Select(x => B64(x ?? new byte[0])));
                default:
                    using (var ms = new MemoryStream()) { new BinaryFormatter().Serialize(ms, v); return k + "\to\t" + B64(ms.ToArray()); }
            }
        }
        internal static KeyValuePair<string, object> Parse(string line)
        {
            var f = line.Split(new[] { '\t' }, 3);
            string v = f[2];
            object o;
            switch (f[1])
            {
                case "s": o = Unesc(v); break;
                case "b": o = bool.Parse(v); break;
                case "i": o = int.Parse(v); break;
                case "l": o = long.Parse(v); break;
                case "t": o = new DateTime(long.Parse(v), DateTimeKind.Utc); break;
                case "x": o = Un64(v); break;
                case "S": o = v.Length == 0 ? new string[0] : v.Split(',').Select(s => Encoding.UTF8.GetString(Un64(s))).ToArray(); break;
                case "X": o = v.Length == 0 ? new byte[0][] : v.Split(',').Select(Un64).ToArray(); break;
                default: using (var ms = new MemoryStream(Un64(v))) o = new BinaryFormatter().Deserialize(ms); break;
            }
            return new KeyValuePair<string, object>(f[0], o);
        }
        // Sections: the unnamed first one, then "[attachment]" etc.
        internal static List<KeyValuePair<string, Dictionary<string, object>>> Read(string path)
        {
            var r = new List<KeyValuePair<string, Dictionary<string, object>>> { new KeyValuePair<string, Dictionary<string, object>>("", new Dictionary<string, object>()) };
            if (File.Exists(path))
                foreach (var line in File.ReadAllLines(path))
                    if (line.StartsWith("[")) r.Add(new KeyValuePair<string, Dictionary<string, object>>(line.Trim('[', ']'), new Dictionary<string, object>()));
                    else if (line.Length > 0) { var kv = Parse(line); r.Last().Value[kv.Key] = kv.Value; }
            return r;
        }
        internal static Dictionary<string, object> Load(string path) => Read(path)[0].Value;
        internal static void Write(string path, IEnumerable<KeyValuePair<string, Dictionary<string, object>>> sections)
        {
            var lines = new List<string>();
            foreach (var s in sections)
            {
                if (s.Key != "") lines.Add("[" + s.Key + "]");
                lines.AddRange(s.Value.Select(kv => Line(kv.Key, kv.Value)));
            }
            File.WriteAllLines(path, lines);
        }
        internal static void Save(string path, Dictionary<string, object> p) => Write(path, new[] { new KeyValuePair<string, Dictionary<string, object>>("", p) });
    }
}

namespace Mapi.NET.Structs
{
    [Serializable]
    public struct PropTag
    {
        public PropTag(uint tag) { ID = tag; }
        public uint ID { get; }
        public PROP_TYPE Type => (PROP_TYPE)(ID & 0xFFFF);
        public string[] AlternateNames { get { var id = MapiProps.Norm(ID); return Enum.GetValues(typeof(Tags)).Cast<Tags>().Where(t => MapiProps.Norm((uint)t) == id).Select(t => t.ToString()).Distinct().ToArray(); } }
        public override string ToString() => AlternateNames.FirstOrDefault() ?? "0x" + ID.ToString("X8");
        public static implicit operator PropTag(uint t) => new PropTag(t);
        public static implicit operator PropTag(Tags t) => new PropTag((uint)t);
        public static implicit operator uint(PropTag t) => t.ID;
    }

    public struct HResult
    {
        internal int Code;
        public bool Success => Code >= 0;
        public Mapi_Error MapiError => (Mapi_Error)Code;
        public Exception Exception(Func<string> lastError, string message) => new MapiException(message + lastError(), (Mapi_Error)Code);
        public override string ToString() => "0x" + Code.ToString("X8");
    }

    public struct NOTIFICATION
    {
        public AdviseFlags EventType;
        public NEWMAIL_NOTIFICATION AsNewMail;
    }

    public struct NEWMAIL_NOTIFICATION { public EntryID EntryID; public EntryID ParentID; }
}

namespace Mapi.NET.Wrappers
{
    [Serializable]
    public class PropValue
    {
        object v;
        public PropValue(PropTag tag, object value) { PropTag = tag; v = value; }
        public PropTag PropTag { get; }
        /// <summary>
        /// This is fixed at false in this stub, where an absent property simply gives null from
        /// Prop; MAPI instead reports a property it cannot read with an error-typed value.
        /// </summary>
        public bool IsError => false;
        public object Value(bool x = false) => v;
        public byte[] Bytes { get => v as byte[]; set => v = value; }
        public string String => v is byte[] b ? Encoding.Unicode.GetString(b) : v?.ToString();
        public EntryID AsEntryID => EntryID.FromBytes(v is byte[][] a ? a.FirstOrDefault(x => x != null && x.Length > 0) : v as byte[]);
        public static implicit operator PropValue((Tags, object) t) => new PropValue((uint)t.Item1, t.Item2);
        public static implicit operator PropValue((PropTag, object) t) => new PropValue(t.Item1, t.Item2);
    }

    // A property read or written as a stream; written back to its object when disposed.
    public class MapiStream : MemoryStream
    {
        readonly MapiProps o; readonly uint tag;
        internal MapiStream(MapiProps o, uint tag, bool create) : base()
        {
            this.o = o; this.tag = tag;
            var v = o.Get(tag);
            var b = v as byte[] ?? (v is string s ? Encoding.Unicode.GetBytes(s) : null);
            if (!create && b != null) { Write(b, 0, b.Length); Position = 0; }
        }
        protected override void Dispose(bool disposing) { if (disposing && CanRead) o.Set(tag, ToArray()); base.Dispose(disposing); }
    }

    public class MsgServiceAdminWrapper { }
}

namespace Mapi.NET.EIDs
{
    public enum EntryIDTypes { MailboxEntryID = 2, PublicFolderEntryID = 3, AddressBookEID = 4, ContactAddressBookEID = 6 }

    [Serializable]
    public class PublicStoreEntryID : EntryID
    {
        public PublicStoreEntryID(byte[] b) : base(b) { }
        /// <summary>
        /// Server name and mailbox DN are kept as UTF-8 text split at a newline after the two
        /// GUIDs, whereas a real Exchange store entry ID holds them as null-terminated strings
        /// after its provider data.
        /// </summary>
        internal string[] Parts => Encoding.UTF8.GetString(B, 20, B.Length - 20).Split('\n');
        public string ServerShortName => Parts[0];
    }

    [Serializable]
    public class MailboxStoreEntryID : PublicStoreEntryID
    {
        public MailboxStoreEntryID(byte[] b) : base(b) { }
        internal static MailboxStoreEntryID Make(Guid store, string server, string legDn) => (MailboxStoreEntryID)EntryID.Make(2, store.ToByteArray(), Encoding.UTF8.GetBytes(server.Split('.')[0] + "\n" + legDn));
        public string MailboxX500 => Parts[1];
    }

    [Serializable]
    public class AddressBookEntryID : EntryID
    {
        public AddressBookEntryID(byte[] b) : base(b) { }
        internal static AddressBookEntryID Make(string x500) => (AddressBookEntryID)EntryID.Make(4, Encoding.UTF8.GetBytes(x500));
        public string X500 => Text;
    }

    [Serializable]
    public class OneOffAddressEntryID : EntryID
    {
        public OneOffAddressEntryID() : base(new byte[] { 0, 0, 0, 5 }) { }
        public OneOffAddressEntryID(byte[] b) : base(b) { }
        /// <summary>
        /// Display name, address type and address are stored as newline-separated UTF-8 text after
        /// the flag bytes, whereas a MAPI one-off entry ID puts null-terminated strings after the
        /// one-off provider UID and its own version and flags.
        /// </summary>
        string Part(int i) => (Text + "\n\n").Split('\n')[i];
        void Put(int i, string v) { var p = (Text + "\n\n").Split('\n').Take(3).ToArray(); p[i] = v; B = EntryID.Make(5, Encoding.UTF8.GetBytes(string.Join("\n", p))).ToByteArray(); }
        public string DisplayName { get => Part(0); set => Put(0, value); }
        public string AddressType { get => Part(1); set => Put(1, value); }
        public string Address { get => Part(2); set => Put(2, value); }
    }

    [Serializable]
    public class ContactAddressBookEntryID : EntryID
    {
        public ContactAddressBookEntryID(byte[] b) : base(b) { }
        public ContactAddressBookEntryIDEmailIndex EmailAddressIndex => (ContactAddressBookEntryIDEmailIndex)B[4];
        public EntryID ContactObjectEntryID => EntryID.FromBytes(B.Skip(5).ToArray());
    }
}

// Stand-in for the ActiveDs COM interop (ADSI security descriptors, ACLs and ACEs): plain objects holding the values the suite reads and writes.
using System.Collections;
using System.Collections.Generic;

namespace ActiveDs
{
    public interface IADsAccessControlEntry { int AccessMask { get; set; } int AceType { get; set; } int AceFlags { get; set; } int Flags { get; set; } string Trustee { get; set; } string ObjectType { get; set; } string InheritedObjectType { get; set; } }
    public interface IADsAccessControlList : IEnumerable { int AclRevision { get; set; } void AddAce(object ace); }
    public interface IADsSecurityDescriptor { object DiscretionaryAcl { get; set; } }
    public interface IADsUser { void SetInfo(); }

    public class AccessControlEntry : IADsAccessControlEntry
    {
        public int AccessMask { get; set; }
        public int AceType { get; set; }
        public int AceFlags { get; set; }
        public int Flags { get; set; }
        public string Trustee { get; set; }
        public string ObjectType { get; set; }
        public string InheritedObjectType { get; set; }
    }

    public class AccessControlList : IADsAccessControlList
    {
        readonly List<object> aces = new List<object>();
        public int AclRevision { get; set; } = 4;
        public void AddAce(object ace) { aces.Add(ace); }
        public IEnumerator GetEnumerator() { return aces.GetEnumerator(); }
    }

    public class SecurityDescriptor : IADsSecurityDescriptor
    {
        public object DiscretionaryAcl { get; set; } = new AccessControlList();
    }
}

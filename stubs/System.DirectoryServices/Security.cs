// Stand-in for the System.DirectoryServices access-control types: the object's nTSecurityDescriptor as a DirectoryObjectSecurity with AD object ACEs.
using System.Security.AccessControl;
using System.Security.Principal;

namespace System.DirectoryServices
{
    public class ActiveDirectorySecurity : DirectoryObjectSecurity
    {
        public override Type AccessRightType => typeof(ActiveDirectoryRights);
        public override Type AccessRuleType => typeof(ActiveDirectoryAccessRule);
        public override Type AuditRuleType => typeof(ObjectAuditRule);

        public void AddAccessRule(ActiveDirectoryAccessRule rule) => base.AddAccessRule(rule);

        public override AccessRule AccessRuleFactory(IdentityReference identityReference, int accessMask, bool isInherited, InheritanceFlags inheritanceFlags, PropagationFlags propagationFlags, AccessControlType type)
            => new ActiveDirectoryAccessRule(identityReference, accessMask, isInherited, inheritanceFlags, propagationFlags, Guid.Empty, Guid.Empty, type);

        public override AccessRule AccessRuleFactory(IdentityReference identityReference, int accessMask, bool isInherited, InheritanceFlags inheritanceFlags, PropagationFlags propagationFlags, AccessControlType type, Guid objectGuid, Guid inheritedObjectGuid)
            => new ActiveDirectoryAccessRule(identityReference, accessMask, isInherited, inheritanceFlags, propagationFlags, objectGuid, inheritedObjectGuid, type);

        /// <summary>
        /// No audit rule is built, so this and the overload below return null, while the real class
        /// returns an ActiveDirectoryAuditRule.
        /// </summary>
        public override AuditRule AuditRuleFactory(IdentityReference identityReference, int accessMask, bool isInherited, InheritanceFlags inheritanceFlags, PropagationFlags propagationFlags, AuditFlags flags) => null;

        public override AuditRule AuditRuleFactory(IdentityReference identityReference, int accessMask, bool isInherited, InheritanceFlags inheritanceFlags, PropagationFlags propagationFlags, AuditFlags flags, Guid objectGuid, Guid inheritedObjectGuid) => null;
    }

    public class ActiveDirectoryAccessRule : ObjectAccessRule
    {
        public ActiveDirectoryAccessRule(IdentityReference identity, ActiveDirectoryRights adRights, AccessControlType type, ActiveDirectorySecurityInheritance inheritanceType)
            : this(identity, (int)adRights, type, Guid.Empty, inheritanceType) { }

        public ActiveDirectoryAccessRule(IdentityReference identity, ActiveDirectoryRights adRights, AccessControlType type, Guid objectType)
            : this(identity, (int)adRights, type, objectType, ActiveDirectorySecurityInheritance.None) { }

        internal ActiveDirectoryAccessRule(IdentityReference identity, int mask, AccessControlType type, Guid objectType, ActiveDirectorySecurityInheritance inheritance)
            : base(identity, mask, false, inheritance == ActiveDirectorySecurityInheritance.None ? InheritanceFlags.None : InheritanceFlags.ContainerInherit,
                  inheritance == ActiveDirectorySecurityInheritance.Descendents ? PropagationFlags.InheritOnly
                  : inheritance == ActiveDirectorySecurityInheritance.SelfAndChildren ? PropagationFlags.NoPropagateInherit
                  : inheritance == ActiveDirectorySecurityInheritance.Children ? PropagationFlags.InheritOnly | PropagationFlags.NoPropagateInherit : PropagationFlags.None,
                  objectType, Guid.Empty, type) { }

        internal ActiveDirectoryAccessRule(IdentityReference identity, int mask, bool isInherited, InheritanceFlags inheritanceFlags, PropagationFlags propagationFlags, Guid objectType, Guid inheritedObjectType, AccessControlType type)
            : base(identity, mask, isInherited, inheritanceFlags, propagationFlags, objectType, inheritedObjectType, type) { }

        public ActiveDirectoryRights ActiveDirectoryRights => (ActiveDirectoryRights)AccessMask;
    }

    public sealed class ExtendedRightAccessRule : ActiveDirectoryAccessRule
    {
        public ExtendedRightAccessRule(IdentityReference identity, AccessControlType type, Guid extendedRightType, ActiveDirectorySecurityInheritance inheritanceType)
            : base(identity, (int)ActiveDirectoryRights.ExtendedRight, type, extendedRightType, inheritanceType) { }
    }

    public sealed class PropertySetAccessRule : ActiveDirectoryAccessRule
    {
        public PropertySetAccessRule(IdentityReference identity, AccessControlType type, PropertyAccess access, Guid propertySetType, ActiveDirectorySecurityInheritance inheritanceType)
            : base(identity, (int)(access == PropertyAccess.Read ? ActiveDirectoryRights.ReadProperty : ActiveDirectoryRights.WriteProperty), type, propertySetType, inheritanceType) { }
    }

    /// <summary>
    /// Only four of the real enum's rights are named, so others such as CreateChild or GenericRead
    /// must be given as numbers.
    /// </summary>
    [Flags]
    public enum ActiveDirectoryRights { ReadProperty = 16, WriteProperty = 32, ExtendedRight = 256, GenericAll = 983551 }

    public enum ActiveDirectorySecurityInheritance { None = 0, All = 1, Descendents = 2, SelfAndChildren = 3, Children = 4 }

    public enum PropertyAccess { Read = 0, Write = 1 }

    /// <summary>
    /// Only Dacl is defined, while the real enum also has None, Owner, Group and Sacl.
    /// </summary>
    [Flags]
    public enum SecurityMasks { Dacl = 4 }
}

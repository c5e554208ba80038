// Stand-in for System.DirectoryServices.AccountManagement: PrincipalContext.ValidateCredentials as a simple bind to the domain controller through the System.DirectoryServices stand-in.
using System.Runtime.InteropServices;

[assembly: System.Reflection.AssemblyVersion("4.0.0.0")]

namespace System.DirectoryServices.AccountManagement
{
    public enum ContextType { Domain = 1 }

    [Flags]
    public enum ContextOptions { Negotiate = 1, ServerBind = 32 }

    public class PrincipalContext : IDisposable
    {
        readonly string name;

        public PrincipalContext(ContextType contextType, string name)
        {
            this.name = name;
        }

        /// <summary>
        /// The options argument is ignored here, whereas the library binds according to the options
        /// it is given.
        /// </summary>
        public bool ValidateCredentials(string userName, string password, ContextOptions options)
        {
            try
            {
                new DirectoryEntry("LDAP://" + name + "/RootDSE", userName, password).RefreshCache();
                return true;
            }
            catch (COMException e) when (e.ErrorCode == unchecked((int)0x8007052E))
            {
                return false;
            }
        }

        public void Dispose() { }
    }
}

// Stand-in for System.DirectoryServices.ActiveDirectory: the forest, contexts and catalog the suite names, read from the stand-in directory's RootDSE.
using System.Linq;

namespace System.DirectoryServices.ActiveDirectory
{
    public enum DirectoryContextType { Forest = 1, DirectoryServer = 2 }

    public class DirectoryContext
    {
        public DirectoryContext(DirectoryContextType contextType) : this(contextType, null) { }
        public DirectoryContext(DirectoryContextType contextType, string name) : this(contextType, name, null, null) { }
        public DirectoryContext(DirectoryContextType contextType, string name, string username, string password)
        {
            // A name given with the Forest type is dropped here, so the forest is read from the
            // default server's RootDSE, whereas the library contacts the named forest.
            server = contextType == DirectoryContextType.DirectoryServer ? name : null;
            this.username = username;
            this.password = password;
        }

        readonly string server, username, password;

        internal DirectoryEntry RootDse()
        {
            return new DirectoryEntry("LDAP://" + (server == null ? "" : server + "/") + "RootDSE", username, password);
        }
    }

    public class Forest
    {
        Forest(string name) { Name = name; }

        public string Name { get; }

        public static Forest GetForest(DirectoryContext context)
        {
            try
            {
                string root = (string)context.RootDse().Properties["rootDomainNamingContext"].Value;
                return new Forest(string.Join(".", root.Split(',').Select(rdn => rdn.Substring(rdn.IndexOf('=') + 1))));
            }
            catch (Exception e)
            {
                throw new ActiveDirectoryObjectNotFoundException("The specified forest does not exist or cannot be contacted.", e);
            }
        }
    }

    public class GlobalCatalog
    {
        readonly DirectoryEntry root;
        internal GlobalCatalog(DirectoryEntry root) { this.root = root; }

        public DirectorySearcher GetDirectorySearcher() => new DirectorySearcher(root);
    }

    public class ActiveDirectoryOperationException : Exception
    {
        public ActiveDirectoryOperationException(string message) : base(message) { }
    }

    public class ActiveDirectoryObjectNotFoundException : Exception
    {
        public ActiveDirectoryObjectNotFoundException(string message, Exception inner) : base(message, inner) { }
    }
}

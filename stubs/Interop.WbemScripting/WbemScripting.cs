// Stand-in for the WMI scripting COM interop (WbemScripting): no WMI service is reachable here, so ConnectServer fails as an unreachable host does.
using System.Collections;
using System.Runtime.InteropServices;

namespace WbemScripting
{
    public class SWbemLocator
    {
        public SWbemServices ConnectServer(string server, string ns, string user, string password, string locale, string authority, int flags)
        {
            throw new COMException("The RPC server is unavailable.", unchecked((int)0x800706BA));
        }
    }
    public abstract class SWbemServices { public abstract SWbemObjectSet InstancesOf(string cls, int flags); }
    public abstract class SWbemObjectSet : IEnumerable { public abstract IEnumerator GetEnumerator(); }
    public abstract class SWbemObject { public abstract SWbemPropertySet Properties_ { get; } }
    public abstract class SWbemPropertySet { public abstract SWbemProperty Item(string name); }
    public abstract class SWbemProperty { public abstract object Value { get; } }
}

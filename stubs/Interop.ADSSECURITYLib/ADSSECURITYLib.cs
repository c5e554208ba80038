// Stand-in for the ADsSecurity COM interop (ADSSECURITYLib.ADsSID): converts a WinNT:// account path to raw SID bytes.
using System.Security.Principal;

namespace ADSSECURITYLib
{
    public class ADsSID
    {
        object value;
        public void SetAs(int format, object value) { this.value = value; }
        public object GetAs(int format)
        {
            var sid = (SecurityIdentifier)new NTAccount(value.ToString().Replace("WinNT://", "").Replace('/', '\\')).Translate(typeof(SecurityIdentifier));
            var b = new byte[sid.BinaryLength];
            sid.GetBinaryForm(b, 0);
            return b;
        }
    }
}

// AuthHook: holds the sign-in credential while Connect-ExchangeOnline runs; here the sign-in is answered by the host's credential prompt, so there is no sign-in window to fill and no hook error to report.
namespace Powershell.EXOv3
{
    internal sealed class AuthHook
    {
        private readonly System.Net.NetworkCredential _credential;
        private readonly System.Action<string> _onError;
        public AuthHook(System.Net.NetworkCredential credential, System.Action<string> onError) { _credential = credential; _onError = onError; }
        public bool Enabled { get; set; }
    }
}

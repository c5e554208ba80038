// My: the application info the picker uses for its log file folder.
namespace Ellerix.Classes.ADObjectBrowser.My
{
    internal static class MyProject
    {
        internal static readonly Microsoft.VisualBasic.ApplicationServices.ApplicationBase Application = new Microsoft.VisualBasic.ApplicationServices.ApplicationBase();
    }
}

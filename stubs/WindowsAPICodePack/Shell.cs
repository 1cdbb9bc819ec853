// Stand-in for the namespace Microsoft.WindowsAPICodePack.Shell: 003 RTXScan imports it and calls nothing in it.
namespace Microsoft.WindowsAPICodePack.Shell
{
    public static class KnownFolders
    {
    }
}

/*
 * Names the apps that can be started, with StartAppNameToString giving their component strings.
 */
namespace TinyTerminalServiceApi.DataMode
{
    public enum StartAppName
    {
        App,
        Setting,
        TtsSetting
    }
}

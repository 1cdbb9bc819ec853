/*
 * Maps a StartAppName to an Android component string in "package/activity" form, used to start
 * that screen.
 */
namespace TinyTerminalServiceApi.DataMode
{
    public static class StartAppNameToString
    {
        public static string toString(this StartAppName appName)
        {
            switch (appName)
            {
                case StartAppName.Setting:
                    return "com.android.settings/com.android.settings.Settings";
                case StartAppName.TtsSetting:
                    return "com.android.settings/com.android.settings.TextToSpeechSettings";
                // StartAppName.App has no case of its own and gets an empty string here.
                default:
                    return "";
            }
        }
    }
}

/*
 * Enumerates application actions with fixed explicit values, zero through seven, one per member.
 */
namespace ImmovablePropertyExhibitionLib
{
    public enum AppType
    {
        App = 0,
        CloseApp = 1,
        Settings = 2,
        ActivityPicker = 3,
        TextToSpeechSettings = 4,
        Reboot = 5,
        Shutdown = 6,
        HOME = 7,
    }
}

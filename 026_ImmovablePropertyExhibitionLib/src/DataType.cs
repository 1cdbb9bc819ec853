/*
 * Enumerates data kinds with explicit values starting at one, so the default zero matches no
 * member.
 */
namespace ImmovablePropertyExhibitionLib
{
    public enum DataType
    {
        Handshake = 1,
        UpdateInfo = 2,
        Speak = 3,
        RouteGo = 4,
        TakeScreenShot = 5,
        ServiceEvaluation = 6,
        Volume = 7,
        Recording = 8,
    }
}

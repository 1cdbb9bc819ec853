// Stand-in for eloamComLib, the eloam camera COM type library: the device and video interfaces as its interop declares them (only the device library creates them).
namespace eloamComLib
{
    public interface EloamDevice
    {
        string GetFriendlyName();
        int GetSubtype();
        int GetResolutionCountEx(int subtype);
        int GetResolutionWidthEx(int subtype, int index);
        int GetResolutionHeightEx(int subtype, int index);
    }

    public interface EloamVideo
    {
    }
}

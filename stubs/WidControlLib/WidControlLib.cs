// Stand-in for the vendor's WidControlLib type library (ID-card reader ActiveX control), which is not in the tree.
// Interop declarations only, so that 010 AxWidControlLib compiles. The vendor's interface IDs are not in the tree,
// so the interfaces carry none and the control's members are reached by name; there is no COM here to call them.
namespace WidControlLib
{
    using System.Runtime.InteropServices;

    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DWidControl
    {
        void AboutBox();
        int CardAuthenticate();
        int InitDevComm(int iPort);
        int CloseDevComm();
        int ReadCard(int iPort, string cPhotoPath);
        string GetName();
        string GetSex();
        int GetSexN();
        string GetFolk();
        int GetFolkN();
        string GetCode();
        string GetBirthDate();
        string GetBirthYear();
        string GetBirthMonth();
        string GetBirthDay();
        string GetAddress();
        string GetAgency();
        string GetValid();
        int ReadNewAppMsgInfo();
        string GetNewAddress(int iIndex);
        string GetPhotobuf();
        string GetSAMID();
        string GetIDCardSN();
        int PrintCard(int iPrintType);
        string GetFPData();
        string GetJPGPhotoBuf();
        string GetValidBegin();
        string GetValidEnd();
    }

    /// <summary>The control's event source interface; the wrapper subscribes to no events.</summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DWidControlEvents
    {
    }
}

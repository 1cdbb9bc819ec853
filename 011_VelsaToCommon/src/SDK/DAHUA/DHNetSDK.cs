/*
 * Declares managed shapes for a native SDK: a playback command enum, a record-mode struct, and
 * callback delegates whose handles, buffers and user values are pointer-sized nint. The delegates
 * are marshalled to native function pointers with the default Winapi convention. Any delegate
 * instance handed to native code must stay referenced from managed code for as long as the SDK may
 * call it, or the garbage collector can free it and the call will fail.
 */
using System;

namespace VelsaTo.Common.SDK.DAHUA
{
    /// <summary>
    /// The members take implicit values in declaration order, from Play 0 to Normal 5, so
    /// reordering them changes the numbers.
    /// </summary>
    public enum PlayBackType
    {
        Play,
        Pause,
        Stop,
        Fast,
        Slow,
        Normal
    }
    /// <summary>
    /// Default sequential layout keeps the four ints in declaration order, 16 bytes in all, so the
    /// fields must not be reordered when the struct goes to native code.
    /// </summary>
    public struct RecordMode
    {
        public int nStructSize;
        public int nMode;
        public int nModeExtra1;
        public int nModeExtra2;
    }
    public delegate int fAnalyzerDataCallBack(nint lAnalyzerHandle, uint dwEventType, nint pEventInfo, nint pBuffer, uint dwBufSize, nint dwUser, int nSequence, nint reserved);

    public delegate void fAttachMotionDataCB(nint lAttachHandle, nint pBuf, nint dwUser);


    // 语音数据回调原形
    public delegate void fAudioDataCallBack(nint lTalkHandle, nint pDataBuf, uint dwBufSize, byte byAudioFlag, nint dwUser);

    // 设备状态回调
    public delegate void fCameraStateCallBack(nint lLoginID, nint lAttachHandle, nint pBuf, int nBufLen, nint dwUser);

    /// <summary>
    /// nint follows the process pointer size, 4 bytes in a 32-bit build and 8 in a 64-bit one,
    /// while the uint sizes stay at 4 bytes in both.
    /// </summary>
    public delegate int fDataCallBack(nint lRealHandle, uint dwDataType, nint pBuffer, uint dwBufSize, nint dwUser);

    // 设备断线回调，用于告知用户设备断线
    public delegate void fDisConnectCallBack(nint lLoginID, nint pchDVRIP, int nDVRPort, nint dwUser);

    // 下载录像回调，用于获取下载录像的进度
    public delegate void fDownLoadPosCallBack(nint lPlayHandle, uint dwTotalSize, uint dwDownLoadSize, nint dwUser);

    // 人脸搜索回调
    public delegate void fFaceFindStateCallBack(nint lLoginID, nint lAttachHandle, nint pstStates, int nStateNum, nint dwUser);

    // 设备重连回调，设备正常登陆之后,由于网络原因等引起的异常断线，SDK内部会自动重连设备，连接成功之后，如果
    // 用户设置了设备重连回调，则会触发设备重连回调函数，通知用户设备已经重连上。
    public delegate void fHaveReConnectCallBack(nint lLoginID, nint pchDVRIP, int nDVRPort, nint dwUser);

    // 报警服务功能回调函数原型
    public delegate bool fMessCallBackEx(int lCommand, nint lLoginID, nint pBuf, uint dwBufLen, nint pchDVRIP, int nDVRPort, bool bAlarmAckFlag, int nEventID, nint dwUser);

    public delegate void fRadiometryAttachCB(nint lAttachHandle, nint pBuf, int nBufLen, nint dwUser);

    // 监视数据回调（扩展类型，对数据操作方式，扩展）
    public delegate void fRealDataCallBackEx(nint lRealHandle, uint dwDataType, nint pBuffer, uint dwBufSize, int param, nint dwUser);

    // 监视数据回调（扩展类型，对数据操作方式，扩展）
    public delegate void fRealDataCallBackEx2(nint lRealHandle, uint dwDataType, nint pBuffer, uint dwBufSize, nint param, nint dwUser);

    // 实时监视断线回调
    public delegate void fRealPlayDisConnectCallBack(nint lRealHandle, EM_REALPLAY_DISCONNECT_EVENT_TYPE dwEventType, nint param, nint dwUser);

    // SCADA订阅模式属性值回调
    public delegate void fSCADAAlarmAttachInfoCallBack(nint lAttachHandle, nint pInfo, int nBufLen, nint dwUser);

    // 报警订阅回调函数
    public delegate void fSCADAAttachInfoCallBack(nint lLoginID, nint lAttachHandle, nint pInfo, int nBufLen, nint dwUser);

    // 设备搜索回调函数
    public delegate void fSearchDevicesCB(nint pDevNetInfo, nint pUserData);

    // DDNS服务回调函数
    public delegate int fServiceCallBack(nint lHandle, nint pIp, ushort wPort, int lCommand, nint pParam, uint dwParamLen, nint dwUserData);

    // 抓图命令回调扩充,获取抓图数据
    public delegate void fSnapRevCallBack(nint lLoginID, nint pBuf, uint RevLen, uint EncodeType, uint CmdSerial, nint dwUser);

    // 按时间下载录像带回调函数
    public delegate void fTimeDownLoadPosCallBack(nint lPlayHandle, uint dwTotalSize, uint dwDownLoadSize, int index, NET_RECORDFILE_INFO recordfileinfo, nint dwUser);

    // 透明串口数据回调
    public delegate void fTransComCallBack(nint lLoginID, nint lTransComChannel, nint pBuffer, uint dwBufSize, nint dwUser);

    // 智能上载回调
    public delegate void fTransFileCallBack(nint lHandle, int nTransType, int nState, int nSendSize, int nTotalSize, nint dwUser);

    // 视频统计回调函数
    public delegate void fVideoStatSumCallBack(nint lAttachHandle, nint pBuf, uint dwBufLen, nint dwUser);

    // VT读卡器 读取数据回调
    public delegate int fVtEventCallBack(nint instId, nint ulRegisterId, nint ulSessionId, int nEvent, nint pDataBuf, uint dwBufSize, nint dwUser);
}

/*
 * Edits and persists recording-device settings for an NVR, a CVR and an EVS, and tests or links
 * those devices through native SDK calls. The constructor loads a RecordingConfig through
 * MySetting.Get. The first Loaded event copies it into the text and password boxes, and Save
 * copies the boxes back into that same object and persists it. Every button handler except the EVS
 * login test calls Save first, so test windows and SDK calls see what is on screen. Each SDK
 * handler initialises its SDK, logs in, acts, logs out and cleans up.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.SDK.DAHUA;
using VelsaTo.Common.SDK.HIKVISION;
using VelsaTo.Notify;
using System;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Setting
{
    /// <summary>
    /// Page_RecodingSetting.xaml 的交互逻辑
    /// </summary>
    public partial class Page_RecodingSetting : UserControl
    {

        /// <summary>
        /// Shared by Bind, Save, the button handlers and the test windows they open. Save mutates
        /// this same instance, and the windows receive this reference as config, so they see the
        /// edits.
        /// </summary>
        public RecordingConfig setting { get; set; }
        public Page_RecodingSetting()
        {
            InitializeComponent();
            // Bind does nothing if this yields null, leaving every box empty.
            setting = MySetting.Get(new RecordingConfig());
        }
        /// <summary>
        /// Scratch text for the latest error. The SDK handlers reuse it for both the log entry and
        /// the message box.
        /// </summary>
        string Message;
        /// <summary>
        /// Set after the first Bind. Save checks it as well, so an unshown page never writes its
        /// empty boxes over stored values.
        /// </summary>
        bool isLoaded = false;
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Loaded can fire again when the control is re-added to the visual tree, for example
            // when tabs switch. Returning here keeps Bind from overwriting unsaved edits with the
            // stored values.
            if (isLoaded) return;
            Bind();
            isLoaded = true;
        }
        private void Bind()
        {
            if (setting == null) return;       
            // The ?. operators leave a box blank when that device object is null.
            TB_NVR_DeviceIP.Text = setting.HKVISION_CONFIG.HKVISION_NVR?.DeviceIP;
            TB_NVR_DevicePort.Text = setting.HKVISION_CONFIG.HKVISION_NVR?.DevicePort;
            TB_NVR_UserName.Text = setting.HKVISION_CONFIG.HKVISION_NVR?.UserName;
            TB_NVR_Password.Password = setting.HKVISION_CONFIG.HKVISION_NVR?.Password;
            // With a null NVR object, the whole chain yields null, so the box is empty rather than
            // showing "0".
            TB_NVR_ChannelNum.Text =setting.HKVISION_CONFIG.HKVISION_NVR?.ChannelNum.ToString();

            TB_CVR_DeviceIP.Text = setting.HKVISION_CONFIG.HKVISION_CVR?.DeviceIP;
            TB_CVR_DevicePort.Text = setting.HKVISION_CONFIG.HKVISION_CVR?.DevicePort;
            TB_CVR_UserName.Text = setting.HKVISION_CONFIG.HKVISION_CVR?.UserName;
            TB_CVR_Password.Password = setting.HKVISION_CONFIG.HKVISION_CVR?.Password;
            TB_CVR_ChannelNum.Text = setting.HKVISION_CONFIG.HKVISION_CVR.ChannelNum.ToString();
            TB_CVR_NetIP.Text = setting.HKVISION_CONFIG.HKVISION_CVR?.NetIP;

            TB_EVS_DeviceIP.Text = setting.DAHUATECH_CONFIG.EVS?.DeviceIP;
            TB_EVS_DevicePort.Text = setting.DAHUATECH_CONFIG.EVS?.DevicePort;
            TB_EVS_UserName.Text = setting.DAHUATECH_CONFIG.EVS?.UserName;
            TB_EVS_Password.Password = setting.DAHUATECH_CONFIG.EVS?.Password;
            TB_EVS_ChannelNum.Text = setting.DAHUATECH_CONFIG.EVS.ChannelNum.ToString();
            TB_EVS_NetIP.Text = setting.DAHUATECH_CONFIG.EVS?.NetIP;
        }
        /// <summary>
        /// An empty or non-numeric channel box keeps the stored channel number; the other fields
        /// are still updated and saved.
        /// </summary>
        public void Save()
        {
            // Never shown (the tab was not opened): the boxes are empty and nothing was edited.
            if (!isLoaded) return;
            // String fields are copied verbatim, including empty text, so clearing a box clears
            // the stored value.
            setting.HKVISION_CONFIG.HKVISION_NVR.DeviceIP = TB_NVR_DeviceIP.Text;
            setting.HKVISION_CONFIG.HKVISION_NVR.DevicePort = TB_NVR_DevicePort.Text;
            setting.HKVISION_CONFIG.HKVISION_NVR.UserName = TB_NVR_UserName.Text;
            setting.HKVISION_CONFIG.HKVISION_NVR.Password = TB_NVR_Password.Password;
            // Example: a box holding "3" stores 3. A box holding "" or "abc" fails TryParse, and
            // the existing ChannelNum is written back unchanged.
            setting.HKVISION_CONFIG.HKVISION_NVR.ChannelNum = int.TryParse(TB_NVR_ChannelNum.Text, out int nvrChannel) ? nvrChannel : setting.HKVISION_CONFIG.HKVISION_NVR.ChannelNum;
            // Built from the raw box texts, not the parsed number. IP text "A" with channel box
            // "3" gives "A_3", and an unparsable channel box is copied into the id exactly as
            // typed.
            setting.HKVISION_CONFIG.HKVISION_NVR.StreamID=TB_NVR_DeviceIP.Text+"_"+ TB_NVR_ChannelNum.Text;


            setting.HKVISION_CONFIG.HKVISION_CVR.DeviceIP = TB_CVR_DeviceIP.Text;
            setting.HKVISION_CONFIG.HKVISION_CVR.DevicePort = TB_CVR_DevicePort.Text;
            setting.HKVISION_CONFIG.HKVISION_CVR.UserName = TB_CVR_UserName.Text;
            setting.HKVISION_CONFIG.HKVISION_CVR.Password = TB_CVR_Password.Password;
            setting.HKVISION_CONFIG.HKVISION_CVR.ChannelNum = int.TryParse(TB_CVR_ChannelNum.Text, out int cvrChannel) ? cvrChannel : setting.HKVISION_CONFIG.HKVISION_CVR.ChannelNum;
            setting.HKVISION_CONFIG.HKVISION_CVR.NetIP = TB_CVR_NetIP.Text;


            setting.DAHUATECH_CONFIG.EVS.DeviceIP = TB_EVS_DeviceIP.Text;
            setting.DAHUATECH_CONFIG.EVS.DevicePort = TB_EVS_DevicePort.Text;
            setting.DAHUATECH_CONFIG.EVS.UserName = TB_EVS_UserName.Text;
            setting.DAHUATECH_CONFIG.EVS.Password = TB_EVS_Password.Password;
            setting.DAHUATECH_CONFIG.EVS.ChannelNum = int.TryParse(TB_EVS_ChannelNum.Text, out int evsChannel) ? evsChannel : setting.DAHUATECH_CONFIG.EVS.ChannelNum;
            setting.DAHUATECH_CONFIG.EVS.NetIP = TB_EVS_NetIP.Text;
            // Persisted once, after all three devices have been updated in memory.
            MySetting.Save(setting);
        }
        private void btnTest_NVRLogin_Click(object sender, RoutedEventArgs e)
        {
            // Saving first lets Test_HK_NVR receive the on-screen values through the shared
            // setting object.
            Save();
            VelsaTo.Pages.Project.GalneBex.Test_HK_NVR win = new Pages.Project.GalneBex.Test_HK_NVR() { config = setting };
            win.ShowDialog();
        }

        private void btnTest_CVRLogin_Click(object sender, RoutedEventArgs e)
        {
            Save();
            // The login call fills this with device information. Only the returned user id is used
            // afterwards.
            CHCNetSDK.NET_DVR_DEVICEINFO_V30 device_struceInfo = new CHCNetSDK.NET_DVR_DEVICEINFO_V30();
            var cvr = setting.HKVISION_CONFIG.HKVISION_CVR;
            //初始化default(NET_DVR_DEVICEINFO_V30)
            if (!CHCNetSDK.NET_DVR_Init())
            {
                Message = "CVR 初始化失败，错误代码：" + CHCNetSDK.NET_DVR_GetLastError();
                MyLog.Log(Message);
                System.Windows.Forms.MessageBox.Show(Message, "测试失败");
                return;
            }
            // An empty or non-numeric port box makes int.Parse throw before any login is
            // attempted.
            int iuserid_cvr = CHCNetSDK.NET_DVR_Login_V30(cvr.DeviceIP, int.Parse(cvr.DevicePort), cvr.UserName, cvr.Password, ref device_struceInfo);
            // A negative id means the login failed. A non-negative id is the session handle passed
            // to logout.
            if (iuserid_cvr < 0)
            {
                Message = "登录CVR设备失败，错误代码：" + CHCNetSDK.NET_DVR_GetLastError();
                System.Windows.Forms.MessageBox.Show(Message, "测试登录");
                MyLog.Log(Message);
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("登录测试成功！", "测试登录");
            }
            // Logout and Cleanup run whether or not the login succeeded, pairing with the Init
            // above.
            CHCNetSDK.NET_DVR_Logout(iuserid_cvr);
            CHCNetSDK.NET_DVR_Cleanup();
        }

        /// <summary>
        /// Binds the configured NVR to one IP channel of the CVR. It reads the CVR's IP-channel
        /// config for group 0 and asks for confirmation, showing any existing binding. It then
        /// writes the NVR's address, credentials and stream source into slot ChannelNum-1 and
        /// finally enables offline recording for that channel. It needs nvr.iChannelNum to be
        /// non-null; otherwise the user is told to test the NVR first.
        /// </summary>
        private void btnBindNVRtoCVR_Click(object sender, RoutedEventArgs e)
        {
            Save();
            CHCNetSDK.NET_DVR_DEVICEINFO_V30 device_struceInfo = new CHCNetSDK.NET_DVR_DEVICEINFO_V30();
            var cvr = setting.HKVISION_CONFIG.HKVISION_CVR;
            var nvr = setting.HKVISION_CONFIG.HKVISION_NVR;
            //初始化default(NET_DVR_DEVICEINFO_V30)
            if (!CHCNetSDK.NET_DVR_Init())
            {
                Message = "CVR 初始化失败，错误代码：" + CHCNetSDK.NET_DVR_GetLastError();
                MyLog.Log(Message);
                System.Windows.Forms.MessageBox.Show(Message, "绑定失败");
                return;
            }
            // 返回值
            int iUserID = 0;
            // 用户登录CVR
            iUserID = CHCNetSDK.NET_DVR_Login_V30(cvr.DeviceIP, int.Parse(cvr.DevicePort), cvr.UserName, cvr.Password, ref device_struceInfo);
            // Init has already succeeded, so this early exit still calls Cleanup.
            if (iUserID < 0)
            {
                Message = "登录CVR设备失败，错误代码：" + CHCNetSDK.NET_DVR_GetLastError();
                System.Windows.Forms.MessageBox.Show(Message, "绑定失败");
                MyLog.Log(Message);
                CHCNetSDK.NET_DVR_Cleanup();
                return;
            }

            //NET_DVR_GET_IPPARACFG_V40在以前的版本中只支持最大32路IP接入，新版本SDK支持64路IP接入，需要网络传输升级支持，内存申请根据循环赋值的通道数
            //新SDK内部申请了内存，用户不用再根据实际限制申请无效内存
            CHCNetSDK.NET_DVR_IPPARACFG_V40 IPAccessCfg_V40 = new CHCNetSDK.NET_DVR_IPPARACFG_V40();
            // The native read fills unmanaged memory sized to the struct's marshalled size, and
            // dwReturned receives the byte count it wrote.
            uint dwSize= (UInt32)Marshal.SizeOf(IPAccessCfg_V40);
            IntPtr ptrIpAccessCfgV40 = Marshal.AllocHGlobal((Int32)dwSize);
            uint dwReturned = 0;
            // Only group 0 is read and written. A CVR ChannelNum beyond that group's array length
            // is rejected below.
            int iGroupNo = 0;	//该Demo仅获取第一组64个通道，如果设备IP通道大于64路，需要按组号0~i多次调用NET_DVR_GET_IPPARACFG_V40获取
            //查询当前通道是否已绑定子机
            if (CHCNetSDK.NET_DVR_GetDVRConfig(iUserID, CHCNetSDK.NET_DVR_GET_IPPARACFG_V40, iGroupNo, ptrIpAccessCfgV40, dwSize, ref dwReturned))
            {
                // The result is copied out and the buffer freed straight away. The later write
                // marshals into a separate, fresh buffer.
                IPAccessCfg_V40 = (CHCNetSDK.NET_DVR_IPPARACFG_V40)Marshal.PtrToStructure(ptrIpAccessCfgV40, typeof(CHCNetSDK.NET_DVR_IPPARACFG_V40));
                Marshal.FreeHGlobal(ptrIpAccessCfgV40);
                // ChannelNum is 1-based, so valid values run from 1 to struIPDevInfo.Length. With
                // a 64-entry array, 0 and 65 are rejected and 64 maps to index 63.
                if (cvr.ChannelNum < 1 || cvr.ChannelNum > IPAccessCfg_V40.struIPDevInfo.Length)
                {
                    Message = "CVR通道号超出范围：" + cvr.ChannelNum;
                    MyLog.Log(Message);
                    System.Windows.Forms.MessageBox.Show(Message, "绑定失败");
                    CHCNetSDK.NET_DVR_Logout(iUserID);
                    CHCNetSDK.NET_DVR_Cleanup();
                    return;
                }
                // Read only to choose the prompt. An empty sIpV4 means the slot is unbound;
                // otherwise the existing IP is shown and the user may overwrite it. Button2
                // (Cancel) is the default.
                CHCNetSDK.NET_DVR_IPDEVINFO_V31 struIPDevInfoV31 = IPAccessCfg_V40.struIPDevInfo[cvr.ChannelNum - 1];

                if (System.Windows.Forms.MessageBox.Show((string.IsNullOrEmpty(struIPDevInfoV31.struIP.sIpV4) ? "当前通道还未绑定信息，是否继续？" : "当前通道已绑定NVR,IP为" + struIPDevInfoV31.struIP.sIpV4 + ",是否覆盖绑定？"), "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
                {
                    // Both iChannelNum and iIPDevID are indexed by the NVR's ChannelNum-1 further
                    // down.
                    if (setting.HKVISION_CONFIG.HKVISION_NVR.iChannelNum == null)
                    {
                        System.Windows.Forms.MessageBox.Show("请先测试NVR设备是否连接成功！", "绑定失败");
                        CHCNetSDK.NET_DVR_Logout(iUserID);
                        CHCNetSDK.NET_DVR_Cleanup();
                        return;
                    }
                    //与CVR现有通道绑定NVR
                    IPAccessCfg_V40.struIPDevInfo[cvr.ChannelNum - 1].byEnable = (byte)1;
                    IPAccessCfg_V40.struIPDevInfo[cvr.ChannelNum - 1].byProType = (byte)0;
                    //需要绑定车站NVR相关信息
                    IPAccessCfg_V40.struIPDevInfo[cvr.ChannelNum - 1].struIP.sIpV4 = nvr.DeviceIP;
                    // The port is fixed at 8000 here rather than taken from nvr.DevicePort.
                    IPAccessCfg_V40.struIPDevInfo[cvr.ChannelNum - 1].wDVRPort = 8000;
                    IPAccessCfg_V40.struIPDevInfo[cvr.ChannelNum - 1].sUserName = nvr.UserName;
                    IPAccessCfg_V40.struIPDevInfo[cvr.ChannelNum - 1].sPassword = nvr.Password;
                    //子机通道号
                    IPAccessCfg_V40.struStreamMode[cvr.ChannelNum - 1].byGetStreamType = (byte)0;
                    //该参数个位为车站NVR第一通道，十位为车站NVR通道号
                    IPAccessCfg_V40.struStreamMode[cvr.ChannelNum - 1].uGetStream.byUnion[1] = (byte)(setting.HKVISION_CONFIG.HKVISION_NVR.iIPDevID[setting.HKVISION_CONFIG.HKVISION_NVR.ChannelNum - 1] % 256);
                    //unions[1]是第几通道
                    IPAccessCfg_V40.struStreamMode[cvr.ChannelNum - 1].uGetStream.byUnion[2] = (byte)(setting.HKVISION_CONFIG.HKVISION_NVR.iChannelNum[setting.HKVISION_CONFIG.HKVISION_NVR.ChannelNum - 1]);
                    // Together with byUnion[1], this splits the NVR's iIPDevID into a low and a
                    // high byte, with the channel held in byUnion[2]. For example, 300 gives 44
                    // (300 % 256) and 1 (300 / 256), and the byte casts truncate any id above
                    // 65535.
                    IPAccessCfg_V40.struStreamMode[cvr.ChannelNum - 1].uGetStream.byUnion[3] = (byte)(setting.HKVISION_CONFIG.HKVISION_NVR.iIPDevID[setting.HKVISION_CONFIG.HKVISION_NVR.ChannelNum - 1] / 256);

                    // The edited struct is marshalled into a new buffer. That buffer is freed
                    // after the set call whatever its result.
                    uint dwSize1 = (UInt32)Marshal.SizeOf(IPAccessCfg_V40);
                    IntPtr ptrIpAccessConfig_V40 = Marshal.AllocHGlobal((Int32)dwSize1);
                    Marshal.StructureToPtr(IPAccessCfg_V40, ptrIpAccessConfig_V40, false);

                    // The same group number used for the read is written back, so only that
                    // group's channels change.
                    if (CHCNetSDK.NET_DVR_SetDVRConfig(iUserID, CHCNetSDK.NET_DVR_SET_IPPARACFG_V40, iGroupNo, ptrIpAccessConfig_V40, dwSize1))
                    {
                        #region 使能录像卷
                        //排除新老版本，默认DS-9000以上都存在录像卷
                        CHCNetSDK.NET_DVR_CHAN_GROUP_RECORD_STATUS struChanStatus = new CHCNetSDK.NET_DVR_CHAN_GROUP_RECORD_STATUS();
                        // The struct is marshalled once so the get call has an initialised buffer
                        // to fill.
                        uint dwSize2 = (UInt32)Marshal.SizeOf(struChanStatus);
                        IntPtr ptrChanStatus = Marshal.AllocHGlobal((Int32)dwSize2);
                        Marshal.StructureToPtr(struChanStatus, ptrChanStatus, false);
                        //提取输入录像卷信息 
                        if (!CHCNetSDK.NET_DVR_GetDVRConfig(iUserID, 6013, iGroupNo, ptrChanStatus, dwSize2, ref dwReturned))
                        {
                            Message = "获取设备信息失败（NET_DVR_GetDVRConfig failed）, error code= " + CHCNetSDK.NET_DVR_GetLastError();
                            MyLog.Log(Message);
                            System.Windows.Forms.MessageBox.Show(Message, "绑定失败");
                        }
                        else
                        {
                            // The same index, cvr.ChannelNum-1, addresses the record-status array
                            // and the IP-channel array.
                            struChanStatus = (CHCNetSDK.NET_DVR_CHAN_GROUP_RECORD_STATUS)Marshal.PtrToStructure(ptrChanStatus, typeof(CHCNetSDK.NET_DVR_CHAN_GROUP_RECORD_STATUS));
                            Marshal.FreeHGlobal(ptrChanStatus);
                            //使能录像卷
                            struChanStatus.struChanStatus[cvr.ChannelNum - 1].byOffLineRecord = (byte)1;//离线录像使能
                            struChanStatus.struChanStatus[cvr.ChannelNum - 1].byValid = (byte)1;//byValid为1代表启用通道，为0代表此通道无信号
                            struChanStatus.struChanStatus[cvr.ChannelNum - 1].dwRelatedHD = 0;//默认关联硬盘卷0

                            uint dwSize3 = (UInt32)Marshal.SizeOf(struChanStatus);
                            IntPtr ptrChanStatus_Set = Marshal.AllocHGlobal((Int32)dwSize3);
                            Marshal.StructureToPtr(struChanStatus, ptrChanStatus_Set, false);
                            // Only this second write decides whether the user sees "绑定成功". If it
                            // fails, the IP binding from the first write stays on the device.
                            if (!CHCNetSDK.NET_DVR_SetDVRConfig(iUserID, 6014, iGroupNo, ptrChanStatus_Set, dwSize2))
                            {
                                Message = "关联录像卷失败（NET_DVR_SetDVRConfig failed）, error code= " + CHCNetSDK.NET_DVR_GetLastError();
                                MyLog.Log(Message);
                                System.Windows.Forms.MessageBox.Show(Message, "绑定失败");
                            }
                            else
                            {
                                System.Windows.Forms.MessageBox.Show("绑定成功！", "提示");
                            }
                            Marshal.FreeHGlobal(ptrChanStatus_Set);
                        }
                        #endregion

                    }
                    else
                    {
                        Message = "绑定失败（NET_DVR_SetDVRConfig），错误代码：" + CHCNetSDK.NET_DVR_GetLastError();
                        MyLog.Log(Message);
                        System.Windows.Forms.MessageBox.Show(Message, "提示");
                    }
                    //释放内存
                    Marshal.FreeHGlobal(ptrIpAccessConfig_V40);
                }
                else
                {
                    // Cancel skips all writes, and the session is still logged out below.
                    System.Windows.Forms.MessageBox.Show("已取消当前绑定！", "提示");
                }
            }
            else
            {
                Message = "获取设备信息失败（NET_DVR_GET_IPPARACFG_V40 failed）, error code= " + CHCNetSDK.NET_DVR_GetLastError();
                MyLog.Log(Message);
                System.Windows.Forms.MessageBox.Show(Message, "绑定失败");
            }

            // Every path after a successful login reaches this point, except the range check and
            // iChannelNum exits, which log out and clean up themselves.
            CHCNetSDK.NET_DVR_Logout(iUserID);
            CHCNetSDK.NET_DVR_Cleanup();
        }
        private void btnTest_EVSLogin_Click(object sender, RoutedEventArgs e)
        {
            // Unlike the other handlers, this one does not call Save. It tests the values last
            // stored in setting, not unsaved box edits.
            try
            {
                NETClient.Init();
                var config = setting.DAHUATECH_CONFIG.EVS;
                IntPtr LoginhHandle = IntPtr.Zero;
                NET_DEVICEINFO_Ex DeviceInformationEx = new NET_DEVICEINFO_Ex();
                ushort iPort = 0;
                // Convert.ToUInt16 throws on empty, non-numeric or out-of-range text such as
                // "70000". The catch below turns that into a warning.
                iPort = Convert.ToUInt16(config.DevicePort.Trim());
                LoginhHandle = NETClient.Login(config.DeviceIP, iPort, config.UserName, config.Password,
                    EM_LOGIN_SPAC_CAP_TYPE.TCP, IntPtr.Zero, ref DeviceInformationEx);
                // IntPtr.Zero signals failure. Otherwise the handle is logged out at once, since
                // only connectivity is being tested.
                if (IntPtr.Zero == LoginhHandle)
                {
                    System.Windows.MessageBox.Show(NETClient.GetLastError());
                }
                else
                {
                    if (!NETClient.Logout(LoginhHandle)) System.Windows.MessageBox.Show(NETClient.GetLastError());
                    System.Windows.MessageBox.Show("连接成功！");
                }
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                MessageHelper.instanse.Warning("测试失败", ex.Message);
            }
            // Placed after the try/catch so it runs after success, failure and caught exceptions
            // alike.
            NETClient.Cleanup();
        }

        private void btnTest_EVSPreview_Click(object sender, RoutedEventArgs e)
        {
            // Saving first lets Test_DH_EVS receive the on-screen EVS values through the shared
            // setting object.
            Save();
            VelsaTo.Pages.Project.GalneBex.Test_DH_EVS win = new Pages.Project.GalneBex.Test_DH_EVS() { config = this.setting };
            win.ShowDialog();
        }
    }
}

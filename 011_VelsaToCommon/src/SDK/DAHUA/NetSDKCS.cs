using System.Runtime.InteropServices;

namespace VelsaTo.Common.SDK.DAHUA
{
    /// <summary>
    /// Fields map to native memory in declaration order, which is the default sequential layout for
    /// a C# struct. Reordering or inserting a field shifts every later offset and corrupts whatever
    /// the kit writes into it.
    /// </summary>
    public struct ALARM_FIREWARNING_INFO_DETAIL
    {
        public int nChannel;
        /// <summary>
        /// stuFireWarningInfo always marshals as exactly four slots. Any index taken from this
        /// count needs a cap of 4, for example Math.Min(nWarningInfoCount, 4), or it can throw
        /// IndexOutOfRangeException.
        /// </summary>
        public int nWarningInfoCount;
        /// <summary>
        /// SizeConst fixes the inline length. A default struct leaves this array null, so allocate
        /// exactly 4 elements before marshalling a value into native memory.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 4)]
        public NET_FIREWARNING_INFO[] stuFireWarningInfo;
        /// <summary>
        /// The 256 reserved bytes count toward the native size. Shrinking or dropping them changes
        /// Marshal.SizeOf and misaligns every element of an array of these structs.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 256)]
        public byte[] reserved;
    };
    /// <summary>
    /// This struct is a single 4-byte int, so Marshal.SizeOf returns 4 and a zero-filled buffer
    /// reads back as 0.
    /// </summary>
    public struct CFG_CAP_ACCESSCONTROL
    {
        public int nAccessControlGroups;
    }
    /// <summary>
    /// Size worked out: 4 + 4 + 2 + 2 + 256 = 268 bytes. That is already a multiple of the 4-byte
    /// alignment, so there is no tail padding.
    /// </summary>
    public struct CITIZEN_PICTURE_COMPARE_IMAGE_INFO
    {
        /// <summary>
        /// dwOffSet and dwFileLenth are uint. If their sum is used as an end position, it can wrap
        /// past 4,294,967,295 in unchecked arithmetic, so widen to long before comparing with a
        /// buffer length. For example, 1,000 + 50,000 gives 51,000.
        /// </summary>
        public uint dwOffSet;
        public uint dwFileLenth;
        /// <summary>
        /// ushort limits width and height to 0..65535. In unchecked code a larger int is truncated
        /// silently, so (ushort)70000 becomes 4464.
        /// </summary>
        public ushort wWidth;
        public ushort wHeight;
        /// <summary>
        /// Allocate exactly 256 bytes before marshalling into native memory, because a default
        /// struct leaves this array null.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 256)]
        public byte[] byReserved;
    }

    /// <summary>
    /// This struct is not interchangeable with CITIZEN_PICTURE_COMPARE_IMAGE_INFO. emType comes
    /// first and moves every later field, and the reserved tail is 64 bytes instead of 256.
    /// </summary>
    public struct CITIZEN_PICTURE_COMPARE_IMAGE_INFO_EX
    {
        /// <summary>
        /// The width of emType follows the underlying type of NET_EM_CITIZEN_PICTURE_COMPARE_TYPE,
        /// and it fixes where dwOffSet starts.
        /// </summary>
        public NET_EM_CITIZEN_PICTURE_COMPARE_TYPE emType;
        public uint dwOffSet;
        public uint dwFileLenth;
        public ushort wWidth;
        public ushort wHeight;
        /// <summary>
        /// Allocate exactly 64 bytes before marshalling into native memory.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 64)]
        public byte[] byReserved;
    }

    /// <summary>
    /// The positive values are distinct powers of two, but the enum has no [Flags] attribute. A
    /// combined value such as FREEZE | ARREARAGE (4 | 8 = 12) casts without error, yet ToString
    /// prints "12" and an equality test against a single member fails. Test bits with (state &amp;
    /// X) != 0 if combinations can occur.
    /// </summary>
    public enum EM_ACCESSCTLCARD_STATE
    {
        /// <summary>
        /// UNKNOWN is an explicit -1. default(EM_ACCESSCTLCARD_STATE) is NORMAL (0), so an unset
        /// field reads as normal, not unknown.
        /// </summary>
        UNKNOWN = -1,                           // 未知
        NORMAL = 0,                             // 正常
        LOSE = 1,                               // 丢失
        LOGOFF = 2,                             // 注销
        FREEZE = 4,                             // 冻结
        ARREARAGE = 8,                          // 欠费
        OVERDUE = 0x10,                       // 逾期
        PREARREARAGE = 0x20,                  // 预欠费
    }

    /// <summary>
    /// GENERAL is an explicit 0, and VIP through POLLING take 1 to 6 by position. Inserting a
    /// member among them renumbers everything after it. MOTHERCARD jumps to 255, which leaves 7 to
    /// 254 without names.
    /// </summary>
    public enum EM_ACCESSCTLCARD_TYPE
    {
        /// <summary>
        /// default(EM_ACCESSCTLCARD_TYPE) is GENERAL, not UNKNOWN.
        /// </summary>
        UNKNOWN = -1,						// 未知
        GENERAL = 0,						// 普通卡	
        VIP,								// VIP卡
        GUEST,								// 来宾卡
        PATROL,								// 巡逻卡
        BLACKLIST,							// 黑名单卡
        CORCE,								// 胁迫卡
        POLLING,								// 巡检卡
        MOTHERCARD = 255,						// 母卡
    }

    /// <summary>
    /// Zero is UNKNOWN, so an unset value reads as unknown and never as a direction.
    /// </summary>
    public enum EM_ACCESS_CTL_EVENT_TYPE
    {
        UNKNOWN = 0,                            // 未知 
        ENTRY = 1,                              // 进门
        EXIT = 2,                               // 出门
    }

    /// <summary>
    /// None of these values is explicit: INSERT through CLEAR are 0 to 4 by position. A default or
    /// zero-filled value therefore means INSERT, and reordering changes which operation each number
    /// selects.
    /// </summary>
    public enum EM_ACCESS_CTL_FINGERPRINT_SERVICE
    {
        INSERT,                            // 插入
        GET,                               // 获取
        UPDATE,                            // 修改
        REMOVE,                            // 删除
        CLEAR,                             // 清空
    }

    /// <summary>
    /// UNKNOWN is 0, so a zero-filled struct or an unset field reads as unknown, not as open or
    /// closed.
    /// </summary>
    public enum EM_ACCESS_CTL_STATUS_TYPE
    {
        UNKNOWN = 0,                            // 未知 
        OPEN = 1,                               // 开门
        CLOSE = 2,                              // 关门
        ABNORMAL = 3,                           // 门异常
    }

    /// <summary>
    /// Values 9 and 15 are skipped. A cast from either gives a value with no name, so switch
    /// statements need a default branch.
    /// </summary>
    public enum EM_ACCESS_DOOROPEN_METHOD
    {
        UNKNOWN = 0,                            // 未知
        PWD_ONLY = 1,                           // 密码开锁
        CARD = 2,                               // 刷卡开锁
        CARD_FIRST = 3,                         // 先刷卡，再按开锁按钮开锁
        PWD_FIRST = 4,                          // 先输入密码，再按开锁按钮开锁
        REMOTE = 5,                             // 远程开锁
        BUTTON = 6,                             // 按钮开锁
        FINGERPRINT = 7,                        // 指纹开锁
        PWD_CARD_FINGERPRINT = 8,               // 密码+卡+指纹开锁
        PWD_FINGERPRINT = 10,                   // 密码+指纹开锁
        CARD_FINGERPRINT = 11,                  // 卡+指纹开锁
        PERSONS = 12,                           // 多人组合开锁
        KEY = 13,                               // 机械开锁
        COERCE_PWD = 14,                        // 胁迫密码开锁
        FACE_RECOGNITION = 16,                   // 人脸识别开式
    }

    /// <summary>
    /// DISARMING is 0, and ARMING, FORCEON and PARTARMING take 1, 2 and 3 by position.
    /// default(EM_ALARM_MODE) is DISARMING, not UNKNOWN.
    /// </summary>
    public enum EM_ALARM_MODE
    {
        UNKNOWN = -1,
        DISARMING = 0,                          // 撤防
        ARMING,                                 // 布防
        FORCEON,                                // 强制布防
        PARTARMING,                             // 留守布防
    }

    /// <summary>
    /// Every member has an explicit value, so declaration order carries no meaning. The numbers are
    /// not contiguous: ranges such as 8518–8543, 8554–8559 and 12650–12655 have no names. Any int
    /// still casts to this enum without error, so guard with Enum.IsDefined before logging a name
    /// or relying on a switch.
    /// </summary>
    public enum EM_ALARM_TYPE
    {
        /// <summary>
        /// These numbers are the kit's alarm codes and are matched by value. Editing one breaks
        /// every comparison against a raw integer received for that alarm.
        /// </summary>
        ALARM_ALARM_EX = 8449,                           //	8449	alarm of snesor 传感器报警 
        MOTION_ALARM_EX = 8450,                           //	8450	motion detect 动态检测报警 
        VIDEOLOST_ALARM_EX = 8451,                           //	8451	video loss 视频丢失报警 
        SHELTER_ALARM_EX = 8452,                           //	8452	camera masking 视频遮挡报警 
        SOUND_DETECT_ALARM_EX = 8453,                           //	8453	sound alarm 音频检测报警，于2008-08-27取消
        DISKFULL_ALARM_EX = 8454,                           //	8454	HDD full 磁盘满报警 
        DISKERROR_ALARM_EX = 8455,                           //	8455	HDD error 无硬盘报警 
        ENCODER_ALARM_EX = 8458,                           //	8458	encode error 编码出错报警 
        URGENCY_ALARM_EX = 8459,                           //	8459	urgency alarm 紧急报警 
        WIRELESS_ALARM_EX = 8460,                           //	8460	wireless alarm 无线报警
        NEW_SOUND_DETECT_ALARM_EX = 8461,                           //	8461	sound alarm 音频检测报警 
        ALARM_DECODER_ALARM_EX = 8462,                           //	8462	decode alarm 解码器报警扩展
        DECODER_DECODE_ABILITY = 8463,                           //	8463	decode ability 解码器接入视频能力报警
        FDDI_DECODER_ABILITY = 8464,                           //	8464	FDDI main and reserve connect 光纤环网主备连接状态报警
        PANORAMA_SWITCH_ALARM_EX = 8465,                           //	8465	panorama switch alarm 画面切换报警
        LOSTFOCUS_ALARM_EX = 8466,                           //	8466	lostfocus alarm 焦点丢失报警
        OEMSTATE_EX = 8467,                           //	8467	OEM channel state OEM信息状态
        DSP_ALARM_EX = 8468,                           //	8468	dsp alarm dsp异常报警
        ATMPOS_BROKEN_EX = 8469,                           //	8469	atmpos broke 金融机具破坏报警
        RECORD_CHANGED_EX = 8470,                           //	8470	change state of chl 通道录像状态扩展
        CONFIG_CHANGED_EX = 8471,                           //	8471	configure changed 配置更改
        DEVICE_REBOOT_EX = 8472,                           //	8472	device reboot 设备重启
        WINGDING_ALARM_EX = 8473,                           //	8473	flicker alarm for video 视频闪烁报警
        TRAF_CONGESTION_ALARM_EX = 8474,                           //	8474	traffice congestion alarm 交通拥堵报警
        TRAF_EXCEPTION_ALARM_EX = 8475,                           //	8475	traffic exception alarm 交通事件报警
        EQUIPMENT_FILL_ALARM_EX = 8476,                           //	8476	equipment fill in alarm 设备填充警告
        ALARM_ARM_DISARM_STATE = 8477,                           //	8477   arm or disarm change状态布撤防状态改变
        ALARM_ACC_POWEROFF = 8478,                           //	8478	Acc power off alarm ACC断电而关机报警
        ALARM_3GFLOW_EXCEED = 8479,                           //	8479	3g flow exceeds the alarm 3G流量超标报警 
        ALARM_SPEED_LIMIT = 8480,                           //	8480	speed limit alarm 限速报警
        ALARM_VEHICLE_INFO_UPLOAD = 8481,                           //	8481	vehicle info upload alarm 车辆信息上传报警
        STATIC_ALARM_EX = 8482,                           //	8482	Static	静电报警
        PTZ_LOCATION_EX = 8483,                           //	8483	ptz location changed 球机位置改变报警
        ALARM_CARD_RECORD_UPLOAD = 8484,                           //	8484	Card record upload alarm 卡录入上传报警
        ALARM_ATM_INFO_UPLOAD = 8485,                           //	8485	ATM machine info upload to alarm ATM机具信息上传报警
        ALARM_ENCLOSURE = 8486,                           //	8486	enclosure alarm 机箱破坏报警
        ALARM_SIP_STATE = 8487,                           //	8487	sip state alarm SIP状态报警
        ALARM_RAID_STATE = 8488,                           //	8488	raid state alarm RAID状态报警
        ALARM_CROSSING_SPEED_LIMIT = 8489,                           //	8489	Crossing speed limit alarm 超速抓拍报警
        ALARM_OVER_LOADING = 8490,                           //	8490	Over loading alarm 超载报警
        ALARM_HARD_BRAKING = 8491,                           //	8491	Hard braking alarm 急刹车报警
        ALARM_SMOKE_SENSOR = 8492,                           //	8492	Smoke sensor 烟感报警
        ALARM_TRAFFIC_LIGHT_FAULT = 8493,                           //	8493	Traffic light fault alarm 红绿灯故障报警
        ALARM_TRAFFIC_FLUX_STAT = 8494,                           //	8494	Traffic flux statistic alarm 交通流量统计事件报警
        ALARM_CAMERA_MOVE = 8495,                           //	8495	Camera move alarm 摄像机移动报警
        ALARM_DETAILEDMOTION = 8496,                           //	8496	Detailed motion information alarm 运动目标检测详细信息报警，业务报警事件类型。该报警预留用于兼容性，实际事件采用ALARM_MOTIONDETECT。
        ALARM_STORAGE_FAILURE = 8497,                           //	8497	Alarm of storage failure 存储故障，业务报警事件类型。
        ALARM_FRONTDISCONNECT = 8498,                           //	8498	Alarm of front disconnect 前端断线报警，业务报警事件类型。
        ALARM_ALARM_EX_REMOTE = 8499,                           //	8499	Alarm of remote input 远程输入报警，业务报警事件类型。
        ALARM_BATTERYLOWPOWER = 8500,                           //	8500	Alarm of Lower battery 蓄电池电量低报警，业务报警事件类型。
        ALARM_TEMPERATURE = 8501,                           //	8501	Alarm of high temperature 温度高/低报警，业务报警事件类型
        ALARM_TIREDDRIVE = 8502,                           //	8502	Alarm of Tired driving 疲劳驾驶报警，业务报警事件类型
        ALARM_LOST_RECORD = 8503,                           //	8503	Alarm of lost record 丢失录像报警，业务报警事件类型。
        ALARM_HIGH_CPU = 8504,                           //	8504	Alarm of high cpu overhead 系统CPU占用过高报警，业务报警事件类型
        ALARM_LOST_NETPACKET = 8505,                           //	8505	Alarm of lost network package 丢包率过高报警，业务报警事件类型
        ALARM_HIGH_MEMORY = 8506,                           //	8506	Alarm of high memory overhead 系统内存占用过高报警，业务报警事件类型
        LONG_TIME_NO_OPERATION = 8507,                           //	8507	long time without any operation 操作超时报警，业务报警事件类型
        BLACKLIST_SNAP = 8508,                           //	8508	Alarm of blacklist 触发黑名单报警，业务报警事件类型
        ALARM_DISK = 8510,                           //	8510	Alarm of disk 硬盘异常报警上传，业务报警事件类型
        ALARM_FILE_SYSTEM = 8511,                           //	8511	Alarm of file system 文件系统异常报警上传，业务报警事件类型
        ALARM_IVS = 8512,                           //	8512	Alarm of Intelligence 智能分析异常报警上传，业务报警事件类型
        ALARM_GOODS_WEIGHT_UPLOAD = 8513,                           //	8513	Alarm of goods_weight_upload 货物重量上传报警，业务报警事件类型
        ALARM_GOODS_WEIGHT = 8514,                           //	8514	Alarm of partial goods_weight describe the overload 货物重量报警，业务报警事件类型
        GPS_STATUS = 8515,                           //	8515	GPS status GPS状态报警，业务报警事件类型
        ALARM_DISKBURNED_FULL = 8516,                           //	8516	Alarm of burned Disk full 烧录盘满报警，业务报警事件类型
        ALARM_STORAGE_LOW_SPACE = 8517,                           //	8517	Alarm of storage low space 远程设备空间不足告警，业务报警事件类型
        ALARM_DISK_FLUX = 8544,                           //	8544	Alarm of disk flaw 硬盘流量异常报警，业务报警事件类型
        ALARM_NET_FLUX = 8545,                           //	8545	Alarm of net flaw 网络流量异常报警，业务报警事件类型
        ALARM_FAN_SPEED = 8546,                           //	8546	Alarm of fan speed 风扇速度异常报警，业务报警事件类型
        ALARM_STORAGE_FAILURE_EX = 8547,                           //	8547	Alarm of storage failure 存储故障事件，业务报警事件类型，这是一个扩展事件，原来的ALARM_STORAGE_FAILURE事件不支持报警清除。
        ALARM_RECORD_FAILED = 8548,                           //	8548	Alarm of record failed 定时/动态/报警录像计划启动失败，业务报警事件类型。
        ALARM_STORAGE_BREAK_DOWN = 8549,                           //	8549	Alarm of storage break down 存储媒体故障，业务报警事件类型。
        ALARM_VIDEO_ININVALID = 8550,                           //	8550	Alarm of video in invalid 视频信号非法事件，业务报警事件类型。
        ALARM_VEHICLE_TURNOVER = 8551,                           //	8551	Alarm of vehicle turnover 车辆侧翻报警，业务报警事件类型。
        ALARM_VEHICLE_COLLISION = 8552,                           //	8552	Alarm of vehicle collision 车辆碰撞报警，业务报警事件类型。
        ALARM_VEHICLE_CONFIRM = 8553,                           //	8553	Alarm of vehicle mission confirm 车辆任务确认报警，业务报警事件类型。
        ALARM_VEHICLE_LARGE_ANGLE = 8560,                           //	8560	Alarm of vehicle large angle 车辆大角度报警，业务报警事件类型。
        ALARM_TALKING_INVITE = 8561,                           //	8561	Alarm of talking invite 对讲邀请报警，业务报警事件类型。该事件订阅到修改后通过第六个参数行指针返回ALARM_TALKING_INFO_INFO结构体，用来获取设备IP，Mac地址信息等
        ALARM_ALARM_EX2 = 8565,                           //	8565	The alarm of the external alarm device 8心跳（32路），业务报警事件类型。
        ALARM_VIDEO_TIMING = 8566,                           //	8566	The alarm of video timing 视频定时报警，业务报警事件类型。 
        ALARM_COMM_PORT = 8567,                           //	串口叛变告警，业务报警事件类型。
        ALARM_AUDIO_ANOMALY = 8568,                           //	8568	The alarm of audio anomaly 音频通道阻塞异常，业务报警事件类型。
        ALARM_AUDIO_MUTATION = 8569,                           //	音频通道音频突变异常，业务报警事件类型。
        EVENT_TYREINFO = 8576,                           //	胎压信息事件
        ALARM_POWER_ABNORMAL = 8577,                           //	电源异常报警
        EVENT_REGISTER_OFF = 8578,                           //	设备下线事件
        ALARM_NO_DISK = 8579,                           //	IPC没有硬盘告警事件，业务报警事件类型。
        ALARM_FALLING = 8580,                           //	IPC运载工具异常歪斜跌落告警事件，业务报警事件类型。
        ALARM_PROTECTIVE_CAPSULE = 8581,                           //	IPC运载工具保护舱防护门状态告警事件，业务报警事件类型。
        ALARM_NO_RESPONSE = 8582,                           //	报警订阅者无应答
        ALARM_CONFIG_ENABLE_CHANGE = 8583,                           //	配置使能状态更改

        // 智能事件变更 2017/3/6
        EVENT_CROSSLINE_DETECTION = 8584,                           //	警戒线检测事件（原ALARM_CROSSLINE）

        EVENT_CROSSREGION_DETECTION = 8585,                           //	警戒区检测事件（原ALARM_ALARMAREA）

        EVENT_LEFT_DETECTION = 8586,                           //	物品遗留检测事件（原ALARM_BATFLOWDETECT，暂时客户端没提供相应的解析）

        EVENT_FACE_DETECTION = 8587,                           //	人脸检测事件

        ALARM_IPC = 8588,                           //	IPC异常 ALARM_IPC_INFO_EX2

        EVENT_TAKENAWAYDETECTION = 8589,                           //	物品搬移事件

        EVENT_VIDEOABNORMALDETECTION = 8590,                           //	视频异常事件

        EVENT_MOTIONDETECT = 8591,                          //	当前细节运动事件

        ALARM_PIR = 8592,                           //	PIR异常

        ALARM_STORAGE_HOT_PLUG = 8593,                           //	存储设备热插拔
        ALARM_FLOW_RATE = 8594,                           //	码流告警

        // 智能事件分类变更20180315
        ALARM_MOVEDETECTION = 8595,                           //	移动侦测事件
        ALARM_WANDERDETECTION = 8596,                           //	徘徊检测事件
        ALARM_CROSSFENCEDETECTION = 8597,                           //	周界入侵事件
        ALARM_PARKINGDETECTION = 8598,                           //	停车检测事件
        ALARM_RIOTERDETECTION = 8599,                           //	聚众滋事事件

        /// <summary>
        /// Numbering resumes at 12647 after 8599, and nothing in between is named. A range test
        /// such as value &gt;= 8449 &amp;&amp; value &lt;= 8599 covers only the first block.
        /// </summary>
        ALARM_STORAGE_NOT_EXIST = 12647,                           //	存储介质失效（业务报警事件类型）
        ALARM_NET_ABORT = 12649,                           //	网络中断(业务报警事件类型)
        ALARM_IP_CONFLICT = 12656,                           //	IP冲突(业务报警事件类型)
        ALARM_MAC_CONFLICT = 12657,                           //	MAC地址冲突(业务报警事件类型)
        ALARM_POWERFAULT = 12658,                           //	备用电池电源故障(业务报警事件类型)
        ALARM_CHASSISINTRUDED = 12659,                           //	机箱被非法入侵(业务报警事件类型)
        ALARM_ALARMEXTENDED = 12660,                           //	外接扩展模块状态改变(业务报警事件类型)
        ALARM_ARMMODE_CHANGE_EVENT = 12661,                           //	撤防/布防模式类型更改事件
        ALARM_BYPASSMODE_CHANGE_EVENT = 12662,                           //	旁路模式更改事件
        ALARM_ACCESS_CTL_NOT_CLOSE = 12663,                           //	门禁未关事件，业务报警事件类型。业务报警事件类型。报警数据见ALARM_ACCESS_CTL_NOT_CLOSE_INFO结构体
        ALARM_ACCESS_CTL_BREAK_IN = 12664,                           //	门禁撬开事件，业务报警事件类型。报警数据见ALARM_ACCESS_CTL_BREAK_IN_INFO结构体
        ALARM_ACCESS_CTL_REPEAT_ENTER = 12665,                           //	门禁再入事件，业务报警事件类型。报警数据见ALARM_ACCESS_CTL_REPEAT_ENTER_INFO结构体
        ALARM_ACCESS_CTL_DURESS = 12672,                           //	门禁胁迫报警，业务报警事件类型。报警数据见ALARM_ACCESS_CTL_DURESS_INFO结构体
        ALARM_ACCESS_CTL_EVENT = 12673,                           //	门禁事件，业务报警事件类型。报警数据见ALARM_ACCESS_CTL_EVENT_INFO结构体
        URGENCY_ALARM_EX2 = 12674,                           //	紧急报警，有数据
        ALARM_INPUT_SOURCE_SIGNAL = 12675,                           //	输入源信号状态
        ALARM_ANALOGALARM_EVENT = 12676,                           //	模拟量，整数值超出门限（报警结束再触发才有效）
        ALARM_ACCESS_CTL_STATUS = 12677,                           //	门锁状态，业务报警事件类型。报警数据见EM_ALARM_DOOR_STATUS
        ALARM_ACCESS_SNAP = 12678,                           //	抓拍报警，有结构体 ALARM_IPC_ACCESS_SNAP_EX
        ALARM_ALARMCLEAR = 12679,                           //	报警清除事件 （对应ALARM_ALARMCLEAR_INFO）
        ALARM_CIDEVENT = 12680,                           //	保安事件 （对应ALARM_CIDEVENT_INFO）
        ALARM_TALKING_HANGUP = 12681,                           //	挂断对讲 （对应ALARM_IPC_ACCESS_SNAP_EX）
        ALARM_BANKCARDINSERT = 12682,                           //	插卡报警 （NET_SERVICE_BANKCARDINSERT_INFO）
        ALARM_RCEMERGENCY_CALL = 12683,                           //	紧急呼叫求助 （NET_ALARM_RCEMERGENCY_CALL_INFO）
        ALARM_OPENDOORGROUP = 12684,                           //	组合开门 （NET_ALARM_OPENDOORGROUP_RESULT_INFO）
        ALARM_FINGER_PRINT = 12685,                           //	指纹 （NET_PLATE_CTRL_INFO）
        ALARM_CARD_RECORD = 12686,                           //	录入卡上传报警（_ALARM_ACCESSCTL_CARD_REC）
        ALARM_SUBSYSTEM_STATE_CHANGE = 12687,                           //	子系统状态改变事件（对应ALARM_SUBSYSTEM_STATE_CHANGE_INFO）
        ALARM_BATTERYPOWER_EVENT = 12688,                           //	电池电源事件 (对应ALARM_BATTERYPOWER_INFO）
        ALARM_BELLSTATUS_EVENT = 12689,                           //	警铃状态事件（对应ALARM_BELLSTATUS_INFO）
        ALARM_DEFENCE_STATE_CHANGE_EVENT = 12690,                           //	防区状态事件（对应ALARM_DEFENCE_STATE_CHANGE_INFO）
        ALARM_TICKET_STATISTIC = 12691,                           //	检票统计报警（对应ALARM_TICKET_STATISTIC_INFO）
        ALARM_LOGIN_FAILIUR = 12692,                           //	登录故障报警（NET_ALARM_LOGIN_FAILIUR_INFO）
        ALARM_MODULE_LOST = 12693,                           //	模块丢失报警（对应ALARM_MODULE_LOST_INFO）
        ALARM_PSTN_BREAK_LINE = 12694,                           //	PSTN断线报警（对应NET_PSTN_BREAK_LINE_INFO）
        ALARM_ANALOG_PULSE = 12695,                           //	模拟脉冲报警（NET_ALARM_ANALOG_PULSE_INFO）
        ALARM_MISSION_CONFIRM = 12696,                           //	巡更任务确认（对应ALARM_MISSION_CONFIRM_INFO）
        ALARM_DEVICE_MSG_NOTIFY = 12697,                           //	消息通知事件，设备向云发送管理作用的通知消息, 参考结构体：ALARM_DEVICE_MSG_NOTIFY_INFO
        ALARM_VEHICLE_STANDING_OVER_TIME = 12698,                           //	车辆停站超时（ALARM_VEHICLE_OVER_TIME_INFO）
        ALARM_ENCLOSURE_ALARM = 12699,                           //	机箱防拆报警（NET_ENCLOSURE_ALARM_INFO）
        ALARM_GUARD_DETECT = 12700,                           //	出警轨迹报警（对应ALARM_GUARD_DETECT_INFO）
        ALARM_GUARD_INFO_UPDATE = 12701,                           //	出警信息更新（参考结构体NET_ALARM_GUARD_INFO_UPDATE_INFO）
        ALARM_NODE_ACTIVE = 12702,                           //	设备激活事件，用于和云动态更新设备（对应ALARM_NODE_ACTIVE_INFO）
        ALARM_VIDEO_STATIC = 12703,                           //	静像（对应ALARM_VIDEO_STATIC_INFO）
        ALARM_REGISTER_REONLINE = 12704,                           //	重新登录（对应ALARM_REGISTER_REONLINE_REASON_INFO）
        ALARM_ISCSI_STATUS = 12705,                           //	ISCSI状态 （对应ALARM_ISCSI_STATUS_INFO）
        ALARM_SCADA_DEV_ALARM = 12706,                           //	SCADA安防报警（对应ALARM_SCADA_DEV_ALARM_INFO）
        ALARM_AUXILIARY_DEV_STATE = 12707,                           //	辅助设备状态（设备自动采集），参考结构体：ALARM_AUXILIARY_DEV_STATE_INFO
        ALARM_PARKING_CARD = 12708,                           //	停发卡记录，参考结构体：ALARM_PARKING_CARD_INFO
        ALARM_PROFILE_ALARM_TRANSMIT = 12709,                           //	概要报警透传
        ALARM_VEHICLE_ACC = 12710,                           //	车辆ACC事件（参考ALARM_VEHICLE_ACC_INFO_EX）
        ALARM_TRAFFIC_SUSPICIOUSCAR = 12711,                           //	可疑车辆报警（参考NET_VEHICLE_SUSPECTED_INFO）
        ALARM_ACCESS_LOCK_STATUS = 12712,                           //	电子锁状态（参考ALARM_IPC_ACCESS_LOCK_STATUS_INFO）
        ALARM_FINACE_SCHEME = 12713,                           //	金融方案（参考ALARM_FINANCE_SCHEME_INFO）
        ALARM_HEATIMG_TEMPER = 12714,                           //	测温报警（参考ALARM_HEATIMAGE_TEMPER_INFO）
        ALARM_TALKING_IGNORE_INVITE = 12715,                           //	忽略对讲邀请（参考ALARM_IPC_ACCESS_SNAP_EX）
        ALARM_BUS_SHARP_TURN = 12716,                           //	公交急刹（参考ALARM_BUS_SENSOR_INFO）
        ALARM_BUS_SCRAM = 12717,                           //	公交急拐（参考ALARM_BUS_SENSOR_INFO）
        ALARM_BUS_SHARP_ACCELERATE = 12718,                           //	公交急加速
        ALARM_BUS_SHARP_DECELERATE = 12719,                           //	公交急减速
        ALARM_ACCESS_CARD_OPERATE = 12720,                           //	定制卡片操作事件（参考CFG_ALARM_ACCESS_CARD_OPERATE_INFO）
        ALARM_POLICE_CHECK = 12721,                           //	警察考勤报警（参考ALARM_POLICE_ATTENDANCE_INFO和ALARM_POLICE_ATTENDANCE_INFO_EX）
        ALARM_NET = 12722,                           //	网络追帧（参考ALARM_NET_UPLOAD_STATE_INFO）
        ALARM_NEW_FILE = 12723,                           //	H264视频新文件生成事件
        ALARM_FIREWARNING = 12725,                           //	火警报警（参考结构体NET_ALARM_FIREWARNING_INFO）
        ALARM_RECORD_LOSS = 12726,                           //	录像存储失败，广州节点（参考ALARM_RECORD_LOSS_INFO）
        ALARM_VIDEO_FRAME_LOSS = 12727,                           //	视频掉帧，广州节点（参考ALARM_VIDEO_FRAME_LOSS_INFO）
        ALARM_RECORD_VOLUME_FAILURE = 12728,                           //	录音失败，返回无结构体
        EVENT_SNAP_UPLOAD = 12729,                          //	抓拍上传报警，对应 ALARM_IPC_ACCESS_SNAP_EX
        ALARM_AUDIO_DETECT = 12730,                          //	音频检测，对应ALARM_AUDIO_DETECT_INFO
        ALARM_UPLOADPIC_FAILCOUNT = 12731,                          //	图片上传失败，对应ALARM_FACE_BUS_INFO
        ALARM_POS_MANAGE = 12732,                            //	机具管理
        ALARM_REMOTE_CTRL_STATUS = 12733,                          //	遥控器对时状态：ALARM_REMOTE_CTRL_STATUS_INFO
        ALARM_PASSENGER_CARD_CHECK = 12734,                          //	乘客验票事件
        ALARM_SOUND = 12735,                          //	声音异常检测，参考：结构ALARM_SOUND_ABNORMAL_ALARM_INFO
        ALARM_LOCK_BREAK = 12736,                          //	电子锁破锁
        ALARM_HUMAN_INSIDE = 12737,                          //	人对轨内侵限报警
        ALARM_HUMAN_TUMBLE_INSIDE = 12738,                          //	人体倾倒进入轨内报警
        ALARM_DISABLE_LOCKIN = 12739,                          //	无法锁进
        ALARM_DISABLE_LOCKOUT = 12740,                          //	无法解锁
        ALARM_UPLOAD_PIC_FAILED = 12741,                          //	图片上传失败，定制
        ALARM_FLOW_METER = 12742,                          //	液体流量报警
        ALARM_WIFI_SEARCH = 12743,                          //	WIFI探针
        ALARM_WIRELESSDEV_LOWPOWER = 12744,                          //	无线设备电量报警
        ALARM_PTZ_DIAGNOSES = 12745,                          //	球机诊断事件
        ALARM_FLASH_LIGHT_FAULT = 12746,                          //	闪光灯故障
        ALARM_STROBOSCOPIC_LIGTHT_FAULT = 12747,                          //	频闪灯故障
        ALARM_HUMAM_NUMBER_STATISTIC = 12748,                          //	人数统计
        /// <summary>
        /// Declared ahead of 12749 although its value is higher. This is harmless because both
        /// values are explicit, but Enum.GetValues returns members sorted by value, not in this
        /// order.
        /// </summary>
        ALARM_VIDEOUNFOCUS = 12750,                           //	客流量统计驱动报警丢帧事件（参考结构体ALARM_VIDEOUNFOCUS_ALARM_INFO）
        ALARM_BUF_DROP_FRAME = 12749,                          //	通道录像丢帧，比特率不够（参考结构体：ALARM_BUFFER_DROP_FRAME_INFO）
        ALARM_DOUBLE_DEV_VERSION_ABNORMAL = 12751,                           //	双系统版本不一致（参考结构体：ALARM_DOUBLE_DEV_VERSION_ABNORMAL_INFO）
        ALARM_DCSSWITCH = 12752,                           //	DCS开关量（参考结构体：ALARM_STEP_ON_SWITCH_INFO）
        ALARM_RADAR_CONNECT_STATE = 12753,                          //	雷达连接状态（参考结构体：ALARM_RADAR_CONNECT_STATE_INFO）
        ALARM_DEFENCE_ARMMODE_CHANGE = 12754,                          //	防区模式变化报警（参考结构体：ALARM_ARM_MODE_CHANGE_INFO）
        ALARM_SUBSYSTEM_ARMMODE_CHANGE = 12755,                          //	子系统模式变化报警（参考结构体：ALARM_SUBSYSTEM_MODE_CHANGE_INFO）
        ALARM_RFID_INFO = 12756,                          //	RFID检测信息（参考结构体：ALARM_RFID_DETECT_INFO）
        ALARM_SMOKE_DETECTION = 12757,                          //	烟雾检测（参考结构体：ALARM_SMOKE_DETECTION_INFO）
        ALARM_BETWEENRULE_TEMP_DIFF = 12758,                          //	规则间温差报警（烤箱型）（参考结构体ALRAM_TEMPDIFF_ALARM_INFO）
        ALARM_TRAFFIC_PIC_ANALYSE = 12759,                          //	图片分析结果报警（参考结构体：ALARM_PIC_ANALYSE_CONRESULT_INFO）
        ALARM_HOTSPOT_WARNING = 12760,                          //	热点报警（参考结构体：ALARM_HEATIMAGE_HOTSPOT_INFO）
        ALARM_COLDSPOT_WARNING = 12761,                          //	冷点报警（参考结构体：ALARM_HEATIMAGE_COLDSPOT_INFO）
        /// <summary>
        /// This is a separate code from ALARM_FIREWARNING (12725), so match both when handling fire
        /// events.
        /// </summary>
        ALARM_FIREWARNING_INFO = 12762,                          //	火警信息报警（参考结构体：NET_FIREWARNING_INFO）
        ALARM_FACE_OVERHEATING = 12763,                          //	人脸体温检测（参考结构体ALARM_FACE_OVERHEATING_INFO）
        ALARM_SENSOR_ABNORMAL = 12764,                          //	传感器异常报警（参考结构ALARM_SENSOR_ABNORMAL_ALARM_INFO）
        ALARM_PATIENTDETECTION = 12766,                          //	睡卧识别事件（参考结构体：ALARM_PATIENTDETECTION_INFO）
        ALARM_RADAR_HIGH_SPEED = 12767,                          //	雷达超速抓拍报警（参考结构体ALARM_BIDIRECT_SPEED_UPLOAD_INFO）
        ALARM_POLLING_ALARM = 12768,                          //	巡检报警（参考结构体 CFG_ALARM_ACCESS_POLLING_INFO）
        ALARM_ITC_HWS000 = 12769,                          //	ITC_HWS000交通流量统计报警(参考结构体 ALARM_ITC_HWS000_INFO)
        ALARM_TRAFFICSTROBESTATE = 12770,                          //	闸道补光灯状态检测报警（参考结构体：CFG_ALARM_HIGHWAY_STROBE_STATE_INFO）
        ALARM_TELEPHONE_CHECK = 12771,                          //	接打电话报警（参考结构体：ALARM_PHONECALL_DETECT_INFO）
        ALARM_PASTE_DETECTION = 12772,                          //	贴纸条检测（参考结构体：ALARM_PASTING_PAPER_INFO）
        ALARM_SHOOTINGSCORERECOGNITION = 12773,                          //	射击成绩识别交通机具打靶环数等参数上传（参考结构体NET_ALARM_SHOOTING_SCORE_RECOGNITION_INFO）
        ALARM_SWIPEOVERTIME = 12774,                          //	刷卡超时报警（参考结构体 NET_ALARM_SWIPE_OVER_TIME_INFO）
        ALARM_DRIVING_WITHOUTCARD = 12775,                           // 未插卡驾驶报警（参考结构体NET_ALARM_DRIVING_WITHOUTCARD_INFO）
        ALARM_TRAFFIC_PEDESTRIAN_RUN_REDLIGHT_DETECTION = 12776,                           // 行人闯红灯检测（参考结构体NET_ALARM_PEDESTRIAN_RUN_REDLIGHT_DETECTION_INFO）
        ALARM_FIGHTDETECTION = 12777,                           //	斗殴检测（参考结构体：NET_ALARM_FIGHTDETECTION_INFO）
        ALARM_OIL_4G_OVERFLOW = 12778,                           // 4G油量溢出报警
        ALARM_ACCESSIDENTIFY = 12779,                           // 出入口识别
        ALARM_POWER_SWITCHER_ALARM = 12780,                           // 聚电开关报警
        ALARM_SCENNE_CHANGE_ALARM = 12781,                           // 场景变换报警
        ALARM_WIFI_VIRTUALINFO_SEARCH = 12783,                           // WIFI虚拟信息上报报警
        ALARM_TRAFFIC_OVERSPEED = 12784,                           // 超速报警
        ALARM_TRAFFIC_UNDERSPEED = 12785,                           // 低速报警
        ALARM_TRAFFIC_PEDESTRAIN = 12786,                           // 行人报警
        ALARM_TRAFFIC_JAM = 12787,                           // 拥堵报警
        ALARM_TRAFFIC_PARKING = 12788,                           // 停车报警
        ALARM_TRAFFIC_THROW = 12789,                           // 抛洒物报警
        ALARM_TRAFFIC_RETROGRADE = 12790,                           // 逆行报警
        ALARM_VTSTATE_UPDATE = 12791,
        ALARM_CALL_NO_ANSWERED = 12792,                           // 呼叫无人接听
        ALARM_USER_LOCK_EVENT = 12793,                           // 定制用户丢失状态
        ALARM_RETROGRADE_DETECTION = 12794,
        ALARM_AIO_APP_CONFIG_EVENT = 12795,                           // APP配置类事件
        ALARM_RAID_STATE_EX = 12796,
        ALARM_STORAGE_IPC_FAILURE = 12797,                           // IPC回传故障
        ALARM_DEVICE_STAY = 12798,                           // 设备停留事件
        //----------------------------------------------------------------
        //地铁相关报警事件--begin
        ALARM_SUB_WAY_DOOR_STATE = 12799,                           // 屏蔽门打开报警
        ALARM_SUB_WAY_PECE_SWITCH = 12800,                           // 车厢断人报警
        ALARM_SUB_WAY_FIRE_ALARM = 12801,                           // 火灾报警
        ALARM_SUB_WAY_EMER_HANDLE = 12802,                           // 紧急手柄报警
        ALARM_SUB_WAY_CAB_COVER = 12803,                           // 驾驶室盖被打开报警
        ALARM_SUB_WAY_DERA_OBST = 12804,                           // 制动系统故障报警
        ALARM_SUB_WAY_PECU_CALL = 12805,
        ALARM_BOX = 12806,
        ALARM_DOOR_CLOSEDMANUALLY = 12807,
        ALARM_DOOR_NOTCLOSED_LONGTIME = 12808,
        //地铁相关报警事件--end
        //----------------------------------------------------------------
        ALARM_UNDER_VOLTAGE = 12809,
        ALARM_OVER_VOLTAGE = 12810,
        ALARM_CUT_LINE = 12811,
        ALARM_VIDEOMOTION_EVENT = 12812,
        ALARM_WIDE_VIEW_REGION_EVENT = 12813,
        ALARM_FIBRE_OPTIC_ABORT = 12814,
        ALARM_TAIL_DETECTION = 12815,
        ALARM_BITRATES_OVERLIMIT = 12816,
        ALARM_RECORD_CHANGED_EX = 12817,
        ALARM_HIGH_DECIBEL = 12818,
        ALARM_SHAKE_DETECTION = 12819,
        ALARM_TUMBLE_DETECTION = 12820,
        ALARM_ACCESS_CTL_MALICIOUS = 12821,
        ALARM_ACCESS_CTL_USERID_REGISTER = 12822,
        ALARM_ACCESS_CTL_REVERSELOCK = 12823,
        ALARM_ACCESS_CTL_USERID_DELETE = 12824,
        ALARM_ACCESS_DOOR_BELL = 12825,
        ALARM_ACCESS_FACTORY_RESET = 12826,
        ALARM_POLICE_RECORD_PROGRESS = 12827,
        ALARM_POLICE_PLUGIN = 12828,
        ALARM_GPS_NOT_ALIGNED = 12829,
        ALARM_WIRELESS_NOT_CONNECTED = 12830,
        ALARM_CABINET = 12831,
        SWITCH_SCREEN = 12832,
        ALARM_NEAR_DISTANCE_DETECTION = 12833,
        ALARM_MAN_STAND_DETECTION = 12834,
        ALARM_MAN_NUM_DETECTION = 12835,
        MCS_GENERAL_CAPACITY_LOW = 12836,
        MCS_DATA_NODE_OFFLINE = 12837,
        MCS_DISK_OFFLINE = 12838,
        MCS_DISK_SLOW = 12839,
        MCS_DISK_BROKEN = 12840,
        MCS_DISK_UNKNOW_ERROR = 12841,
        MCS_METADATA_SERVER_ABNORMAL = 12842,
        MCS_CATALOG_SERVER_ABNORMAL = 12843,
        MCS_GENERAL_CAPACITY_RESUME = 12844,
        MCS_DATA_NODE_ONLINE = 12845,
        MCS_DISK_ONLINE = 12846,
        MCS_METADATA_SLAVE_ONLINE = 12847,
        MCS_CATALOG_SERVER_ONLINE = 12848,
        ALARM_OFFLINE_LOGSYNC = 12849,
        ALARM_UPGRADE_STATE = 12850,
        ALARM_LABELINFO = 12851,
        ALARM_TIRED_PHYSIOLOGICAL = 12852,
        ALARM_CALLING_WHEN_DRIVING = 12853,
        ALARM_TRAFFIC_DRIVER_SMOKING = 12854,
        ALARM_TRAFFIC_DRIVER_LOWER_HEAD = 12855,
        ALARM_TRAFFIC_DRIVER_LOOK_AROUND = 12856,
        ALARM_TRAFFIC_DRIVER_LEAVE_POST = 12857,
        ALARM_TRAFFIC_DRIVER_YAWN = 12858,
        ALARM_AUTO_INSPECTION = 12859,
        ALARM_TRAFFIC_VEHICLE_POSITION = 12860,
        ALARM_FACE_VERIFICATION_ACCESS_SNAP = 12861,
        ALARM_VIDEOBLIND = 12862,
        ALARM_DRIVER_NOTCONFIRM = 12863,
        FACEINFO_COLLECT = 12864,
        ALARM_HIGH_SPEED = 12865, //ALARM_HIGH_SPEED_TERMITE_UPLOAD_INFO
        ALARM_VIDEO_LOSS = 12866,
        ALARM_MPTBASE_CONNECT = 12867,
        ALARM_LATEST_SHUTDOWN = 12868,
        ALARM_ROBOT_COLLISION = 12869,
        ALARM_ROBOT_FALLENDOWN = 12870,
        ALARM_ROBOT_UNRECOGNIZED2DCODE = 12871,
        ALARM_ROBOT_WRONG2DCODE = 12872,
        ALARM_ROBOT_ROADBLOCKED = 12873,
        ALARM_ROBOT_FAULT = 12874,
        ALARM_ROBOT_OVERLOAD = 12875,
        /// <summary>
        /// Value 12877 is declared further down as ALARM_VIDEO_TALK_PATH, and 12881 as
        /// ALARM_CGIRECORD. The compiler accepts two names with the same value, so search the whole
        /// list for a number before adding one.
        /// </summary>
        ALARM_ROBOT_YAWEXCEPTION = 12876,

        ALARM_ROBOT_LOADTIMEOUT = 12878,
        ALARM_ROBOT_UNLOADTIMEOUT = 12879,
        ALARM_ROBOT_MAPUPDATE = 12880,

        ALARM_ROBOT_BRAKE = 12882,
        ALARM_ROBOT_MANUAL_INTERVENTION = 12883,
        ALARM_VIDEO_TALK_PATH = 12877,
        ALARM_CGIRECORD = 12881,
        ALARM_BATTERY_TEMPERATURE = 12884,
        ALARM_TIRE_PRESSURE = 12885,
        ALARM_VTH_CONFLICT = 12886,
        ALARM_ACCESS_CTL_BLACKLIST = 12887,
        ALARM_ROBOT_EMERGENCY_STOP = 12888,

        ALARM_ROBOT_PATH_PLAN_FAILED = 12889,

        ALARM_ROBOT_LOCAL_MAP_UPLOAD = 12890,

        ALARM_ROBOT_SHELF_ERROR = 12891,
        ALARM_ROBOT_SENSOR_ERROR = 12892,
        ALARM_ROBOT_DERAILMENT = 12893,
        ALARM_ROBOT_MOTOR_UNINIT = 12894,
        ALARM_ROBOT_PREVENT_FALLING = 12895,
        ALARM_ROBOT_LOCATION_EXCEPTION = 12896,
        ALARM_ROBOT_UPGRADER_FAIL = 12897,
        ALARM_ROBOT_CHARGING_ERROR = 12898,
        ALARM_ROBOT_STATIONCHARGING_ERROR = 12899,
        /// <summary>
        /// Numbering jumps from 12899 to 13056, and 12900 to 13055 have no names.
        /// </summary>
        ALARM_USERLOCK = 13056,
        ALARM_DOWNLOAD_REMOTE_FILE = 13057,
        ALARM_NASFILE_STATUS = 13058,
        ALARM_TALKING_CANCELCALL = 13059,
        ALARM_ACCESS_CTL_UNAUTHORIZED_MALICIOUSWIP = 13060,
        ALARM_CROWD_DETECTION = 13061,
        ALARM_FACE_FEATURE_ABSTRACT = 13062,
        ALARM_RECORD_SCHEDULE_CHANGE = 13063,
        ALARM_NTP_CHANGE = 13064,
    }

    /// <summary>
    /// UNKNOWN is 0 and the rest take 1 to 6 by position, so inserting a state shifts every later
    /// number.
    /// </summary>
    public enum EM_ATTENDANCESTATE
    {
        UNKNOWN = 0,
        SIGNIN,                     // 上班
        GOOUT,                      // 外出
        GOOUT_AND_RETRUN,           // 回岗
        SIGNOUT,                    // 下班
        WORK_OVERTIME_SIGNIN,       // 加班上班
        WORK_OVERTIME_SIGNOUT,      // 加班下班
    }
    /// <summary>
    /// Administrators takes 1 by position. default(EM_ATTENDANCE_AUTHORITY) is Customer (0), not
    /// UnKnown (-1).
    /// </summary>
    public enum EM_ATTENDANCE_AUTHORITY
    {
        UnKnown = -1,   //未知
        Customer = 0,   //普通用户	
        Administrators //管理员
    }
    /// <summary>
    /// UNKNOWN is 0, so it is what an unset flag field holds.
    /// </summary>
    public enum EM_AUDIO_CB_FLAG
    {
        UNKNOWN = 0,
        NEWCALL = 1,       // 收到新的对讲请求
        REMOTE_HANGUP = 2,
        DISCONNECT = 3,
        RING = 4,          // 收到ACTION的情况下是委托方，回调对端不在线，收到Client的情况下是被委托方，回调已收到来电
    }
}

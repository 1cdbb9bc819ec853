/*
 * Reads an identity card through one of several reader services and serializes the result as task
 * JSON. PreDoWork picks the reader: from KeyType when it is "JY" or "JY_COMPARE", otherwise from
 * the configured CardReader type. DoWork then asks that reader to read. Results arrive in one of
 * three ways: JY readers fill pInfo_jy, four device-service readers write straight into m_SFZXX,
 * and the rest fill a DalteTia.IDCardInfo whose fields are then copied over. GetDataJson and
 * GetData both hand out the same m_SFZXX, which holds card data only after a successful Work.
 */
using System;
using static DalteTia.LogModule;
using Newtonsoft.Json;
using VelsaTo.Common.IDCard;
using VelsaTo.Common.Services;
using VelsaTo.Server.WorkTask;
using VelsaTo.WorkTask;
using VelsaTo.Common.Models;

namespace VelsaTo.Server.Task
{
    public class ReadCardTask : WorkProcessBase
    {
        /// <summary>
        /// 身份证信息
        /// </summary>
        private SFZXX m_SFZXX;

        /// <summary>
        /// 身份证读卡器类型
        /// </summary>
        public CardReaderType cardReaderType { get; set; }

        /// <summary>
        /// Only the values "JY" and "JY_COMPARE" change behavior: they pick a JY reader and skip
        /// the configured type. Any other value, including the default empty string, leaves the
        /// choice to the configuration.
        /// </summary>
        public string KeyType { get; set; }

        /// <summary>
        /// 身份证读卡机
        /// </summary>
        private DalteTia.IIDCardService m_pCardReader = null;

        /// <summary>
        /// 读取身份证的结果信息
        /// </summary>
        private DalteTia.IDCardInfo pInfo = null;

        /// <summary>
        /// Replaced with a new instance at the start of each JY read; when another reader type is
        /// used, it keeps whatever an earlier JY read left.
        /// </summary>
        public VelsaTo.Common.IDCard.IDCardInfo_JY pInfo_jy = null;

        /// <summary>
        /// The 汇利斯通 reader reads through the self-service terminal, whose client lives with the server (019): the
        /// server hands it in here.
        /// </summary>
        public static Func<DalteTia.IIDCardService> TerminalCardReader { get; set; }

        public ReadCardTask(string key="")
        {
            m_strTaskName = "身份证读卡";
            KeyType = key;
            // One SFZXX serves the whole life of the task: each read writes into it and nothing
            // clears its fields between reads, so a field the current reader does not set keeps
            // its earlier value.
            m_SFZXX = new SFZXX();
        }

        /// <summary>
        /// The server's form (read001/read003, the settings test): param says whether the photo is taken (0) or
        /// uploaded (1); LocalServer reads it itself, the read is the same.
        /// </summary>
        public ReadCardTask(string key, string param) : this(key)
        {
        }

        protected override bool PreDoWork(object args)
        {
            DeviceConfig devConfig = SettingsService.Instance.GetSetting<DeviceConfig>();
            // Recorded before the key type check: the server's read003 branches on the configured
            // type even when a JY key chose the reader.
            cardReaderType = devConfig.CardReader;
            if (KeyType == "JY")
            {
                // Returning here means the configured type recorded above is never consulted for
                // the reader choice.
                m_pCardReader = new JYServicesImpl(0);
                return true;
            }
            else if (KeyType == "JY_COMPARE")
            {
                m_pCardReader = new JYServicesImpl(1);
                return true;
            }
            // The 易桥华视 and 金线二代证专用读卡器 types share HSServicesImpl, and the two face-recognition
            // types build the same JY readers that the "JY" and "JY_COMPARE" keys do.
            switch (devConfig.CardReader)
            {
                case CardReaderType.易桥华视:
                    m_pCardReader = new DalteTia.HSServicesImpl();
                    break;
                case CardReaderType.南方金中联:
                    m_pCardReader = new DalteTia.IDCardServiceImplV2();
                    break;
                case CardReaderType.捷顺金中联:
                    m_pCardReader = new DalteTia.SynCardServiceImpl();
                    break;
                case CardReaderType.捷顺金中联人脸识别:
                    m_pCardReader = new JYServicesImpl(0);
                    break;
                case CardReaderType.易桥华视金中联人脸识别:
                    m_pCardReader = new JYServicesImpl(1);
                    break;                
                case CardReaderType.金线二代证专用读卡器:
                    m_pCardReader = new DalteTia.HSServicesImpl();
                    break;
                // With no TerminalCardReader handed in, this case does not match and the type
                // falls through to default, so the task fails with the unknown-type message.
                case CardReaderType.汇利斯通 when TerminalCardReader != null:
                    m_pCardReader = TerminalCardReader();
                    break;
                case CardReaderType.通用读卡:
                    m_pCardReader = new CommCardReader();
                    break;
                case CardReaderType.长沙面签设备:
                    m_pCardReader = new MQCardReaderImp();
                    break;
                case CardReaderType.M30A_HBCA_人证比对:
                    m_pCardReader = new M30A_HBCA_CardReaderCompareImp();
                    break;
                case CardReaderType.安成:
                    m_pCardReader = new ACCardReaderImp();
                    break;
                case CardReaderType.睿拓信:
                    m_pCardReader = new RTXCardReaderImp();
                    break;
                case CardReaderType.云时通_点对点:
                    m_pCardReader = new YSTSTSCardReaderImp();
                    break;
                default:
                    // Work catches this exception, turns it into the task's error message and
                    // returns false.
                    throw new ArgumentException("未知的身份证读卡类型【" + devConfig.CardReader.ToString() + "】");
            }
            return true;
        }

        protected override bool DoWork(object args)
        {
            // The device-service readers fill the SFZXX themselves (their IDCardInfo read reads nothing).
            bool? sfzxxRead = m_pCardReader switch
            {
                ACCardReaderImp ac => ac.ReadIDCardInfoExt(ref m_SFZXX),
                MQCardReaderImp mq => mq.ReadIDCardInfoExt(ref m_SFZXX),
                RTXCardReaderImp rtx => rtx.ReadIDCardInfoExt(ref m_SFZXX),
                YSTSTSCardReaderImp yst => yst.ReadIDCardInfoExt(ref m_SFZXX),
                _ => null
            };
            // Every JY reader (the two face-recognition types, or a "JY"/"JY_COMPARE" key) takes this
            // path, so pInfo_jy is filled whenever the server reads it.
            if (m_pCardReader is JYServicesImpl)
            {
                pInfo_jy = new IDCardInfo_JY();
                if (!(m_pCardReader as JYServicesImpl).ReadIDCardInfoExt(ref pInfo_jy))
                {
                    this.m_LastError = m_pCardReader.LastError;
                    this.m_LastError.Message = "读卡失败：" + this.m_LastError.Message;
                    return false;
                }
                // Assigning the JY result to pInfo lets the shared copy after these branches fill
                // the name, number and other basic fields, so only the face photo and pass flag
                // need setting here; a true passFlag becomes "成功", false "失败".
                pInfo = pInfo_jy;
                m_SFZXX.photo_compare = pInfo_jy.base64_Face;
                m_SFZXX.photo_passFlag = pInfo_jy.passFlag ? "成功" : "失败";
            }
            else if (sfzxxRead != null)
            {
                if (sfzxxRead == false)
                {
                    this.m_LastError = m_pCardReader.LastError;
                    // When the reader gives no message, the error asks the user to take the card
                    // away and place it again.
                    this.m_LastError.Message = "读卡失败：" + ((string.IsNullOrEmpty(m_LastError.Message)) ? "请将身份证拿开后重新放置！" : m_LastError.Message);
                    return false;
                }
                // Returning here skips the field copy below, which reads pInfo, an object this
                // path never creates.
                return true;
            }
            else
            {
                pInfo = new DalteTia.IDCardInfo();
                // A fresh IDCardInfo per read, mapped field by field below: Name to mc, Code to
                // sfzh, ExpireStart and ExpireEnd to qsrq and zzrq.
                if (!m_pCardReader.ReadIDCardInfoExt(ref pInfo))
                {
                    this.m_LastError = m_pCardReader.LastError;
                    this.m_LastError.Message = "读卡失败：" + ((string.IsNullOrEmpty(m_LastError.Message)) ? "请将身份证拿开后重新放置！" : m_LastError.Message);
                    return false;
                }
            }
            m_SFZXX.mc = pInfo.Name;
            m_SFZXX.sfzh = pInfo.Code;
            m_SFZXX.fzjg = pInfo.Agency;
            m_SFZXX.dz = pInfo.Address;
            m_SFZXX.xb = pInfo.Gender;
            m_SFZXX.qsrq = pInfo.ExpireStart;
            m_SFZXX.zzrq = pInfo.ExpireEnd;
            m_SFZXX.mz = pInfo.Folk;
            m_SFZXX.photopath = pInfo.PhotoPath;
            // The M30A comparison reader hands on its compare photo and pass flag in Data.
            if (pInfo.Data is SFZXX compare)
            {
                m_SFZXX.Photo_ComparePath = compare.Photo_ComparePath;
                m_SFZXX.photo_passFlag = compare.photo_passFlag;
            }
            return true;
        }

        protected override string GetDataJson()
        {
            // success is 1 with an empty lasterror; message carries the SFZXX object itself, so
            // Json.NET writes it as a nested object, including the get-only birth computed from
            // sfzh.
            WorkResult resObj = new WorkResult();
            resObj.success = 1;
            resObj.lasterror = string.Empty;
            resObj.message = m_SFZXX;
            string jsonResult = JsonConvert.SerializeObject(resObj);
            return jsonResult;
        }

        public SFZXX GetData()
        {
            // Returns the task's own SFZXX instance, so later reads by this task change what the
            // caller holds.
            return m_SFZXX;
        }
    }
}

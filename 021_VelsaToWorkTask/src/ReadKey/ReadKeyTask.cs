/*
 * Reads certificate data from a hardware key and returns it as task JSON. PreDoWork builds the
 * reader matching the configured KeyReader type. DoWork asks that reader for a KeyInfo and copies
 * five of its fields into m_keyXX. GetDataJson wraps that object in a success WorkResult.
 */
using System;
using static DalteTia.LogModule;
using Newtonsoft.Json;
using VelsaTo.Common.ReadKey;
using VelsaTo.Common.ReadKey.JITCA;
using VelsaTo.Common.ReadKey.HeBeiCA;
using VelsaTo.Common.Services;
using VelsaTo.Server.WorkTask;
using VelsaTo.WorkTask;
using VelsaTo.Common.Models;

namespace VelsaTo.Server.Task
{
    public class ReadKeyTask : WorkProcessBase
    {
        /// <summary>
        /// 返回结果
        /// </summary>
        private KeyXX m_keyXX;

        /// <summary>
        /// 加密狗读卡机
        /// </summary>
        private IKeyReader m_pKeyReader = null;

        /// <summary>
        /// Passed on only to the 湖南CA reader; every other reader type ignores it.
        /// </summary>
        private string m_parameter = "";//参数

        public ReadKeyTask(string para="")
        {
            m_strTaskName = "加密狗读取";
            m_keyXX = new KeyXX();
            m_parameter = para;
        }

        protected override bool PreDoWork(object args)
        {
            DeviceConfig devConfig = SettingsService.Instance.GetSetting<DeviceConfig>();
            switch (devConfig.KeyReader)
            {
                case KeyReaderType.文鼎创Epass2001:
                    m_pKeyReader = new Epass2001ReaderImp();
                    break;
                case KeyReaderType.湖南CA:
                    m_pKeyReader = new HunCAReader(m_parameter);
                    break;
                case KeyReaderType.北京CA:
                    m_pKeyReader = new BJCAReader();
                    break;
                case KeyReaderType.网证通:
                    m_pKeyReader = new NETCAReader();
                    break;                
                case KeyReaderType.ikey1000:
                    m_pKeyReader = new Ikey1000ReaderImp();
                    break;
                case KeyReaderType.epass1000nd:
                    m_pKeyReader = new Epass1000ndReaderImp();
                    break;
                case KeyReaderType.JITCA_吉大正元:
                    m_pKeyReader = new JITCAReader();
                    break;
                case KeyReaderType.河北CA:
                    m_pKeyReader = new HeBeiCA();
                    break;
                default:
                    // An unlisted type throws; Work catches the exception and reports its message
                    // as the task's error.
                    throw new ArgumentException("未知的加密狗类型【" + devConfig.KeyReader.ToString() + "】");
            }
            return true;
        }

        protected override bool DoWork(object args)
        {
            // A fresh KeyInfo per read; on failure the reader's error is prefixed "读取失败：" and
            // m_keyXX keeps whatever an earlier read left.
            KeyInfo pKeyinfo = new KeyInfo();
            if (!m_pKeyReader.ReadKeyExt(ref pKeyinfo))
            {
                this.m_LastError = m_pKeyReader.LastError;
                this.m_LastError.Message = "读取失败：" + this.m_LastError.Message;
                return false;
            }
            // Only these five fields are carried into the result; anything else the reader puts
            // into KeyInfo is dropped.
            m_keyXX.ca_cert = pKeyinfo.ca_cert;
            m_keyXX.ca_sign = pKeyinfo.ca_sign;
            m_keyXX.num = pKeyinfo.num;
            m_keyXX.keytype = pKeyinfo.keytype;
            m_keyXX.application = pKeyinfo.application;

            return true;
        }

        protected override string GetDataJson()
        {
            WorkResult resObj = new WorkResult();
            resObj.success = 1;
            resObj.lasterror = string.Empty;
            // The KeyXX object is serialized nested under message, with success 1 and an empty
            // lasterror.
            resObj.message = m_keyXX;
            string jsonResult = JsonConvert.SerializeObject(resObj);
            return jsonResult;
        }
    }
}

/*
 * Provides two IIDCardService readers over a COM component, ConnectComLib.ConnClassClass, that
 * answers through a dispatch callback. Each read resets time, isCompleted and result, creates a
 * new COM object and passes it the callback wrapper. It then sleeps one second at a time, up to
 * 100 times, until the callback sets isCompleted. The callback parses the card JSON into a model
 * and sets result before isCompleted. On success the model fields are written into the caller's
 * IDCardInfo and the base64 photo is saved as a jpg under temp/photo. The comparison reader also
 * builds an SFZXX with the converted comparison screenshot and a pass flag, and stores it in
 * info.Data.
 */
using static VelsaTo.Common.SDK.HEBEICA.HeBeiCASDK;
using static DalteTia.LogModule;
using DalteTia;
using System;
using VelsaTo.Common.SDK.HEBEICA;
using VelsaTo.Common.Helpers;
using System.Threading;
using Newtonsoft.Json;
using VelsaTo.Common.Models;

namespace VelsaTo.Common.IDCard
{
    public class M30A_HBCA_CardReaderCompareImp : IIDCardService
    {
        private YWMessage m_lastError;
        /// <summary>
        /// Written only by the callback. It stays false when the callback reports failure or never
        /// arrives before the loop ends.
        /// </summary>
        private bool result = false;
        private bool isCompleted = false;
        /// <summary>
        /// time, isCompleted and result are reset at the start of each read, so every call on the
        /// same instance waits for its own callback.
        /// </summary>
        private int time = 0;
        /// <summary>
        /// Filled only by a successful callback and read only when result is true.
        /// </summary>
        private IDCardAndCompareModel IDCardInfo;


        public string LastError
        {
            get
            {
                return m_lastError.Message;
            }
        }

        YWMessage IIDCardService.LastError
        {
            get
            {
                return m_lastError;
            }
        }

        public bool CloseDevice()
        {
            return true;
        }

        public bool OpenDevice()
        {
            return true;
        }

        public bool ReadIDCardInfo(ref IDCardInfo info)
        {
            return ReadIDCardInfoExt(ref info);
        }

        public bool ReadIDCardInfoExt(ref IDCardInfo info)
        {
            time = 0;
            isCompleted = false;
            result = false;
            IReadIDCardAndCompareDispatch cb = new ReadIDCardAndCompareDispatch(ReadIDCardAndCompareCallBackIMP);
            // A new COM object is created for every read and is not kept between calls.
            var reader = new ConnectComLib.ConnClassClass();
            MyLog.Log("开始读卡");
            // If the callback runs during this call, isCompleted is already true and the wait loop
            // below is skipped.
            reader.ComManAndIDCard(cb);
            MyLog.Log("等待回调");
            // time counts seconds waited, so the read gives up after about 100 seconds and returns
            // false.
            while (time < 100 && !isCompleted)
            {
                time++;
                Thread.Sleep(1000);
            }
            // info must not be null, because the fields are written into the caller's object.
            if (result)
            {
                info.Address = IDCardInfo.Address;
                info.BirthDay = IDCardInfo.Birth;
                // ValidityTime is split on '-', so "A-B" gives ExpireStart "A" and ExpireEnd "B".
                // A value without '-' makes the [1] index throw, and that exception is not caught
                // here.
                info.ExpireStart = IDCardInfo.ValidityTime.Split('-')[0];
                info.ExpireEnd = IDCardInfo.ValidityTime.Split('-')[1];
                info.Address = IDCardInfo.Address;
                info.Code = IDCardInfo.Number;
                info.Agency = IDCardInfo.Depart;
                info.Name = IDCardInfo.Name;
                info.Gender = IDCardInfo.Sex;
                info.Folk = IDCardInfo.Nation;
                info.PhotoPath = string.Format("{0}temp/photo/{1}.jpg", AppDomain.CurrentDomain.BaseDirectory, IDCardInfo.Number);
                MyIO.SaveFile(info.PhotoPath, System.Convert.FromBase64String(IDCardInfo.ImgB64));
                SFZXX sfz = new SFZXX
                {
                    mc = info.Name,
                    sfzh = info.Code,
                    fzjg = info.Agency,
                    dz = info.Address,
                    xb = info.Gender,
                    qsrq = info.ExpireStart,
                    zzrq = info.ExpireEnd,
                    mz = info.Folk,
                    photopath = info.PhotoPath,
                    Photo_ComparePath = MyImage.ToJPG(IDCardInfo.ImgComaprePath, false),
                    photo_passFlag = IDCardInfo.ErrorCode == 0 ? "True" : "False",
                };
                info.Data = sfz;
            }
            return result;
        }

        /// <summary>
        /// 读取身份证回调
        /// </summary>
        /// <param name="ret">0：成功 非零为失败</param>
        /// <param name="msg">成功返回身份证信息，失败则返回失败原因</param>
        /// <param name="img">base64编码的图像信息</param>
        private void ReadIDCardAndCompareCallBackIMP(int ret, string msg, string img, string screenPathName)
        {
            MyLog.Log("执行回调");
            // On failure, msg carries the reason, but it is not stored anywhere.
            if (ret == 0)
            {
                IDCardInfo = JsonConvert.DeserializeObject<IDCardAndCompareModel>(msg);
                IDCardInfo.ImgB64 = img;
                IDCardInfo.ImgComaprePath = screenPathName;
                result = true;
            }
            else
            {
                result = false;
            }

            // This is set after result and IDCardInfo, so once the waiting loop sees completion,
            // this callback's values are already in place.
            isCompleted = true;
        }
    }

    /// <summary>
    /// Plain card read through the COM component, without face comparison. It uses the same
    /// polling as the comparison class.
    /// </summary>
    public class M30A_HBCA_CardReaderImp : IIDCardService
    {
        private YWMessage m_lastError;
        private bool result = false;
        private bool isCompleted = false;
        private int time = 0;
        private IDCardModel IDCardInfo;


        public string LastError
        {
            get
            {
                return m_lastError.Message;
            }
        }

        YWMessage IIDCardService.LastError
        {
            get
            {
                return m_lastError;
            }
        }

        public bool CloseDevice()
        {
            return true;
        }

        public bool OpenDevice()
        {
            return true;
        }

        public bool ReadIDCardInfo(ref IDCardInfo info)
        {
            return ReadIDCardInfoExt(ref info);
        }

        public bool ReadIDCardInfoExt(ref IDCardInfo info)
        {
            time = 0;
            isCompleted = false;
            result = false;
            // The same wait as the comparison reader, except the callback takes no screenshot path
            // and no SFZXX is built.
            IReadIDCardDispatch cb = new ReadIDCardDispatch(ReadIDCardCallBackIMP);
            var reader = new ConnectComLib.ConnClassClass();
            reader.ReadIDCard(cb);
            while (time < 100 && !isCompleted)
            {
                time++;
                Thread.Sleep(1000);
            }
            if (result)
            {
                info.Address = IDCardInfo.Address;
                info.BirthDay = IDCardInfo.Birth;
                info.ExpireStart = IDCardInfo.ValidityTime.Split('-')[0];
                info.ExpireEnd = IDCardInfo.ValidityTime.Split('-')[1];
                info.Address = IDCardInfo.Address;
                info.Code = IDCardInfo.Number;
                info.Agency = IDCardInfo.Depart;
                info.Name = IDCardInfo.Name;
                info.Gender = IDCardInfo.Sex;
                info.Folk = IDCardInfo.Nation;
                info.PhotoPath = string.Format("{0}temp/photo/{1}.jpg", AppDomain.CurrentDomain.BaseDirectory, IDCardInfo.Number);
                MyIO.SaveFile(info.PhotoPath, System.Convert.FromBase64String(IDCardInfo.ImgB64));
            }
            return result;
        }

        /// <summary>
        /// 读取身份证回调
        /// </summary>
        /// <param name="ret">0：成功 非零为失败</param>
        /// <param name="msg">成功返回身份证信息，失败则返回失败原因</param>
        /// <param name="img">base64编码的图像信息</param>
        private void ReadIDCardCallBackIMP(int ret, string msg, string img)
        {
            // Only a zero ret is parsed. For any other value, result is reset to false and the
            // reason text is dropped.
            if (ret == 0)
            {
                IDCardInfo = JsonConvert.DeserializeObject<IDCardModel>(msg);
                IDCardInfo.ImgB64 = img;
                result = true;
            }
            else
            {
                result = false;
            }

            isCompleted = true;
        }
    }
}

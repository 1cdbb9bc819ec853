/*
 * Reads an identity card through TALNOTIXApiService and copies the result into an IDCardInfo. Both
 * interface read methods share one private path: speak a prompt, try the card reader up to three
 * times, send the terminal home, copy the fields, then decode the Base64 photo into bytes and an
 * Image and save the bytes to a fixed file. A failed read sets LastError and returns false.
 * OpenDevice and CloseDevice only report the status of a readiness check and of a home route.
 */
using System;
using VelsaTo.Common.Helpers;
using static DalteTia.LogModule;
using System.IO;
using DalteTia;
using VelsaTo.Server.Project.TALNOTIX;
using System.Drawing;
using TinyTerminalServiceApi.DataMode;
using TinyTerminalServiceApi;

namespace VelsaTo.Server.Project.TALNOTIX
{
    public class HLSTIDCardServicesImpl : IIDCardService
    {
        /// <summary>
        /// The photo path is built by plain concatenation further down, so this value needs a
        /// trailing separator, which BaseDirectory normally has.
        /// </summary>
        public string strPhotoPath = AppDomain.CurrentDomain.BaseDirectory;
        private HSServicesImpl hSServicesImpl=null;
        public HLSTIDCardServicesImpl()
        {
            hSServicesImpl = new HSServicesImpl();
        }
        public YWMessage LastError { get; set; }

        public bool CloseDevice()
        {
            // Closing means sending the terminal to its home route; true only on a Success status.
            return TALNOTIXApiService.Home().Status == TinyTerminalServiceApi.ResponseStatus.Success;
        }

        public bool OpenDevice()
        {
            return TALNOTIXApiService.Init().Status == TinyTerminalServiceApi.ResponseStatus.Success;
        }

        /// <summary>
        /// Both interface reads run the same private method, so the extended read fills no extra
        /// fields.
        /// </summary>
        bool IIDCardService.ReadIDCardInfo(ref IDCardInfo info)
        {
            return ReadIDCardInfo(ref info);
        }
        bool IIDCardService.ReadIDCardInfoExt(ref IDCardInfo info)
        {
            return ReadIDCardInfo(ref info);
        }

        private bool ReadIDCardInfo(ref IDCardInfo info)
        {
            Say();
            var result = new TinyTerminalServiceApi.ResponseResult<object>();
            // Up to three attempts, with a one-second pause after each failure including the last,
            // so a reader that never answers costs about three seconds plus the device calls.
            for (int i = 0; i < 3; i++)
            {
                result = TALNOTIXApiService.RunDevice(DeviceType.IdCard);
                if (result.Status != TinyTerminalServiceApi.ResponseStatus.Success)
                {
                    System.Threading.Thread.Sleep(1000);
                    continue;
                }
                break;
            }

            // After three failures LastError carries the device-error type and the message of the
            // last attempt.
            if (result.Status != TinyTerminalServiceApi.ResponseStatus.Success)
            {
                LastError = new YWMessage()
                {
                    Type = DalteTia.LogModule.消息类型.设备错误,
                    Message = ((TinyTerminalServiceApi.ResponseResult)result).Message
                };
                return false;
            }
            // The terminal goes back home after a successful read; that result is not checked.
            TALNOTIXApiService.Home();
            // Result is cast to IdInfo, so a Success result of any other type throws
            // InvalidCastException here.
            var module = (TinyTerminalServiceApi.DataInfo.IdInfo)result.Result;
            info.Address = module.Address;
            info.Agency = module.Agency;
            info.BirthDay = module.BirthDay;
            info.Code = module.ID;
            // Expire is split on '-' into start and end, and a value with no '-' throws
            // IndexOutOfRangeException on index 1.
            info.ExpireStart = module.Expire.Split('-')?[0];
            info.ExpireEnd = module.Expire.Split('-')?[1];
            info.Folk = module.Folk;
            info.Gender = module.Sex;
            info.Name = module.Name;
            info.PhotoB64 = module.photo;
            // A malformed Base64 photo throws FormatException here instead of the method returning
            // false.
            info.PhotoOfByte = Convert.FromBase64String(module.photo);
            // Image.FromStream needs its stream kept open while the image is in use, so this
            // stream is left open.
            MemoryStream ms = new MemoryStream(info.PhotoOfByte);
            info.PhotoOfImage = Image.FromStream(ms);
            // Every read overwrites the same talnotix.bmp under temp\photo.
            info.PhotoPath = strPhotoPath + @"temp\photo\talnotix.bmp";
            MyIO.SaveFile(info.PhotoPath, info.PhotoOfByte);

            return true;
        }

        /// <summary>
        /// 播音
        /// </summary>
        private void Say()
        {
            TALNOTIXApiService.TTS("请将身份证放至阅读区");
        }
    }
}

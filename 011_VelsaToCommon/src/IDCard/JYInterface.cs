/*
 * Reads ID cards through the GWQDll native SDK, which delivers results to a callback with a code
 * and an ANSI JSON pointer. Each read resets the shared fields callback_completed, ErroeCode and
 * info_tmp. It then starts the SDK call on a Task that is not awaited, and the calling thread
 * polls those fields once per second for up to 60 seconds. Each callback checks that its captured
 * result object is still the one in info_tmp, so a late callback from an earlier read cannot
 * change a newer one. The type given to the constructor selects a plain read (0) or a read with
 * face comparison (1) for the IDCardInfo_JY entry point. The IIDCardService entry points always
 * use the plain IDCardInfo read.
 */
using VelsaTo.Common.Helpers;
using VelsaTo.Common.SDK.JY;
using Newtonsoft.Json;
using DalteTia;
using static DalteTia.LogModule;
using System;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;

namespace VelsaTo.Common.IDCard
{
    /// <summary>
    /// 读卡器接口，借鉴于IIDCardService
    /// </summary>
    public class JYServicesImpl : IIDCardService
    {
        /// <summary>
        /// Set to a new YWMessage on each failure. The message holds the prefix text plus
        /// GWQErrorCode.GetMsg of the failing code.
        /// </summary>
        private YWMessage m_sLastError;
        /// <summary>
        /// Set by the SDK callback and read by the waiting loop on the calling thread.
        /// </summary>
        private bool callback_completed;
        /// <summary>
        /// Marks which read is current. Each read stores its fresh result object here, including
        /// IDCardInfo_JY objects, which are IDCardInfo. A callback whose captured object no longer
        /// matches this field returns without doing anything.
        /// </summary>
        private IDCardInfo info_tmp;
        /// <summary>
        /// 0 selects ReadIDCardInfo and 1 selects ReadIDCardInfo_Compare in the public
        /// ReadIDCardInfoExt. Any other value makes that method return false.
        /// </summary>
        public int type = 0;
        /// <summary>
        /// Reset to 1 at the start of each read and replaced by the callback's code. Only 0 counts
        /// as success, so a read that times out keeps 1 and fails.
        /// </summary>
        public int ErroeCode = 1;
        /// <summary>
        /// Base directory that the photo paths are built from.
        /// </summary>
        public string strPhotoPath = System.AppDomain.CurrentDomain.BaseDirectory;
        public JYServicesImpl(int type)
        {
            this.type = type;
        }
        //最后一次结果
        YWMessage IIDCardService.LastError
        {
            get
            {
                return m_sLastError;
            }
        }
        //如果成功，返回true，如果失败，返回false
        bool IIDCardService.CloseDevice()
        {
            return true;
        }
        //如果成功，返回true，如果失败，返回false
        bool IIDCardService.OpenDevice()
        {
            return true;
        }

        /// <summary>
        /// The interface read ignores type and always takes the IDCardInfo overload.
        /// </summary>
        bool IIDCardService.ReadIDCardInfo(ref IDCardInfo info)
        {
            return ReadIDCardInfo(ref info);
        }

        /// <summary>
        /// Starts the SDK read on a worker task and polls every second until the callback sets
        /// callback_completed or 60 seconds pass. On timeout ErroeCode keeps the non-success value
        /// it is reset to at the start of this method.
        /// </summary>
        private bool ReadIDCardInfo(ref IDCardInfo info)
        {
            var start_dt = DateTime.Now;
            callback_completed = false;
            ErroeCode = 1;
            // current is the object this read's callback captures. A newer read replaces info_tmp,
            // and an older callback then fails the ReferenceEquals check.
            info_tmp = new IDCardInfo();
            var current = info_tmp;
            // A null info is replaced here, so on failure the caller still gets back a non-null
            // object.
            info = info == null ? new IDCardInfo() : info;
            var result = 0;
            // The task is not awaited, so result is checked again on each pass of the wait loop
            // below.
            Task.Factory.StartNew(() =>
            {
                try
                {
                    result = GWQDll.GWQ_ReadID((code, json) =>
                      {
                          if (!ReferenceEquals(current, info_tmp))
                              return;
                          try
                          {
                              // The code is stored before parsing. A parse failure after a code of
                              // 0 still leaves ErroeCode at 0.
                              ErroeCode = code;
                              if (code == 0)
                              {
                                  var data = JsonConvert.DeserializeObject<IDCardInfo_JY>(Marshal.PtrToStringAnsi(json));

                                  info_tmp.Address = data.addr;//地址
                                  info_tmp.BirthDay = data.birth;//出生
                                  info_tmp.Code = data.id_num;//身份证号
                                  info_tmp.Name = data.name;//名字
                                  info_tmp.Gender = data.sex;//性别
                                  info_tmp.Folk = data.nation;//族名
                                  info_tmp.PhotoOfByte = System.Convert.FromBase64String(data.base64_ID);
                                  // The stream is left open after Image.FromStream, since GDI+
                                  // images loaded from a stream need that stream to stay open.
                                  MemoryStream ms = new MemoryStream(info_tmp.PhotoOfByte);
                                  info_tmp.PhotoOfImage = Image.FromStream(ms);
                                  info_tmp.PhotoPath = strPhotoPath + "\\zp.bmp";
                              }
                              callback_completed = true;
                          }
                          catch (System.Exception ee)
                          {
                              // On a parse failure the raw JSON text is logged next to the
                              // exception.
                              MyLog.Log(Marshal.PtrToStringAnsi(json));
                              MyLog.Log(ee);
                          }
                          callback_completed = true;
                      });
                }
                catch (System.Exception ex)
                {
                    MyLog.Log(ex);
                }
            });

            if (result == 0)
            {
                while (true)
                {
                    // Unlike the IDCardInfo_JY overload, this loop also exits when the task
                    // reports a nonzero start result.
                    if (callback_completed || result != 0)
                        break;
                    // Time is measured from start_dt. With one-second sleeps, the wait ends about
                    // 60 to 61 seconds after the read began.
                    if ((DateTime.Now - start_dt).TotalSeconds > 60)
                        break;
                    Thread.Sleep(1000);
                }
                if (result != 0)
                {
                    m_sLastError = new YWMessage() { Type = 消息类型.错误, Message = "柜外清错误代码：" + GWQErrorCode.GetMsg(result) };
                    return false;
                }
            }
            else
            {
                m_sLastError = new YWMessage() { Type = 消息类型.错误, Message = "柜外清错误代码：" + GWQErrorCode.GetMsg(result) };
                return false;
            }

            // Success is decided by the callback's code and not by the start call. After a timeout
            // this reads the value 1 set at the start of this method.
            if (ErroeCode == 0)
            {
                // The caller's reference is replaced with the callback's object, not filled field
                // by field.
                info = info_tmp;
                return true;
            }
            else
            {
                m_sLastError = new YWMessage() { Type = 消息类型.错误, Message = "柜外清错误代码：" + GWQErrorCode.GetMsg(ErroeCode) };
                return false;
            }
        }

        /// <summary>
        /// A plain read into IDCardInfo_JY. It differs from the IDCardInfo overload in three ways:
        /// it sleeps two seconds before checking the start result, its loop waits only for the
        /// callback, and it saves the photo to disk.
        /// </summary>
        private bool ReadIDCardInfo(ref IDCardInfo_JY info)
        {
            var start_dt = DateTime.Now;
            callback_completed = false;
            ErroeCode = 1;
            // This local shadows the info_tmp field. Assigning it to this.info_tmp on the next
            // line makes it the marker for the current read.
            IDCardInfo_JY info_tmp = new IDCardInfo_JY();
            this.info_tmp = info_tmp;
            info = info == null ? new IDCardInfo_JY() : info;
            var result = 0;
            Task.Factory.StartNew(() =>
            {
                try
                {
                    result = GWQDll.GWQ_ReadID((code, json) =>
                    {
                        if (!ReferenceEquals(info_tmp, this.info_tmp))
                            return;
                        try
                        {
                            ErroeCode = code;
                            if (code == 0)
                            {
                                var data = JsonConvert.DeserializeObject<IDCardInfo_JY>(Marshal.PtrToStringAnsi(json));

                                info_tmp.Address = data.addr;//地址
                                info_tmp.BirthDay = data.birth;//出生
                                info_tmp.Code = data.id_num;//身份证号
                                info_tmp.Name = data.name;//名字
                                info_tmp.Gender = data.sex;//性别
                                info_tmp.Folk = data.nation;//族名
                                info_tmp.PhotoOfByte = System.Convert.FromBase64String(data.base64_ID);
                                // For id_num "X" the path is "<BaseDirectory>temp\photo\X.bmp".
                                // The decoded bytes are saved there on the next line.
                                info_tmp.PhotoPath = strPhotoPath + "temp\\photo\\" + data.id_num + ".bmp";
                                MyIO.SaveFile(info_tmp.PhotoPath, info_tmp.PhotoOfByte);
                            }
                        }
                        catch (System.Exception ee)
                        {
                            MyLog.Log(Marshal.PtrToStringAnsi(json));
                            MyLog.Log(ee);
                        }
                        callback_completed = true;
                    });
                }
                catch (System.Exception ex)
                {
                    MyLog.Log(ex);
                }
            });
            // The pause gives the task time to store the start result. A nonzero result stored
            // after this check is never looked at, and the loop then waits for the callback or the
            // timeout.
            Thread.Sleep(2000);
            if (result == 0)
            {
                while (true)
                {
                    // Because start_dt was taken before the two-second pause, the total wait still
                    // ends about 60 seconds after the read began.
                    if (callback_completed)
                        break;
                    if ((DateTime.Now - start_dt).TotalSeconds > 60)
                        break;
                    Thread.Sleep(1000);
                }
            }
            else
            {
                m_sLastError = new YWMessage() { Type = 消息类型.错误, Message = "柜外清错误代码：" + GWQErrorCode.GetMsg(result) };
                return false;
            }

            // After a timeout ErroeCode is still 1, so the read fails with the message for code 1.
            if (ErroeCode == 0)
            {
                info = info_tmp;
                return true;
            }
            else
            {
                m_sLastError = new YWMessage() { Type = 消息类型.错误, Message = "柜外清错误代码：" + GWQErrorCode.GetMsg(ErroeCode) };
                return false;
            }
        }

        /// <summary>
        /// Card read with face comparison through GWQ_StartFace. The callback copies the card
        /// fields, the two base64 photos and passFlag, and writes no files.
        /// </summary>
        private bool ReadIDCardInfo_Compare(ref IDCardInfo_JY info)
        {
            var start_dt = DateTime.Now;
            callback_completed = false;
            ErroeCode = 1;
            IDCardInfo_JY info_tmp = new IDCardInfo_JY();
            this.info_tmp = info_tmp;
            info = info == null ? new IDCardInfo_JY() : info;
            var result = 0;
            Task.Factory.StartNew(() =>
            {
                try
                {
                    result = GWQDll.GWQ_StartFace((code, json) =>
                    {
                        if (!ReferenceEquals(info_tmp, this.info_tmp))
                            return;
                        try
                        {
                            if (code == 0)
                            {
                                var data = JsonConvert.DeserializeObject<IDCardInfo_JY>(Marshal.PtrToStringAnsi(json));

                                info_tmp.Address = data.addr;//地址
                                info_tmp.BirthDay = data.birth;//出生
                                info_tmp.Code = data.id_num;//身份证号
                                info_tmp.Name = data.name;//名字
                                info_tmp.Gender = data.sex;//性别
                                info_tmp.Folk = data.nation;//族名
                                info_tmp.base64_ID = data.base64_ID;
                                info_tmp.base64_Face = data.base64_Face;
                                info_tmp.passFlag = data.passFlag;
                            }
                        }
                        catch (System.Exception ee)
                        {
                            MyLog.Log(Marshal.PtrToStringAnsi(json));
                            MyLog.Log(ee);
                        }
                        // The code is recorded after the try block, so it is kept even when
                        // parsing threw. A code of 0 with a failed parse still counts as success.
                        ErroeCode = code;
                        callback_completed = true;
                    });
                }
                catch (System.Exception ex)
                {
                    MyLog.Log(ex);
                }
            });
            Thread.Sleep(2000);
            if (result == 0)
            {
                while (true)
                {
                    if (callback_completed)
                        break;
                    if ((DateTime.Now - start_dt).TotalSeconds > 60)
                    {
                        // On timeout the pending SDK operation is cancelled. ErroeCode is then
                        // still 1 unless the callback arrived in the meantime, and the read fails.
                        GWQDll.GWQ_CancelOperate();
                        break;
                    }
                    Thread.Sleep(1000);
                }
            }
            else
            {
                m_sLastError = new YWMessage() { Type = 消息类型.错误, Message = "柜外清错误代码：" + GWQErrorCode.GetMsg(result) };
                return false;
            }

            if (ErroeCode == 0)
            {
                info = info_tmp;
                return true;
            }
            else
            {
                m_sLastError = new YWMessage() { Type = 消息类型.错误, Message = "柜外清错误代码：" + GWQErrorCode.GetMsg(ErroeCode) };
                return false;
            }
        }

        /// <summary>
        /// Like ReadIDCardInfo, this ignores type and does a plain read.
        /// </summary>
        bool IIDCardService.ReadIDCardInfoExt(ref IDCardInfo info)
        {
            return ReadIDCardInfo(ref info);
        }

        /// <summary>
        /// This is the only path that uses type.
        /// </summary>
        public bool ReadIDCardInfoExt(ref IDCardInfo_JY info)
        {
            if (type == 0)
            {
                return ReadIDCardInfo(ref info);
            }
            else if (type == 1)
            {
                return ReadIDCardInfo_Compare(ref info);
            }
            else
            {
                return false;
            }
        }
    }

    /// <summary>
    /// The lowercase members receive the SDK's JSON. The callbacks copy them into the inherited
    /// IDCardInfo members, and the comparison read also keeps the raw photos and the pass flag.
    /// </summary>
    public class IDCardInfo_JY : IDCardInfo
    {
        public string name { get; set; }//姓名
        public string sex { get; set; }//性别
        public string nation { get; set; }//名族
        public string birth { get; set; }//生日
        public string addr { get; set; }//地址
        public string id_num { get; set; }//身份证号
        public string base64_ID { get; set; }//底照
        /// <summary>
        /// Result of the face comparison, filled only by ReadIDCardInfo_Compare. As a public field
        /// it is still filled by Json.NET deserialization.
        /// </summary>
        public bool passFlag;
        public string base64_Face;//现场照
    }
}

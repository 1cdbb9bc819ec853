/*
 * A window that shows one applicant's stored ID-card photo and captured face photo, and runs a
 * person-versus-ID comparison on the configured card-reader device. DJBH and SQRBH must be set
 * before it loads, since Grid_Loaded and the comparison use them as query and post values. The
 * comparison runs on pool threads: the device helper returns a JSON text, which is posted to the
 * server and then parsed for two images and a result flag. Those values are pushed back to the
 * screen through the Dispatcher. Closing the window raises ChangeTextEvent so an owner can
 * refresh.
 */
namespace VelsaTo.Pages.Project.ZenriTix.MianQian
{
    using VelsaTo.Common;
    using VelsaTo.Common.Helpers;
    using VelsaTo.Common.Models;
    using VelsaTo.Common.Services;
    using VelsaTo.Notify;
    using VelsaTo.Pages.Project.ZenriTix.MianQian.Serivces;
    using VelsaTo.Pages.Tools;
    using Newtonsoft.Json;
    using Newtonsoft.Json.Linq;
    using System;
    using System.Data;
    using System.IO;
    using System.Threading.Tasks;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media.Imaging;

    /// <summary>
    /// 进行人证比对分析界面
    /// </summary>
    public partial class OneUserCertificationInfoUI : Window
    {
        public string DJBH { get; set; }
        public string SQRBH { get; set; }
        /// <summary>
        /// Device helper whose RTX_ or YST_ method is chosen for each comparison from the saved
        /// device settings.
        /// </summary>
        private readonly MQHelper mqHelper = new MQHelper();
        #region Constructor

        public OneUserCertificationInfoUI()
        {
            InitializeComponent();
            // Hooked to Closing, so subscribers are told before the window goes, whether it closes
            // by button or otherwise.
            Closing += Window_Closed;//关闭前通知
        }

        #endregion Constructor

        #region Handle Event

        /// <summary>
        /// 关闭界面
        /// </summary>
        /// <param name="sender">关闭按钮</param>
        /// <param name="e"></param>
        private void Btn_Close_Click(object sender, RoutedEventArgs e)
        {
            // Close raises Closing, whose handler calls StrikeEvent as well, so a button close
            // notifies subscribers twice.
            StrikeEvent();
            Close();
        }

        private void Window_Closed(object sender, EventArgs e)
        {
            StrikeEvent();//关闭前通知
        }

        /// <summary>
        /// 加载人员详情数据
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Grid_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Stays an empty table when the request fails, so the row check below skips the
                // images after the error is shown.
                DataTable tb = new DataTable();
                string url = HttpHelper.Origin + ApiUrl.XX_ZNMQRyxxRzxq + "?djbh=" + DJBH + "&sqrbh=" + SQRBH;
                ResponseResult result = HttpHelper.Get(url);
                if (result.State == 0)
                {
                    MyLog.Log("获取人员详情信息异常:" + result.Message);
                    MessageHelper.instanse.Show("异常", "获取人员详情信息异常:" + result.Message,NotificationImage.Error);
                }
                else
                {
                    tb = JsonConvert.DeserializeObject(result.Result, typeof(DataTable)) as DataTable;
                }
                if (tb.Rows.Count > 0)
                {
                    // The column values are Base64 image data decoded by ShowImage; blank values
                    // leave the control unchanged.
                    var img = tb.Rows[0]["CARD_PHOTO_PATH"].ToString();
                    if (!string.IsNullOrEmpty(img))
                    {
                        ShowImage(img, rzdbImg);
                    }
                    var img1 = tb.Rows[0]["CARD_CATCH_PHOTO_PATH"].ToString();
                    if (!string.IsNullOrEmpty(img1))
                    {
                        ShowImage(img1, rzdbhjImg);
                    }
                }
            }
            catch (Exception ex)
            {
                MyLog.Log("人员详情界面加载异常:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "人员详情界面加载异常：" + ex.Message,NotificationImage.Error);
            }
        }

        /// <summary>
        /// 发起人证比对
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_StartRZBD_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Queued onto the UI thread so the loading overlay appears while the device call
                // below runs.
                Task.Run((Action)(() =>
               {
                   this.Dispatcher.BeginInvoke((Action)(() =>
                  {
                      _loading.Visibility = Visibility.Visible;

                  }), new object[]
                    {
                       
                    });
               }));
                // Control values are read here on the UI thread, because the pool thread below may
                // not touch WPF controls; a null SQRBH or DJBH throws at ToString and lands in the
                // catch block.
                string userName = this.UserName.Text;
                string sqrbh = this.SQRBH.ToString();
                string djbh = this.DJBH.ToString();
                string iDNumber = IDNumber.Text;    
                Task.Run(() =>
                {
                    string strResresult = string.Empty;
                    bool result = false;

                    // The reader type is looked up on every click, inside the pool task.
                    DeviceConfig config = SettingsService.Instance.GetSetting<DeviceConfig>();

                    switch (config.CardReader)
                    {
                        case CardReaderType.RTX_SOUTH:
                            // The helper fills strResresult by ref: on success it holds the
                            // device's JSON reply, and on failure it holds the text that is logged
                            // and shown.
                            result = mqHelper.RTX_StartRZDB(djbh, iDNumber, userName, ref strResresult);
                            break;
                        case CardReaderType.YST_SOUTH:
                            result = mqHelper.YST_StartRZDB(djbh, iDNumber, userName, ref strResresult);
                            break;
                        default:
                            // An unknown reader leaves result false, so the failure branch below
                            // also runs, with an empty message.
                            MessageHelper.instanse.Show("异常", "未知的面签设备类型【" + config.CardReader.ToString() + "】", NotificationImage.Error);
                            break;
                    }
                    // Success hands the reply to a further pool task for the server write and the
                    // screen updates.
                    if (result)
                    {
                        Task.Run(() =>
                        {
                            // This block runs on the pool thread, so the synchronous POST does
                            // not hold the window; screen updates go through the Dispatcher.
                            {

                                var urlDevice = HttpHelper.Origin + ApiUrl.XX_WriteRzbdxx;
                                // The raw device reply is stored against the document and
                                // applicant before anything is shown.
                                ResponseResult resultDevice = HttpHelper.PostToApi(urlDevice, new { djbh = djbh, sqrbh = sqrbh, rzbdxx = strResresult });
                                if (resultDevice.State == 0)
                                {
                                    MyLog.Log(resultDevice.Message);
                                    MessageHelper.instanse.Show("异常", "获取人证比对结果后写入结果异常:" + resultDevice.Message, NotificationImage.Error);
                                }
                                else
                                {
                                    // The success notice is queued before the reply is parsed, so
                                    // it appears even if the format check below then rejects the
                                    // reply.
                                    Task.Run(() =>
                                   {
                                       this.Dispatcher.BeginInvoke((Action)(() =>
                                      {
                                          MessageHelper.instanse.Show("提示", "发起人证比对成功");
                                      }), new object[]
                                        {
                           
                                        });
                                   });
                                    // A reply without a "data" object is reported and not parsed
                                    // further.
                                    JObject json = JsonConvert.DeserializeObject(strResresult) as JObject;
                                    if (!(json?["data"] is JObject))
                                    {
                                        MessageHelper.instanse.Show("异常", "人证比对结果格式异常", NotificationImage.Error);
                                        return;
                                    }
                                    // Missing keys fall back to empty strings, and an empty image
                                    // string skips that image update.
                                    string sCard_Photo_Base64 = (json["data"].Value<string>("idCardImg") ?? "").ToString();
                                    string sCard_Catch_Photo_Base64 = (json["data"].Value<string>("faceImg") ?? "").ToString();
                                    string sState = (json["data"].Value<string>("idCardThanResult") ?? "").ToString();
                                    Task.Run(() =>
                                   {
                                       this.Dispatcher.BeginInvoke((Action)(() =>
                                      {
                                          // Only the exact flag "1" counts as a match; any other
                                          // value, empty included, shows the failure text.
                                          UserIDState.Text = (sState == "1") ? "人证比对成功" : "人证对比失败";

                                      }), new object[]
                                        {

                                        });
                                   });

                                    Task.Run(() =>
                                   {
                                       this.Dispatcher.BeginInvoke((Action)(() =>
                                      {
                                          if (!string.IsNullOrEmpty(sCard_Photo_Base64)) ShowImage(sCard_Photo_Base64, rzdbImg);
                                      }), new object[]
                                        {

                                        });
                                   });
                                    Task.Run(() =>
                                   {
                                       this.Dispatcher.BeginInvoke((Action)(() =>
                                      {
                                          if (!string.IsNullOrEmpty(sCard_Catch_Photo_Base64)) ShowImage(sCard_Catch_Photo_Base64, rzdbhjImg);
                                      }), new object[]
                                        {

                                        });
                                   });
                                }
                            }
                        });
                    }
                    else
                    {
                        MyLog.Log("面签设备进行人证比对时异常：" + strResresult);
                        Task.Run(() =>
                       {
                           this.Dispatcher.BeginInvoke((Action)(() =>
                          {
                              MessageHelper.instanse.Show("异常", strResresult, NotificationImage.Error);
                          }), new object[]
                            {

                            });
                       });
                    }

                    // Queued as soon as the device call returns, so the overlay can hide before
                    // the inner write-and-parse task has finished.
                    Task.Run(() =>
                   {
                       this.Dispatcher.BeginInvoke((Action)(() =>
                      {

                          _loading.Visibility = Visibility.Hidden;

                      }), new object[]
                        {
                        });
                   });

                });
            }
            catch (Exception ex)
            {
                // Only exceptions raised synchronously on the UI thread reach here; ones thrown
                // inside the Task.Run bodies do not.
                MyLog.Log("发起人证比对异常:" + ex.ToString());
                Task.Run(() =>
               {
                   this.Dispatcher.BeginInvoke((Action)(() =>
                  {
                      // The nested BeginInvoke queues the overlay hide behind the current
                      // dispatcher operation, so the error message is shown first.
                      this.Dispatcher.BeginInvoke((Action)(() =>
                     {

                         _loading.Visibility = Visibility.Hidden;

                     }), new object[]
                        {
                        });
                      MessageHelper.instanse.Show("异常", "发起人证比对异常：" + ex.Message, NotificationImage.Error);
                  }), new object[]
                    {

                    });
               });

            }
        }

        #endregion Handle Event

        #region 事件处理

        public delegate void ChangeTextHandler();

        /// <summary>
        /// Raised by StrikeEvent when the window closes; it carries no arguments, so subscribers
        /// must re-read whatever they need.
        /// </summary>
        public event ChangeTextHandler ChangeTextEvent;

        /// <summary>
        /// 图片格式转换
        /// </summary>
        /// <param name="ImageFile"></param>
        /// <param name="Imgcol"></param>
        void ShowImage(string ImageFile, Image Imgcol)
        {
            // An invalid Base64 string throws FormatException here.
            byte[] arr = Convert.FromBase64String(ImageFile);
            // The MemoryStream is handed to the bitmap as its source and is not disposed here.
            MemoryStream m = new MemoryStream(arr);
            BitmapImage bmp = new BitmapImage();
            bmp.BeginInit();
            bmp.StreamSource = m;
            bmp.EndInit();
            Imgcol.Source = bmp;
        }
        /// <summary>
        /// 完成所有操作后的事件
        /// </summary>
        private void StrikeEvent()
        {
            ChangeTextEvent?.Invoke();//判定不为null再触发
        }

        #endregion 事件处理
    }
}

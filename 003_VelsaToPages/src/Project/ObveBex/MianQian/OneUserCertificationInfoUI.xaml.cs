/*
 * A window showing identity-comparison details for one applicant, identified by DJBH and SQRBH,
 * which the caller sets before the grid loads. On load it fetches stored details and shows two
 * base64 photos. The start button reads the configured card reader type and runs the comparison
 * through MQHelper on a pool thread. It posts the reader output to the server and then parses that
 * output to show a state text and the two photos. Every control update is queued through
 * Dispatcher.BeginInvoke, and closing raises ChangeTextEvent for the opener.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.ObveBex.MianQian.Serivces;
using VelsaTo.Pages.Tools;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Data;
using System.IO;
using System.Media;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Media.Imaging;

namespace VelsaTo.Pages.Project.ObveBex.MianQian
{
    public partial class OneUserCertificationInfoUI
    {
        public OneUserCertificationInfoUI()
        {
            InitializeComponent();
            // Closing fires on every close. A close through the button therefore raises
            // ChangeTextEvent twice: once in Btn_Close_Click, and once again from this handler
            // when Close runs.
            Closing += Window_Closed;
        }
        public delegate void ChangeTextHandler();
        /// <summary>
        /// A parameterless notification raised whenever the window closes. The null-conditional
        /// invoke in StrikeEvent makes having no subscribers harmless.
        /// </summary>
        public event ChangeTextHandler ChangeTextEvent;
        public string DJBH { get; set; }
        public string SQRBH { get; set; }
        readonly MQHelper mqHelper = new MQHelper();

        private void Btn_Close_Click(object sender, RoutedEventArgs e)
        {
            StrikeEvent();
            Close();
        }
        private void Window_Closed(object sender, EventArgs e)
        {
            StrikeEvent();
        }

        private void StrikeEvent()
        {
            ChangeTextEvent?.Invoke();
        }
        private void Grid_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                DataTable RzxqTable = new DataTable();
                string urlrzxq = HttpHelper.Origin + ApiUrl.ZNMQRyxxRzxq + "?djbh=" + DJBH + "&sqrbh=" + SQRBH;
                ResponseResult resultrzxq = HttpHelper.Get(urlrzxq);
                // When the request fails, RzxqTable stays the empty table created above. It is not
                // null, so the row access below throws and the catch reports the error.
                if (resultrzxq.State == 0)
                {
                    VelsaTo.Common.MyLog.Log("获取人员详情异常：RyxxRzxq" + resultrzxq.Message);
                    MessageHelper.instanse.Show("异常", "获取人员详情异常：RyxxRzxq" + resultrzxq.Message, NotificationImage.Warning);
                }
                else
                {
                    RzxqTable = JsonConvert.DeserializeObject(resultrzxq.Result, typeof(DataTable)) as DataTable;
                }
                if (RzxqTable != null)
                {
                    // ShowImage decodes this value as base64, so the column content must be base64
                    // image data. An empty value leaves the image unchanged.
                    string cardImge = RzxqTable.Rows[0]["CARD_PHOTO_PATH"].ToString();
                    if (!string.IsNullOrEmpty(cardImge))
                    {
                        ShowImage(cardImge, rzdbImg);
                    }

                    string cardCatchImge = RzxqTable.Rows[0]["CARD_CATCH_PHOTO_PATH"].ToString();
                    if (!string.IsNullOrEmpty(cardCatchImge))
                    {
                        ShowImage(cardCatchImge, rzdbhjImg);
                    }

                }
            }
            catch (Exception ex)
            {
                MyLog.Log("人员详情界面加载异常:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "人员详情界面加载异常：" + ex.Message, NotificationImage.Warning);
            }
        }

        private void Btn_StartRZBD_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Task.Run(() =>
                {
                    //loading层展示
                    this.Dispatcher.BeginInvoke((Action)(() =>
                    {
                        _loading.Visibility = Visibility.Visible;
                    }));
                });

                // Control values are read here on the UI thread, because WPF controls cannot be
                // read from the pool thread below. These locals shadow the properties with the
                // same names.
                string UserName = this.UserName.Text;
                string SQRBH = this.SQRBH.ToString();
                string DJBH = this.DJBH.ToString();
                string IDNumber = this.IDNumber.Text;
                Task.Run(() =>
                {
                    string strResresult = string.Empty;
                    bool kzok = false;
                    DeviceConfig dc = SettingsService.Instance.GetSetting<DeviceConfig>();
                    // The reader type from settings selects the helper. An unknown type shows a
                    // warning and leaves kzok false, so the failure branch below also runs, with
                    // an empty result text.
                    switch (dc.CardReader)
                    {
                        case CardReaderType.CAS000100CJ7C02:
                            kzok = mqHelper.AC_StartRZDB(IDNumber, UserName, ref strResresult);
                            break;
                        case CardReaderType.WelayaHCX06:
                            kzok = mqHelper.YST_StartRZDB(DJBH, IDNumber, UserName, ref strResresult);
                            break;
                        default:
                            MessageHelper.instanse.Show("异常", "未知的面签设备类型【" + dc.CardReader + "】", NotificationImage.Warning);
                            break;
                    }

                    // After a successful call, strResresult holds the reader output. After a
                    // failed call, it holds the error text that the else branch logs and shows.
                    if (kzok)
                    {
                        Task.Run(() =>
                        {
                            {
                                string url = HttpHelper.Origin + ApiUrl.WriteRzbdxx;
                                // The raw reader output is stored on the server before it is
                                // parsed locally. If this write fails, the state and photos are
                                // not updated.
                                ResponseResult result = HttpHelper.PostToApi(url, new { djbh = DJBH, sqrbh = SQRBH, xmlrzbd = strResresult });
                                if (result.State == 0)
                                {
                                    VelsaTo.Common.MyLog.Log(result.Message);
                                    this.Dispatcher.BeginInvoke((Action)(() => MessageHelper.instanse.Show("异常", "获取人证比对结果后写入结果异常:" + result.Message, NotificationImage.Warning)));
                                }
                                else
                                {
                                    Task.Run(() =>
                                    {
                                        this.Dispatcher.BeginInvoke((Action)(() =>
                                        {
                                            MessageHelper.instanse.Show("提示", "发起人证比对成功", NotificationImage.Info);
                                        }));
                                    });


                                    // The reader output is parsed as a JSON object. Missing keys
                                    // become empty strings, and ShowImage skips an empty photo
                                    // string.
                                    JObject json = JsonConvert.DeserializeObject(strResresult) as JObject;
                                    string sCard_Photo_Base64 = (json["CARD_PHOTO"] ?? "").ToString();
                                    string sCard_Catch_Photo_Base64 = (json["CARD_CATCH_PHOTO"] ?? "").ToString();
                                    string sState = (json["STATE"] ?? "").ToString();

                                    Task.Run(() =>
                                    {
                                        this.Dispatcher.BeginInvoke((Action)(() =>
                                        {
                                            // Only the state "00" counts as a successful
                                            // comparison. Any other value, including a missing
                                            // key, shows the failure text.
                                            UserIDState.Text = sState == "00" ? "人证比对成功" : "人证对比失败";
                                        }));
                                    });
                                    Task.Run(() =>
                                    {
                                        this.Dispatcher.BeginInvoke((Action)(() =>
                                        {
                                            ShowImage(sCard_Photo_Base64, rzdbImg);
                                        }));
                                    });
                                    Task.Run(() =>
                                    {
                                        this.Dispatcher.BeginInvoke((Action)(() =>
                                        {
                                            ShowImage(sCard_Catch_Photo_Base64, rzdbhjImg);
                                        }));
                                    });

                                }
                            }
                        });
                    }
                    else
                    {
                        Common.MyLog.Log("面签设备进行人证比对时异常：" + strResresult);
                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke((Action)(() =>
                            {
                                MessageHelper.instanse.Show("异常", strResresult, NotificationImage.Warning);
                            }));
                        });
                    }
                    // This is queued without waiting for the nested write task. The overlay can
                    // therefore hide before the server write and the photo updates finish.
                    Task.Run(() =>
                    {
                        this.Dispatcher.BeginInvoke((Action)(() =>
                        {
                            _loading.Visibility = Visibility.Hidden;
                        }));
                    });
                });
            }
            catch (Exception ex)
            {
                // Only exceptions thrown synchronously in this handler reach here. Exceptions
                // thrown inside the Task.Run bodies do not.
                MyLog.Log("发起人证比对异常:" + ex.ToString());
                Task.Run(() =>
                {
                    this.Dispatcher.BeginInvoke((Action)(() =>
                    {
                        this.Dispatcher.BeginInvoke((Action)(() =>
                        {
                            _loading.Visibility = Visibility.Hidden;
                        }));
                        MessageHelper.instanse.Show("异常", "发起人证比对异常：" + ex.Message, NotificationImage.Warning);
                    }));
                });
            }
        }



        /// <summary>
        /// An empty string returns early and keeps the previous picture. Otherwise the base64 text
        /// is decoded into a memory stream and loaded as a BitmapImage. Callers on other threads
        /// reach this method through the Dispatcher, because the Image control belongs to the UI
        /// thread.
        /// </summary>
        private void ShowImage(string ImageFile, System.Windows.Controls.Image Imgcol)
        {
            if (string.IsNullOrEmpty(ImageFile)) return;
            byte[] buffer = Convert.FromBase64String(ImageFile);
            MemoryStream ms = new MemoryStream(buffer);

            BitmapImage bmp = new BitmapImage();
            bmp.BeginInit();
            bmp.StreamSource = ms;
            bmp.EndInit();
            Imgcol.Source = bmp;
        }
    }
}

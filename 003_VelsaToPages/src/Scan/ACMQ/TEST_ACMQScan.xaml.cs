/*
 * A test window for taking a photo: the user picks a resolution and the click handler sends a
 * form-encoded POST to the address in the common settings. The response is read as JSON, and its
 * STATE and MSG fields decide which message is shown. Every failure path shows an error
 * notification: a failed request, a STATE other than "00", or an exception.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Windows;

namespace VelsaTo.Pages.Scan.ACMQ
{
    /// <summary>
    /// TEST_ACMQScan.xaml 的交互逻辑
    /// </summary>
    public partial class TEST_ACMQScan : Window
    {
        // 测试安成拍照
        private readonly bool isLoad = false;

        public TEST_ACMQScan()
        {
            InitializeComponent();
            Dictionary<int, string> FBLList = new Dictionary<int, string>
            {
                {0,"1280 x 960" },
                {1,"2592 x 1944" },
                {2,"2048 x 1536" },
                {3,"1920 x 1080" },
                {4,"1600 x 1200" },
                {5,"1280 x 720" },
                {6,"1024 x 768" },
                {7,"800 x 600" },
                {8,"640 x 480" },
                {9,"320 x 240" }
            };

            ComboBox_FBL.ItemsSource = FBLList;
            // Index 5 picks the sixth listed pair, {5, "1280 x 720"}, as the default.
            ComboBox_FBL.SelectedIndex = 5;
        }

        // 拍照
        private void BtnPower_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                string responseFromServer = string.Empty;

                List<KeyValuePair<string, string>> paramList = new List<KeyValuePair<string, string>>
                {
                    new KeyValuePair<string, string>("code","0303"),
                    new KeyValuePair<string, string>("TYPE","0"),
                    new KeyValuePair<string, string>("RESOLUTION",ComboBox_FBL.SelectedValue.ToString()),
                };
                // The helper fills responseFromServer by ref; when it returns false, that text
                // becomes the error detail.
                bool flag = HttpHelper.HttpRequestAsync(MySetting.Get(new CommonSetting(), "").XT_MQ_IP, ref responseFromServer, paramList, "", "application/x-www-form-urlencoded", "POST");
                if (!flag)
                {
                    MessageHelper.instanse.Show("异常", "拍照出现异常：" + responseFromServer, NotificationImage.Error);
                    return;
                }
                // Invalid JSON, or JSON that is not an object, ends in the catch block below.
                JObject jsonObj = JsonConvert.DeserializeObject(responseFromServer.ToString()) as JObject;
                // A missing STATE becomes an empty string, so it takes the error branch.
                string text = (jsonObj["STATE"] ?? "").ToString();
                string msg = (jsonObj["MSG"] ?? "").ToString();
                if (text == "00")
                {
                    MessageHelper.instanse.Show("提示", "拍照" + msg);
                }
                else
                {
                    MyLog.Log("取回签章结果异常(安成):" + msg);
                    MessageHelper.instanse.Show("提示", "拍照出现异常：" + msg, NotificationImage.Error);
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged and shown instead of propagating out of the click
                // handler.
                MyLog.Log("取回签章结果出错(安成):" + ex.Message);
                MessageHelper.instanse.Show("提示", "拍照出错：" + ex.Message, NotificationImage.Error);
            }
        }
    }
}

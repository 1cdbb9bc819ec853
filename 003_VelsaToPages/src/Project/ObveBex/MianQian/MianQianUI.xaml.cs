/*
 * Loads one business record, keyed by the document number passed to the constructor, into a user
 * control. It first calls a pre-print check endpoint. It then fetches the business info, and if
 * that fetch fails it regenerates the data through the reset endpoint and retries once. It fills
 * the text fields from the first row and initializes three child controls. The print-signature
 * child is wired back through a delegate so it can replace the WCBSMS text. Failures are logged
 * and shown as warning notifications rather than thrown.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using Newtonsoft.Json;
using System;
using System.Data;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Pages.Project.ObveBex.MianQian
{
    /// <summary>
    /// MianQianUI.xaml 的交互逻辑
    /// </summary>
    public partial class MianQianUI : System.Windows.Controls.UserControl
    {
        public string StrDJBH { get; }

        /// <summary>
        /// StrDJBH is assigned before InitData runs because InitData builds every request URL from
        /// it.
        /// </summary>
        public MianQianUI(string Djbh)
        {
            StrDJBH = Djbh;
            InitializeComponent();
            InitData();
        }
        /// <summary>
        /// Target of the print-signature delegate wired in InitData; it overwrites whatever WCBSMS
        /// text the load put there.
        /// </summary>
        public void Recevie(string value)
        {
            WCBSMS.Text = value;
        }

        private void InitData()
        {
            try
            {
                string urlupdate = HttpHelper.Origin + ApiUrl.ZNMQPrintCheck + "?djbh=" + StrDJBH;
                ResponseResult resultupdate = HttpHelper.Get(urlupdate);
                if (resultupdate.State == 0)
                {
                    MyLog.Log("材料签章前检查出错：" + resultupdate.Message);
                    MessageHelper.instanse.Show("异常", "材料签章前检查异常：" + resultupdate.Message, NotificationImage.Warning);
                    return;
                }
                else
                {
                    string strResult = resultupdate.Result;
                    // The first character of the check result is a flag and the rest is the
                    // message. For "0abc", a warning showing "abc" appears, but loading still
                    // continues. An empty result makes Substring throw, which the catch below
                    // reports.
                    string strCheck = strResult.Substring(0, 1);
                    if (strCheck == "0")
                    {
                        MessageHelper.instanse.Show("异常", strResult.Substring(1), NotificationImage.Warning);
                    }
                }
                DataTable ywxx = new DataTable();
                string urlywxx = HttpHelper.Origin + ApiUrl.GetYwxx + "?djbh=" + StrDJBH;
                ResponseResult result = HttpHelper.Get(urlywxx);
                // On failure, the data is regenerated and the same URL is fetched exactly once
                // more. ResetData only reports its own failure, so the retry happens even when the
                // reset failed.
                if (result.State == 0)
                {
                    ResetData();
                    result = HttpHelper.Get(urlywxx);
                    if (result.State == 0)
                    {
                        MyLog.Log("获取业务信息异常：" + result.Message);
                        MessageHelper.instanse.Show("异常", "获取业务信息异常：" + result.Message, NotificationImage.Warning);
                        return;
                    }
                    ywxx = JsonConvert.DeserializeObject(result.Result, typeof(DataTable)) as DataTable;
                }
                else
                {
                    ywxx = JsonConvert.DeserializeObject(result.Result, typeof(DataTable)) as DataTable;
                }
                // Only the first row is used, and each field is cast to string. A null table, an
                // empty table or a non-string value throws into the catch below.
                DJBH.Text = (string)ywxx.Rows[0]["DJBH"];
                YWMS.Text = (string)ywxx.Rows[0]["YWMS"];
                SLRQ.Text = (string)ywxx.Rows[0]["SLRQ"];
                SLR.Text = (string)ywxx.Rows[0]["SLR"];
                WCBSMS.Text = (string)ywxx.Rows[0]["WCBSMS"];
                userList.InitData(StrDJBH);
                inquiryList.InitData(ywxx.Rows[0]["BUSINESS_ID"].ToString(), StrDJBH);
                printSignature.InitData(StrDJBH);
                // The delegate is assigned with = rather than +=, so a reload replaces the handler
                // instead of adding another one.
                printSignature.sendMessage = new PrintSignatureUI.SendMessage(this.Recevie);
            }
            catch (Exception ex)
            {
                MyLog.Log("加载主界面异常:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "加载主界面异常：" + ex.Message, NotificationImage.Warning);
            }
        }



        /// <summary>
        /// Asks the server to regenerate the data for this document number. A failure is logged and
        /// shown but never thrown, so callers always continue.
        /// </summary>
        private void ResetData()
        {
            string urlreset = HttpHelper.Origin + ApiUrl.ResetMqxx + "?djbh=" + StrDJBH;
            ResponseResult resultreset = HttpHelper.Get(urlreset);
            if (resultreset.State == 0)
            {
                MyLog.Log("生成面签数据异常：" + resultreset.Message);
                MessageHelper.instanse.Show("异常", "生成面签数据异常:" + resultreset.Message, NotificationImage.Warning);
            }
        }

        /// <summary>
        /// The reset runs first, so the reload that follows reads the regenerated data. InitData
        /// catches its own exceptions, so this handler mainly catches errors raised by ResetData.
        /// </summary>
        private void Button_ResetPrint_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ResetData();
                InitData();
            }
            catch (Exception ex)
            {
                MyLog.Log("重新面签异常:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "重新面签异常:" + ex.Message, NotificationImage.Warning);
            }
        }
    }
}

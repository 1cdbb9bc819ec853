/*
 * Loads the signing screen for one document number: it asks the server for a pre-signing check,
 * then fetches the business record, and if that fetch fails it asks the server to regenerate the
 * signing data and retries once. It fills the header fields from the first row and hands the
 * number to the applicant, inquiry-record and print/sign child lists. The print child gets Recevie
 * as a callback, so its completion text lands in WCBSMS. The reset button regenerates the data and
 * reruns the whole load.
 */
namespace VelsaTo.Pages.Project.ZenriTix.MianQian
{
    using VelsaTo.Common;
    using VelsaTo.Common.Helpers;
    using VelsaTo.Notify;
    using Newtonsoft.Json;
    using System;
    using System.Data;
    using System.Windows;
    using System.Windows.Controls;

    /// <summary>
    /// 面签签章主界面
    /// </summary>
    public partial class MianQianUI : UserControl
    {
        /// <summary>
        /// Set once by the constructor and used as the djbh query value in every request here.
        /// </summary>
        public string StrDJBH { get; }

        public MianQianUI(string Djbh)
        {
            StrDJBH = Djbh;
            InitializeComponent();
            // Runs after InitializeComponent because InitData writes into the named controls.
            InitData();
        }

        public void Recevie(string value)
        {
            // Called by the print child through its sendMessage delegate; replaces the completion
            // text shown in WCBSMS.
            WCBSMS.Text = value;
        }

        private void InitData()
        {
            try
            {
                string url = HttpHelper.Origin + ApiUrl.XX_ZNMQPrintCheck + "?djbh=" + StrDJBH;
                ResponseResult result = HttpHelper.Get(url);
                if (result.State == 0)
                {
                    MyLog.Log("材料签章前检查出错：" + result.Message);
                    MessageHelper.instanse.Show("异常", "材料签章前检查异常：" + result.Message, NotificationImage.Error);
                    return;
                }

                string resultStr = result.Result;
                // The first character is a status flag: "0" means the check failed and the rest is
                // the message, so "0abc" shows "abc"; the load continues either way. An empty
                // result makes Substring throw, which the catch block reports.
                string checkResult = resultStr.Substring(0, 1);
                if (checkResult == "0")
                {
                    MessageHelper.instanse.Show("异常", resultStr.Substring(1), NotificationImage.Error);
                }

                DataTable tb = new DataTable();
                string ywUrl = HttpHelper.Origin + ApiUrl.XX_GetYwxx + "?djbh=" + StrDJBH;
                ResponseResult ywResult = HttpHelper.Get(ywUrl);
                if (ywResult.State == 0)
                {
                    // One failed fetch triggers a regeneration of the signing data and a single
                    // retry; a second failure ends the load.
                    ResetData();//重试
                    ywResult = HttpHelper.Get(ywUrl);
                    if (ywResult.State == 0)
                    {
                        MyLog.Log("获取业务信息异常：" + ywResult.Message);
                        MessageHelper.instanse.Show("异常", "获取业务信息异常：" + ywResult.Message, NotificationImage.Error);
                        return;
                    }
                    tb = JsonConvert.DeserializeObject(ywResult.Result, typeof(DataTable)) as DataTable;
                }
                else
                {
                    tb = JsonConvert.DeserializeObject(ywResult.Result, typeof(DataTable)) as DataTable;
                }
                // Only the first row is read; an empty table throws here and the catch block
                // reports it.
                DJBH.Text = (string)tb.Rows[0]["DJBH"];
                YWMS.Text = (string)tb.Rows[0]["YWMS"];
                SLRQ.Text = (string)tb.Rows[0]["SLRQ"];
                SLR.Text = (string)tb.Rows[0]["SLR"];
                WCBSMS.Text = (string)tb.Rows[0]["WCBSMS"];

                ///初始化申请人信息列表
                userList.InitData(StrDJBH);
                ///初始化询问笔录信息列表
                inquiryList.InitData(tb.Rows[0]["BUSINESS_ID"].ToString(), StrDJBH);
                ///初始化打印签章列表
                printSignature.InitData(StrDJBH);
                ////接收打印完成回调
                printSignature.sendMessage = new PrintSignatureUI.SendMessage(Recevie);

            }
            catch (Exception ex)
            {
                MyLog.Log("加载主界面异常:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "加载主界面异常：" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 重新生成面签数据
        /// </summary>
        private void ResetData()
        {
            // Failure is logged and shown but not thrown, so callers carry on, and InitData
            // retries its fetch regardless.
            string resetUrl = HttpHelper.Origin + ApiUrl.XX_ResetMqxx + "?djbh=" + StrDJBH;
            ResponseResult resetResult = HttpHelper.Get(resetUrl);
            if (resetResult.State == 0)
            {
                MyLog.Log("生成面签数据异常：" + resetResult.Message);
                MessageHelper.instanse.Show("异常", "生成面签数据异常:" + resetResult.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 重新面签
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Button_ResetPrint_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Regenerates the server data first, so the reload below reads fresh values.
                ResetData();
                InitData();
            }
            catch (Exception ex)
            {
                MyLog.Log("重新面签异常:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "重新面签异常:" + ex.Message, NotificationImage.Error);
            }
        }
    }
}

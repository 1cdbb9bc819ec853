/*
 * Loads one registration's business record, shows its fields, then initializes the person list,
 * inquiry tab and signature print controls with that number. When the first record fetch fails, it
 * resets and re-pushes the business data through the QZService endpoint and fetches again. The
 * reset button runs the same reset, push and reload sequence with notices shown. The print control
 * reports status text back through Recevie, which writes it into WCBSMS.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.GalneBex.MianQian.Serivces;
using VelsaTo.Server;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Data;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Pages.Project.GalneBex.MianQian
{  
    public partial class MianQianUI : UserControl
    {
        /// <summary>
        /// Assigned at the start of InitData; PushData and ResetData build their URLs from it,
        /// which is why it is set before any failure path calls them.
        /// </summary>
        public string strDJBH { get; set; }

        private ZNMQUIHelper znmqUIHelper = new ZNMQUIHelper();

        public MianQianUI(string Djbh)
        {
            InitializeComponent();
            InitData(Djbh);
        }

        public void Recevie(string value)
        {
            WCBSMS.Text = value;
        }

        private void InitData(string Djbh)
        {
            try
            {
                strDJBH = Djbh;//设置登记号
                string paramList = String.Format("{0}",  "djbh=" + Djbh);
                DataTable dt = new DataTable();
                string url = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQIndexYwxx + "?" + paramList;
                var result = HttpHelper.Get(url);
                // On failure the record is reset and pushed again without notices, then fetched
                // once more through the helper, and that second result is used even if null.
                if (result.State == 0)
                {
                    ResetData(false);
                    PushData(false);
                    dt = znmqUIHelper.GetZNMQDTResult(url, "业务信息");
                }
                else
                {
                    dt = JsonConvert.DeserializeObject(result.Result, typeof(DataTable)) as DataTable;
                }
                // A null or empty table, or a non-string value in these columns, throws here, and
                // the child controls below are then left uninitialized.
                DJBH.Text = (string)dt.Rows[0]["DJBH"];
                YWMS.Text = (string)dt.Rows[0]["YWMS"];
                SLRQ.Text = (string)dt.Rows[0]["SLRQ"];
                SLR.Text = (string)dt.Rows[0]["SLR"];
                WCBSMS.Text = (string)dt.Rows[0]["WCBSMS"];
                userList.InitData(Djbh);//初始化人员类型列表
                // The inquiry tab is keyed by BUSINESS_ID from this record as well as the
                // registration number.
                inquiryList.InitData(dt.Rows[0]["BUSINESS_ID"].ToString(), Djbh);//初始化问询页面
                printSignature.InitData(Djbh);
                // Assigned with = on every load, so a reload replaces the delegate rather than
                // adding a second one.
                printSignature.sendMessage = new PrintSignatureUI.SendMessage(Recevie);
            }
            catch (Exception ex)
            {
                MyLog.Log("加载主界面异常:" + ex.Message);
                MessageHelper.instanse.Show("异常", "加载主界面异常：" + ex.Message, NotificationImage.ERROR);
            }
        }

        private void PushData(bool isShow)
        {
            string paramList = String.Format("{0}", "djbh=" + strDJBH);
            string url = znmqUIHelper.QZService + ApiUrl.ZNMQPushYWInfo + "?" + paramList;
            var result = znmqUIHelper.GetQZFW(url, "推送数据");
            // isShow only controls the notice; the push and the per-person requests below run
            // either way.
            if (result != null && isShow)
            {
                JObject json = JsonConvert.DeserializeObject(result.Result) as JObject;
                MessageHelper.instanse.Show("提示", json["message"].ToString(), NotificationImage.INFO);
            }
            //获取人员
            string paramList2 = String.Format("{0}", "djbh=" + strDJBH);
            string url2 = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQRyxxRylb + "?" + paramList2;
            DataTable personListDT = znmqUIHelper.GetZNMQDTResult(url2, "人员列表");
            if (personListDT != null && personListDT.Rows.Count > 0)
            {
                foreach (DataRow row in personListDT.Rows)
                {
                    //对比人员人证
                    string paramList4 = String.Format("{0}", "djbh=" + strDJBH+ "&sqrbh="+row["Sqrbh"].ToString()+ "&device="+ znmqUIHelper.Device+ "&sfzh=" + row["IDNumber"].ToString());
                    string url4 = znmqUIHelper.QZService + ApiUrl.GetRZDBResultBySFZH + "?" + paramList4;
                    var result4 = znmqUIHelper.GetQZFW(url4, "获取人证对比结果");
                }
            }
        }

        /// <summary>
        ///  重置数据
        /// </summary>
        private void ResetData(bool isShow)
        {
            string paramList = String.Format("{0}", "djbh=" + strDJBH);
            string url = znmqUIHelper.QZService + ApiUrl.ZNMQResetYWInfo + "?" + paramList;
            var result = znmqUIHelper.GetQZFW(url, "重置数据");
            if (result != null && isShow)
            {
                JObject json = JsonConvert.DeserializeObject(result.Result) as JObject;
                // This response's message is read from the "ms" key, unlike the "message" key read
                // in PushData.
                MessageHelper.instanse.Show("提示", json["ms"].ToString(), NotificationImage.INFO);
            }
        }

        private void Button_ResetPrint_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The server data is reset, pushed again, then InitData reloads the screen from
                // it; notices show for both the reset and the push.
                ResetData(true);
                PushData(true);
                InitData(strDJBH);
            }
            catch (Exception ex)
            {
                MyLog.Log("重新面签异常:" + ex.Message);
                MessageHelper.instanse.Show("异常", "重新面签异常:" + ex.Message, NotificationImage.ERROR);
            }

        }
    }
}

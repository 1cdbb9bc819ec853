/*
 * A subclass of TALNOTIX_GWQ_RZBD that exposes its URL parameters as UrlPara and brings the window
 * to the front when a web command arrives.
 */
using System.Collections.Specialized;
using System.Windows.Forms;
using VelsaTo.Common;

namespace VelsaTo.Pages.Project.GardeRix
{
    /// <summary>
    /// 柜外清人证比对（工具箱“签名账号匹配”、网页 proc_type=project&amp;cmd=TALNOTIX_GWQ）：TALNOTIX_GWQ_RZBD，
    /// 网页参数（rylx、djbh）随比对结果上传
    /// </summary>
    public class Form_GWQ_WELSANEX : TALNOTIX_GWQ_RZBD
    {
        public NameValueCollection UrlPara
        {
            get { return UrlParam; }
            set { UrlParam = value; }
        }

        /// <summary>
        /// 网页命令：窗体已在加载时开始读卡与人像检测，这里把它显示到前台
        /// </summary>
        public void CMD(string proc_cmd)
        {
            // When UrlPara is null, the log shows an empty registration number instead of
            // throwing.
            MyLog.Log("TALNOTIX_GWQ：" + proc_cmd + "，登记编号：" + UrlPara?["djbh"]);
            // Restoring to Normal first brings back a minimized window before Show and Activate.
            WindowState = FormWindowState.Normal;
            Show();
            Activate();
        }
    }
}

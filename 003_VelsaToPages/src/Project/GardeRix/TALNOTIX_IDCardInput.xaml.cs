/*
 * A WPF window where the user enters identity-card details for two people in two groups of text
 * boxes and saves each group on its own. Each save button builds a JSON string from its group with
 * GetSFZXX and passes it, with the group number, to Yw.Upload_IDCard. A failed upload shows
 * Yw.LastError in a warning. Yw must be assigned before a save click, since the handlers
 * dereference it.
 */
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using Newtonsoft.Json;
using System.Windows;

namespace VelsaTo.Pages.Project.GardeRix
{
    /// <summary>
    /// TALNOTIX_IDCardInput.xaml 的交互逻辑
    /// </summary>
    public partial class TALNOTIX_IDCardInput : Window
    {

        /// <summary>
        /// Set by the caller after construction, because the constructor leaves it null.
        /// </summary>
        public YwWork_Project_TALNOTIX Yw { get; set; }//任务Model

        public TALNOTIX_IDCardInput()
        {
            InitializeComponent();
        }

        #region 保存界内调查人身份信息

        private void btnSave_1_Click(object sender, RoutedEventArgs e)
        {
            // Group number 1 picks the first text-box group and is also passed to the upload as
            // its second argument.
            if (!Yw.Upload_IDCard(GetSFZXX(1), 1))
            {
                MessageHelper.instanse.Warning("提示", "保存失败：" + Yw.LastError);
                return;
            }
            MessageHelper.instanse.Show("提示", "保存成功！");
        }

        private void btnSave_2_Click(object sender, RoutedEventArgs e)
        {
            if (!Yw.Upload_IDCard(GetSFZXX(2), 2))
            {
                MessageHelper.instanse.Warning("提示", "保存失败：" + Yw.LastError);
                return;
            }
            MessageHelper.instanse.Show("提示", "保存成功！");
        }

        /// <summary>
        /// 获取身份信息
        /// </summary>
        public string GetSFZXX(int xh)
        {
            // Any xh other than 1, for example 3, reads the second group, because each condition
            // tests only xh == 1.
            SFZXX xx = new SFZXX()
            {
                mc = xh == 1 ? tb_Name_1.Text : tb_Name_2.Text,
                mz = xh == 1 ? tb_Nation_1.Text : tb_Nation_2.Text,
                xb = xh == 1 ? tb_Sex_1.Text : tb_Sex_2.Text,
                sfzh = xh == 1 ? tb_IDNum_1.Text : tb_IDNum_2.Text,
                fzjg = xh == 1 ? tb_Licensing_1.Text : tb_Licensing_2.Text,
                dz = xh == 1 ? tb_Address_1.Text : tb_Address_2.Text,
            };
            string xxstr = JsonConvert.SerializeObject(xx);

            return xxstr;
        }

        #endregion
    }
}

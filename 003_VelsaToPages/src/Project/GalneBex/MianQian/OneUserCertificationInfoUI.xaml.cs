/*
 * Shows a window that, when its grid loads, requests one detail record keyed by DJBH and SQRBH and
 * displays up to three base64-encoded images from the first returned row. Callers must set both
 * public fields before the window is shown, because they are read only at load time. Both buttons
 * just close the window.
 */
using System.Windows;
using System.Windows.Controls;
using System.Data;
using System;
using System.IO;
using System.Windows.Media.Imaging;
using VelsaTo.Pages.Project.GalneBex.MianQian.Serivces;
using VelsaTo.Notify;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;

namespace VelsaTo.Pages.Project.GalneBex.MianQian
{
    /// <summary>
    /// OneUserCertificationInfoUI.xaml 的交互逻辑
    /// </summary>
    public partial class OneUserCertificationInfoUI : Window
    {
        /// <summary>
        /// Read once in Grid_Loaded; an empty value is still sent, as an empty query parameter.
        /// </summary>
        public string DJBH = string.Empty;
        public string SQRBH = string.Empty;
        ZNMQUIHelper znmqUIHelper = new ZNMQUIHelper();
        public OneUserCertificationInfoUI()
        {
            InitializeComponent();
        }
        #region 事件

        private void btnToClose(object sender, RoutedEventArgs e)
        {
            this.Close();
        }
        private void btnToSave(object sender, RoutedEventArgs e)
        {
            // Performs no persistence; it closes the window exactly as btnToClose does.
            this.Close();
        }
        #endregion

        private void Grid_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Values are inserted as they are, e.g. DJBH "A1" and SQRBH "B2" give
                // djbh=A1&sqrbh=B2.
                string mapPath = string.Format("djbh={0}&sqrbh={1}", DJBH, SQRBH);
                string url = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQRyxxRzxq + "?" + mapPath;
                DataTable dt_data = znmqUIHelper.GetZNMQDTResult(url, "人证详情");
                if (dt_data != null && dt_data.Rows.Count > 0)
                {
                    // Only the first row is read; a null column leaves that image control
                    // unchanged without affecting the other two.
                    if (!dt_data.Rows[0].IsNull("RZDBIMG"))
                    {
                        string RZDBIMG = dt_data.Rows[0]["RZDBIMG"].ToString();
                        ShowImage(RZDBIMG, this.rzdbImg);
                    }
                    if (!dt_data.Rows[0].IsNull("HTJCIMG"))
                    {
                        string HTJCIMG = dt_data.Rows[0]["HTJCIMG"].ToString();
                        ShowImage(HTJCIMG, this.htjcImg);
                    }
                    if (!dt_data.Rows[0].IsNull("RZDBHJIMG"))
                    {
                        string RZDBHJIMG = dt_data.Rows[0]["RZDBHJIMG"].ToString();
                        ShowImage(RZDBHJIMG, this.rzdbhjImg);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, including bad base64 from ShowImage, skips the images not yet
                // set; images already assigned stay shown.
                MyLog.Log("人员详情界面加载异常:" + ex.Message);
                MessageHelper.instanse.Show("异常", "人员详情界面加载异常：" + ex.Message, NotificationImage.ERROR);
                
            }
        }
        private void ShowImage(string ImageFile, System.Windows.Controls.Image Imgcol)
        {
            // Throws FormatException on input that is not valid base64, which reaches the catch in
            // Grid_Loaded.
            byte[] b = Convert.FromBase64String(ImageFile);
            MemoryStream stream = new MemoryStream(b);
            BitmapImage image = new BitmapImage();
            // BitmapImage requires StreamSource to be set between BeginInit and EndInit.
            image.BeginInit();
            image.StreamSource = stream; image.EndInit();
            Imgcol.Source = image;
        }
    }
}

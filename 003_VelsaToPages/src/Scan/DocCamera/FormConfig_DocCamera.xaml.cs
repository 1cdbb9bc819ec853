/*
 * Loads the document-camera settings stored under the "Camera" key, shows them in this window and
 * writes the edited values back. Rotation and _S type choices are handled as enum name strings.
 * The constructor fills the combo boxes with names, BindData selects each stored value by name
 * when the window loads, and btnSave_Click parses the selected names back before calling
 * MySetting.Save. Element 0 of each array is driven by the unsuffixed controls and element 1 by
 * the _S controls.
 */
using VelsaTo.Camera.Config;
using System;
using System.Windows;

namespace VelsaTo.Pages.Scan.DocCamera
{
    /// <summary>
    /// FormConfig_DocCamera.xaml 的交互逻辑
    /// </summary>
    public partial class FormConfig_DocCamera : Window
    {
        public CameraConfig_Doccamera config;

        public FormConfig_DocCamera()
        {
            this.config = Common.Helpers.MySetting.Get<CameraConfig_Doccamera>(new CameraConfig_Doccamera(), "Camera");
            InitializeComponent();
            // 按枚举名选中与保存（见 BindData、btnSave_Click）
            cbxRotate.ItemsSource = cbxRotate_S.ItemsSource = Enum.GetNames(typeof(Camera.摄像头旋转));
            cbxCameraType_S.ItemsSource = Enum.GetNames(typeof(Camera.捷宇摄像头类型_副));
            this.DataContext = config;
        }

        private void BindData()
        {
            cbxResolution.SelectedIndex = config.ResultionIndex[0];
            cbxResolution_S.SelectedIndex = config.ResultionIndex[1];
            // Enum ToString gives the member name, which matches an entry from Enum.GetNames. A
            // value that is not a named member gives digits instead and leaves nothing selected.
            cbxRotate.SelectedItem = this.config.CameraRotate[0].ToString();
            cbxRotate_S.SelectedItem = this.config.CameraRotate[1].ToString();
            this.cbxCameraType_S.SelectedItem = this.config.CameraType_S.ToString();
        }

        /// <summary>
        ///
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            // Device indices and names are rewritten on every save, so element 0 always gets index
            // 0 and element 1 index 1, whatever was loaded.
            config.CameraIndex[0] = 0;
            config.ResultionIndex[0] = cbxResolution.SelectedIndex;
            config.Name[0] = "主摄像头";
            config.CameraIndex[1] = 1;
            config.ResultionIndex[1] = cbxResolution_S.SelectedIndex;
            config.Name[1] = "副摄像头";
            // Both rotation combos and the type combo must have a selection here, because
            // SelectedItem.ToString() is called on each.
            config.CameraRotate[0] = (Camera.摄像头旋转)Enum.Parse(typeof(Camera.摄像头旋转), cbxRotate.SelectedItem.ToString());
            config.CameraRotate[1] = (Camera.摄像头旋转)Enum.Parse(typeof(Camera.摄像头旋转), cbxRotate_S.SelectedItem.ToString());
            config.CameraType_S = (Camera.捷宇摄像头类型_副)Enum.Parse(typeof(Camera.捷宇摄像头类型_副), this.cbxCameraType_S.SelectedItem.ToString());
            if (!Common.Helpers.MySetting.Save<CameraConfig_Doccamera>(config, "Camera"))
            {
                Notify.MessageHelper.instanse.Warning("提示", "保存失败!");
            }
            else
            {
                Notify.MessageHelper.instanse.Show("提示", "保存成功!");
            }
        }

        #region 窗体事件

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            BindData();
        }

        #endregion 窗体事件
    }
}

/*
 * Edits and saves the camera settings that `MySetting` stores under the "Camera" key. The
 * constructor loads that config and uses it as the DataContext. When the window loads, the two
 * camera lists are filled from `eloamDevice` and the saved indices and rotation are then applied.
 * Selecting a camera rebuilds that camera's resolution list from the device's reported sizes.
 * Saving copies both selections and the rotation back into the config and persists it.
 */
using eloamComLib;
using VelsaTo.Camera;
using VelsaTo.Camera.Config;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using System;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan.Eloam
{
    /// <summary>
    /// FormConfig_Eloam.xaml 的交互逻辑
    /// </summary>
    public partial class FormConfig_Eloam : Window
    {
        public CameraConfig_Eloam config = null;
        /// <summary>
        /// Must be assigned before the window loads; while it is null, the camera and resolution
        /// lists stay empty.
        /// </summary>
        public EloamDevice[] eloamDevice { get; set; }
        public EloamVideo eloamVideo { get; set; }

        public FormConfig_Eloam()
        {
            config = MySetting.Get<CameraConfig_Eloam>(new CameraConfig_Eloam(), "Camera");
            InitializeComponent();
            cbxRotate.ItemsSource = Enum.GetNames(typeof(摄像头旋转)); // 按枚举名选中与保存
            this.DataContext = config;
        }
        //绑定设备属性
        private void BindData()
        {
            // Runs after `LoadDevice`. Setting a camera index raises its `SelectionChanged`
            // handler, which refills the matching resolution list and selects item 0, so the saved
            // resolution index is applied after it. Slot 0 feeds the plain combo boxes and slot 1
            // the `_S` pair.
            cbxCamera.SelectedIndex = config.CameraIndex[0];
            cbxCamera_S.SelectedIndex = config.CameraIndex[1];

            cbxResolution.SelectedIndex = config.ResultionIndex[0];
            cbxResolution_S.SelectedIndex = config.ResultionIndex[1];

            // The rotation is matched by its enum name, because `cbxRotate` is filled with enum
            // names.
            cbxRotate.SelectedItem = config.MainCameraRotate.ToString();
        }
        /// <summary>
        /// 加载设备列表
        /// </summary>
        private void LoadDevice()
        {
            if (eloamDevice == null) return;
            cbxCamera.Items.Clear();
            cbxCamera_S.Items.Clear();
            foreach (var obj in eloamDevice)
            {
                cbxCamera.Items.Add(obj.GetFriendlyName());
                cbxCamera_S.Items.Add(obj.GetFriendlyName());
            }
            // 尚未选中设备
            if (cbxCamera.SelectedIndex == -1)
                cbxCamera.SelectedIndex = 0;

            if (cbxCamera_S.SelectedIndex == -1)
                cbxCamera_S.SelectedIndex = 0;
        }
        /// <summary>
        /// 加载分辨率
        /// </summary>
        private void LoadResolution(ComboBox cbx, int cameraIndex)
        {
            cbx.Items.Clear();
            if (eloamDevice == null) return;
            if (cameraIndex < 0 || cameraIndex >= eloamDevice.Length) return;
            EloamDevice dev = eloamDevice[cameraIndex];
            int iSubtype = dev.GetSubtype();
            // Keeps only the lowest of bits 1, 2 and 4. For example, a subtype of 6 becomes 2,
            // while a value with none of these bits is passed on unchanged.
            if ((iSubtype & 0x01) != 0)
                iSubtype = 1;
            else if ((iSubtype & 0x02) != 0)
                iSubtype = 2;
            else if ((iSubtype & 0x04) != 0)
                iSubtype = 4;

            int iCount = dev.GetResolutionCountEx(iSubtype);
            for (int i = 0; i < iCount; i++)
            {
                int iWidth = dev.GetResolutionWidthEx(iSubtype, i);
                int iHeight = dev.GetResolutionHeightEx(iSubtype, i);
                // Entries read as width*height, for example 1920*1080, and only the selected index
                // is saved, not this text.
                string item = iWidth + "*" + iHeight;
                cbx.Items.Add(item);
            }

            // The first resolution is the default whenever the camera changes; `BindData`
            // overrides it with the saved index.
            cbx.SelectedIndex = 0;
        }

        #region 按钮功能
        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            // Indices are saved as they stand, so they are -1 when a list has no selection.
            config.CameraIndex[0] = cbxCamera.SelectedIndex;
            config.ResultionIndex[0] = cbxResolution.SelectedIndex;
            // Stores an empty name if no camera is selected, which happens when no devices are listed.
            config.Name[0] = Convert.ToString(cbxCamera.SelectedValue);

            config.CameraIndex[1] = cbxCamera_S.SelectedIndex;
            config.ResultionIndex[1] = cbxResolution_S.SelectedIndex;
            config.Name[1] = Convert.ToString(cbxCamera_S.SelectedValue);
            // The rotation name is parsed back into the enum value, mirroring how it is selected
            // in `BindData`.
            config.MainCameraRotate = (摄像头旋转)Enum.Parse(typeof(摄像头旋转), cbxRotate.SelectedItem.ToString());

            // `Save` reports success as a bool, which chooses between the warning and the
            // confirmation message.
            if (!MySetting.Save<CameraConfig_Eloam>(config, "Camera"))
            {
                MessageHelper.instanse.Warning("提示", "保存失败!");
            }
            else
            {
                MessageHelper.instanse.Show("提示", "保存成功!");
            }
        }
        #endregion

        #region 事件
        private void cbxCamera_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            LoadResolution(cbxResolution, cbxCamera.SelectedIndex);
        }
        private void cbxCamera_S_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            LoadResolution(cbxResolution_S, cbxCamera_S.SelectedIndex);
        }
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            LoadDevice();
            BindData();
        }
        #endregion
    }
}

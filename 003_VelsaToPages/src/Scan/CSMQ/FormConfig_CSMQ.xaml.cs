/*
 * Lets the user edit and save the two-camera settings for the scan window. The constructor loads a
 * CameraConfig_CSMQ stored under "Camera" and makes it the data context. Window_Loaded fills the
 * camera lists and then applies the stored indices. Each camera selection refills its resolution
 * list from the shared AxEloamView, and btnSave_Click writes all selections back and saves them.
 */
using AxEloamViewLib;
using VelsaTo.Camera;
using VelsaTo.Camera.Config;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using System;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan.CSMQ
{
    /// <summary>
    /// FormConfig_CSMQ.xaml 的交互逻辑
    /// </summary>
    public partial class FormConfig_CSMQ : Window
    {
        /// <summary>
        /// Supplied by the caller and used only to read the resolution count and resolution names
        /// for each camera index.
        /// </summary>
        AxEloamView axEloamView { get; set; }      
        public CameraConfig_CSMQ config { get; set; }

        public FormConfig_CSMQ(AxEloamView axEloamView)
        {
            this.axEloamView = axEloamView;
            // A new CameraConfig_CSMQ goes to MySetting.Get together with the key "Camera", the
            // same key btnSave_Click saves under.
            this.config = MySetting.Get<CameraConfig_CSMQ>(new CameraConfig_CSMQ(), "Camera");
            InitializeComponent();
            this.DataContext = config;
        }

        void BindData()
        {
            // Runs after LoadDevice, whose index-0 selections already raised both SelectionChanged
            // handlers, so the resolution lists are filled before their stored indices are
            // applied. Slot 0 holds the main camera and slot 1 the second.
            this.cbxCamera.SelectedIndex = this.config.CameraIndex[0];
            this.cbxCamera_S.SelectedIndex = this.config.CameraIndex[1];
            this.cbxResolution.SelectedIndex = this.config.ResultionIndex[0];
            this.cbxResolution_S.SelectedIndex = this.config.ResultionIndex[1];
            // The rotation list is matched by the enum's name text, the same text btnSave_Click
            // parses back.
            this.cbxRotate.SelectedItem = config.MainCameraRotate.ToString();
        }

        //摄像头初始化配置
        bool LoadDevice()
        {  
            //Camera1
            this.cbxCamera.Items.Clear();
            //Camera2
            this.cbxCamera_S.Items.Clear();

            {
                // Each list gets one fixed entry, so only camera index 0 can be chosen.
                this.cbxCamera.Items.Add("摄像头1");
                this.cbxCamera_S.Items.Add("摄像头1");

                if (this.cbxCamera.SelectedIndex == -1)
                {
                    this.cbxCamera.SelectedIndex = 0;
                }

                if (this.cbxCamera_S.SelectedIndex == -1)
                {
                    this.cbxCamera_S.SelectedIndex = 0;
                }
            }

            return true;
        }

        //分辨率配置
        void LoadResolution(ComboBox cbx, int cameraIndex)
        {
            cbx.Items.Clear();
            // Entry i is the resolution at position i for cameraIndex. With cameraIndex 0 and
            // three resolutions, items 0 to 2 are added and the first is selected.
            for (int i = 0; i < axEloamView.GetResolutionNumber(cameraIndex); i++)
            {
                cbx.Items.Add(axEloamView.GetResolution(cameraIndex, i));
            }
            cbx.SelectedIndex = 0;
        }

        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            this.config.CameraIndex[0] = this.cbxCamera.SelectedIndex;
            this.config.ResultionIndex[0] = this.cbxResolution.SelectedIndex;
            // Stores an empty name if no camera is selected, which happens when no devices are
            // listed; the same applies below.
            this.config.Name[0] = Convert.ToString(this.cbxCamera.SelectedValue);

            this.config.CameraIndex[1] = this.cbxCamera_S.SelectedIndex;
            this.config.ResultionIndex[1] = this.cbxResolution_S.SelectedIndex;
            this.config.Name[1] = Convert.ToString(this.cbxCamera_S.SelectedValue);

            // Enum.Parse needs a selected rotation whose text is a member name of 摄像头旋转.
            this.config.MainCameraRotate = (摄像头旋转)Enum.Parse(typeof(摄像头旋转), this.cbxRotate.SelectedItem.ToString());


            if (!MySetting.Save(config, "Camera"))
            {
                MessageHelper.instanse.Warning("提示", "保存失败!");
            }
            else
            {
                MessageHelper.instanse.Show("提示", "保存成功!");
            }
        }

        private void cbxCamera_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            LoadResolution(this.cbxResolution, this.cbxCamera.SelectedIndex);
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            if (LoadDevice())
            {
                BindData();
            }
        }

        private void cbxCamera_S_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            LoadResolution(this.cbxResolution_S, this.cbxCamera_S.SelectedIndex);
        }

        private void Window_Closed(object sender, EventArgs e)
        {
        }
    }
}

/*
 * Edits the common scan and message-queue settings. The constructor loads a CommonSetting through
 * MySetting.Get. The first Loaded event sets the DataContext to viewModel and copies the settings
 * into check boxes, combos and text boxes by hand, and Save reads them back and persists them.
 */
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using System;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Setting
{
    /// <summary>
    /// WinSetting_Specified.xaml 的交互逻辑
    /// </summary>
    public partial class WinSetting_Specified : UserControl
    {
        #region 属性
        public CommonSetting setting { get; set; }
        /// <summary>
        /// Becomes the DataContext on the first Loaded. The setting fields themselves are pushed
        /// into controls by BindData, not through bindings.
        /// </summary>
        public SettingViewModel viewModel { get; set; }
        #endregion
        bool isLoaded = false;
        public WinSetting_Specified()
        {
            InitializeComponent();
            setting = MySetting.Get(new CommonSetting());
        }
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Guards against repeated Loaded events re-running BindData over unsaved edits.
            if (isLoaded) return;
            this.DataContext = viewModel;
            BindData();
            isLoaded = true;
        }
        #region 绑定控件


        public void BindData()
        {
            if (setting == null) return;
            IsScanDetail_Phtoto.IsChecked = setting.IsScanDetail_Phtoto;
            IsScanDetail_Scan.IsChecked = setting.IsScanDetail_Scan;
            IsScanDetail_Project.IsChecked = setting.IsScanDetail_Project;
            // If no combo item's value matches the stored ScanType, the combo stays unselected,
            // and Save then keeps the stored value.
            ScanType_Phtoto.SelectedValue = setting.ScanType_Phtoto;
            ScanType_Scan.SelectedValue = setting.ScanType_Scan;
            ScanType_Project.SelectedValue = setting.ScanType_Project;
            TB_CSMQ_IP.Text = setting.CS_MQ_IP;
            TB_CSMQ_DEVICE.Text = setting.CS_MQ_DEVICEID;
            XT_MQ_IP.Text = setting.XT_MQ_IP;
            XT_MQ_FILEPATH.Text = setting.XT_MQ_FILEPATH;
        }
        #endregion
        public bool Save()
        {
            // Never shown (the tab was not opened): nothing was edited, and the combos are still unset.
            if (!isLoaded) return true;
            setting.IsScanDetail_Phtoto = IsScanDetail_Phtoto.IsChecked ?? false;
            setting.IsScanDetail_Scan = IsScanDetail_Scan.IsChecked ?? false;
            setting.IsScanDetail_Project = IsScanDetail_Project.IsChecked ?? false;

            // A combo with no selection (nothing picked, or the stored value matched no item) keeps
            // the stored ScanType.
            setting.ScanType_Phtoto = Enum.TryParse(ScanType_Phtoto.SelectedValue?.ToString(), out ScanType scanPhoto) ? scanPhoto : setting.ScanType_Phtoto;
            // Example: a SelectedValue whose text names a ScanType member parses to that member. A
            // null SelectedValue passes null to TryParse, which fails, so the stored value stays.
            setting.ScanType_Scan = Enum.TryParse(ScanType_Scan.SelectedValue?.ToString(), out ScanType scanScan) ? scanScan : setting.ScanType_Scan;
            setting.ScanType_Project = Enum.TryParse(ScanType_Project.SelectedValue?.ToString(), out ScanType scanProject) ? scanProject : setting.ScanType_Project;
            setting.CS_MQ_DEVICEID = TB_CSMQ_DEVICE.Text;
            setting.CS_MQ_IP = TB_CSMQ_IP.Text;
            setting.XT_MQ_IP = XT_MQ_IP.Text;
            setting.XT_MQ_FILEPATH = XT_MQ_FILEPATH.Text;
            MySetting.Save(setting);
            // Returns true in every case, including the early return for a page that was never
            // shown, so the result never signals a skipped save.
            return true;
        }
    }
}

/*
 * Loads the base, device and server settings plus five enum-derived lookup tables in the
 * constructor and exposes them as properties. DoSave writes the three settings back through
 * SettingsService and reports failure through LastError instead of an exception.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using System;
using System.Data;

namespace VelsaTo.Setting
{
    public class SettingViewModel
    {

        //基础设置
        public BaseSetting Base { get; set; } = null;

        //设备配置
        public DeviceConfig Device { get; set; } = null;

        //服务器配置
        public ServerSetting Server { get; set; } = null;

        public DataTable BMCardReader { get; set; } = null;

        public DataTable BMScanType { get; set; } = null;

        public DataTable BMRecordType { get; set; } = null;

        public DataTable BMKeyReader { get; set; } = null;

        public DataTable BMOpenType { get; set; } = null;



        public string LastError
        {
            get;
            private set;
        } = string.Empty;


        /// <summary>
        /// DoSave later saves whatever these three properties hold. Each lookup table is built from
        /// its enum type by FunHelper.EnumToTable.
        /// </summary>
        public SettingViewModel()
        {
            this.Base = SettingsService.Instance.GetSetting<BaseSetting>();
            this.Device = SettingsService.Instance.GetSetting<DeviceConfig>();
            this.Server = SettingsService.Instance.GetSetting<ServerSetting>();
            this.BMCardReader = FunHelper.EnumToTable(typeof(CardReaderType));
            this.BMKeyReader = FunHelper.EnumToTable(typeof(KeyReaderType));
            this.BMOpenType = FunHelper.EnumToTable(typeof(OfficeOpenType));
            this.BMScanType = FunHelper.EnumToTable(typeof(ScanType));
            this.BMRecordType = FunHelper.EnumToTable(typeof(RecordType));
        }

        public bool DoSave()
        {
            try
            {
                // Saves in the order Base, Device, Server, so a failure on a later save leaves the
                // earlier ones written. LastError is not reset on success, so it keeps the most
                // recent failure message.
                SettingsService.Instance.SaveSettings<BaseSetting>(this.Base);
                SettingsService.Instance.SaveSettings<DeviceConfig>(this.Device);
                SettingsService.Instance.SaveSettings<ServerSetting>(this.Server);
                return true;
            }
            catch(Exception ex)
            {
                this.LastError = "保存配置出现异常：" + ex.Message;
                return false;
            }
        }

    }
}

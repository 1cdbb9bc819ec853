/*
 * Loads and saves each configuration class as indented JSON in its own file, named after the type.
 * Whenever reading fails, it falls back to a new default instance.
 */
using System;
using System.IO;
using Newtonsoft.Json;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;

namespace VelsaTo.Common.Services
{
    /// <summary>
    /// 程序配置（BaseSetting、DeviceConfig、ServerSetting）：保存在 config\类型名.config
    /// </summary>
    public class SettingsService
    {
        public static SettingsService Instance { get; } = new SettingsService();

        private SettingsService() { }

        /// <summary>
        /// The file name comes from the compile-time T, so GetSetting&lt;DeviceConfig&gt;() reads
        /// DeviceConfig.config. A derived object saved through a base-typed T goes under the base
        /// type's name.
        /// </summary>
        public string GetPath<T>() => Path.Combine(MySetting.CONFIG_BASE_DIR, typeof(T).Name + ".config");

        public T GetSetting<T>() where T : ConfigBase, new()
        {
            try
            {
                // A missing file, a file holding JSON null, or a read or parse exception (which is
                // logged) all yield defaults rather than null.
                if (File.Exists(GetPath<T>()))
                    return JsonConvert.DeserializeObject<T>(File.ReadAllText(GetPath<T>())) ?? new T();
            }
            catch (Exception ex)
            {
                MyLog.Log("读取配置[" + typeof(T).Name + "]出现异常", ex);
            }
            return new T();
        }

        public bool SaveSettings<T>(T setting) where T : ConfigBase
        {
            try
            {
                Directory.CreateDirectory(MySetting.CONFIG_BASE_DIR);
                File.WriteAllText(GetPath<T>(), JsonConvert.SerializeObject(setting, Formatting.Indented));
                return true;
            }
            catch (Exception ex)
            {
                MyLog.Log("保存配置[" + typeof(T).Name + "]出现异常", ex);
                return false;
            }
        }
    }
}

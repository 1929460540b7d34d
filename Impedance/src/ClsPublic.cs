/*
 * Small static helpers that read and write appSettings entries in the executable's configuration
 * file and pick a build-name suffix from ModulePublic.productType.
 */
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Windows.Forms;
using System.Configuration;
 
namespace Impedance
{
    public class ClsPublic
    {
        /// <summary>
        /// 获取指定的配置项的项值
        /// </summary>
        /// <param name="settingName">配置项名称</param>
        /// <returns>项值，获取失败返回null</returns>
        public static string GetSettingString(string settingName)
        {
            try
            {
                // A missing key and any exception both return null, so callers cannot tell the two
                // cases apart.
                if (ConfigurationManager.AppSettings[settingName] == null)
                    return null;
                string value = ConfigurationManager.AppSettings[settingName].ToString();
                return value;
            }
            catch (Exception) 
            {
                return null;
            }
        }
        /// <summary>
        /// 修改指定的配置项的项值
        /// </summary>
        /// <param name="settingName">配置项名称</param>
        /// <param name="valueName">项值</param>
        public static void UpdateSettingString(string settingName, string valueName)
        {
            // Changes are written to the file through a Configuration object, while the key check
            // uses the in-memory ConfigurationManager view.
            System.Configuration.Configuration CFG = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
            if (ConfigurationManager.AppSettings[settingName] != null)
            {
                CFG.AppSettings.Settings.Remove(settingName);  //* 这里有个异常，在添加项值之前一定要先移除项值 
            }
            CFG.AppSettings.Settings.Add(settingName, valueName);
            CFG.Save(ConfigurationSaveMode.Modified);
            // Without this refresh, GetSettingString would keep returning the cached value after
            // the save.
            ConfigurationManager.RefreshSection("appSettings");  //刷新命名节，在下次检索它时将从磁盘重新读取它 

        }

        /// <summary>
        /// 当前程序的发布版本
        /// 1：生产版
        /// 2：开发版
        /// </summary>
        /// <returns></returns>
        public static string GetVersionName()
        {
            // Returns a suffix with a leading hyphen for types 1 and 2, and an empty string for
            // any other value.
            if (ModulePublic.productType == 1)
            {
                return "-生产版";
            }
            else if (ModulePublic.productType == 2)
            {
                return "-开发版";
            }
            else
                return "";
        }
    }
}

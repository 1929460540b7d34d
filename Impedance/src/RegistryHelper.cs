/*
 * Wraps reads and writes of string values under HKEY_CURRENT_USER. Both static methods catch
 * exceptions, print the message to the console and report failure through their return value
 * instead of throwing.
 */
using Microsoft.Win32;
using System;

namespace Impedance
{
    /// <summary>
    /// 注册表类
    /// </summary>
    public class RegistryHelper
    {

        // 模块路径字段
        private string _modulePath;

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="modulePath"></param>
        public RegistryHelper(string modulePath)
        {
            _modulePath = modulePath;
        }


        /// <summary>
        /// 该函数创建key指定的子健
        /// </summary>
        /// <param name="subKey">要打开或创建的子项的完整路径或子项的相对路径</param>
        /// <param name="valueName">要存储的值的名称</param>
        /// <param name="value">值</param>
        /// <returns>写入成功返回 true，否则返回 false</returns>
        public static bool CreateRegKey(string subKey, string valueName, string value)
        {
            try
            {
                // The key is opened writable and is created if it does not exist; using disposes
                // whichever handle was obtained.
                using (var key = Registry.CurrentUser.OpenSubKey(subKey, true) ??
                                 Registry.CurrentUser.CreateSubKey(subKey))
                {
                    if (key != null)
                    {
                        // The value is always stored as REG_SZ, so an existing value of another
                        // kind under the same name is replaced with a string.
                        key.SetValue(valueName, value, RegistryValueKind.String);
                        return true;
                    }
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                Console.WriteLine($"Access denied: {ex.Message}");
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error: {ex.Message}");
            }
            return false;
        }



        /// <summary>
        /// 读取注册表数据
        /// </summary>
        /// <param name="subKey">节名称</param>
        /// <param name="pName">指定的关键字名称</param>
        /// <returns>指定的关键字名称的 Value</returns>
        public static string ReadRegistryValue(string subKey, string pName)
        {
            string subKeyText = subKey;
            string pNameText = pName;
            try
            {
                // Opened read-only; a null key means the subkey path does not exist.
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(subKeyText))
                {
                    if (key != null)
                    {
                        object value = key.GetValue(pNameText);
                        // A missing value name yields an empty string, not null, so callers can
                        // tell a missing value ("") from a missing subkey or an error (null).
                        return value?.ToString() ?? "";
                    }
                    else
                    {
                        //注册表子项不存在 
                        return null;
                    }
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("An error occurred: " + ex.Message);
            }
            return null;
        }
    }
}

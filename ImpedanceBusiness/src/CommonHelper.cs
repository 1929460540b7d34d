/*
 * Static helpers shared by forms and business classes: message boxes, input checks, SQL quoting, a
 * salted password hash, signed byte reading and an idle timer. GetIdleTick installs a message
 * filter on its first call. From then on, the filter stores the tick of each keyboard or mouse
 * message in the shared lastInputTick, and GetIdleTick subtracts that from the current tick.
 */
using System;
using System.Globalization;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;

/// <summary>
/// 公共方法：提示框、输入检查、密码、空闲时间
/// </summary>
public static class CommonHelper
{
    /// <summary>
    /// 提示信息
    /// </summary>
    public static void ShowMessage(string text, string caption)
    {
        MessageBox.Show(text, caption, MessageBoxButtons.OK, MessageBoxIcon.Information);
    }

    /// <summary>
    /// 询问对话框
    /// </summary>
    public static DialogResult MessageDilog(string text, string caption, MessageBoxButtons buttons)
    {
        return MessageBox.Show(text, caption, buttons, MessageBoxIcon.Question);
    }

    /// <summary>
    /// 是否为整数
    /// </summary>
    public static bool IsIntNumber(string value)
    {
        int n;
        // Only a leading sign is allowed. "-12" passes, while " 12", "1,000", "1.0" and values
        // beyond int range fail.
        return int.TryParse(value, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out n);
    }

    /// <summary>
    /// 检查出生年月：yyyy-MM、yyyy-MM-dd 等日期格式，不能晚于今天
    /// </summary>
    public static bool CheckBirthDay(string value, ref string message)
    {
        DateTime date;
        string[] formats = { "yyyy-M", "yyyy/M", "yyyy.M", "yyyyMM", "yyyy-M-d", "yyyy/M/d", "yyyy.M.d", "yyyyMMdd" };
        // The exact formats are tried first on the trimmed text, then a general culture-dependent
        // parse. With an exact format, "1980-5" gives 1980-05-01, because the missing day defaults
        // to 1.
        if (!DateTime.TryParseExact(value.Trim(), formats, CultureInfo.InvariantCulture, DateTimeStyles.None, out date)
            && !DateTime.TryParse(value, out date))
        {
            message = "出生年月格式不正确，例如：1980-01-01";
            return false;
        }
        // Accepts 1900-01-01 up to today inclusive. message is written only when the check fails.
        if (date > DateTime.Today || date.Year < 1900)
        {
            message = "出生年月超出范围";
            return false;
        }
        return true;
    }

    /// <summary>
    /// Shared by GetIdleTick and the filter. Both take it from Environment.TickCount, which wraps
    /// from int.MaxValue to int.MinValue.
    /// </summary>
    private static int lastInputTick;
    private static bool inputFilterAdded;

    /// <summary>
    /// 距本程序最后一次键盘或鼠标输入的毫秒数（自第一次调用起计）
    /// </summary>
    public static long GetIdleTick()
    {
        if (!inputFilterAdded)
        {
            inputFilterAdded = true;
            lastInputTick = Environment.TickCount;
            Application.AddMessageFilter(new InputFilter());
        }
        // The unchecked subtraction and the uint cast keep the result right across a wrap. For
        // example, last = int.MaxValue - 9 and now = int.MinValue + 10 gives 20.
        return unchecked((uint)(Environment.TickCount - lastInputTick));
    }

    private class InputFilter : IMessageFilter
    {
        public bool PreFilterMessage(ref Message m)
        {
            // WM_KEYDOWN..WM_SYSKEYUP, WM_MOUSEMOVE..WM_MOUSEWHEEL
            if ((m.Msg >= 0x100 && m.Msg <= 0x105) || (m.Msg >= 0x200 && m.Msg <= 0x20A))
                lastInputTick = Environment.TickCount;
            // Returning false passes every message on; the filter only watches.
            return false;
        }
    }

    /// <summary>
    /// SQL字符串中的单引号加倍
    /// </summary>
    public static string GetSqlString(string value)
    {
        // Delegates to SystemBusiness.EscapeSql. The business classes here pass values as ?
        // parameters instead.
        return ImpedanceBusiness.SystemBusiness.EscapeSql(value);
    }

    /// <summary>
    /// 密码加密（用户名加盐的SHA256，64位十六进制）
    /// </summary>
    public static string GetPassword(string userName, string password)
    {
        using (SHA256 sha = SHA256.Create())
        {
            // The user name and a colon come before the password, so equal passwords of different
            // users give different hashes.
            byte[] hash = sha.ComputeHash(Encoding.UTF8.GetBytes(userName + ":" + password));
            // BitConverter writes "AB-CD-...". Dropping the dashes leaves 64 upper-case hex
            // characters for the 32 hash bytes.
            return BitConverter.ToString(hash).Replace("-", "");
        }
    }

    /// <summary>
    /// 字节按有符号数读取
    /// </summary>
    public static float HexToSInt(byte value)
    {
        // The byte is read as two's complement: 0xFF gives -1, 0x80 gives -128, 0x7F gives 127.
        return (sbyte)value;
    }
}

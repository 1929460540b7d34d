/*
 * Holds the enums for serial-device settings, device status codes, host command replies and
 * recorded patient events, plus ConvertEnumToString, which turns a member name or number into
 * display text. Enum.Parse resolves the input to a member, reflection finds that member's field,
 * and its DescriptionAttribute text is returned if it has one, otherwise its name. Only
 * EventMessage members carry Description attributes, so only they return text that comes from an
 * attribute. PhEvent and ModulePublic.EventIndex take their values from EventMessage, so
 * renumbering an EventMessage member also changes the numbers those enums hold.
 */
using System;
using System.ComponentModel;              //加属性，用到的包
using System.Reflection;
namespace Impedance
{
    /// <summary>
    /// 枚举读取类
    /// </summary>
    public class ModuleEnums
    {
        #region 枚举变量
        /// <summary>
        /// Each member's value is the rate itself, so casting a member to int gives bits per second
        /// directly; for example, (int)FT_BAUD.FT_BAUD_9600 is 9600.
        /// </summary>
        public enum FT_BAUD
        {
            FT_BAUD_300 = 300,
            FT_BAUD_600 = 600,
            FT_BAUD_1200 = 1200,
            FT_BAUD_2400 = 2400,
            FT_BAUD_4800 = 4800,
            FT_BAUD_9600 = 9600,
            FT_BAUD_14400 = 14400,
            FT_BAUD_19200 = 19200,
            FT_BAUD_38400 = 38400,
            FT_BAUD_57600 = 57600,
            FT_BAUD_115200 = 115200,
            FT_BAUD_230400 = 230400,
            FT_BAUD_460800 = 460800,
            FT_BAUD_921600 = 921600
        }

        public enum FT_BITS
        {
            FT_BITS_8 = 8,
            FT_BITS_7 = 7,
            FT_BITS_6 = 6,
            FT_BITS_5 = 5
        }

        /// <summary>
        /// The non-zero values 256, 512 and 1024 each set a different single bit, so no two
        /// flow-control modes share a value.
        /// </summary>
        public enum FT_FLOW
        {
            FT_FLOW_NONE = 0,
            FT_FLOW_RTS_CTS = 256,
            FT_FLOW_DTR_DSR = 512,
            FT_FLOW_XON_XOFF = 1024
        }

        public enum FT_PARITY
        {
            FT_PARITY_NONE = 0,
            FT_PARITY_ODD = 1,
            FT_PARITY_EVEN = 2,
            FT_PARITY_MARK = 3,
            FT_PARITY_SPACE = 4
        }

        public enum FT_PURGE_
        {
            FT_PURGE_RX = 1,
            FT_PURGE_TX = 2
        }

        /// <summary>
        /// Only FT_OK has an explicit value; each later member is one more than the member before
        /// it, so FT_INVALID_BAUD_RATE is 7, FT_DEVICE_NOT_OPENED_FOR_ERASE is 8 and FT_OTHER_ERROR
        /// is 17. Inserting or reordering a member shifts the number of every member after it.
        /// </summary>
        public enum FT_STATUS
        {
            FT_OK = 0,
            FT_INVALID_HANDLE,
            FT_DEVICE_NOT_FOUND,
            FT_DEVICE_NOT_OPENED,
            FT_IO_ERROR,
            FT_INSUFFICIENT_RESOURCES,
            FT_INVALID_PARAMETER,
            FT_INVALID_BAUD_RATE,

            FT_DEVICE_NOT_OPENED_FOR_ERASE,
            FT_DEVICE_NOT_OPENED_FOR_WRITE,
            FT_FAILED_TO_WRITE_DEVICE,
            FT_EEPROM_READ_FAILED,
            FT_EEPROM_WRITE_FAILED,
            FT_EEPROM_ERASE_FAILED,
            FT_EEPROM_NOT_PRESENT,
            FT_EEPROM_NOT_PROGRAMMED,
            FT_INVALID_ARGS,
            FT_OTHER_ERROR
        }

        public enum FT_STOP
        {
            FT_STOP_BITS_1 = 0,
            FT_STOP_BITS_1_5 = 1,
            FT_STOP_BITS_2 = 2
        }

        /// <summary>
        /// Success is 0, and the failure codes count down from 0xff to 0xf2, so every code fits in
        /// one byte.
        /// </summary>
        public enum SNM_STATUS
        {
            SNM_OK = 0,     //返回成功
            SNM_WATCH_NOT_FOUND = 0xff,     //未发现手表
            SNM_DEVICE_COM_FAIL = 0xfe,         //设备通讯失败
            SNM_WATCH_NOT_READY = 0xfd,         //手表在链接中
            SNM_WATCH_CHECK_FAIL = 0xfc,        //验证用户失败
            SNM_WATCH_TIME_OVERFLOW = 0xfb,     //时间已不在用户录入时间内
            SNM_WATCH_TIME_FAIL = 0xfa,     //判断时间失败
            SNM_PRESCRIPTION_CHECK_FAIL = 0xf9,      //处方验证失败
            SNM_PRESCRIPTION_OVERFLOW = 0xf8,     //处方次数用完
            SNM_PRESCRIPTION_FAIL = 0xf7,     //处方判断失败
            SNM_EVENT_DOWNLOAD_ZIRO = 0xf6,   //没有数据被下载
            SNM_EVENT_DOWNLOAD_OVERFLOW = 0xf5,    //录入数据超限
            SNM_EVENT_DOWNLOAD_ERROR = 0xf4,  //录入数据失败
            SNM_EVENT_DELETE_FAIL = 0xf3,     //清空数据失败
            SNM_WATCH_USER_ERROR = 0xf2       //血糖仪与该COD设备不匹配
        }

        /// <summary>
        /// T must be an enum type, otherwise Enum.Parse throws. itemValue must be non-null and
        /// match a member name exactly, since case counts, or be a number. An unknown name, or a
        /// number that no member has, throws ArgumentException. A member with no Description
        /// attribute returns its own name.
        /// </summary>
        public static string ConvertEnumToString<T>(string itemValue)
        {
            // Enum.Parse also takes a decimal number. For example,
            // ConvertEnumToString<EventMessage>("1003") resolves to 进餐开始 and returns its
            // Description.
            object o = Enum.Parse(typeof(T), itemValue.ToString());

            string s = o.ToString();
            // Looks up the field named by the parsed value's text. This only finds a field when
            // that text is a single defined member name; any other value is refused.
            FieldInfo fi = o.GetType().GetField(s);
            if (fi == null) throw new ArgumentException("Requested value '" + itemValue + "' was not found.", "itemValue");
            Object[] attrs = fi.GetCustomAttributes(typeof(System.ComponentModel.DescriptionAttribute), false);
            // Members with no attribute come back under their own name.
            // ConvertEnumToString<FT_BAUD>("9600") parses to FT_BAUD_9600, finds no
            // DescriptionAttribute and returns "FT_BAUD_9600".
            if (attrs.Length == 0) return s;
            else
            {
                // Only the first attribute is read. Because the lookup passes inherit = false,
                // only attributes declared directly on the field are returned.
                DescriptionAttribute da = (DescriptionAttribute)attrs[0];
                return da.Description;
            }
        }
        #endregion

        #region 上位机命令格式
	public enum SystemMessage
	{
	    ST_OK             = 0,
	    ST_LinkError      = 1,
	    PT_HeadError      = 2,
	    PT_TailError      = 3,
	    PT_MLError        = 4,
        PT_DataError      = 5,
        PT_ServerIDError  = 6,
        PT_CheckError     = 7,
        ST_ReadError      = 8,
        ST_WriteError = 9
	}
    /// <summary>
    /// Each Description here repeats the member name, so ConvertEnumToString returns the same text
    /// as ToString does. Values are not in declaration order: the drink pair uses 1103/1104 next to
    /// the meal pair's 1003/1004, and 自定义 (1010) is listed last. No two members share a value.
    /// </summary>
    public enum EventMessage
	{
	    [Description("开始记录")]开始记录 = 0,

	    [Description("卧位开始")]卧位开始 = 1001,
	    [Description("卧位结束")]卧位结束 = 1002,
	    [Description("进餐开始")]进餐开始 = 1003,
	    [Description("进餐结束")]进餐结束 = 1004,
        [Description("喝水开始")]喝水开始 = 1103,
        [Description("喝水结束")]喝水结束 = 1104,
	    [Description("烧心")]烧心 = 1006,
	    [Description("吃药")]吃药 = 1009,

	    [Description("恶心")]恶心 = 1200,
	    [Description("嗳气")]嗳气 = 1300,
	    [Description("咽部不适")]咽部不适 = 1400,
	    [Description("咳嗽")]咳嗽 = 1500,
        [Description("反酸")]反酸 = 1600,
	    [Description("自定义")]自定义=1010
	};
    #endregion
    
    }

    /// <summary>反流的酸度类型</summary>
    public enum AcidType { Acidly = 1, WeakAcidly = 2, Alkalic = 3 }

    /// <summary>阻抗反流类型：液体、气体、混合</summary>
    public enum ImpedanceRefluxType { Liq_Reflux = 1, Gas_Reflux = 2, Liq_Gas_Reflux = 3 }

    /// <summary>下载时写入数据库的事件编号（开始记录之外与 EventMessage 相同）</summary>
    public enum PhEvent
    {
        /// <summary>
        /// Start is 0xFF (255) rather than 0. The other members are cast from EventMessage, so they
        /// always equal the matching EventMessage numbers, such as Sleep = 1001 and Cough = 1500.
        /// </summary>
        Start = 0xFF,
        Sleep = (int)ModuleEnums.EventMessage.卧位开始,
        Sleep_End = (int)ModuleEnums.EventMessage.卧位结束,
        Eat = (int)ModuleEnums.EventMessage.进餐开始,
        Eat_End = (int)ModuleEnums.EventMessage.进餐结束,
        Reflux = (int)ModuleEnums.EventMessage.烧心,
        Drug = (int)ModuleEnums.EventMessage.吃药,
        Self = (int)ModuleEnums.EventMessage.自定义,
        Cough = (int)ModuleEnums.EventMessage.咳嗽
    }
}

/*
 * Holds one user account as settable string properties. Each property has a DisplayName label that
 * a bound grid or property view shows as its heading.
 */
namespace Model
{
    /// <summary>
    /// No property is validated or required here, so a duplicate or empty UserName is not rejected
    /// by this class.
    /// </summary>
    public class UserEntity
    {
        /// <summary>
        /// id has no DisplayName and is the only property that a bound view would show under its
        /// raw name.
        /// </summary>
        public string id { get; set; }

        /// <summary>
        /// 用户名
        /// </summary>
        [System.ComponentModel.DisplayName("用户名")]
        public string UserName { get; set; }

        /// <summary>
        /// 密码
        /// </summary>
        [System.ComponentModel.DisplayName("密码")]
        public string PassWord { get; set; }

        /// <summary>
        /// 手机号
        /// </summary>
        [System.ComponentModel.DisplayName("手机号")]
        public string PhoneNumber { get; set; }

        /// <summary>
        /// 真实姓名
        /// </summary>
        [System.ComponentModel.DisplayName("姓名")]
        public string RealName { get; set; }

        /// <summary>
        /// 性别
        /// </summary>
        [System.ComponentModel.DisplayName("性别")]
        public string Gender { get; set; }

        /// <summary>
        /// 生日
        /// </summary>
        [System.ComponentModel.DisplayName("出生年月")]
        public string Birthday { get; set; }

        /// <summary>
        /// 备注
        /// </summary>
        [System.ComponentModel.DisplayName("备注")]
        public string Remark { get; set; }
    }
}

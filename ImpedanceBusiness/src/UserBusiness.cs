/*
 * Sets up and uses the userinfo and loginfo tables: each can be created when absent, users are
 * registered and checked for duplicates, logins are verified, and passwords are reset. The stored
 * password is never the raw text but CommonHelper.GetPassword applied to the user name and
 * password, each passed through GetSqlString. Login and reset rebuild that value from the userName
 * stored in the row, so the stored user name and this derivation must stay in step or existing
 * accounts stop matching. AddUser does no duplicate check of its own; ExistsUser is the separate
 * query for that.
 */
using System;
using System.Linq;
using EvtatroDataAccess;
using Model;
using System.Data;
using System.Data.OleDb;
namespace ImpedanceBusiness
{
    /// <summary>
    /// 用户工作类
    /// </summary>
    public class UserBusiness
    {
        /// <summary>
        /// 检查Impedance客户端数据库中是否存在user表
        /// </summary>
        public bool ExistsUserTable()
        {
            return SystemBusiness.ExistsTable("userinfo");
        }

        /// <summary>
        /// 创建User表格
        /// </summary>
        public bool CreateUserTable()
        {
            // passWord is bracketed so the column name is not read as a keyword, and the same
            // brackets appear in every later query.
            string strSql = @"CREATE TABLE userinfo(ID AUTOINCREMENT,userName TEXT(50),[passWord] TEXT(100),phoneNumber TEXT(50),realName TEXT(50),gender TEXT(10),birthday TEXT(10),remark TEXT(200),CONSTRAINT userinfo_PK PRIMARY KEY(ID));";
            int res = OleHelper.ExecuteCommand(strSql);
            // A DDL statement may report no affected rows, so the existence check also counts as
            // success.
            if (res > 0 || ExistsUserTable())//表示创建成功
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// 检查Impedance客户端数据库中是否存在log表
        /// </summary>
        public bool ExistsLogTable()
        {
            return SystemBusiness.ExistsTable("loginfo");
        }

        /// <summary>
        /// 创建Log表格
        /// </summary>
        public bool CreateLogTable()
        {
            string strSql = @"CREATE TABLE loginfo(ID AUTOINCREMENT,userID INT,dateLog DATETIME,remark TEXT(200),CONSTRAINT userinfo_PK PRIMARY KEY(ID));";
            int res = OleHelper.ExecuteCommand(strSql);
            if (res > 0 || ExistsLogTable())//表示创建成功
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// 检查当前需要注册的账户是否存在
        /// </summary>
        public int ExistsUser(string userName, string phoneNumber, out string errorMsg)
        {
            errorMsg = "";

            // Matches a row that has either the user name or the phone number, so one query covers
            // both collisions.
            string strSql = String.Format("select * from userinfo where userName='{0}' or phoneNumber='{1}'", SystemBusiness.EscapeSql(userName), SystemBusiness.EscapeSql(phoneNumber));
            DataTable dtResult = OleHelper.GetTable(strSql, "userinfo");
            if (dtResult != null && dtResult.Rows.Count > 0)
            {
                // Only the first row is inspected, and phone is tested first. If that row matches
                // on both, the result is 1. A row matching neither comparison exactly yields 0.
                if (dtResult.Rows[0]["phoneNumber"].ToString() == phoneNumber)
                {
                    errorMsg = "手机号已注册!";
                    return 1;
                }
                else if (dtResult.Rows[0]["userName"].ToString() == userName)
                {
                    errorMsg = "用户名已注册!";
                    return 2;
                }
            }
            return 0;
        }

        /// <summary>
        /// 添加可用用户记录
        /// </summary>
        public int AddUser(UserEntity user)
        {
            // The stored password is derived from the user name as well as the password, so the
            // same password under two names gives different stored values.
            string strSql = String.Format(@"insert into userinfo (userName,[passWord],phoneNumber,realName,gender,birthday,remark)values('{0}','{1}','{2}','{3}','{4}','{5}','{6}')",
                CommonHelper.GetSqlString(user.UserName),
                CommonHelper.GetPassword(CommonHelper.GetSqlString(user.UserName), CommonHelper.GetSqlString(user.PassWord)),
                CommonHelper.GetSqlString(user.PhoneNumber),
                CommonHelper.GetSqlString(user.RealName),
                CommonHelper.GetSqlString(user.Gender),
                CommonHelper.GetSqlString(user.Birthday),
                CommonHelper.GetSqlString(user.Remark)
                );
            // Returns the row count reported by ExecuteCommand.
            return OleHelper.ExecuteCommand(strSql);
        }

        /// <summary>
        ///用来根据输入的登录信息来对用户进行登录验证
        /// </summary>
        public bool LoginUser(string loginName, string password)
        {
            string username = "";
            string phoneNumber = "";
            bool encrypted = false;
            // Output values from the full overload are discarded, and only the verdict is
            // returned.
            return LoginUser(loginName, password, out username, out phoneNumber, out encrypted);
        }

        /// <summary>
        /// 获得用户登录的基本信息
        /// </summary>
        public bool LoginUser(string loginName, string password, out string userName, out string phoneNumber, out bool encrypted)
        {
            userName = "";
            phoneNumber = "";
            encrypted = false;

            // The login name is tried as both user name and phone number, so either one logs in.
            string strSql = "select userName,phoneNumber,[passWord] from userinfo where userName='" + SystemBusiness.EscapeSql(loginName) + "' or phoneNumber='" + SystemBusiness.EscapeSql(loginName) + "'";
            DataTable dtCheck = OleHelper.GetTable(strSql, "userinfo");
            if (dtCheck == null)
                return false;
            // Several rows can come back, for example one matched by name and another by phone, so
            // each is tried. The first row whose stored value matches wins.
            for (int i = 0; i < dtCheck.Rows.Count; i++)
            {
                // The hash uses the row's userName, not loginName, so a login by phone number
                // rebuilds the same value that AddUser stored.
                if (CommonHelper.GetPassword(CommonHelper.GetSqlString(dtCheck.Rows[i]["userName"].ToString()), CommonHelper.GetSqlString(password)) == dtCheck.Rows[i]["passWord"].ToString())
                {
                    userName = dtCheck.Rows[i]["userName"].ToString();
                    phoneNumber = dtCheck.Rows[i]["phoneNumber"].ToString();
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 更改用户的密码
        /// </summary>
        public bool ResetUserPassword(string phoneNumber, string password)
        {
            // If several rows share the phone number, only the first is updated.
            string strSql = "select id,userName from userinfo where phoneNumber='" + SystemBusiness.EscapeSql(phoneNumber) + "'";
            DataTable dtUser = OleHelper.GetTable(strSql, "userinfo");
            if (dtUser != null && dtUser.Rows.Count > 0)
            {
                string newPassword = CommonHelper.GetPassword(CommonHelper.GetSqlString(dtUser.Rows[0]["userName"].ToString()), CommonHelper.GetSqlString(password));
                strSql = "update userinfo set [passWord]='" + SystemBusiness.EscapeSql(newPassword) + "' where id=" + dtUser.Rows[0]["ID"].ToString();
                // False when no user has that phone number or when the update changes no rows.
                if (OleHelper.ExecuteCommand(strSql) > 0) return true;
            }
            return false;
        }

    }
}

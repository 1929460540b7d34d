using System.Data;

namespace Model
{
    /// <summary>
    /// Paged query result. Nothing here ties pageCount to recordCount and pageSize, so the code
    /// that fills it must set it, for example 45 records at 20 per page gives 3 pages. The members
    /// are virtual so a subclass can override them.
    /// </summary>
    public class Page
    {
        /// <summary>
        /// 每页显示数量
        /// </summary>
        public virtual int pageSize { get; set; }

        /// <summary>
        /// 当前页数
        /// </summary>
        public virtual int pageIndex { get; set; }

        /// <summary>
        /// 记录条数
        /// </summary>
        public virtual int recordCount { get; set; }

        /// <summary>
        /// 总页数
        /// </summary>
        public virtual int pageCount { get; set; }

        /// <summary>
        /// 数据
        /// </summary>
        public virtual DataTable data { get; set; }
    }
}

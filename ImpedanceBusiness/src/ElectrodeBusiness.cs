/*
 * Reads the ELECTRODE rows of one electrode type from the main database, passing the type as a ?
 * parameter.
 */
using System;
using System.Data;
using EvtatroDataAccess;

namespace ImpedanceBusiness
{
    /// <summary>
    /// 电极（导管）工作类
    /// </summary>
    public class ElectrodeBusiness
    {
        public DataTable GetElectrodeByType(string type)
        {
            return OleHelper.GetTable("select * from ELECTRODE where 电极类型 = ?", "ELECTRODE", type);
        }
    }
}

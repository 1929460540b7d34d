/*
 * Moves one pH/impedance study between its stored forms and the shared ModulePublic state, and
 * runs the first analysis steps on it. SolmenoRead_DataV14 and SolmenoWrite_DataV14 read and write
 * a versioned binary layout in which each section opens with a marker string. Read_Data3,
 * ReadSSI_DATA and the two text importers load other layouts, and SaveAs_SSIdata writes the SSI
 * binary one. InsertDataphmFile then stretches pH to the impedance rate and fills T_data, which
 * the time-formatting helpers index. CalRefluxIndex3 chains CalRefluxIndex_before, gap bridging
 * and CalRefluxIndex_Deal2 to find acid runs, and other helpers handle ini files, catheter
 * geometry, scales, device bytes and event checks.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Windows.Forms;
using System.IO;
using System.Diagnostics;
using System.Drawing;

using System.Security.Principal;
using Microsoft.VisualBasic;
using ImpedanceBusiness;
using System.Data;

namespace Impedance
{
    /// <summary>
    /// Static helpers for the pH/impedance study: reading and writing the recorder's binary data
    /// file and the SSI, text and Python import formats, building catheter geometry and channel
    /// scales, finding acid reflux runs and checking event markers. Almost all state lives in
    /// ModulePublic statics, so these methods act on one study at a time.
    /// </summary>
    public class ClsData
    {
        /// <summary>
        /// Used only by AnalyseDataRead and DiagnoseResultRead, which fetch stored rows keyed by
        /// ModulePublic.CurrentlyFileId.
        /// </summary>
        private StudyBusiness studyBusiness = new StudyBusiness();

        /// <summary>
        /// Static, so it holds the summary from the most recent successful CalRefluxIndex3 call
        /// across every ClsData instance. That method sets it only as its last step, so a failed
        /// run leaves the earlier text in place.
        /// </summary>
        public static string sAnalysisResult = "";

        /// <summary>
        /// Each part is padded to at least two digits, so (9, 5, 3) gives "09:05:03". A value of
        /// 100 or more keeps all its digits, and a negative value keeps its sign, so -5 becomes
        /// "-05".
        /// </summary>
        public string ConvertFormatTime(int h,int m,int s)
        {
            string format_time = "";
            format_time = h.ToString("00");
            format_time += ":" + m.ToString("00");
            format_time += ":" + s.ToString("00");
            return format_time;
        }

        /// <summary>
        /// Writes the current study in the "Data V1.0.7" layout. The field order must match
        /// SolmenoRead_DataV14 exactly, because each section starts with a marker string that the
        /// reader checks. "SaveAs" writes to the caller's stream and keeps one pH sample per
        /// impedance period. Any other save type needs a file name and writes under phfiles in the
        /// startup folder. Returns false on an empty name or on any exception, and the writer is
        /// always closed in the finally block.
        /// </summary>
        public bool SolmenoWrite_DataV14(string Option_time,string file_name, string szSaveType,System.IO.Stream myStream)
        {
            System.IO.BinaryWriter w;
            int i = 0;
            int j = 0; 
            // In SaveAs mode the writer wraps the caller's stream. The finally block closes the
            // writer, and BinaryWriter.Close also closes the stream beneath it, so the caller
            // cannot reuse that stream after this call returns.
            if (szSaveType == "SaveAs")
            {
                w = new System.IO.BinaryWriter(myStream);
            }else
            {
                // The empty-name check applies only to the file branch. SaveAs ignores file_name
                // entirely.
                if (string.IsNullOrWhiteSpace(file_name))
                {
                    CommonHelper.ShowMessage("文件名为空，非法操作", "信息提示");
                    return false;
                }

                // Create truncates an existing file, so no old trailing bytes stay after the
                // "Finished End" marker.
                w = new System.IO.BinaryWriter(System.IO.File.Open(System.Windows.Forms.Application.StartupPath + "\\phfiles\\" + file_name, System.IO.FileMode.Create));
            }
            
            try
            {
                string s = "";
                s = "SolmeNo Inc";//公司信息
                // BinaryWriter.Write(string) puts a 7-bit encoded length before the UTF-8 bytes,
                // which is the form ReadString expects. The reader compares this first string
                // exactly, and any other value makes the load fail at once.
                w.Write(s); 

                // The reader copies this string straight back into ModulePublic.mainVersion, so a
                // save followed by a load keeps it unchanged.
                s = ModulePublic.mainVersion;                       //主版本号 与主线程同步
                w.Write(s);

                // The version strings are compared ordinally with CompareTo. This works only while
                // every part stays a single digit, so "Data V1.0.10" would sort before "Data
                // V1.0.7".
                string data_version = "Data V1.0.7";              //写入数据版本

                w.Write(data_version);
                // Always true while data_version is fixed at V1.0.7. The reader relies on the same
                // test to know whether these two strings are present.
                if (data_version.CompareTo("Data V1.0.6") >= 0)
                {
                    s = ModulePublic.subVersion;  //子版本号
                    w.Write(s);

                    // The version comes from the running assembly, so the file records the program
                    // that saved it, not the one that captured the data.
                    string fileVersion = "V" + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
                    w.Write(fileVersion);  //软件版本 形式为V1.2.3.4
                }

                // The reader reads this value back with ReadInt32 before it checks the patient
                // marker.
                w.Write(ModulePublic.file_type);  //文件类型 普通文件0 脱敏文件1

                s = "Patient Information";           //患者信息
                w.Write(s);
                // The patient fields must keep exactly this order. The reader has no field names
                // to go by, only positions, and reads the first six fields for every version.
                w.Write(ModulePublic.current_patient.ID);                       //身份证号
                w.Write(ModulePublic.current_patient.PatientName);              //病人姓名
                w.Write(ModulePublic.current_patient.Gender);                   //性别
                w.Write(ModulePublic.current_patient.Age);                      //年龄
                w.Write(ModulePublic.current_patient.p_Birthday);               //生日
                w.Write(ModulePublic.current_patient.p_symptom);                //病人状态
                // Null optional fields are written as empty strings because
                // BinaryWriter.Write(string) throws on null. Files before V1.0.4 lack this group,
                // and the reader skips it for them.
                w.Write((ModulePublic.current_patient.p_Address == null) ? "" : ModulePublic.current_patient.p_Address);             //病人住址
                w.Write((ModulePublic.current_patient.p_movePhone == null) ? "" : ModulePublic.current_patient.p_movePhone);          //暂无
                w.Write((ModulePublic.current_patient.p_high == null) ? "" : ModulePublic.current_patient.p_high);                   //身高
                w.Write((ModulePublic.current_patient.p_Bar == null) ? "" : ModulePublic.current_patient.p_Bar);                     //体重
                w.Write((ModulePublic.current_patient.p_Mariage == null) ? "" : ModulePublic.current_patient.p_Mariage);             //婚姻状态
                w.Write((ModulePublic.current_patient.p_ClinicalDiagnosis == null) ? "" : ModulePublic.current_patient.p_ClinicalDiagnosis);        //临床诊断
                w.Write((ModulePublic.current_patient.p_AdmissionNumber == null) ? "" : ModulePublic.current_patient.p_AdmissionNumber);     //住院号
                w.Write((ModulePublic.current_patient.DateOfInspection == null) ? "" : ModulePublic.current_patient.DateOfInspection);    //检测时间
                w.Write((ModulePublic.current_patient.RegistrateDate == null) ? "" : ModulePublic.current_patient.RegistrateDate);     //创建时间
                w.Write((ModulePublic.current_patient.p_remark == null) ? "" : ModulePublic.current_patient.p_remark);                  //备注
                // Option_time closes the patient block for every version. The reader stores it in
                // ModulePublic.CurrentlyFileOptionTime.
                w.Write(Option_time);                                           //报告编号 文件自编号

                s = "Catheter Information";          //导管信息
                w.Write(s);
                // The catheter block is written as the type string, then the pH count and
                // positions, then the impedance counts, ring positions, channel midpoints and pair
                // codes. SolmenoRead_DataV14 reads these back in the same order.
                ModulePublic.PICatheter catheter_mari = ModulePublic.MedPICatheter;
                w.Write(catheter_mari.sCatheterType); //导管型号
                // Only the two named catheter types count as non-remote pH. biaochi uses this flag
                // to pick which pH scale gets the second colour.
                ModulePublic.bPHRemote = !catheter_mari.sCatheterType.Contains("MS-p2-I8-01") && !catheter_mari.sCatheterType.Contains("MS-p2-I7-02");
                // PPot is written as floats, PNumber of them. The reader checks that this count
                // fits in the remaining bytes, at 4 bytes each.
                w.Write(catheter_mari.PNumber);   //提供ph数据的通道数量 0或者1
                // A count of 0 writes no positions. The reader then leaves PPot and pH_data
                // untouched, because ClearDataBuffer has already set pH_data to null.
                if (catheter_mari.PNumber > 0)
                {
                    i = 0;
                    while (i <= catheter_mari.PNumber - 1)
                    {
                        w.Write(catheter_mari.PPot[i]);               //提供ph数据的电极水平坐标
                        i += 1;
                    }
                }
                // INumber is the number of impedance channels and IPotNumber the number of rings.
                // Each gets its own float array, and ZDirect and IChanCode both have INumber
                // entries.
                w.Write(catheter_mari.INumber);                  //提供阻抗数据的通道数量 1,3或6
                w.Write(catheter_mari.IPotNumber);                        //阻抗提供电极数量
                if (ModulePublic.MedPICatheter.IPotNumber > 0)   //阻抗提供电激坐标
                {
                    i = 0;
                    while (i <= catheter_mari.IPotNumber - 1)
                    {
                        w.Write(catheter_mari.ZPot[i]);
                        i += 1;
                    }
                }
                if (catheter_mari.INumber > 0)  //各个阻抗通道数据点中点坐标	
                {
                    i = 0;
                    while (i <= catheter_mari.INumber - 1)
                    {
                        w.Write(catheter_mari.ZDirect[i]);
                        i += 1;
                    }
                }
                if (catheter_mari.INumber > 0) //各个阻抗通道数据通道对应的电极对码
                {
                    i = 0;
                    while (i <= catheter_mari.INumber - 1)
                    {
                        w.Write(catheter_mari.IChanCode[i]);
                        i += 1;
                    }
                }

                // This section holds two Int32 rates, pH first and impedance second. The reader
                // reads them in that order and, once the end marker checks out, overwrites
                // Impedance_fz with 50.
                s = "Data Information";       //写数据头
                w.Write(s);
                j = ModulePublic.pH_fz;   //记录ph数据频率
                w.Write(j);
                j = ModulePublic.Impedance_fz;  //记录阻抗数据频率
                w.Write(j);

                s = "Impedance Data Information";      //阻抗数据
                w.Write(s);
                // The reader takes this count with ReadInt64, and then expects INumber blocks of
                // that many 4-byte floats.
                w.Write(ModulePublic.Impedance_data_length);   //阻抗数据的长度
                if (ModulePublic.Impedance_data_length > 0)
                {
                    // For "download" the channels are written from the last one to the first. Any
                    // other save type writes them in index order. The reader decides the order
                    // from the data version, not from how the file was saved.
                    if (szSaveType == "download") //如果是下载ph文件则存储值在阻抗金属环倒序存储
                    {
                        //从12往1环存储阻抗数据,通道1就是环12,6+5/5+4/...
                        i = ModulePublic.MedPICatheter.INumber - 1;
                        // Counting down from INumber-1 puts the highest-index channel's samples
                        // first in the file.
                        while (i >= 0)
                        {
                            j = 0;
                            while (j <= ModulePublic.Impedance_data_length - 1)
                            {
                                // Impedance values are written as raw floats. The reader
                                // multiplies them by fImpendanceCorrectionValue/100 and truncates
                                // to int, so a save/load round trip is lossless only when that
                                // factor is 100.
                                float fValue = (float)ModulePublic.Impedance_data[i][j];
                                w.Write(fValue);
                                j += 1;
                            }
                            i -= 1;
                        }
                    }else
                    {
                        // Channel 0 is written first, and each channel's samples stay together in
                        // one block, which is the order the reader uses for files from V1.0.2 on.
                        i = 0;
                        while (i <= catheter_mari.INumber - 1)
                        {
                            j = 0;
                            while (j <= ModulePublic.Impedance_data_length - 1)
                            {
                                float fValue = ModulePublic.Impedance_data[i][j];
                                w.Write(fValue);
                                j += 1;
                            }
                            i += 1;
                        }
                    }
                   
                }

                s = "pH Data Information";     //ph数据
                w.Write(s);
                // avg_Hz is set to 1 in both branches below, so every loop that steps by it visits
                // each record in turn.
                int avg_Hz = 0;
                long pH_length = 0;
                //如果是转存成SS文件，数据长度以压缩后的阻抗数据长度为准
                if (szSaveType == "SaveAs")
                {
                    // In SaveAs mode pH is decimated to one sample per Impedance_fz input samples.
                    // For example, 180000 samples at Impedance_fz 50 give 3600 records. The length
                    // written here must match the number of samples the loop below writes.
                    pH_length = (long)System.Math.Floor((double)ModulePublic.pH_data[0].Length / (double)ModulePublic.Impedance_fz);
                    avg_Hz = 1; 
                }else
                {
                    pH_length = ModulePublic.pH_data_length;
                    avg_Hz = 1;
                }
                // pH_length is a long, so it takes 8 bytes, which matches the reader's ReadInt64.
                // The temperature, current and invalid sections below each hold this many entries.
                w.Write(pH_length);  //记录pH数据长度
                // This test uses pH_data_length, but the loops use pH_length. In SaveAs mode those
                // two values differ.
                if (ModulePublic.pH_data_length > 0)
                {
                    if (szSaveType == "SaveAs")
                    {
                        i = 0;
                        while (i <= catheter_mari.PNumber - 1)
                        {
                            j = 0;
                            while (j <= pH_length - 1)
                            {
                                // This guard skips the write when the source index runs past the
                                // data. If it ever fired, the record count would no longer match
                                // the pH_length already written.
                                if (j * ModulePublic.Impedance_fz < ModulePublic.pH_data[0].Length)
                                {
                                    //电压
                                    float voltage = (float)ModulePublic.pH_voltage[i][j * ModulePublic.Impedance_fz];
                                    // Each record is a voltage followed by a pH value, both
                                    // floats. Readers from V1.0.5 on expect the voltage first.
                                    w.Write(voltage);
                                    //pH值
                                    w.Write((float)ModulePublic.pH_data[i][j * ModulePublic.Impedance_fz]);
                                }
                                j += avg_Hz;
                            }
                            i += 1;
                        }
                    }else
                    {
                        // Outside SaveAs every stored record is written, voltage then pH, one
                        // channel after another.
                        i = 0;
                        while (i <= catheter_mari.PNumber - 1)
                        {
                            j = 0;
                            while (j <= pH_length - 1)
                            {
                                //电压
                                float voltage = (float)ModulePublic.pH_voltage[i][j];
                                w.Write(voltage);
                                //pH数据
                                w.Write((float)ModulePublic.pH_data[i][j]);
                                j += avg_Hz;
                            }
                            i += 1;
                        }
                    }
                    j = 0;
                    while (j <= pH_length - 1)
                    {
                        // One timestamp per pH record, written as an Int64, after all channels.
                        // Temperature, current and invalid-flag sections below also use pH_length
                        // entries each.
                        w.Write(ModulePublic.data_time[j]);
                        j += avg_Hz;
                    }
                }
                // The optional sections are written in the order temperature, current, invalid,
                // and each only when its array is non-null. The reader checks them in the same
                // order, using the marker string to tell which ones are present.
                if ((ModulePublic.temperatureData != null))
                {
                    s = "Temperature Data Information";
                    w.Write(s);
                    //写温度数据
                    for (int m = 0;m < pH_length;m++)
                    {
                        // Each temperature is written as a 4-byte float. The reader allocates
                        // pH_data_length entries for this section and reads that many.
                        w.Write((float)ModulePublic.temperatureData[m]);
                    }
                }

                //写电流数据
                if (ModulePublic.CurrentA != null)
                {
                    s = "Current Data Information";
                    w.Write(s);
                    for (int m = 0; m < pH_length; m++)
                    {
                        // The reader reads pH_data_length Int32 values for this section, and only
                        // for files from V1.0.5 on.
                        w.Write(ModulePublic.CurrentA[m]);
                    }
                }

                //写伪迹数据
                if (ModulePublic.Invalid_data != null)
                {
                    s = "Invalid Data State Information";
                    w.Write(s);
                    for (int m = 0; m < pH_length; m++)
                    {
                        // The reader reads pH_data_length one-byte booleans here, and only for
                        // files from V1.0.6 on.
                        w.Write(ModulePublic.Invalid_data[m]);
                    }
                }

                //以下保存电标记事件和分析处理过程
                s = "Event Operation Information";  //记录电标记事件操作标识
                w.Write(s);
                // Event_array_length is recomputed from the array before writing, so a stale count
                // cannot desynchronise the file.
                ModulePublic.Event_array_length = ModulePublic.Event_array == null ? 0 : ModulePublic.Event_array.Length;
                w.Write(ModulePublic.Event_array_length);  //写入电标记事件数量
                // With a count of 0 no records follow, and the reader leaves Event_array null, as
                // ClearDataBuffer set it.
                if (ModulePublic.Event_array_length > 0)
                {
                    i = 0;
                    while (i <= ModulePublic.Event_array_length - 1)
                    {
                        ModulePublic.EventArray eventArray_mari = ModulePublic.Event_array[i];
                        w.Write(eventArray_mari.index);                  //事件在数组中的具体位置
                        w.Write(eventArray_mari.event_id);               //事件类型
                        w.Write(eventArray_mari.sEventName);             //事件名称
                        w.Write(eventArray_mari.sDaytime);             //事件时间
                        w.Write(eventArray_mari.iday);                   //事件多天
                        // Every event record is Int64 index, Int32 id, two strings, an Int32 day,
                        // and then the bflag boolean from V1.0.3 on.
                        if (data_version.CompareTo("Data V1.0.3") >= 0)
                        {
                            w.Write(eventArray_mari.bflag);
                        }
                        i += 1;
                    }
                }

                // The reader checks for this marker before it reads the analysis block. If the
                // marker differs, that block is skipped.
                s = "Analyzed";
                w.Write(s);

                //写分析和结果处理的变量
                if (data_version.CompareTo("Data V1.0.4") >= 0)//"公司信息" 中数据版本号
                {
                    // bCalBaseLine is a single boolean byte that opens the analysis block, ahead
                    // of the four named reflux lists.
                    w.Write(ModulePublic.bCalBaseLine);

                    // The reader takes each sub-section name with ReadString but does not compare
                    // its text, so only the name's position in the stream matters.
                    s = "ImpedanceReflux Data";
                    w.Write(s);
                    int iReflux_length = 0;
                    // Each null slot is written as a zero count, so the number of slots in the
                    // file stays at six even when some channels have no results.
                    if (ModulePublic.m_ImpedanceReflux != null)
                    {
                        // Always six reflux channel slots. The reader loops over exactly six
                        // count-prefixed lists, whatever INumber is.
                        for (int m = 0; m < 6; m++)
                        {
                            iReflux_length = ModulePublic.m_ImpedanceReflux[m] == null ? 0 : ModulePublic.m_ImpedanceReflux[m].Length;
                            w.Write(iReflux_length);
                            for (int n = 0; n < iReflux_length; n++)
                            {
                                // Every reflux record is 47 bytes: one Int64, three Int32, a
                                // boolean, a float, three Int32, three floats and two booleans.
                                // The reader uses 47 in its EnsureAvailable checks, so adding a
                                // field means changing both sides.
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].istart);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].ilength);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n]._area);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].bflag);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].fBaselineValue);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].iRefluxType);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].iAcidType);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].iFoodClearTime);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].iMaxPH);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].iMinPH);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].iAvePH);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].bManualAnalysed);
                                w.Write(ModulePublic.m_ImpedanceReflux[m][n].bShow);
                            }
                        }
                    }else
                    {
                        // When there are no reflux results, six zero counts are written so the
                        // reader still finds six empty lists.
                        w.Write(0);
                        w.Write(0);
                        w.Write(0);
                        w.Write(0);
                        w.Write(0);
                        w.Write(0);
                    }        

                    // Same six count-prefixed slots and the same 47-byte records as the reflux
                    // section above.
                    s = "ImpedanceRefluxResult Data";
                    w.Write(s);

                    int iRefluxResult_length = 0;
                    if (ModulePublic.m_ImpedanceRefluxResult != null)
                    {
                        for (int m = 0; m < 6; m++)
                        {
                            iRefluxResult_length = ModulePublic.m_ImpedanceRefluxResult[m] == null ? 0 : ModulePublic.m_ImpedanceRefluxResult[m].Length;
                            w.Write(iRefluxResult_length);
                            for (int n = 0; n < iRefluxResult_length; n++)
                            {
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].istart);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].ilength);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n]._area);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].bflag);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].fBaselineValue);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].iRefluxType);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].iAcidType);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].iFoodClearTime);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].iMaxPH);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].iMinPH);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].iAvePH);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].bManualAnalysed);
                                w.Write(ModulePublic.m_ImpedanceRefluxResult[m][n].bShow);
                            }
                        }
                    }else
                    {
                        w.Write(0);
                        w.Write(0);
                        w.Write(0);
                        w.Write(0);
                        w.Write(0);
                        w.Write(0);
                    }

                    s = "SumImpedanceReflux Data";
                    w.Write(s);

                    int iSumImpedance_length = 0;
                    // Unlike the two sections above, this one is a single count-prefixed list and
                    // not six slots.
                    if (ModulePublic.sumImpedanceReflux != null)
                    {
                        iSumImpedance_length = ModulePublic.sumImpedanceReflux.Length;
                        w.Write(iSumImpedance_length);
                        for (int m = 0; m < iSumImpedance_length; m++)
                        {
                            w.Write(ModulePublic.sumImpedanceReflux[m].istart);
                            w.Write(ModulePublic.sumImpedanceReflux[m].ilength);
                            w.Write(ModulePublic.sumImpedanceReflux[m]._area);
                            w.Write(ModulePublic.sumImpedanceReflux[m].bflag);
                            w.Write(ModulePublic.sumImpedanceReflux[m].fBaselineValue);
                            w.Write(ModulePublic.sumImpedanceReflux[m].iRefluxType);
                            w.Write(ModulePublic.sumImpedanceReflux[m].iAcidType);
                            w.Write(ModulePublic.sumImpedanceReflux[m].iFoodClearTime);
                            w.Write(ModulePublic.sumImpedanceReflux[m].iMaxPH);
                            w.Write(ModulePublic.sumImpedanceReflux[m].iMinPH);
                            w.Write(ModulePublic.sumImpedanceReflux[m].iAvePH);
                            w.Write(ModulePublic.sumImpedanceReflux[m].bManualAnalysed);
                            w.Write(ModulePublic.sumImpedanceReflux[m].bShow);
                        }
                    }else
                    {
                        w.Write(0);
                    }


                    // A single count-prefixed list with the same 47-byte record layout. The reader
                    // checks its count against 47 bytes per record.
                    s = "AciRefluxImpedance Data";
                    w.Write(s);

                    int iSumAciRefluxImpedance_length = 0;
                    if (ModulePublic.AciRefluxImpedance != null)
                    {
                        iSumAciRefluxImpedance_length = ModulePublic.AciRefluxImpedance.Length;
                        w.Write(iSumAciRefluxImpedance_length);
                        for (int m = 0; m < iSumAciRefluxImpedance_length; m++)
                        {
                            w.Write(ModulePublic.AciRefluxImpedance[m].istart);
                            w.Write(ModulePublic.AciRefluxImpedance[m].ilength);
                            w.Write(ModulePublic.AciRefluxImpedance[m]._area);
                            w.Write(ModulePublic.AciRefluxImpedance[m].bflag);
                            w.Write(ModulePublic.AciRefluxImpedance[m].fBaselineValue);
                            w.Write(ModulePublic.AciRefluxImpedance[m].iRefluxType);
                            w.Write(ModulePublic.AciRefluxImpedance[m].iAcidType);
                            w.Write(ModulePublic.AciRefluxImpedance[m].iFoodClearTime);
                            w.Write(ModulePublic.AciRefluxImpedance[m].iMaxPH);
                            w.Write(ModulePublic.AciRefluxImpedance[m].iMinPH);
                            w.Write(ModulePublic.AciRefluxImpedance[m].iAvePH);
                            w.Write(ModulePublic.AciRefluxImpedance[m].bManualAnalysed);
                            w.Write(ModulePublic.AciRefluxImpedance[m].bShow);
                        }
                    }else
                    {
                        w.Write(0);
                    }     
                }

                // Catheter depth is two Int32 values, stored only from V1.0.7 on. Older files read
                // back as 0 and 0.
                if (data_version.CompareTo("Data V1.0.7") >= 0)
                {
                    // ImportCatheterDeep needs at least two entries here, or indexing throws and
                    // the save returns false.
                    w.Write(ModulePublic.ImportCatheterDeep[0]);
                    w.Write(ModulePublic.ImportCatheterDeep[1]);
                }

                //Final Flg
                s = "Finished End";  //写入结束标记
                // The reader requires this exact string as the last item. Anything else after the
                // depth values fails the load.
                w.Write(s);
                // The return inside the try still runs the finally block, so the writer is closed
                // before the caller sees true.
                return true;
            }
            catch (Exception ex)
            {
                // Any exception while writing ends here and returns false. The finally block still
                // closes the writer.
                CommonHelper.ShowMessage(ex.StackTrace.ToString()+Environment.NewLine+ex.Message.ToString(), "信息提示");
                return false;
            }
            finally
            {
                w.Close();
            } 
        }

        /// <summary>
        /// 获取文件属性是否为只读属性
        /// </summary>
        /// <param name="file_name"></param>
        /// <returns></returns>
        public bool GetFileOnlyRead(string file_name)
        {
            // The bitwise AND isolates the ReadOnly flag from the file's other attributes.
            // FileInfo.Attributes throws for a path that does not exist, which is why
            // SolmenoRead_DataV14 checks existence first.
            System.IO.FileInfo myFile = new System.IO.FileInfo(file_name);
            if ((myFile.Attributes & System.IO.FileAttributes.ReadOnly) == System.IO.FileAttributes.ReadOnly)
            {
                return true;
            }else
            {
                return false;
            }
        }

        /// <summary>
        /// Throws when count items of itemSize bytes cannot fit in what is left of the stream. This
        /// stops a corrupt length from allocating huge arrays. Zero or negative counts, or a zero
        /// size, pass without a check. For example, 10 items of 47 bytes with 400 bytes left
        /// throws, because 10 &gt; 400/47 = 8.
        /// </summary>
        private static void EnsureAvailable(System.IO.Stream stream, long count, long itemSize)
        {
            // Dividing the remaining bytes by itemSize, instead of multiplying count by itemSize,
            // keeps the check itself from overflowing a long on a huge corrupt count.
            if (count > 0 && itemSize > 0 && count > (stream.Length - stream.Position) / itemSize)
            {
                throw new System.IO.InvalidDataException("数据长度超出文件大小");
            }
        }

        /// <summary>
        /// Loads a file written by SolmenoRead/Write into the ModulePublic globals and clears
        /// earlier buffers first. Returns false when the file is missing or read-only, when a
        /// marker is wrong, or when any exception occurs. Older data versions skip the fields they
        /// lack, and every version check must stay in step with the writer.
        /// </summary>
        public bool SolmenoRead_DataV14(string file_name)
        {
            // data_version starts empty and is set from the third string in the file. Every later
            // CompareTo check depends on it.
            string data_version = "";
            System.IO.Stream myStream;
            System.IO.BinaryReader r =null;
            bool flg = false;
            if (!System.IO.File.Exists(file_name))
            {
                CommonHelper.ShowMessage("该文件不存在", "信息提示");  
                return false;
            }

            // Read-only files are refused before ClearDataBuffer runs, so a refused file leaves
            // the loaded study untouched.
            if (GetFileOnlyRead(file_name))
            {
                CommonHelper.ShowMessage("该文件为只读属性，不允许打开，请去掉文件只读属性", "信息提示");
                return false;
            }

            //清空之前占用的缓存
            ClearDataBuffer();

            // FileMode.Open without an access argument opens the file for reading and writing,
            // which is why read-only files are turned away above. By this point the buffers are
            // cleared, so a failure from here on leaves the study empty or only partly loaded.
            myStream = new System.IO.FileStream(file_name, System.IO.FileMode.Open);
            if (myStream != null)
            {
                r = new System.IO.BinaryReader(myStream);
                flg = true;
            }
            try
            {
                int i;
                int j;
                // Every marker check below compares exactly and returns false on a mismatch. The
                // finally block closes the reader on every path.
                string s = r.ReadString();//公司信息
                if(s!="SolmeNo Inc")
                {
                    CommonHelper.ShowMessage("读取公司信息错误", "信息提示");  
                    return false;
                }

                // szDataVersion takes the first header string. DataTime_ConverToStringSSI and
                // GetStartTime compare it to decide between T_data and data_time timing.
                ModulePublic.szDataVersion = s;
                ModulePublic.mainVersion = r.ReadString();
                data_version = r.ReadString();
                // Contains checks only that the prefix text is present. The later CompareTo checks
                // rely on the rest of the string.
                if(!data_version.Contains("Data V"))
                {
                    CommonHelper.ShowMessage("读取数据版本号出错", "信息提示");
                    return false;
                }
                ModulePublic.dataVersion = data_version;
                // Only V1.0.6 and later carry these two strings. Older files leave subVersion and
                // fileSoftVersion as they were.
                if (data_version.CompareTo("Data V1.0.6") >= 0)  //带有子版本和软件版本
                {
                    ModulePublic.subVersion = r.ReadString();
                    ModulePublic.fileSoftVersion = r.ReadString();
                }

                // Every version stores file_type as an Int32 directly after the version strings.
                ModulePublic.file_type = r.ReadInt32();     //读取文本类型

                s = r.ReadString();
                if (s != "Patient Information")
                {
                    CommonHelper.ShowMessage("读取患者信息标记位出错", "信息提示");
                    return false;
                }
                // Chained assignments copy each value into both current_patient and the standalone
                // ModulePublic fields that other screens read.
                ModulePublic.current_patient.ID = ModulePublic.PatientID = ModulePublic.p_PatientID = r.ReadString();                      //读取身份证号
                ModulePublic.current_patient.PatientName =  ModulePublic.PatientName = r.ReadString();             //病人姓名
                ModulePublic.current_patient.Gender = ModulePublic.Gender = r.ReadString();                                   //性别
                ModulePublic.current_patient.Age = r.ReadInt32();   ModulePublic.age= ModulePublic.current_patient.Age.ToString();                   //年龄
                ModulePublic.current_patient.p_Birthday = ModulePublic.birthday = r.ReadString();                                   //生日
                ModulePublic.current_patient.p_symptom =ModulePublic.MainStatus= r.ReadString();                                        //病人状态
                // Files before V1.0.4 end the patient block after the symptom string. The other
                // patient fields keep whatever values they held, because ClearDataBuffer does not
                // touch them.
                if (data_version.CompareTo("Data V1.0.4") >= 0)//公司信息中数据版本号
                {
                    ModulePublic.current_patient.p_Address = ModulePublic.p_Address = r.ReadString();                                   //病人住址
                    ModulePublic.current_patient.p_movePhone = ModulePublic.p_movePhone = r.ReadString(); //病人身体状况，原为电话，改为病人身体状况
                    ModulePublic.current_patient.p_high = ModulePublic.p_high = r.ReadString();                                          //身高
                    ModulePublic.current_patient.p_Bar = ModulePublic.p_bar = r.ReadString();                                            //体重
                    ModulePublic.current_patient.p_Mariage = ModulePublic.p_mariage = r.ReadString();                                    //婚姻状态
                    ModulePublic.current_patient.p_ClinicalDiagnosis = r.ReadString();                                                   //临床诊断 
                    ModulePublic.current_patient.p_AdmissionNumber = ModulePublic.p_AdmissionNumber = r.ReadString();                    //住院号
                    ModulePublic.current_patient.DateOfInspection = ModulePublic.DateOfExamination = r.ReadString();                //检查日期
                    ModulePublic.current_patient.RegistrateDate = ModulePublic.RegistrateDate = r.ReadString();         //创建日期 
                    ModulePublic.current_patient.p_remark = ModulePublic.PatientRemark = r.ReadString();   
                }
                // Read for every version. It is the last item before the catheter marker.
                ModulePublic.CurrentlyFileOptionTime = r.ReadString();
                
                s = r.ReadString();
                if (s != "Catheter Information")
                {
                    CommonHelper.ShowMessage("读取导管信息标记位出错", "信息提示");
                    return false;
                }

                // Only V1.0.1 and later carry a catheter type string.
                if (data_version.CompareTo("Data V1.0.1") >= 0)     //带有对码
                {
                    ModulePublic.MedPICatheter.sCatheterType = r.ReadString();                               //电极类型,生产的时候名称就带有对码，可以通过匹配方式查到对码型号
                    // The catheter name is cut to three characters after its last '-'. For
                    // example, "MS-p2-I8-01XYZ" becomes "MS-p2-I8-01". A name whose last '-' sits
                    // fewer than three characters from the end makes Substring throw, and the
                    // outer catch turns that into a failed read.
                    int index = ModulePublic.MedPICatheter.sCatheterType.LastIndexOf("-");
                    if(index>=0)
                    {
                        //去掉对码信息，SSI生成的Data有对码
                        ModulePublic.MedPICatheter.sCatheterType = ModulePublic.MedPICatheter.sCatheterType.Substring(0,index+3);
                    }
                }
                else
                {
                    // A blank type makes both Contains tests below false, so bPHRemote becomes
                    // true for these old files.
                    ModulePublic.MedPICatheter.sCatheterType = "";
                }

                // The same rule as in the writer. It is set here so that a later biaochi call
                // colours the scales for the catheter just loaded.
                ModulePublic.bPHRemote = !ModulePublic.MedPICatheter.sCatheterType.Contains("MS-p2-I8-01") && !ModulePublic.MedPICatheter.sCatheterType.Contains("MS-p2-I7-02");

                // add_value is always 0 here, so coordinates are read without an offset.
                int add_value = 0;

                // pH_channel_number mirrors PNumber so that the scale and drawing code, which read
                // the channel counts, match the file.
                ModulePublic.MedPICatheter.PNumber = r.ReadInt32();                        //提供ph数据的通道数量 0或者1;
                ModulePublic.pH_channel_number = ModulePublic.MedPICatheter.PNumber;
                // Each pH position is a 4-byte float, so the count must fit in the bytes left
                // before any array is sized from it.
                EnsureAvailable(myStream, ModulePublic.MedPICatheter.PNumber, 4);
                if (ModulePublic.MedPICatheter.PNumber > 0)
                {
                    // pH_data is created here with PNumber rows. The pH section later fills each
                    // row, and that section assumes this allocation took place.
                    ModulePublic.pH_data = new float[ModulePublic.MedPICatheter.PNumber][];
                    // Array.Resize makes PPot exactly PNumber long, dropping or adding entries as
                    // needed.
                    System.Array.Resize(ref ModulePublic.MedPICatheter.PPot, ModulePublic.MedPICatheter.PNumber);
                    i = 0;
                    while (i <= ModulePublic.MedPICatheter.PNumber - 1)
                    {
                        ModulePublic.MedPICatheter.PPot[i] = r.ReadSingle() + add_value; //提供ph数据的电极水平坐标
                        i += 1;
                    }
                }

                // INumber is read before IPotNumber, the same order the writer uses.
                ModulePublic.MedPICatheter.INumber = r.ReadInt32();                        //阻抗通道数量
                ModulePublic.Impedance_channel_number = ModulePublic.MedPICatheter.INumber;
                ModulePublic.MedPICatheter.IPotNumber = r.ReadInt32();                     //阻抗电极数量
                // Both counts are checked against 4 bytes per entry before any loop reads from the
                // stream.
                EnsureAvailable(myStream, ModulePublic.MedPICatheter.IPotNumber, 4);
                EnsureAvailable(myStream, ModulePublic.MedPICatheter.INumber, 4);
                if (ModulePublic.MedPICatheter.IPotNumber > 0)
                {
                    // ZPot and ZDirect are only grown, never shrunk. An earlier catheter with more
                    // rings leaves extra trailing entries beyond IPotNumber.
                    if (ModulePublic.MedPICatheter.ZPot == null || ModulePublic.MedPICatheter.ZPot.Length < ModulePublic.MedPICatheter.IPotNumber)
                    {
                        System.Array.Resize(ref ModulePublic.MedPICatheter.ZPot, ModulePublic.MedPICatheter.IPotNumber);
                    }
                    i = 0;
                    while (i <= ModulePublic.MedPICatheter.IPotNumber - 1)
                    {
                        ModulePublic.MedPICatheter.ZPot[i] = r.ReadSingle()+add_value;    //阻抗提供电极坐标
                        i += 1;
                    }
                }
                if (ModulePublic.MedPICatheter.INumber > 0)
                {
                    if (ModulePublic.MedPICatheter.ZDirect == null || ModulePublic.MedPICatheter.ZDirect.Length < ModulePublic.MedPICatheter.INumber)
                    {
                        System.Array.Resize(ref ModulePublic.MedPICatheter.ZDirect, ModulePublic.MedPICatheter.INumber);
                    }
                    i = 0;
                    while (i <= ModulePublic.MedPICatheter.INumber - 1)
                    {
                        ModulePublic.MedPICatheter.ZDirect[i] = r.ReadSingle() + add_value; //各个阻抗通道数据点中点坐标
                        i += 1;
                    }
                }
                if (ModulePublic.MedPICatheter.INumber > 0)
                {
                    // IChanCode is always rebuilt at INumber entries, unlike ZPot and ZDirect,
                    // which are only grown.
                    ModulePublic.MedPICatheter.IChanCode = new string[ModulePublic.MedPICatheter.INumber];
                    i = 0;
                    while (i <= ModulePublic.MedPICatheter.INumber - 1)
                    {
                        ModulePublic.MedPICatheter.IChanCode[i] = r.ReadString();           //各个阻抗通道数据通道对应的电极对码
                        i += 1;
                    }
                }
                
                // Files that carry channel midpoints but no ring coordinates get INumber+2 rings
                // rebuilt from ZDirect. Each ring sits comm_gap away from a midpoint, and comm_gap
                // is 0.75 for the three named catheters and 1 otherwise. Where two midpoints are
                // more than 3*comm_gap apart, two rings are placed in the gap and later indices
                // shift by m. For example, midpoints 3 and 9 with gap 1 give rings at 4 and 8.
                if(ModulePublic.MedPICatheter.IPotNumber==0 && ModulePublic.MedPICatheter.INumber>0)
                {
                    // comm_gap is the assumed distance from a channel midpoint to its nearest
                    // ring.
                    float comm_gap = 1;
                    if(ModulePublic.MedPICatheter.sCatheterType.Contains("MS-p1-I7-02") || ModulePublic.MedPICatheter.sCatheterType.Contains("MS-p1-I7-15")|| ModulePublic.MedPICatheter.sCatheterType.Contains("MS-p1-I7-16"))
                    {
                        comm_gap = 0.75f;
                    }
                    //修正数据文件中没有金属环坐标的导管型号坐标值
                    ModulePublic.MedPICatheter.IPotNumber = ModulePublic.MedPICatheter.INumber + 2;
                    if (ModulePublic.MedPICatheter.INumber > 0)
                    {
                        // ZPot is replaced with INumber+2 entries, all zero until the loop below
                        // fills them.
                        ModulePublic.MedPICatheter.ZPot = new float[ModulePublic.MedPICatheter.INumber + 2];
                        int m = 0;
                        for (i = 0; i < ModulePublic.MedPICatheter.INumber - 1; i++)
                        {
                            if ((ModulePublic.MedPICatheter.ZDirect[i + 1] - ModulePublic.MedPICatheter.ZDirect[i]) > comm_gap * 3)
                            {
                                ModulePublic.MedPICatheter.ZPot[i + 1] = ModulePublic.MedPICatheter.ZDirect[i] + comm_gap; 
                                ModulePublic.MedPICatheter.ZPot[i + 2] = ModulePublic.MedPICatheter.ZDirect[i + 1]- comm_gap;
                                m = m + 2;
                            }
                            else
                            {
                                ModulePublic.MedPICatheter.ZPot[i + m] = ModulePublic.MedPICatheter.ZDirect[i] + comm_gap;
                            }
                        }
                    }
                }

                s = r.ReadString();
                if (s != "Data Information")
                {
                    CommonHelper.ShowMessage("读取数据标记位出错", "信息提示");
                    return false;
                }
                // Both rates are read as stored, but Impedance_fz is overwritten with 50 after the
                // end marker is checked.
                ModulePublic.pH_fz = r.ReadInt32();       //读取pH频率
                ModulePublic.Impedance_fz = r.ReadInt32();      //读取阻抗频率
                s = r.ReadString();
                if (s != "Impedance Data Information")
                {
                    CommonHelper.ShowMessage("读取阻抗数据标记位出错", "信息提示");
                    return false;
                }
                // An Int64 count that applies to every impedance channel.
                ModulePublic.Impedance_data_length = r.ReadInt64(); //读取阻抗数据长度
                if (ModulePublic.MedPICatheter.INumber > 0)
                {
                    // Each impedance sample takes 4 bytes per channel, so the length is checked
                    // against INumber*4 bytes per sample.
                    EnsureAvailable(myStream, ModulePublic.Impedance_data_length, 4L * ModulePublic.MedPICatheter.INumber);
                }
                // With a zero length Impedance_data stays null, as ClearDataBuffer left it.
                if (ModulePublic.Impedance_data_length > 0)
                {
                    //这个是阻抗除100的缩放系数，现在需要修改回原比例500
                    ModulePublic.Impedance_data = new float[ModulePublic.MedPICatheter.INumber][];
                    i = 0;
                    j = 0;
                    // The stored value is multiplied by the correction factor divided by 100, then
                    // truncated to a whole number. For example, a factor of 100 with stored value
                    // 1234.7 gives 1234.
                    float tmp_scale = ModulePublic.fImpendanceCorrectionValue / 100;
                    try
                    {
                        // Files up to V1.0.1 store the channels last-first, and they are read back
                        // into the same indices the writer used for "download".
                        if (data_version.CompareTo("Data V1.0.1") <= 0)  //data_verion <= 2014-08-20版本，数据从第12阻抗电极位置1开始
                        {
                             
                            i = ModulePublic.MedPICatheter.INumber - 1;
                            while (i >= 0)
                            {
                                ModulePublic.Impedance_data[i] = new float[ModulePublic.Impedance_data_length];
                                j = 0;
                                while (j <= ModulePublic.Impedance_data_length - 1)
                                {
                                    ModulePublic.Impedance_data[i][j] = (int)(r.ReadSingle() * tmp_scale) ;
                                    j += 1;
                                }
                                i -= 1;
                            }
                        }
                        else   //data_verion > 2014-08-20版本，数据从第1阻抗电极位置1开始
                        {
                             
                            i = 0;
                            while (i <= ModulePublic.MedPICatheter.INumber - 1)
                            {
                                ModulePublic.Impedance_data[i] = new float[ModulePublic.Impedance_data_length];
                                j = 0;
                                while (j <= ModulePublic.Impedance_data_length - 1)
                                {
                                    ModulePublic.Impedance_data[i][j] = (int)(r.ReadSingle() * tmp_scale);
                                    j += 1;
                                }
                                i += 1;
                            }
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
                s = r.ReadString();
                if (s != "pH Data Information")
                {
                    CommonHelper.ShowMessage("读取pH数据标记位出错", "信息提示");
                    return false;
                }
                // The same count applies to every pH channel, the timestamp array and the optional
                // sections that follow.
                ModulePublic.pH_data_length = r.ReadInt64();                       //读取pH数据长度
                // Each pH sample takes 8 bytes for its timestamp plus, per channel, 4 bytes for
                // pH, or 8 bytes from V1.0.5 on when a voltage is stored too.
                EnsureAvailable(myStream, ModulePublic.pH_data_length, 8 + (data_version.CompareTo("Data V1.0.5") >= 0 ? 8L : 4L) * Math.Max(ModulePublic.MedPICatheter.PNumber, 0));
                // With a zero length none of the pH arrays are allocated and data_time stays null.
                if (ModulePublic.pH_data_length > 0)
                {
                    //这个是ph除100的缩放系数，现在需要修改回原比例1400
                    ModulePublic.pH_voltage = new float[ModulePublic.MedPICatheter.PNumber][];
                    // One Int64 timestamp per pH record. They are read after all the channels.
                    ModulePublic.data_time = new long[ModulePublic.pH_data_length];
                    i = 0;
                    while (i <= ModulePublic.MedPICatheter.PNumber - 1)
                    {
                        // The pH_data rows are created here, inside the array allocated in the
                        // catheter section.
                        ModulePublic.pH_data[i] = new float[ModulePublic.pH_data_length];
                        ModulePublic.pH_voltage[i] = new float[ModulePublic.pH_data_length];
                        j = 0;
                        while (j <= ModulePublic.pH_data_length - 1)
                        {
                            // From V1.0.5 on each record holds a voltage float before its pH
                            // float. Older files hold the pH float alone.
                            if (data_version.CompareTo("Data V1.0.5") >= 0)
                            {
                                float tmp = r.ReadSingle();

                                //防止之前版本用过的未进行1000倍处理的文件打开显示异常，之前的文件电压值大于20000
                                if (tmp > 20000)
                                {
                                    // For example, a stored 150000 becomes 1500.
                                    tmp = tmp / 100;
                                }
                                //写ph采集电压值
                                ModulePublic.pH_voltage[i][j] = tmp;
                            }
                            // When productType > 0, samples whose impedance index falls inside
                            // (iPHstart, iPHend) are compressed towards 7 by half, then shifted by
                            // iPHdelete. For example, 3 becomes 5. Samples outside that window,
                            // and all samples when productType is 0, are read as stored, and only
                            // the productType 0 branch adds fPHCorrectionValue.
                            if (ModulePublic.productType > 0)
                            {
                                // j*Impedance_fz converts the pH record index to impedance-sample
                                // units before it is compared with iPHstart and iPHend, and both
                                // bounds are exclusive.
                                if (j * ModulePublic.Impedance_fz > ModulePublic.iPHstart && j * ModulePublic.Impedance_fz < ModulePublic.iPHend)
                                {
                                    float get_value = r.ReadSingle();
                                    get_value = Convert.ToSingle(7 + (get_value - 7) * 0.5);
                                    ModulePublic.pH_data[i][j] = get_value + ModulePublic.iPHdelete;
                                    // Every branch passes the value through CalPh_Rand and then
                                    // lifts it to at least 0.1. The zero floor is applied after
                                    // the threshold replacement, not before.
                                    ModulePublic.pH_data[i][j] = CalPh_Rand(ModulePublic.pH_data[i][j], ModulePublic.fPHValifyData, ModulePublic.fPHRandData);
                                    if (ModulePublic.pH_data[i][j] <= 0)
                                    {
                                        ModulePublic.pH_data[i][j] = 0.1f;
                                    }
                                }
                                else
                                {
                                    ModulePublic.pH_data[i][j] = r.ReadSingle();
                                    ModulePublic.pH_data[i][j] = CalPh_Rand(ModulePublic.pH_data[i][j], ModulePublic.fPHValifyData, ModulePublic.fPHRandData);
                                    if (ModulePublic.pH_data[i][j] <= 0)
                                    {
                                        ModulePublic.pH_data[i][j] = 0.1f;
                                    }
                                }
                            }
                            else
                            {
                                // Only this branch adds fPHCorrectionValue, and it does so before
                                // the threshold replacement and the 0.1 floor.
                                ModulePublic.pH_data[i][j] = r.ReadSingle() + ModulePublic.fPHCorrectionValue;
                                ModulePublic.pH_data[i][j] = CalPh_Rand(ModulePublic.pH_data[i][j], ModulePublic.fPHValifyData, ModulePublic.fPHRandData);
                                if (ModulePublic.pH_data[i][j] <= 0)
                                {
                                    ModulePublic.pH_data[i][j] =0.1f;
                                }
                            }
                        
                            j += 1;
                        }
                        i += 1;
                    }
                    // The timestamps come after every channel's values, one Int64 per record.
                    j = 0;
                    while (j <= ModulePublic.pH_data_length - 1)
                    {
                        ModulePublic.data_time[j] = r.ReadInt64();
                        j += 1;
                    }
                }
                // Reads the next marker and lets each optional section consume its own marker. s
                // always holds the first marker not yet handled when the event check below runs.
                s = r.ReadString();
                // Temperature has no version gate. Only the marker text decides whether this
                // section is read.
                if (s == "Temperature Data Information")
                {
                    //读取温度数据
                    ModulePublic.temperatureData = new float[ModulePublic.pH_data_length];
                    j = 0;
                    while (j <= ModulePublic.pH_data_length - 1)
                    {
                        ModulePublic.temperatureData[j] = r.ReadSingle();
                        j += 1;
                    }
                    s = r.ReadString();
                } 
                
                // Current and invalid arrays are always allocated with pH length, so later code
                // can index them even when the file has no such section.
                ModulePublic.CurrentA = new int[ModulePublic.pH_data_length];
                // Current values are read only for V1.0.5 and later, and only when the marker
                // matches. Otherwise CurrentA stays all zero.
                if (data_version.CompareTo("Data V1.0.5") >= 0)
                {
                    if (s == "Current Data Information")
                    {
                        //读取电流数据
                         
                        j = 0;
                        while (j <= ModulePublic.pH_data_length - 1)
                        {
                            ModulePublic.CurrentA[j] = r.ReadInt32();
                            j += 1;
                        }
                        s = r.ReadString();
                    }
                }

                // Every entry starts as false. The file's flags, when present, and the forced
                // opening span below then set entries to true.
                ModulePublic.Invalid_data = new bool[ModulePublic.pH_data_length];
                if (data_version.CompareTo("Data V1.0.6") >= 0)
                {
                    if (s == "Invalid Data State Information")
                    {
                        //读取伪迹数据
                        j = 0;
                        while (j <= ModulePublic.pH_data_length - 1)
                        {
                            ModulePublic.Invalid_data[j] = r.ReadBoolean();
                            j += 1;
                        }
                        s = r.ReadString();
                    }
                }

                // The first fInvalidAnalysisBeforeTimes*60 entries are forced to invalid, capped
                // at the array length. For example, 5 gives the first 300 entries. This follows
                // whatever the file said and excludes that opening span from reflux detection.
                j = 0;
                while (j < ModulePublic.fInvalidAnalysisBeforeTimes * 60 && j < ModulePublic.Invalid_data.Length)
                {
                    ModulePublic.Invalid_data[j] = true;
                    j += 1;
                }

                // The event section is required. Its absence fails the read even though the writer
                // always emits it.
                if (s == "Event Operation Information")
                {
                    // Event_array_length keeps the count from the file, even when that count is
                    // zero.
                    ModulePublic.Event_array_length = r.ReadInt32();
                    // 18 bytes is the smallest event record: Int64, Int32, two empty strings of
                    // one length byte each, and Int32.
                    EnsureAvailable(myStream, ModulePublic.Event_array_length, 18);
                    if (ModulePublic.Event_array_length > 0)
                    {
                        // Event_array is created only for a positive count. Otherwise it stays
                        // null from ClearDataBuffer.
                        ModulePublic.Event_array = new ModulePublic.EventArray[ModulePublic.Event_array_length];
                        j = 0;
                        while (j <= ModulePublic.Event_array_length - 1)
                        {
                            ModulePublic.Event_array[j].index = r.ReadInt64();
                            ModulePublic.Event_array[j].event_id = r.ReadInt32();
                            ModulePublic.Event_array[j].sEventName = r.ReadString();
                            ModulePublic.Event_array[j].sDaytime = r.ReadString();
                            ModulePublic.Event_array[j].iday = r.ReadInt32();
                            // The bflag byte exists only from V1.0.3 on, matching the writer's
                            // test.
                            if (data_version.CompareTo("Data V1.0.3") >= 0)
                            {
                                ModulePublic.Event_array[j].bflag = r.ReadBoolean();
                            }
                            else
                            {
                                // Files older than V1.0.3 have no per-event flag, so every event
                                // counts as active.
                                ModulePublic.Event_array[j].bflag = true;
                            }
                            j += 1;
                        }
                    }
                }
                else
                {
                    CommonHelper.ShowMessage("读取事件标记位出错", "信息提示");
                    return false;
                }
                // For files older than V1.0.4 this string is "Analyzed" with nothing after it. The
                // block below then reads nothing.
                s = r.ReadString();
                // If the "Analyzed" marker is missing, the analysis block is skipped without
                // reading anything. The next string read is then taken as part of the version tail
                // or the end marker.
                if (s == "Analyzed")
                {
                    //以下读取分析和处理过程
                    if (data_version.CompareTo("Data V1.0.4") >= 0)//公司信息中数据版本号
                    {
                        // The analysis block opens with bCalBaseLine, the same order as the
                        // writer.
                        ModulePublic.bCalBaseLine = r.ReadBoolean();

                        // The sub-section name is read but its text is not checked.
                        s = r.ReadString();
                        int iReflux_length = 0;
                        // Six slots are always created. A slot with a zero count stays null, which
                        // matches how the writer writes null slots.
                        ModulePublic.m_ImpedanceReflux = new ModulePublic.ImpedanceReflux[6][];
                        for (int m = 0; m < 6; m++)
                        {
                            iReflux_length = r.ReadInt32();
                            // 47 bytes is the fixed size of one reflux record, so a corrupt count
                            // is caught before the array is allocated.
                            EnsureAvailable(myStream, iReflux_length, 47);
                            if (iReflux_length > 0)
                            {
                                ModulePublic.m_ImpedanceReflux[m] = new ModulePublic.ImpedanceReflux[iReflux_length];
                                for (int n = 0; n < iReflux_length; n++)
                                {
                                    ModulePublic.m_ImpedanceReflux[m][n].istart =r.ReadInt64();
                                    ModulePublic.m_ImpedanceReflux[m][n].ilength = r.ReadInt32();
                                    ModulePublic.m_ImpedanceReflux[m][n]._area = r.ReadInt32();
                                    ModulePublic.m_ImpedanceReflux[m][n].bflag = r.ReadBoolean();
                                    ModulePublic.m_ImpedanceReflux[m][n].fBaselineValue = r.ReadSingle();
                                    ModulePublic.m_ImpedanceReflux[m][n].iRefluxType = r.ReadInt32();
                                    ModulePublic.m_ImpedanceReflux[m][n].iAcidType = r.ReadInt32();
                                    ModulePublic.m_ImpedanceReflux[m][n].iFoodClearTime = r.ReadInt32();
                                    ModulePublic.m_ImpedanceReflux[m][n].iMaxPH = r.ReadSingle();
                                    ModulePublic.m_ImpedanceReflux[m][n].iMinPH = r.ReadSingle();
                                    ModulePublic.m_ImpedanceReflux[m][n].iAvePH = r.ReadSingle();
                                    ModulePublic.m_ImpedanceReflux[m][n].bManualAnalysed = r.ReadBoolean();
                                    ModulePublic.m_ImpedanceReflux[m][n].bShow = r.ReadBoolean();
                                }
                            }
                        }

                        // The name of the result section, read without checking its text.
                        s = r.ReadString();
                        int iRefluxResult_length = 0;
                        ModulePublic.m_ImpedanceRefluxResult = new ModulePublic.ImpedanceReflux[6][];
                        for (int m = 0; m < 6; m++)
                        {
                            iRefluxResult_length = r.ReadInt32();
                            EnsureAvailable(myStream, iRefluxResult_length, 47);
                            if (iRefluxResult_length > 0)
                            {
                                ModulePublic.m_ImpedanceRefluxResult[m] = new ModulePublic.ImpedanceReflux[iRefluxResult_length];
                                for (int n = 0; n < iRefluxResult_length; n++)
                                {
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].istart = r.ReadInt64();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].ilength = r.ReadInt32();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n]._area =r.ReadInt32();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].bflag = r.ReadBoolean();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].fBaselineValue = r.ReadSingle();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].iRefluxType = r.ReadInt32();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].iAcidType = r.ReadInt32();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].iFoodClearTime = r.ReadInt32();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].iMaxPH = r.ReadSingle();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].iMinPH = r.ReadSingle();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].iAvePH = r.ReadSingle();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].bManualAnalysed = r.ReadBoolean();
                                    ModulePublic.m_ImpedanceRefluxResult[m][n].bShow = r.ReadBoolean();
                                }
                            }
                        }

                        // The name of the sum section. A single count and list follow.
                        s = r.ReadString();
                        int iSumImpedance_length = r.ReadInt32();
                        EnsureAvailable(myStream, iSumImpedance_length, 47);
                        if (iSumImpedance_length > 0)
                        {
                            ModulePublic.sumImpedanceReflux = new ModulePublic.ImpedanceReflux[iSumImpedance_length];
                            for (int m = 0; m < iSumImpedance_length; m++)
                            {
                                ModulePublic.sumImpedanceReflux[m].istart = r.ReadInt64();
                                ModulePublic.sumImpedanceReflux[m].ilength = r.ReadInt32();
                                ModulePublic.sumImpedanceReflux[m]._area = r.ReadInt32();
                                ModulePublic.sumImpedanceReflux[m].bflag = r.ReadBoolean();
                                ModulePublic.sumImpedanceReflux[m].fBaselineValue = r.ReadSingle();
                                ModulePublic.sumImpedanceReflux[m].iRefluxType = r.ReadInt32();
                                ModulePublic.sumImpedanceReflux[m].iAcidType = r.ReadInt32();
                                ModulePublic.sumImpedanceReflux[m].iFoodClearTime = r.ReadInt32();
                                ModulePublic.sumImpedanceReflux[m].iMaxPH = r.ReadSingle();
                                ModulePublic.sumImpedanceReflux[m].iMinPH = r.ReadSingle();
                                ModulePublic.sumImpedanceReflux[m].iAvePH = r.ReadSingle();
                                ModulePublic.sumImpedanceReflux[m].bManualAnalysed = r.ReadBoolean();
                                ModulePublic.sumImpedanceReflux[m].bShow = r.ReadBoolean();
                            }
                        }

                        // The name of the acid reflux section. A single count and list follow.
                        s = r.ReadString();
                        int iAciRefluxImpedance_Length = r.ReadInt32();
                        EnsureAvailable(myStream, iAciRefluxImpedance_Length, 47);
                        if (iAciRefluxImpedance_Length > 0)
                        {
                            ModulePublic.AciRefluxImpedance = new ModulePublic.ImpedanceReflux[iAciRefluxImpedance_Length];
                            for (int m = 0; m < iAciRefluxImpedance_Length; m++)
                            {
                                ModulePublic.AciRefluxImpedance[m].istart = r.ReadInt64();
                                ModulePublic.AciRefluxImpedance[m].ilength = r.ReadInt32();
                                ModulePublic.AciRefluxImpedance[m]._area = r.ReadInt32();
                                ModulePublic.AciRefluxImpedance[m].bflag = r.ReadBoolean();
                                ModulePublic.AciRefluxImpedance[m].fBaselineValue = r.ReadSingle();
                                ModulePublic.AciRefluxImpedance[m].iRefluxType = r.ReadInt32();
                                ModulePublic.AciRefluxImpedance[m].iAcidType = r.ReadInt32();
                                ModulePublic.AciRefluxImpedance[m].iFoodClearTime = r.ReadInt32();
                                ModulePublic.AciRefluxImpedance[m].iMaxPH = r.ReadSingle();
                                ModulePublic.AciRefluxImpedance[m].iMinPH = r.ReadSingle();
                                ModulePublic.AciRefluxImpedance[m].iAvePH = r.ReadSingle();
                                ModulePublic.AciRefluxImpedance[m].bManualAnalysed = r.ReadBoolean();
                                ModulePublic.AciRefluxImpedance[m].bShow = r.ReadBoolean();
                            }

                        }
                    }

                }
                // Only V1.0.7 and later carry the two depth integers ahead of the end marker.
                if (data_version.CompareTo("Data V1.0.7") >= 0)
                {
                    ModulePublic.ImportCatheterDeep[0] = r.ReadInt32();
                    ModulePublic.ImportCatheterDeep[1] = r.ReadInt32();
                }
                else
                {
                    ModulePublic.ImportCatheterDeep[0] = 0;
                    ModulePublic.ImportCatheterDeep[1] = 0;
                }

                // This string must be exactly the writer's end marker, or the load is reported as
                // failed.
                s = r.ReadString();
                if (s != "Finished End")
                {
                    CommonHelper.ShowMessage("读取数据结束标记位出错", "信息提示");
                    return false;
                }

                // collection_time is in whole seconds, from integer division. A pH_fz of 0 throws,
                // and the catch reports a parse error.
                ModulePublic.collection_time = ModulePublic.pH_data_length/ModulePublic.pH_fz;        //采集时长
                // This needs at least one pH sample. An empty pH section throws here, and the read
                // reports failure.
                ModulePublic.End_collection_time = StampToDateTimeString(ModulePublic.data_time[ModulePublic.pH_data_length - 1]); //文件结束时间
                // ph_Index holds the record count, which HardwareParameterAnalyse divides by
                // collection_time to get the pH rate.
                ModulePublic.ph_Index = ModulePublic.pH_data_length; //数据长度
                // RunChannels counts pH and impedance channels together, the same total that
                // biaochi sizes BRect from.
                ModulePublic.RunChannels = ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number;
                // Impedance_fz is forced to 50 after loading, whatever the file stored. Later
                // index arithmetic assumes 50 impedance samples per pH record.
                ModulePublic.Impedance_fz = 50;
                if (ModulePublic.data_time != null)
                {
                    // The examination date comes from the first timestamp, read as Unix seconds.
                    // It replaces the date read from the patient block.
                    ModulePublic.DateOfExamination = StampToDateString(ModulePublic.data_time[0]);
                    ModulePublic.current_patient.DateOfInspection = ModulePublic.DateOfExamination;
                }
                return true;
            }
            catch (Exception ex)
            {
                CommonHelper.ShowMessage(ex.Message.ToString()+System.Environment.NewLine+"数据解析异常，请确认文件格式是否正确", "信息提示");  
                return false;
            }
            finally
            {
                r.Close();
            }
        }

        //新建默认导管
        public void NewCatheter()
        {
            // The default geometry has one pH sensor at 5 and eight rings from 2 to 18. It has six
            // channels, each with its midpoint halfway between its paired rings, so rings 2 and 4
            // give 3. No channel spans rings 4 and 5, at 10 and 14.
            ModulePublic.MedPICatheter.PNumber = 1;
            ModulePublic.MedPICatheter.IPotNumber = 8;
            ModulePublic.MedPICatheter.INumber = 6;
            ModulePublic.MedPICatheter.ZPot = new float[8];
            ModulePublic.MedPICatheter.ZPot[0] = 2;
            ModulePublic.MedPICatheter.ZPot[1] = 4;
            ModulePublic.MedPICatheter.ZPot[2] = 6;
            ModulePublic.MedPICatheter.ZPot[3] = 8;
            ModulePublic.MedPICatheter.ZPot[4] = 10;
            ModulePublic.MedPICatheter.ZPot[5] = 14;
            ModulePublic.MedPICatheter.ZPot[6] = 16;
            ModulePublic.MedPICatheter.ZPot[7] = 18;
            ModulePublic.MedPICatheter.PPot = new float[1];
            ModulePublic.MedPICatheter.PPot[0] = 5;
            ModulePublic.MedPICatheter.IChanCode = new string[6];
            ModulePublic.MedPICatheter.IChanCode[0] = "0-1";
            ModulePublic.MedPICatheter.IChanCode[1] = "1-2";
            ModulePublic.MedPICatheter.IChanCode[2] = "2-3";
            ModulePublic.MedPICatheter.IChanCode[3] = "3-4";
            ModulePublic.MedPICatheter.IChanCode[4] = "5-6";
            ModulePublic.MedPICatheter.IChanCode[5] = "6-7";
            ModulePublic.MedPICatheter.ZDirect = new float[6];
            ModulePublic.MedPICatheter.ZDirect[0] = 3;
            ModulePublic.MedPICatheter.ZDirect[1] = 5;
            ModulePublic.MedPICatheter.ZDirect[2] = 7;
            ModulePublic.MedPICatheter.ZDirect[3] = 9;
            ModulePublic.MedPICatheter.ZDirect[4] = 15;
            ModulePublic.MedPICatheter.ZDirect[5] = 17;
            // ValidLength equals the position of the last ring.
            ModulePublic.MedPICatheter.ValidLength = 18;           
            // fRealValue holds one slot per channel, impedance and pH together.
            ModulePublic.MedPICatheter.fRealValue = new float[ModulePublic.MedPICatheter.INumber+ModulePublic.MedPICatheter.PNumber];
        }
        //更新导管
        public void UpdateCatheter(string sCatheterType)
        {
            // Every field this method sets is also set by NewCatheter, so when an exception falls
            // back to the default, nothing from the partial table read is left behind.
            // sCatheterType is not touched on either path.
            try
            {
                ElectrodeBusiness eleBusiness = new ElectrodeBusiness();
                DataTable table = eleBusiness.GetElectrodeByType(sCatheterType);
                // With no matching row, the catheter keeps its current geometry.
                if (table != null && table.Rows.Count > 0)
                {
                    ModulePublic.MedPICatheter.PNumber = Convert.ToInt32(table.Rows[0]["pH通道数量"]);             //提供ph数据的通道数量 0或者1;
                    ModulePublic.MedPICatheter.IPotNumber = Convert.ToInt32(table.Rows[0]["阻抗金属环数量"]);                      //阻抗电极数量
                    ModulePublic.MedPICatheter.INumber = Convert.ToInt32(table.Rows[0]["阻抗通道数量"]);                        //阻抗通道数量
                    ModulePublic.MedPICatheter.IChanCode = new string[ModulePublic.MedPICatheter.INumber];
                    for(int i=0;i<=ModulePublic.MedPICatheter.INumber-1;i++)
                    {
                        // The column names take the 1-based channel number as a suffix, so channel
                        // 0 reads the first pair-code column.
                        ModulePublic.MedPICatheter.IChanCode[i] = table.Rows[0]["配对码"+(i+1).ToString()].ToString();           //各个阻抗通道数据通道对应的电极对码
                    }
                    ModulePublic.MedPICatheter.ZDirect = new float[ModulePublic.MedPICatheter.INumber];
                    // ZPot is fixed at 8 entries. A catheter whose pair codes name more than eight
                    // distinct rings throws and falls back to the default.
                    ModulePublic.MedPICatheter.ZPot = new float[8];
                    int j = 0;
                    int k = 0;
                    string sdian2 = "";
                    for (int i = 0; i < ModulePublic.MedPICatheter.INumber; i++)
                    {
                        // Each code looks like "a-b". A ring is added only when a differs from the
                        // previous pair's end, so shared rings appear once. The midpoint is the
                        // mean of the last two rings added.
                        string[] dianpian = ModulePublic.MedPICatheter.IChanCode[i].Split('-');
                        //处理通道1，需要加上电极片1,如果上一通道的终电极和该通道初电极相同，则不需要加初电极
                        if (dianpian[0] != sdian2)
                        {
                            ModulePublic.MedPICatheter.ZPot[j] = Convert.ToSingle(table.Rows[0]["Z距离" + dianpian[0]]);
                            j++;
                        }
                        ModulePublic.MedPICatheter.ZPot[j] = Convert.ToSingle(table.Rows[0]["Z距离" + dianpian[1]]);

                        // For codes "1-2" then "2-3", the first pass fills ZPot[0] and ZPot[1] and
                        // the second pass fills only ZPot[2]. The midpoints then come from slots 0
                        // and 1, then from slots 1 and 2.
                        ModulePublic.MedPICatheter.ZDirect[k] = (ModulePublic.MedPICatheter.ZPot[j] + ModulePublic.MedPICatheter.ZPot[j - 1]) / 2;                                                           //各个阻抗通道数据点中点坐标
                        k++;
                        sdian2 = dianpian[1];
                        j++;
                    }
                    // PPot is sized to PNumber, but the code below fills only the first one or two
                    // positions.
                    ModulePublic.MedPICatheter.PPot = new float[ModulePublic.MedPICatheter.PNumber];
                    ModulePublic.MedPICatheter.PPot[0] = Convert.ToSingle(table.Rows[0]["P距离1"]);       
                    // Only one or two pH positions are read from the table. A PNumber of 0 makes
                    // PPot[0] throw, which falls back to the default.
                    if (ModulePublic.MedPICatheter.PNumber == 2)
                    {
                        ModulePublic.MedPICatheter.PPot[1] = Convert.ToSingle(table.Rows[0]["P距离2"]);
                    }

                    // ValidLength is the span from the first ring to the last slot of ZPot, or to
                    // the last slot alone when the first ring is at or above 0.
                    if (ModulePublic.MedPICatheter.ZPot[0] < 0)
                    {
                        ModulePublic.MedPICatheter.ValidLength = ModulePublic.MedPICatheter.ZPot[ModulePublic.MedPICatheter.ZPot.Length - 1] - ModulePublic.MedPICatheter.ZPot[0];
                    }
                    else
                    {
                        ModulePublic.MedPICatheter.ValidLength = ModulePublic.MedPICatheter.ZPot[ModulePublic.MedPICatheter.ZPot.Length - 1];
                    }
                    ModulePublic.MedPICatheter.fRealValue = new float[ModulePublic.MedPICatheter.INumber+ModulePublic.MedPICatheter.PNumber];

                    //重新对导管坐标进行检查，防止发生错误
                    float max_value = -10000;

                    //导管坐标检查
                    for (int i = 0; i < ModulePublic.MedPICatheter.ZDirect.Length; i++)
                    {
                        // A midpoint below -10000 counts as bad data and replaces the whole
                        // geometry with the default.
                        if (ModulePublic.MedPICatheter.ZDirect[i] < max_value)
                        {
                            NewCatheter();
                            break;
                        }
                    }
                }
            }
            catch
            {
                NewCatheter();
            }
           
        }

        //数字转换字符
        public string NumberToStr(int num)
        {
            // Values 0 to 9 are padded to two digits, 0 included. Negative values and values of 10
            // or more use plain ToString, so -3 gives "-3" and 123 gives "123".
            if (num == 0)
                return "00";
            else if (num < 10 && num > 0)
                return "0" + num.ToString();
            else
                return num.ToString();
        }

        //读取数据文件

        public bool Read_Data3(ref string file_name)
        {
            System.IO.Stream myStream;
            System.IO.BinaryReader r = null;
            try
            {

                if (!System.IO.File.Exists(file_name))
                {
                    CommonHelper.ShowMessage("该文件不存在", "信息提示");
                    return false;
                }


                // This older layout has no version checks. Every field is read in one fixed order.
                myStream = new System.IO.FileStream(file_name, System.IO.FileMode.Open);
                if (myStream != null)
                {
                    r = new System.IO.BinaryReader(myStream);
                    
                    string org_id = "";
                    // The first header string is read and discarded.
                    org_id = r.ReadString();//公司信息

                    ModulePublic.version = r.ReadString();
                    // Two strings follow. The second must parse as an integer and becomes
                    // file_type.
                    org_id = r.ReadString();
                    org_id = r.ReadString();

                    ModulePublic.file_type = Convert.ToInt32(org_id);

                    // The patient block here is shorter than in the versioned layout, and
                    // current_patient gets only ID and name.
                    string name = r.ReadString();      //患者信息验证码
                    if (name != "Patient Information")
                    {
                        CommonHelper.ShowMessage("读取患者信息出错", "信息提示");  
                        r.Close();
                        return false;
                    }  //备用验证码，错误显示 

                    ModulePublic.current_patient.ID = ModulePublic.PatientID = ModulePublic.p_PatientID = r.ReadString();                      //读取身份证号
                    ModulePublic.current_patient.PatientName = ModulePublic.PatientName= r.ReadString();             //病人姓名
                    ModulePublic.Gender = r.ReadString();                                   //性别
                    ModulePublic.age=r.ReadInt32().ToString();                   //年龄
                    ModulePublic.birthday = r.ReadString();                                   //生日
                    ModulePublic.MainStatus = r.ReadString();                                        //病人状态、                                                                                
                    ModulePublic.CurrentlyFileOptionTime = r.ReadString();

                    // In this layout the catheter block carries only one string, which is parsed
                    // into Start_time.
                    name = r.ReadString();             //导管验证码 
                    if(name!= "Catheter Information")
                    {
                        CommonHelper.ShowMessage("读取电极验证码出错", "信息提示");  
                        r.Close();
                        return false;
                    }
                    name = r.ReadString();              //导管序列号 
                    // The string read here is parsed as Start_time, so it must contain only
                    // digits.
                    ModulePublic.Start_time = Convert.ToInt64(name);

                    name = r.ReadString(); //数据验证码 
                    if (name != "Data Information")
                    {
                        CommonHelper.ShowMessage("读取数据验证码出错", "信息提示");  
                        r.Close();
                        return false;
                    }
                    // Here the impedance rate comes before the pH rate, the reverse of the
                    // versioned layout.
                    ModulePublic.Impedance_fz = r.ReadInt32();
                    ModulePublic.pH_fz = r.ReadInt32();
                    ModulePublic.Impedance_channel_number = r.ReadInt32();
                    ModulePublic.pH_channel_number = r.ReadInt32();

                    name = r.ReadString();  /*金属环器*/
                    if (name != "Impedancemetal Information")
                    {
                        CommonHelper.ShowMessage("读取金属环器数量出错", "信息提示");  
                        r.Close();
                        return false;
                    }
                    // Ring positions are stored in Impedance_sensor_distance, not in the catheter
                    // geometry.
                    ModulePublic.ImpedanceMetalNum = r.ReadInt32();
                    EnsureAvailable(myStream, ModulePublic.ImpedanceMetalNum, 4);
                    if (ModulePublic.ImpedanceMetalNum > 0)
                    {
                        ModulePublic.Impedance_sensor_distance = new float[ModulePublic.ImpedanceMetalNum];
                        for (int n = 0; n <= ModulePublic.ImpedanceMetalNum - 1; n++)
                        {
                            ModulePublic.Impedance_sensor_distance[n] = r.ReadSingle();
                        }
                    }
                    name = r.ReadString();  /*pH传感器*/
                    if (name != "pH Data Information")
                    {
                        CommonHelper.ShowMessage("读取pH传感器数量出错", "信息提示");  
                        r.Close();
                        return false;
                    }
                    // pH sensor positions go to pH_sensor_distance, one float each.
                    ModulePublic.pH_sensor_number = r.ReadInt32();    //读取pH传感器数量
                    EnsureAvailable(myStream, ModulePublic.pH_sensor_number, 4);
                    if (ModulePublic.pH_sensor_number > 0)
                    {
                        ModulePublic.pH_sensor_distance = new float[ModulePublic.pH_sensor_number];
                        for (int n = 0; n <= ModulePublic.pH_sensor_number - 1; n++)
                        {
                            ModulePublic.pH_sensor_distance[n] = r.ReadSingle();
                        }
                    }
                    name = r.ReadString();  /*阻抗传感器*/
                    if (name != "IMPEDANCE SENSOR LOCATION")
                    {
                        CommonHelper.ShowMessage("读取阻抗传感器数量出错", "信息提示");  
                        r.Close();
                        return false;
                    }
                    // ImpedanceVerify holds one Int32 per impedance sensor. Its count also sets
                    // the number of impedance data rows read below.
                    ModulePublic.Impedance_sensor_number = r.ReadInt32();    //读取阻抗传感器数量
                    EnsureAvailable(myStream, ModulePublic.Impedance_sensor_number, 4);
                    if (ModulePublic.Impedance_sensor_number > 0)
                    {
                        ModulePublic.ImpedanceVerify = new int[ModulePublic.Impedance_sensor_number];
                        for (int n = 0; n <= ModulePublic.Impedance_sensor_number - 1; n++)
                        {
                            ModulePublic.ImpedanceVerify[n] = r.ReadInt32();
                        }
                    }

                    // The marker text before the impedance count is read but not checked.
                    name = r.ReadString(); //获取阻抗数据长度
                    ModulePublic.Impedance_data_length = r.ReadInt64();
                    EnsureAvailable(myStream, ModulePublic.Impedance_data_length, 4L * Math.Max(ModulePublic.Impedance_sensor_number, 0));

                    if (ModulePublic.Impedance_data_length > 0)
                    {
                        ModulePublic.Impedance_data = new float[ModulePublic.Impedance_sensor_number][];
                        // Rows are filled from the last index down, so the first block in the file
                        // lands in the highest channel.
                        for (int i = ModulePublic.Impedance_sensor_number - 1; i >= 0; i--)
                        {
                            ModulePublic.Impedance_data[i] = new float[ModulePublic.Impedance_data_length];
                            List<float> aa = new List<float>();
                            for (int j = 0; j <= ModulePublic.Impedance_data_length - 1; j++)
                            {
                                ModulePublic.Impedance_data[i][j] = r.ReadSingle();
                                // Impedance values are capped at 20000.
                                if (ModulePublic.Impedance_data[i][j] > 20000)
                                {
                                    ModulePublic.Impedance_data[i][j] = 20000;
                                }
                            }
                        }

                    }

                    name = r.ReadString();                             //获取pH数据长度
                    ModulePublic.pH_data_length = r.ReadInt64();
                    EnsureAvailable(myStream, ModulePublic.pH_data_length, 4L * Math.Max(ModulePublic.pH_sensor_number, 0) + (ModulePublic.version == "Version 1.0.0.1" ? 4L : 0L));
                    if (ModulePublic.pH_data_length > 0)
                    {
                        ModulePublic.pH_data = new float[ModulePublic.pH_sensor_number][];
                        for (int i = 0; i <= ModulePublic.pH_sensor_number - 1; i++)
                        {
                            ModulePublic.pH_data[i] = new float[ModulePublic.pH_data_length];
                            int j = 0;
                            while (j <= ModulePublic.pH_data_length - 1)
                            {
                                // pH is rounded to one decimal place, so 6.87 becomes 6.9.
                                ModulePublic.pH_data[i][j] = Convert.ToInt32(r.ReadSingle() * 10) / 10f;
                                j += 1;
                            }
                        }
                        //获取时间
                        if (ModulePublic.version == "Version 1.0.0.0")   //读取系统PH时间XX年X月X日的数据格式
                        {
                            ModulePublic.data_time = new long[ModulePublic.pH_data_length];
                            string dt = "";
                            int year = 1;
                            int month = 0;
                            int day = 0;
                            int h = 0;
                            for (int i = 0; i <= ModulePublic.pH_data_length - 1; i++)
                            {
                                // Each stamp is built by joining digits, so year 1 with all
                                // counters at zero gives 1000000, and the next step of h gives
                                // 1000001.
                                dt = year.ToString() + NumberToStr(month) + NumberToStr(day) + NumberToStr(h);
                                ModulePublic.data_time[i] = Convert.ToInt64(dt);
                                // h advances once every pH_fz records. At 60 it wraps and carries
                                // into day, day wraps at 60 into month, and month wraps at 24 into
                                // year.
                                if ((i + 1) % ModulePublic.pH_fz == 0)
                                    h += 1;
                                if (h == 60)
                                {
                                    h = 0;
                                    day += 1;
                                    if (day == 60)
                                    {
                                        
                                        day = 0;
                                        month += 1;
                                        if (month == 24)
                                        {
                                            month = 0;
                                            year += 1;
                                        }
                                    }
                                }
                            }
                        }
                        else if (ModulePublic.version == "Version 1.0.0.1")  //读取系统ms时间
                        {
                            ModulePublic.data_time = new long[ModulePublic.pH_data_length];
                            for (int i = 0; i <= ModulePublic.pH_data_length - 1; i++)
                            {
                                // Times here are Int32 values read into a long array.
                                ModulePublic.data_time[i] = r.ReadInt32();
                            }
                        }
                    }

                    name = r.ReadString();
                    // The marker before the event count is read but not checked. Each event is an
                    // Int64 index and an Int32 id.
                    ModulePublic.Event_array_length = r.ReadInt32();    //读取事件数量
                    // Old event records are only Int64 plus Int32, which makes 12 bytes.
                    EnsureAvailable(myStream, ModulePublic.Event_array_length, 12);
                    if (ModulePublic.Event_array_length > 0)
                    {
                        ModulePublic.Event_array = new ModulePublic.EventArray[ModulePublic.Event_array_length];
                        for (int i = 0; i <= ModulePublic.Event_array_length - 1; i++)
                        {
                            ModulePublic.Event_array[i].index = r.ReadInt64();
                            ModulePublic.Event_array[i].event_id = r.ReadInt32();
                        }
                    }
                    // This must be the short end marker used by this layout, not the one used by
                    // the versioned layout.
                    name = r.ReadString();

                    if (name != "FINISH")  //读取完成备用验证
                    {
                        CommonHelper.ShowMessage("读取结束验证码出错", "信息提示");  
                        r.Close();
                        return false;
                    }
                    r.Close();
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                CommonHelper.ShowMessage(ex.Message.ToString(), "信息提示");  
                return false;
            }
            finally
            {
                if (r != null)
                {
                    r.Close();
                }
            }

        }

        //检查参数
        public bool SetAdjustOhmsParameter(bool bflag)
        {
            try
            {
                // true loads and false saves. The file holds a version line followed by two
                // boolean lines.
                if (bflag)
                {
                    System.IO.StreamReader r = null;
                    if (System.IO.File.Exists(Application.StartupPath + "\\MedIni\\AdjustOhmsParameter"))
                    {
                        r = System.IO.File.OpenText(Application.StartupPath + "\\MedIni\\AdjustOhmsParameter");
                    }
                    else
                    {
                        return false;
                    }
                    if (r != null)
                    {
                        string s = "";
                        // The first line is the version text written by the save branch, and it is
                        // not checked.
                        s = r.ReadLine();
                        // bool.Parse accepts only "True" or "False", ignoring case. Any other text
                        // throws, and the catch reports it and returns false.
                        ModulePublic.bAllChannle = bool.Parse(r.ReadLine());
                        ModulePublic.bAutoAdjust = bool.Parse(r.ReadLine());
                        r.Close();
                    }
                }
                if (!bflag)
                {
                    System.IO.StreamWriter w = null;
                    if (System.IO.File.Exists(Application.StartupPath + "\\MedIni\\AdjustOhmsParameter"))//参数数据是否已存在
                    {
                        // The old file is deleted first. CreateText then starts a new one.
                        System.IO.File.Delete(Application.StartupPath + "\\MedIni\\AdjustOhmsParameter");
                    }
                    w = System.IO.File.CreateText(Application.StartupPath + "\\MedIni\\AdjustOhmsParameter");
                    string s = "";
                    // The header line is written so that the loader's first ReadLine lines up with
                    // the two values after it.
                    w.WriteLine("V1.0");
                    w.WriteLine(ModulePublic.bAllChannle.ToString());
                    w.WriteLine(ModulePublic.bAutoAdjust.ToString());
                    w.Close();
                }
                return true;
            }
            catch(Exception ex)
            {
                MessageBox.Show("参数设置错误："+ex.Message.ToString(),"参数设置");
                return false;
            }
        }
        /// <summary>
        /// true loads the MedIni\AnalyseParameter lines in a fixed order, and false writes them in
        /// the same order. Fields added later come at the end. An empty line stops the load early
        /// with success, so older files keep the defaults for later fields. If the file is missing
        /// on load, the method returns true without changing anything.
        /// </summary>
        public bool SetAnalyseParameter(bool bflag)
        {
            try
            {
                if (bflag)
                {
                    System.IO.StreamReader r = null;
                    if (System.IO.File.Exists(System.Windows.Forms.Application.StartupPath + "\\MedIni\\AnalyseParameter"))
                    {
                        r = System.IO.File.OpenText(System.Windows.Forms.Application.StartupPath + "\\MedIni\\AnalyseParameter");
                    }
                    if (r != null)
                    {
                        // The first seven lines have no empty-line guard. A file with fewer lines
                        // makes Parse throw on null, and the catch returns false after the
                        // message.
                        ModulePublic.DefineRefluxCircle =float.Parse(r.ReadLine());  //反酸定义标准时间，第2个参数
                        ModulePublic.RefluxCircleDisjunction =Boolean.Parse(r.ReadLine()); //反酸连续性，第3个参数,
                        ModulePublic.RefluxCircleAlternation = float.Parse(r.ReadLine());    //反酸为了连续性定义的交替时间，第4个参数
                       
                        // The three pH limits are read as floats in the order the writer formats
                        // them: acid, weak acid, then weak alkaline.
                        ModulePublic.fAcidReflux = float.Parse(r.ReadLine());     //酸反流值 最后确认			  
                        ModulePublic.fWeaklyAcidReflux = float.Parse(r.ReadLine()); //弱酸反流值 最后确认	
                        ModulePublic.fWeaklyAlkaline = float.Parse(r.ReadLine());    //弱碱反流值	最后确认		
                        string sfAftermealMinute = r.ReadLine();
                        // An empty after-meal value defaults to 60 minutes.
                        if (string.IsNullOrEmpty(sfAftermealMinute))
                            sfAftermealMinute = "60";
                        ModulePublic.fAftermealMinute = float.Parse(sfAftermealMinute);    //食后时间	  最后确认	
                        

                        // An empty regurgitation time does not stop the load here, unlike every
                        // field after it.
                        string sDefineRegurgitationCircle = r.ReadLine();
                        if (!string.IsNullOrEmpty(sDefineRegurgitationCircle))
                        {
                            ModulePublic.DefineRegurgitationCircle = float.Parse(sDefineRegurgitationCircle); //反流定义标准时间
                        }
		                string sRegurgitationCircleAlternation = r.ReadLine();
                        if (!string.IsNullOrEmpty(sRegurgitationCircleAlternation))
                        {
                            ModulePublic.RegurgitationCircleAlternation = float.Parse(sRegurgitationCircleAlternation);    //反流为了连续性定义的交替时间
                        }else
                        {
                            r.Close();
                            return true;
                        }
                        //系统有效分析时间
                        string sValidAnalysisAllTimes = r.ReadLine();
                        if (!string.IsNullOrEmpty(sValidAnalysisAllTimes))
                        {
                            ModulePublic.bValidAnalysisAllTimes = Boolean.Parse(sValidAnalysisAllTimes); 
                        }else
                        {
                            r.Close();
                            return true;
                        }
                        string sfValidAnalysisAllTimes = r.ReadLine();
                        if (!string.IsNullOrEmpty(sfValidAnalysisAllTimes))
                        {
                            ModulePublic.fValidAnalysisAllTimes = float.Parse(sfValidAnalysisAllTimes);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }
                        //阻抗校正系数
                        string sfImpendanceCorrectionValue = r.ReadLine();
                        if (!string.IsNullOrEmpty(sfImpendanceCorrectionValue))
                        {
                            ModulePublic.fImpendanceCorrectionValue = float.Parse(sfImpendanceCorrectionValue);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }

                        //以下平滑设备数据
                        string sbDeleteDeviceData = r.ReadLine();
                        if (!string.IsNullOrEmpty(sbDeleteDeviceData))
                        {
                            ModulePublic.bDeleteDeviceData = Boolean.Parse(sbDeleteDeviceData);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }

                        string sbMoveFilterWindows = r.ReadLine();
                        if (!string.IsNullOrEmpty(sbMoveFilterWindows))
                        {
                            ModulePublic.bMoveFilterWindows = Boolean.Parse(sbMoveFilterWindows);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }

                        string siMoveFilterWindowlength = r.ReadLine();
                        if (!string.IsNullOrEmpty(siMoveFilterWindowlength))
                        {
                            ModulePublic.iMoveFilterWindowlength = Int32.Parse(siMoveFilterWindowlength);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }

                        //以下为阻抗窄带参数和电流参数
                        string siMNBI = r.ReadLine();
                        if (!string.IsNullOrEmpty(siMNBI))
                        {
                            ModulePublic.iMNBI = Int32.Parse(siMNBI);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }
                        string sbMNBI = r.ReadLine();
                        if (!string.IsNullOrEmpty(sbMNBI))
                        {
                            ModulePublic.bMNBI = Boolean.Parse(sbMNBI);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }
                        string sbShowVoltage = r.ReadLine();
                        if (!string.IsNullOrEmpty(sbShowVoltage))
                        {
                            ModulePublic.bShowVoltage = Boolean.Parse(sbShowVoltage);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }
                        string sfInvalidAnalysisBeforeTimes = r.ReadLine();
                        if (!string.IsNullOrEmpty(sfInvalidAnalysisBeforeTimes))
                        {
                            ModulePublic.fInvalidAnalysisBeforeTimes = float.Parse(sfInvalidAnalysisBeforeTimes);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }

                        string sfPHCorrectionValue = r.ReadLine();
                        if (!string.IsNullOrEmpty(sfPHCorrectionValue))
                        {
                            ModulePublic.fPHCorrectionValue = float.Parse(sfPHCorrectionValue);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }
                        string siDiagnosticCode = r.ReadLine();
                        if (!string.IsNullOrEmpty(siDiagnosticCode))
                        {
                            ModulePublic.iDiagnosticCode = int.Parse(siDiagnosticCode);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }

                        // Placeholder line. It is read only to keep later fields aligned, and the
                        // writer always puts 0 there.
                        string siRecordmouthTimes = r.ReadLine();   //占位
                        if (string.IsNullOrEmpty(siRecordmouthTimes))
                        {
                            r.Close();
                            return true;
                        }

                        string sbBaselineChange = r.ReadLine();
                        if (!string.IsNullOrEmpty(sbBaselineChange))
                        {
                            ModulePublic.bBaselineChange = bool.Parse(sbBaselineChange);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }

                        string sfPHValifyData = r.ReadLine();
                        if (!string.IsNullOrEmpty(sfPHValifyData))
                        {
                            ModulePublic.fPHValifyData = float.Parse(sfPHValifyData);
                        }
                        else
                        {
                            r.Close();
                            return true;
                        }

                        r.Close();
                    }
                }
                else
                {
                    System.IO.StreamWriter w = null;
                    if (System.IO.File.Exists(Application.StartupPath + "\\MedIni\\AnalyseParameter"))
                    {
                        System.IO.File.Delete(Application.StartupPath + "\\MedIni\\AnalyseParameter");
                    }
                    w = System.IO.File.CreateText(Application.StartupPath + "\\MedIni\\AnalyseParameter");
                
                    w.WriteLine(ModulePublic.DefineRefluxCircle);               //反酸定义标准时间，第2个参数
                    w.WriteLine(ModulePublic.RefluxCircleDisjunction);          //反酸连续性，第3个参数,
                    w.WriteLine(ModulePublic.RefluxCircleAlternation);          //反酸为了连续性定义的交替时间，第4个参数
                    // Strings.Format patterns give one or two decimals. For example, 4 becomes
                    // "4.0" and 4.256 becomes "4.26".
                    w.WriteLine(Strings.Format(ModulePublic.fAcidReflux, "0.0#")); //酸反流值 最后确认			  
                    w.WriteLine(Strings.Format(ModulePublic.fWeaklyAcidReflux, "0.0#")); //弱酸反流值
                    // The weak-alkaline value keeps exactly one decimal, so 7.26 is written as
                    // "7.3".
                    w.WriteLine(Strings.Format(ModulePublic.fWeaklyAlkaline, "0.0")); //弱碱反流值
                    // "0.#" drops a zero fraction, so 60 gives "60" and 60.5 gives "60.5".
                    w.WriteLine(Strings.Format(ModulePublic.fAftermealMinute, "0.#")); //食后时间	
                    w.WriteLine(ModulePublic.DefineRegurgitationCircle);   //反流定义标准时间
                    w.WriteLine(ModulePublic.RegurgitationCircleAlternation);    //反流为了连续性定义的交替时间
                    w.WriteLine(ModulePublic.bValidAnalysisAllTimes);   //有效时间
                    w.WriteLine(Strings.Format(ModulePublic.fValidAnalysisAllTimes, "0.0#"));  //有效时间
                    w.WriteLine(Strings.Format(ModulePublic.fImpendanceCorrectionValue, "0.#"));//阻抗校正系数
                    w.WriteLine(ModulePublic.bDeleteDeviceData);    //是否平滑设备数据
                    w.WriteLine(ModulePublic.bMoveFilterWindows);
                    w.WriteLine(ModulePublic.iMoveFilterWindowlength);
                    w.WriteLine(ModulePublic.iMNBI);
                    w.WriteLine(ModulePublic.bMNBI);
                    w.WriteLine(ModulePublic.bShowVoltage);
                    w.WriteLine(ModulePublic.fInvalidAnalysisBeforeTimes);
                    w.WriteLine(Strings.Format(ModulePublic.fPHCorrectionValue, "0.0#"));//pH校正系数
                    w.WriteLine(Strings.Format(ModulePublic.iDiagnosticCode, "0"));//科室码
                    w.WriteLine(Strings.Format(0, "0"));//占位
                    w.WriteLine(ModulePublic.bBaselineChange);  //沉积物生成
                    w.WriteLine(Strings.Format(ModulePublic.fPHValifyData, "0.0"));//pH最大值				
                  
                    w.Close();
                }               
                return true;
            }
           catch (Exception ex)
            {
                MessageBox.Show("参数设置错误：" + ex.Message.ToString(), "参数设置");
                return false;
            }
        }

        public void SetHScrollBar(System.Windows.Forms.HScrollBar _hscrollbar, int _max, int _min, int _step)
        {
            // Maximum is set before Minimum. WinForms moves the other bound when a new value would
            // cross it, so the order decides what happens when the new range lies wholly above the
            // old one.
            _hscrollbar.Maximum = _max;             //最大
            _hscrollbar.Minimum = _min;             //最小
            _hscrollbar.SmallChange = (int)_step;    //步长	
        }

        /// <summary>
        /// Rebuilds one scale per channel. Impedance channels come first, at 300–3000 in shades of
        /// blue, then pH channels at 0–14 in red. One pH channel gets magenta: the second-to-last
        /// when remote pH is set, otherwise the last. Saved limits from the per-layout ini file
        /// then replace these defaults.
        /// </summary>
        public void biaochi()
        {
            // BRect is replaced with one entry per channel. CustomBiaochi resizes it again to the
            // same total.
            ModulePublic.BRect = new ModulePublic.Biaochi[ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number];
            // Blue steps are 255 divided by the channel count. For example, 7 channels give a step
            // of 36.
            int value = Convert.ToInt32(255.0 / ModulePublic.BRect.Length);
            // Impedance channels take the low indices and pH channels the high ones. The ini file
            // and the colour choice below both rely on this order.
            for (int i = 0; i <= ModulePublic.BRect.Length - 1; i++)
            {
                if (i < ModulePublic.Impedance_channel_number)
                {
                    ModulePublic.BRect[i].MaxValue = 3000;
                    ModulePublic.BRect[i].MinValue = 300;
                    // Channel i gets a blue level of value*i, so channel 0 is black and, with 7
                    // channels, channel 5 gets 180.
                    ModulePublic.BRect[i].clr = Color.FromArgb(0, 0, value * i);

                }
                else
                {
                    // Every pH channel starts red. Only the one chosen below is changed to
                    // magenta.
                    Color valueColor = Color.FromArgb(255,0,0);

                    if ((ModulePublic.bPHRemote && i == ModulePublic.BRect.Length - 2 )||(!ModulePublic.bPHRemote && i == ModulePublic.BRect.Length - 1))
                    {

                        valueColor = Color.FromArgb(255, 0, 255);

                    }

                    ModulePublic.BRect[i].MaxValue = 14;
                    ModulePublic.BRect[i].MinValue = 0;
                    ModulePublic.BRect[i].clr = valueColor;
                }
                // Every scale starts with the text "0.0".
                ModulePublic.BRect[i].txt = "0.0";
            }
            // When the ini file for these channel counts exists, its saved limits replace the
            // defaults set above. Otherwise the defaults stay.
            CustomBiaochi(true, ModulePublic.pH_channel_number, ModulePublic.Impedance_channel_number);
        }
        /// <summary>
        /// The ini file is named after the channel counts, for example "BCKey1-6.ini", and holds
        /// two lines per channel, max then min, impedance channels first. Loading from a missing
        /// file returns false and keeps the current scales. Saving refuses when any scale has a
        /// maximum of 0, but by then CreateText has already replaced the old file with an empty
        /// one.
        /// </summary>
        public bool CustomBiaochi(bool bflag, int ph_chan, int Im_chan)
        {
            // The pH count comes before the impedance count in the name, so 1 pH and 6 impedance
            // channels give "BCKey1-6.ini".
            string file_name = Application.StartupPath + "\\MedIni\\BCKey" + ph_chan.ToString() + "-" + Im_chan.ToString() + ".ini";
            int length = ph_chan + Im_chan;
            // Resize keeps the entries that fit and adds default entries when the array grows.
            Array.Resize(ref ModulePublic.BRect, length);
            int j = 0;
            if (bflag)
            {
                System.IO.StreamReader r = null;
                try
                {
                    if (System.IO.File.Exists(file_name))
                    {
                        r = System.IO.File.OpenText(file_name);
                        j = 0;
                        if (Im_chan >= 1)
                        {
                            for (int i = 0; i <= Im_chan - 1; i++)
                            {
                                // int.Parse throws on an empty or non-numeric line. The catch
                                // shows the message and returns false, and entries already read
                                // keep their new values.
                                ModulePublic.BRect[j].MaxValue = int.Parse(r.ReadLine());
                                ModulePublic.BRect[j].MinValue = int.Parse(r.ReadLine());
                                j += 1;
                            }
                        }
                        if (ph_chan >= 1)
                        {
                            for (int i = 0; i <= ph_chan - 1; i++)
                            {
                                ModulePublic.BRect[j].MaxValue = int.Parse(r.ReadLine());
                                ModulePublic.BRect[j].MinValue = int.Parse(r.ReadLine());
                                j += 1;
                            }
                        }
                        r.Close();
                        return true;
                    }
                    else
                    {
                        return false;
                    }

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message.ToString());
                    return false;
                }

            }
            else
            {
                if (System.IO.File.Exists(file_name))
                {
                    System.IO.File.Delete(file_name);
                }
                System.IO.StreamWriter w = null;
                try
                {
                    // CreateText writes a new empty file before the checks below run.
                    w = System.IO.File.CreateText(file_name);
                    j = 0;
                    if ((Im_chan + ph_chan) < 1)
                    {
                        return false;
                    }
                    // A maximum of 0 is treated as an unset scale, and the save is refused.
                    for (int i = 0; i < (Im_chan + ph_chan); i++)
                    {
                        if (ModulePublic.BRect[i].MaxValue == 0)
                        {
                            return false;
                        }
                    }
                    if (Im_chan >= 1)
                    {
                        for (int i = 0; i <= Im_chan - 1; i++)
                        {
                            w.WriteLine(ModulePublic.BRect[j].MaxValue.ToString());
                            w.WriteLine(ModulePublic.BRect[j].MinValue.ToString());
                            j += 1;
                        }
                    }
                    if (ph_chan >= 1)
                    {
                        for (int i = 0; i <= ph_chan - 1; i++)
                        {
                            w.WriteLine(ModulePublic.BRect[j].MaxValue.ToString());
                            w.WriteLine(ModulePublic.BRect[j].MinValue.ToString());
                            j += 1;
                        }
                    }
                    return true;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message.ToString());
                    return false;
                }
                finally
                {
                    // The finally block closes the writer on every path, which flushes any lines
                    // written to the new file.
                    w.Close();
                }
            }
        }

        /// <summary>
        /// Maps an impedance sample index to a time string through T_data. T_data holds
        /// milliseconds, which are divided by 1000 to get Unix seconds. An index past
        /// data_time.Length*Impedance_fz is clamped to the last one. Any failure gives "00:00:00".
        /// </summary>
        public string DataTime_ConvertToStringSolmeNo(long dataIndex,string sType,bool showDay=false)
        {
            try
            {
                // Without stretched timestamps there is nothing to index, so the fallback text is
                // returned.
                if (ModulePublic.T_data == null)
                    return "00:00:00";

                if (ModulePublic.T_data == null || ! (dataIndex < ModulePublic.data_time.Length*ModulePublic.Impedance_fz))
                {
                   
                    if (ModulePublic.T_data == null)
                        return "00:00:00";
                    // An out-of-range index is clamped to the last stretched sample. For example,
                    // 3600 pH records at 50 Hz give index 179999.
                    dataIndex = ModulePublic.data_time.Length * ModulePublic.Impedance_fz - 1;
                }
                // T_data is in milliseconds, so 65000 becomes 65 s, which formats as "00:01:05".
                long sTime = Convert.ToInt64(ModulePublic.T_data[dataIndex] / 1000);

                string tempString = StampToDateTimeString(sTime,showDay);

                return tempString;
            }
            catch(Exception ex)
            {
                return "00:00:00";
            }
        }
        
        /// <summary>
        /// SolmeNo and SSI data go through T_data. Other sources treat data_time[dataIndex] as
        /// milliseconds since the start. "RealTime" subtracts one day once when the value exceeds
        /// 86400000. For example, 3723500 ms gives "01:02:03", and ".500" is added when showSecond
        /// is set.
        /// </summary>
        public string DataTime_ConverToStringSSI(long dataIndex, string sType,string szDataV,bool showDay=false,bool showSecond=false)
        {
            if (szDataV == "SolmeNo Inc" || szDataV == "SSI")
            {
                return DataTime_ConvertToStringSolmeNo(dataIndex, sType, showDay);
            }
            else
            {
                // An index past the end is clamped to the last impedance sample.
                if (!(dataIndex < ModulePublic.Impedance_data_length))
                {
                    dataIndex = ModulePublic.Impedance_data_length - 1;
                }

                if (dataIndex <= ModulePublic.Impedance_data_length)
                {
                    // ALPHOURS is one day in milliseconds.
                    long ALPHOURS = 86400000;
                    long d_Time = 0;

                    // This check lets dataIndex equal data_time.Length through. The indexing on
                    // the next line then throws.
                    if (dataIndex > ModulePublic.data_time.Length)
                    {
                        return "00:00:00";
                    }

                    d_Time = ModulePublic.data_time[dataIndex];
                    switch (sType)
                    {
                        case "RealTime":
                            {
                                if (d_Time > ALPHOURS)
                                {
                                    d_Time = Convert.ToInt64(d_Time - ALPHOURS);
                                }
                                break;
                            }
                        case "ALLTime":
                            break;
                    }
                    // ms is the remainder below one second, taken before d_Time is cut to whole
                    // seconds.
                    int ms = (int)(d_Time - (d_Time/1000)*1000);
                    d_Time /= 1000;
                    int h = 0;
                    int m = 0;
                    int s = 0;
                    // Hours do not wrap at 24 for "ALLTime", so 90000000 ms gives "25:00:00".
                    // "RealTime" first subtracts a day, which gives "01:00:00".
                    h = (int)(d_Time / 3600);
                    m = Convert.ToInt32((d_Time - h * 3600) / 60);
                    s = Convert.ToInt32(Convert.ToInt32(d_Time - h * 3600) - m * 60);

                    string str = "";
                    str = h.ToString("00");
                    str += ":" + m.ToString("00");
                    str += ":" + s.ToString("00");
                    if (showSecond && ms > 0)
                    {
                        str += "."+ ms.ToString("000");
                    }
                    return str;
                }
                else
                {
                    return "00:00:00  ";
                }
            }
        }

       /// <summary>
       /// Looks for a ready removable drive whose volume label, ignoring spaces and case, is
       /// "ph阻抗". The first match wins and its root goes into _filepath. _allDiskInfo lists the
       /// removable drives seen, or explains that none was found.
       /// </summary>
       public bool GetDrivesFile(ref string _filepath,ref string _allDiskInfo)
        {
            // diskstr keeps the name of the drive last examined, so an exception message can say
            // which drive was being checked.
            string diskstr = "";
            try
            {
                DriveInfo[] driveInfos = System.IO.DriveInfo.GetDrives();
                string[] driveLetter = new string[driveInfos.Length];
                _filepath = "";
                string sDisk="计算机盘符信息";
                bool bExist = false;
                for (int i = 0; i <= driveInfos.Length - 1; i++)
                {
                    diskstr = driveInfos[i].Name;
                    // Only drives that are ready and removable are listed and compared. Other
                    // drives are passed over.
                    if (driveInfos[i].IsReady  && driveInfos[i].DriveType == DriveType.Removable)
                    {

                        if (driveInfos[i].VolumeLabel != null)
                        {
                            sDisk += "\r" + driveInfos[i].Name + driveInfos[i].VolumeLabel;
                        }
                        driveLetter[i] = driveInfos[i].VolumeLabel;
                        // Spaces are removed and the label is lowercased, so "PH 阻抗" matches.
                        if (driveLetter[i].Replace(" ", "").ToLower() == "ph阻抗")
                        {
                            _filepath = driveInfos[i].Name;
                            bExist = true;
                            break;
                        }
                    }
                }
                _allDiskInfo = sDisk;
                // 没有卷标为ph阻抗的盘符时，取App.config中Card_folder设置的存储卡目录
                string sCard = System.Configuration.ConfigurationManager.AppSettings["Card_folder"];
                // The configured card folder is used only when no drive label matched and the
                // folder exists.
                if (!bExist && !string.IsNullOrEmpty(sCard) && Directory.Exists(sCard))
                {
                    // Trailing slashes are trimmed and one separator is added, so a folder given
                    // with or without a final slash yields the same path.
                    _filepath = sCard.TrimEnd('\\', '/') + Path.DirectorySeparatorChar;
                    _allDiskInfo = sDisk + "\r" + _filepath + "ph阻抗";
                    bExist = true;
                }
                if (!bExist)
                {
                    // With no match from either source, the info text is replaced by a prompt to
                    // connect the device.
                    _allDiskInfo = "未发现pH阻抗盘符，请连接设备";
                }
                return bExist;
            }
            catch (Exception ex)
            {
                // On an exception _filepath carries the drive name and the error text instead of a
                // path, and the method returns false.
                _filepath = diskstr + "    " + ex.Message.ToString();
                _allDiskInfo = "pH阻抗盘符查找异常";
                return false;
            }
        }

        //初始化事件标记数组
        public void IniEventDraw()
        {
            // Runs only once. Later calls keep the marks already set, so the drawing arrays are
            // never cleared here.
            if (ModulePublic._EventDraw.CF!=null) return;
            // 2049 slots, one more than the 2048 positions the markers are scaled to. This makes
            // room for the rounded index 2048.
            ModulePublic._EventDraw.CF = new int[2049];
            ModulePublic._EventDraw.SJ = new int[2049 ];
            ModulePublic._EventDraw.FS = new int[2049 ];
            ModulePublic._EventDraw.XT = new int[2049 ];
            ModulePublic._EventDraw.CY = new int[2049 ];
        }

        //清除缓存数据
        public void ClearDataBuffer()
        {
            // Each buffer is nulled so the next load starts from empty arrays. Fields not listed
            // here keep their values.
            if (ModulePublic.P_data !=null )
            {
                // Array.Clear on a jagged array only nulls the row references. Nulling the field
                // then drops the outer array.
                Array.Clear(ModulePublic.P_data, 0, ModulePublic.P_data.Length);
                ModulePublic.P_data = null;
            }
            if (ModulePublic.pH_data != null)
            {
                Array.Clear(ModulePublic.pH_data, 0, ModulePublic.pH_data.Length);
                ModulePublic.pH_data = null;
            }
            if (ModulePublic.T_data != null)
            {
                Array.Clear(ModulePublic.T_data, 0, ModulePublic.T_data.Length);
                ModulePublic.T_data = null;
            }
            if (ModulePublic.MedPICatheter.IChanCode != null)
            {
                Array.Clear(ModulePublic.MedPICatheter.IChanCode, 0, ModulePublic.MedPICatheter.IChanCode.Length);
                ModulePublic.MedPICatheter.IChanCode = null;
            }
            if (ModulePublic.Impedance_data != null)
            {
                Array.Clear(ModulePublic.Impedance_data, 0, ModulePublic.Impedance_data.Length);
                ModulePublic.Impedance_data = null;
            }
            if (ModulePublic.pH_voltage != null)
            {
                Array.Clear(ModulePublic.pH_voltage, 0, ModulePublic.pH_voltage.Length);
                ModulePublic.pH_voltage = null;
            }
            
            if (ModulePublic.data_time != null)
            {
                Array.Clear(ModulePublic.data_time, 0, ModulePublic.data_time.Length);
                ModulePublic.data_time = null;
            }
            if (ModulePublic.temperatureData != null)
            {
                Array.Clear(ModulePublic.temperatureData, 0, ModulePublic.temperatureData.Length);
                ModulePublic.temperatureData = null;
            }
            if (ModulePublic.CurrentA != null)
            {
                Array.Clear(ModulePublic.CurrentA, 0, ModulePublic.CurrentA.Length);
                ModulePublic.CurrentA = null;
            }
            if (ModulePublic.Event_array != null)
            {
                Array.Clear(ModulePublic.Event_array, 0, ModulePublic.Event_array.Length);
                ModulePublic.Event_array = null;
            }
            if (ModulePublic.m_ImpedanceReflux != null)
            {
                Array.Clear(ModulePublic.m_ImpedanceReflux, 0, ModulePublic.m_ImpedanceReflux.Length);
                ModulePublic.m_ImpedanceReflux = null;
            }
            if (ModulePublic.m_ImpedanceRefluxResult != null)
            {
                Array.Clear(ModulePublic.m_ImpedanceRefluxResult, 0, ModulePublic.m_ImpedanceRefluxResult.Length);
                ModulePublic.m_ImpedanceRefluxResult = null;
            }
            if (ModulePublic.AciRefluxImpedance != null)
            {
                Array.Clear(ModulePublic.AciRefluxImpedance, 0, ModulePublic.AciRefluxImpedance.Length);
                ModulePublic.AciRefluxImpedance = null;
            }
            
            // This asks for a full collection and waits for pending finalizers, so the large
            // arrays just released can be collected before the next load allocates new ones.
            System.GC.Collect();
            System.GC.WaitForPendingFinalizers();
        }

        #region 补数据
        /// <summary>
        /// Stretches pH and voltage from ipH_Hz to iIm_Hz per record by linear interpolation,
        /// builds millisecond timestamps in T_data, and copies impedance into P_data. Does nothing
        /// and returns false unless iIm_Hz &gt; ipH_Hz.
        /// </summary>
        public bool InsertDataphmFile(int ipH_Hz,int iIm_Hz)
        {
            try
            {
                // A collection is requested first when stretched data from an earlier call is
                // still held.
                if (ModulePublic.T_data != null)
                    System.GC.Collect();
                if (iIm_Hz > ipH_Hz)
                {
                    // Both lengths are captured before the arrays are resized, because
                    // pH_data_length is overwritten below.
                    long phLength = ModulePublic.pH_data_length;
                    long ImLength = ModulePublic.Impedance_data_length;                
                    // merge_value is the integer ratio of the rates. The buffer is resized to
                    // phLength*iIm_Hz, so these agree only when ipH_Hz is 1. For example, rates 1
                    // and 50 give 50 points per original sample.
                    int merge_value = iIm_Hz / ipH_Hz;
                  
                    for (int i = 0; i <= ModulePublic.pH_channel_number - 1; i++)
                    {
                        // The last original value is saved before the resize, because the
                        // interpolation loop may overwrite its slot.
                        float lastpHvalue = ModulePublic.pH_data[i][(int)phLength - 1];
                        Array.Resize(ref ModulePublic.pH_data[i], (int)phLength * iIm_Hz);

                        //向前插值处理
                        for (int j = (int)phLength - 2; j >= 0; j--)
                        {
                            // The loop runs from the end backwards, so each original sample j is
                            // read before its block j*merge_value+k is written. With samples 4 and
                            // 6 and merge 2, the result is 4, 5, 6, 6.
                            float offset = ModulePublic.pH_data[i][j + 1] - ModulePublic.pH_data[i][j];
                            offset /= merge_value;
                            for (int k = merge_value - 1; k >= 0; k--)
                            {
                                ModulePublic.pH_data[i][j * merge_value + k] = ModulePublic.pH_data[i][j] + k * offset;
                            }
                        }
                        // The last original sample has no neighbour, so its whole block repeats
                        // the saved value.
                        for (int k = merge_value - 1; k >= 0; k--)
                        {
                            if (((int)phLength - 1) * merge_value + k < ModulePublic.pH_data[i].Length)
                            {
                                ModulePublic.pH_data[i][((int)phLength - 1) * merge_value + k] = lastpHvalue;
                            }
                        }

                        // Voltage is stretched the same way as pH, with its own saved last value.
                        float lastVoltageValue = ModulePublic.pH_voltage[i][(int)phLength - 1];
                        Array.Resize(ref ModulePublic.pH_voltage[i], (int)phLength * iIm_Hz);

                        //向前插值处理
                        for (int j = (int)phLength - 2; j >= 0; j--)
                        {
                            float offset = ModulePublic.pH_voltage[i][j + 1] - ModulePublic.pH_voltage[i][j];
                            offset /= merge_value;
                            for (int k = merge_value - 1; k >= 0; k--)
                            {
                                ModulePublic.pH_voltage[i][j * merge_value + k] = ModulePublic.pH_voltage[i][j] + k * offset;
                            }
                        }
                        for (int k = merge_value - 1; k >= 0; k--)
                        {
                            if (((int)phLength - 1) * merge_value + k < ModulePublic.pH_voltage[i].Length)
                            {
                                ModulePublic.pH_voltage[i][((int)phLength - 1) * merge_value + k] = lastVoltageValue;
                            }
                        }
                    }

                    // pH_data_length now counts stretched samples, so it equals phLength*iIm_Hz.
                    ModulePublic.pH_data_length = (int)phLength * iIm_Hz;

                    // Milliseconds between stretched points. For example, 50 Hz gives 20 ms, so
                    // record i at second t gives t*1000, t*1000+20, and so on.
                    int inten = Convert.ToInt32(1000 / iIm_Hz);
                    //补数据
                    ModulePublic.T_data = new long[(int)phLength * iIm_Hz];
                    for (int i = 0; i <= ModulePublic.data_time.Length - 1; i++)
                    {
                        for (int j = 0; j <= iIm_Hz - 1; j++)
                        {
                            if ((i * iIm_Hz + j) < ModulePublic.T_data.Length)
                            {
                                // data_time is taken as seconds per pH record. Each stretched
                                // point adds j*inten milliseconds to that second.
                                ModulePublic.T_data[i * iIm_Hz + j] = Convert.ToInt64(ModulePublic.data_time[i] * 1000 + j * inten);
                            }
                        }
                    }

                    //拷贝阻抗数据
                    if (ModulePublic.P_data ==null)
                    {
                         // P_data is allocated only when it is null, but each row is replaced
                         // below, so earlier contents are not kept.
                         ModulePublic.P_data = new float[ModulePublic.Impedance_channel_number][];                            
                    }
                    for (int i = 0; i <=  ModulePublic.Impedance_channel_number-1; i++)
                    {
                        ModulePublic.P_data[i] = new float[ModulePublic.Impedance_data_length];
                        for (int j = 0; j <=  ModulePublic.Impedance_data_length-1; j++)
                        {
                            // P_data holds a separate copy of the impedance data, which
                            // SaveAs_SSIdata writes.
                            ModulePublic.P_data[i][j] = ModulePublic.Impedance_data[i][j];
                        }
                    }
                    
                    return true;
                }
                else
                {
                    return false;
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "InsertDataphmFile_ERROR");   
                return false;
            }
        }
        #endregion
        
        #region 事件标记
        /// <summary>
        /// 按2048点采样ph数据，标记反酸位置
        /// </summary>
        /// <param name="_phdata"></param>
        public bool CalPH40(float[] _phdata, int lLength)
        {            
            // nn scales sample positions onto 2048 drawing slots. For example, 4096 samples give
            // 0.5.
            float nn = (float)(2048.0 / lLength);
            try
            {
                for (int i = 0; i <= lLength - 1; i++)
                {
                    // Convert.ToInt32 rounds halves to even, so with 4096 samples i=1 maps to slot
                    // 0 and i=3 maps to slot 2.
                    int k = Convert.ToInt32(nn * i);

                    if (_phdata[i] < ModulePublic.fAcidReflux)
                    {
                        if (k < 2048)
                        {
                            ModulePublic._EventDraw.FS[k] = 1;
                        }

                    }
                    else
                    {
                        if (k < 2048)
                        {
                            // A slot already marked acid stays 1, so one acid sample among those
                            // mapped to a slot is enough to mark it.
                            if (ModulePublic._EventDraw.FS[k] != 1)
                            {
                                ModulePublic._EventDraw.FS[k] = 0;
                            }
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
           
        }

        /// <summary>
        /// 根据电标记事件计算事件绘制状态
        /// </summary>
        /// <param name="lLength"></param>
        /// <returns></returns>
        public bool calPHStatus(int lLength)
        {

            try
            {
                if (ModulePublic.Event_array==null)
                {
                    return false;
                }
                // The same 2048-slot scaling as CalPH40, applied to the event order.
                float nn = (float)(2048.0 / lLength);
                int ipos = 0;
                int ichifang = 0;
                int isleep = 0;
                for (int i = 0; i <= lLength - 1; i++)
                {
                    ipos =Convert.ToInt32( nn * i);
                    // Slot 2048 itself is still written, which is why the arrays hold 2049
                    // entries.
                    if (ipos > 2048)
                    {
                        break;
                    }
                    // Callers pass the event count as lLength, so i runs over the events and a
                    // marker's position comes from its order i, not from the event's own index.
                    switch (ModulePublic.Event_array[i].event_id)
                    {
                        // 1006 marks only the XT array and does not affect the open spans.
                        case 1006:
                            {
                                ModulePublic._EventDraw.XT[ipos] = 1;//校准
                                break;
                            }
                        // 1003 and 1004 open and close the span tracked by ichifang. Both mark the
                        // CF slot.
                        case 1003:
                            {
                                //事件开始更改ichifang的状态
                                if (ichifang == 0)
                                {
                                    ichifang = 1;
                                }
                                ModulePublic._EventDraw.CF[ipos] = 1;
                                break;
                            }
                        case 1004:
                            {
                                if (ichifang == 1)
                                {
                                    ichifang = 0;
                                }
                                ModulePublic._EventDraw.CF[ipos] = 1;
                                break;
                            }
                        // 1001 and 1002 open and close the span tracked by isleep. Both mark the
                        // SJ slot.
                        case 1001:
                            {
                                if (isleep == 0)
                                {
                                    isleep = 1;
                                }
                                ModulePublic._EventDraw.SJ[ipos] = 1;
                                break;
                            }
                        case 1002:
                            {
                                if (isleep == 1)
                                {
                                    isleep = 0;
                                }
                                ModulePublic._EventDraw.SJ[ipos] = 1;
                                break;
                            }
                        // 1009 marks only the CY array.
                        case 1009:
                            {
                                ModulePublic._EventDraw.CY[ipos] = 1;
                                break;
                            }
                        default:
                            {
                                //正在吃饭或者正在睡觉阶段的电标记直接打到阻抗图上
                                if (ichifang == 1)
                                {
                                    ModulePublic._EventDraw.CF[ipos] = 1;
                                }
                                else if (isleep == 1)
                                {
                                    ModulePublic._EventDraw.SJ[ipos] = 1;
                                }
                                break;
                            }
                    }
                }

                return true;
               }
            catch (Exception ex)
            {
                return false;
            }
        }
        #endregion

        #region 文件转换操作
        //保存为SSI格式数据
        public bool SaveAs_SSIdata(System.IO.Stream myStream)
        {
            try
            {

                // A null stream skips everything and returns false.
                if (myStream != null)
                {
                    System.IO.BinaryWriter w = null;
                    w = new System.IO.BinaryWriter(myStream);

                    string s = "SSI ph-Impedance Data";
                    w.Write(s);
                    s = "Hz";
                    w.Write(s);
                    w.Write(ModulePublic.Impedance_fz);
                    
                    s = "DATA LENGTH";
                    w.Write(s);

                    // Impedance_data_length is the record count for every channel block that
                    // follows, and for the timestamp block too.
                    w.Write(ModulePublic.Impedance_data_length);                    
                    w.Write(ModulePublic.Impedance_channel_number);
                    w.Write(ModulePublic.pH_channel_number);
                    // P_data, pH_data and T_data must each hold at least Impedance_data_length
                    // entries, which InsertDataphmFile provides by stretching pH and building
                    // T_data.
                    if (ModulePublic.Impedance_data_length > 0)
                    {
                        for (int i = 0; i <= ModulePublic.Impedance_channel_number - 1; i++)
                        {
                            for (int j = 0; j <= ModulePublic.Impedance_data_length - 1; j++)
                            {
                                // Channel-major order: every sample of impedance channel 0, then
                                // channel 1, and so on, which ReadSSI_DATA reads back the same
                                // way.
                                w.Write(Convert.ToSingle(ModulePublic.P_data[i][j]));
                            }
                        }
                        for (int i = 0; i <= ModulePublic.pH_channel_number - 1; i++)
                        {
                            for (int j = 0; j <= ModulePublic.Impedance_data_length -1 ; j++)
                            {
                                w.Write(Convert.ToSingle(ModulePublic.pH_data[i][j]));
                            }
                        }

                        for (int i = 0; i <= ModulePublic.Impedance_data_length - 1; i++)
                        {
                            // The timestamps come last, one Int64 per record, taken from the
                            // stretched T_data.
                            w.Write(ModulePublic.T_data[i]);
                        }
                    }

                    s = "EVENT ARRAY LENGTH";
                    w.Write(s);
                    int e_length = 0;
                    if (ModulePublic.Event_array != null)
                    {
                        e_length = ModulePublic.Event_array.Length;
                    }
                    w.Write(e_length);                  
                    if (e_length > 0)
                    {
                        for (int i = 0; i <= e_length - 1; i++)
                        {
                            // SSI events carry no bflag. ReadSSI_DATA leaves it false, and the
                            // checks that filter on bflag then skip these events.
                            w.Write(ModulePublic.Event_array[i].index * (ModulePublic.szDataVersion == "SSI" ? 1 : ModulePublic.Impedance_fz));
                            w.Write(ModulePublic.Event_array[i].event_id);
                            w.Write(ModulePublic.Event_array[i].sEventName);
                            w.Write(ModulePublic.Event_array[i].sDaytime);
                            w.Write(ModulePublic.Event_array[i].iday);
                        }
                    }
                    // ReadSSI_DATA requires this exact end marker. Anything else makes it report
                    // the file as bad.
                    s = "FINISH END";
                    w.Write(s);
                    // Closing the writer also closes the stream, so the following Close call on
                    // the stream has no further effect.
                    w.Close();
                    myStream.Close();
                    return true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "SaveAs_SSIdata_ERROR");   
                return false;
            }
            // Reached only when the stream was null.
            return false;
        }
       
        /// <summary>
        /// Imports an SSI text export. The "Ph Array" block must come before "Impedance Array",
        /// because the impedance rate is derived from pH_data_length and the loop bound uses
        /// data_time. Every pH line fills 64 timestamp slots, one every 15 ms. For example, o=5
        /// adds 78, from integer division of 5000/64.
        /// </summary>
        public bool Read_DataSSI_TxtFile(string file_name)
        {
            try
            {
                if (!System.IO.File.Exists(file_name))
                {
                    MessageBox.Show("该文件不存在");   
                    return false;
                }
                System.IO.StreamReader sr = null;
                bool bChange = false;
                bool bflag = false;//判断是否有ph数据

                // The file is scanned line by line for the two section headings. Lines outside
                // those sections are skipped.
                sr = System.IO.File.OpenText(file_name);

                while (sr.EndOfStream == false)
                {
                    string str = sr.ReadLine().ToString();
                    if (str == "Ph Array")
                    {
                        // The count line is tab-separated, and only its first field is used as the
                        // number of pH records.
                        str = sr.ReadLine().ToString();
                        string[] str_te = str.Split('\t');
                        ModulePublic.pH_data_length = long.Parse(str_te[0]);//读取pH的数据个数
                        ModulePublic.pH_sensor_number = 1;
                        ModulePublic.MedPICatheter.PNumber = 1;
                        ModulePublic.pH_channel_number = ModulePublic.MedPICatheter.PNumber;
                        // The layout is fixed at one pH channel and six impedance channels,
                        // whatever the file holds.
                        ModulePublic.MedPICatheter.IPotNumber = ModulePublic.MedPICatheter.INumber = 6;
                       
                        ModulePublic.Impedance_sensor_number = ModulePublic.MedPICatheter.IPotNumber;
                        ModulePublic.Impedance_channel_number = ModulePublic.MedPICatheter.INumber;
                        ModulePublic.RunChannels = ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number;
                        ModulePublic.pH_data = new float[ModulePublic.pH_sensor_number][];
                        ModulePublic.pH_voltage = new float[ModulePublic.pH_sensor_number][];

                        for (int i = 0; i <= ModulePublic.pH_sensor_number - 1; i++)
                        {
                            ModulePublic.pH_data[i] = new float[(int)ModulePublic.pH_data_length];
                            ModulePublic.pH_voltage[i] = new float[(int)ModulePublic.pH_data_length];
                        }

                        // data_time holds 64 slots per pH line, so its length is
                        // pH_data_length*64.
                        ModulePublic.data_time = new long[(int)ModulePublic.pH_data_length * 64];
                        // The line after the count is a header and is skipped.
                        str = sr.ReadLine().ToString();//读取pH数据
                        for (int j = 0; j <= ModulePublic.pH_data_length - 1; j++)
                        {
                            str = sr.ReadLine();
                            string[] str_te1 = str.Split('\t');
                            for (int o = 0; o < 64; o++)
                            {
                                ModulePublic.data_time[j * 64 + o] = (long.Parse(str_te1[0]) + o * 1000 / 64);

                                // pH_data is set inside the inner loop, so each pH record simply
                                // takes column 1 of its line.
                                ModulePublic.pH_data[0][j] = float.Parse(str_te1[1]);
                            }
                        }
                    }
                    else
                        if (str == "Impedance Array")
                        {
                            str = sr.ReadLine().ToString();//读取阻抗数据的个数及阻抗电极数目
                            // The count line ends in an extra character, which is dropped before
                            // parsing.
                            str = str.Substring(0, str.Length - 1);
                            // The count is parsed as an int, so a count above int.MaxValue throws.
                            ModulePublic.Impedance_data_length = int.Parse(str);
                            ModulePublic.Impedance_sensor_number = 6;
                            ModulePublic.Impedance_channel_number = 6;
                            // Both lengths are integers, so this ratio is truncated before it
                            // becomes a double. Values in [63,65) snap to 64, values in [49,51)
                            // snap to 50, and anything else is rounded.
                            double tmp_fz = ModulePublic.Impedance_data_length / ModulePublic.pH_data_length;
                            if (tmp_fz >= 63 && tmp_fz < 65)
                            {
                                ModulePublic.Device_fz = 64;
                            }
                            else
                                if (tmp_fz >= 49 && tmp_fz < 51)
                                {
                                    ModulePublic.Device_fz = 50;
                                }
                                else
                                {
                                    ModulePublic.Device_fz = (int)Math.Round(tmp_fz);
                                }
                            // The impedance rate follows the snapped device rate.
                            ModulePublic.Impedance_fz = (int)(ModulePublic.Device_fz);
                            ModulePublic.Impedance_data = new float[ModulePublic.Impedance_sensor_number][];
                            for (int i = 0; i <= ModulePublic.Impedance_sensor_number - 1; i++)
                            {
                                ModulePublic.Impedance_data[i] = new float[(int)ModulePublic.Impedance_data_length];
                                for (int j = 0; j < ModulePublic.Impedance_data_length; j++)
                                {
                                    ModulePublic.Impedance_data[i][j] = 0f;
                                }
                            }

                            // A header line comes before the impedance values and is skipped.
                            str = sr.ReadLine().ToString();//读取阻抗数据
                            for (int i = 0; i <= ModulePublic.Impedance_data_length - 1; i++)
                            {
                                if (i / ModulePublic.Device_fz >= ModulePublic.data_time.Length)
                                {
                                    break;
                                }
                                str = sr.ReadLine().ToString();
                                string[] str_te2 = str.Split('\t');
                                if (str_te2.Length != 0)

                                {
                                    // Column 0 of each impedance line is skipped, and columns 1
                                    // onward fill channels 0, 1, and so on. A line with more than
                                    // seven columns throws.
                                    for (short j = 1; j <= str_te2.Length - 1; j++)
                                    {
                                        ModulePublic.Impedance_data[j - 1][i] = float.Parse(str_te2[j]);
                                    }
                                }
                            }

                        }
                }
                // Marking the source as "SSI" makes DataTime_ConverToStringSSI send time lookups
                // to DataTime_ConvertToStringSolmeNo.
                ModulePublic.szDataVersion = "SSI";
                ModulePublic.Event_array = null;
                ModulePublic.temperatureData = null; //ssi数据没有温度数值
                // Every record starts as valid, because this format carries no invalid flags.
                ModulePublic.Invalid_data = new bool[ModulePublic.pH_data_length];
                sr.Close();
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "Read_DataSSI_TxtFile_ERROR");   
                return false;
            }
        }

        /// <summary>
        /// Imports a Python text export. The pH values are not read: each of the pH_data_length
        /// entries is set to 6.8, and timestamps repeat 0–980 ms in steps of 20 for every entry.
        /// Impedance follows as one value per line, channel by channel, Impedance_data_length lines
        /// per channel, each shifted by +2000.
        /// </summary>
        public bool Read_DataPython_TxtFile(string file_name)
        {
            try
            {
                if (!System.IO.File.Exists(file_name))
                {
                    MessageBox.Show("该文件不存在");    
                    return false;
                }
                System.IO.StreamReader sr = null;
                bool bChange = false;
                bool bflag = false;//判断是否有ph数据

                sr = System.IO.File.OpenText(file_name);
                // The channel counts are set before the file is scanned, so the biaochi call below
                // sizes its scales from them.
                ModulePublic.Impedance_channel_number = 6;      //设置通道变量
                ModulePublic.MedPICatheter.PNumber = 1;
                ModulePublic.pH_channel_number = ModulePublic.MedPICatheter.PNumber;

                // The scales are built before the channel counts are final. They are based on the
                // six impedance and one pH channel set just above.
                biaochi();
                while (sr.EndOfStream == false)
                {
                    string str = sr.ReadLine().ToString();
                    if (str == "Ph Array")
                    {
                        str = sr.ReadLine().ToString();
                        string[] str_te = str.Split('\t');
                        ModulePublic.pH_data_length = long.Parse(str_te[0]);//读取pH的数据个数
                        ModulePublic.pH_sensor_number = 1;
                        ModulePublic.MedPICatheter.PNumber = 1;
                        ModulePublic.pH_channel_number = ModulePublic.MedPICatheter.PNumber;
                        ModulePublic.MedPICatheter.IPotNumber = ModulePublic.MedPICatheter.INumber = 6;
                   
                        ModulePublic.Impedance_sensor_number = ModulePublic.MedPICatheter.IPotNumber;
                        ModulePublic.Impedance_channel_number = ModulePublic.MedPICatheter.INumber;
                        ModulePublic.RunChannels = ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number;
                        ModulePublic.pH_data = new float[ModulePublic.pH_sensor_number][];
                        ModulePublic.pH_voltage = new float[ModulePublic.pH_sensor_number][];
 
                        for (int i = 0; i <= ModulePublic.pH_sensor_number - 1; i++)
                        {
                            ModulePublic.pH_data[i] = new float[(int)ModulePublic.pH_data_length];
                            ModulePublic.pH_voltage[i] = new float[(int)ModulePublic.pH_data_length];
                        }

                        // data_time holds 50 slots per pH record, so the impedance rate is taken
                        // as 50.
                        ModulePublic.data_time = new long[(int)ModulePublic.pH_data_length * 50];
                        str = sr.ReadLine().ToString();//读取pH数据
                        for (int j = 0; j <= ModulePublic.pH_data_length - 1; j++)
                        {
                            for (int o = 0; o < 50; o++)
                            {
                                // The timestamps repeat 0, 20, ..., 980 for every record, so they
                                // carry no time of day.
                                ModulePublic.data_time[j * 50 + o] = (o * 1000 / 50);

                                ModulePublic.pH_data[0][j] = (float)6.8;
                            }
                        }
                    }
                    else
                        if (str == "Impedance Array")
                        {
                            str = sr.ReadLine().ToString();//读取阻抗数据的个数及阻抗电极数目
                            str = str.Substring(0, str.Length - 1);
                            ModulePublic.Impedance_data_length = int.Parse(str);
                            ModulePublic.Impedance_sensor_number = 6;
                            ModulePublic.Impedance_channel_number = 6;
                            // Both lengths are integers, so the ratio is truncated before it
                            // becomes a double. Math.Round then changes nothing.
                            double tmp_fz = ModulePublic.Impedance_data_length / ModulePublic.pH_data_length;

                            // Unlike the SSI importer, no snapping to 50 or 64 happens here.
                            ModulePublic.Device_fz = (int)Math.Round(tmp_fz);
                            ModulePublic.Impedance_fz = (int)(ModulePublic.Device_fz);
                            ModulePublic.Impedance_data = new float[ModulePublic.Impedance_sensor_number][];
                            for (int i = 0; i <= ModulePublic.Impedance_sensor_number - 1; i++)
                            {
                                ModulePublic.Impedance_data[i] = new float[ModulePublic.Impedance_data_length];
                            }

                            str = sr.ReadLine().ToString();//读取阻抗数据
                            int pos = -1;
                            // The file lists all values of channel 0, then all values of channel
                            // 1, and so on, so six channels need Impedance_data_length*6 lines.
                            for (int i = 0; i <= ModulePublic.Impedance_data_length * 6 - 1; i++)
                            {
                                if (i / ModulePublic.Device_fz >= ModulePublic.data_time.Length)
                                {
                                    break;
                                }
                                // i_Column wraps every Impedance_data_length values. Each wrap
                                // moves pos to the next channel, so the first value goes to
                                // channel 0.
                                long i_Column = i % ModulePublic.Impedance_data_length;
                                //每个通道的数据依次排列
                               
                                if (i_Column == 0)
                                {
                                    pos++;
                                }
                                str = sr.ReadLine().ToString();

                                ModulePublic.Impedance_data[pos][i_Column] = float.Parse(str)+2000;                              
                            }
                        }
                }
                // Any value other than the two handled by DataTime_ConverToStringSSI sends time
                // lookups to the data_time branch.
                ModulePublic.szDataVersion = "PYTHON";
                ModulePublic.Event_array = null;
                ModulePublic.temperatureData = null;
                ModulePublic.Invalid_data = new bool[ModulePublic.pH_data_length];
                sr.Close();
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "Read_DataPYTHON_TxtFile_ERROR");  
                return false;
            }
        }

        /// <summary>
        /// Reads the layout written by SaveAs_SSIdata. A wrong marker sets bchange and reports
        /// "文件打开异常". A catheter with exactly four impedance channels is labelled "MS-p1-I5-04", and
        /// any other count clears the type.
        /// </summary>
        public bool ReadSSI_DATA(string file_name)
        {
            try
            {
                System.IO.Stream myStream = null;
                System.IO.BinaryReader r = null;
                if (!System.IO.File.Exists(file_name))
                {
                    MessageBox.Show("该文件不存在");    
                    return false;
                }
                // The stream is opened before any marker check. Each failing check only sets
                // bchange, and control falls through to the single exit below.
                myStream = new System.IO.FileStream(file_name, System.IO.FileMode.Open);

                if (myStream != null)
                {
                    r = new System.IO.BinaryReader(myStream);


                    string s = "";
                    bool bchange = false;

                    // Each marker check below nests inside the one before it, so the first
                    // mismatch skips everything after it.
                    s = r.ReadString();
                    if (s != "SSI ph-Impedance Data")
                    {
                        bchange = true;
                    }
                    else
                    {
                        //SolmeNo Inc时 szDataVersion为SolmeNo Inc
                        ModulePublic.szDataVersion = "SSI";
                        s = r.ReadString();
                        if (s != "Hz")
                        {
                            bchange = true;
                        }
                        else
                        {
                            // Impedance_fz takes the stored device rate here. SolmenoRead_DataV14
                            // instead forces 50.
                            ModulePublic.Device_fz = r.ReadInt32();//获取采集频率
                            ModulePublic.Impedance_fz = ModulePublic.Device_fz;

                            s = r.ReadString();

                            if (s != "DATA LENGTH")
                            {
                                bchange = true;
                            }
                            else
                            {
                                // NewCatheter below replaces these arrays with the default
                                // eight-ring geometry, so only its values remain.
                                ModulePublic.MedPICatheter.ZPot= new float[ModulePublic.Impedance_channel_number];
                                ModulePublic.MedPICatheter.PPot = new float[ModulePublic.pH_channel_number];
                                NewCatheter();
                                ModulePublic.Impedance_data_length = r.ReadInt64();
                                ModulePublic.Impedance_channel_number = r.ReadInt32();
                                // INumber and PNumber take the counts from the file after
                                // NewCatheter runs. The geometry arrays keep their default sizes.
                                ModulePublic.MedPICatheter.INumber = ModulePublic.Impedance_channel_number;
                                ModulePublic.pH_channel_number = r.ReadInt32();
                                ModulePublic.MedPICatheter.PNumber = ModulePublic.pH_channel_number;
                                // Each sample takes 8 bytes of time plus 4 bytes for every
                                // impedance and pH channel.
                                EnsureAvailable(myStream, ModulePublic.Impedance_data_length, 8 + 4L * (Math.Max(ModulePublic.Impedance_channel_number, 0) + Math.Max(ModulePublic.pH_channel_number, 0)));
                                ModulePublic.RunChannels = ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number;
                               
                               
                                // Each data array is replaced with one row per channel from the
                                // file. The rows are filled only when the length is positive.
                                ModulePublic.P_data = new float[ModulePublic.Impedance_channel_number][];
                                ModulePublic.Impedance_data = new float[ModulePublic.Impedance_channel_number][];
                                ModulePublic.pH_data = new float[ModulePublic.pH_channel_number][];
                                ModulePublic.pH_voltage = new float[ModulePublic.pH_channel_number][];
                                if (ModulePublic.Impedance_data_length > 0)
                                {
                                    for (int i = 0; i <= ModulePublic.Impedance_channel_number - 1; i++)
                                    {
                                        ModulePublic.P_data[i] = new float[ModulePublic.Impedance_data_length];
                                        for (int j = 0; j <= ModulePublic.Impedance_data_length - 1; j++)
                                        {
                                            ModulePublic.P_data[i][j] = r.ReadSingle();
                                        }
                                        // Clone gives Impedance_data its own copy, so later
                                        // changes to one array do not alter the other.
                                        ModulePublic.Impedance_data[i] = (float[])ModulePublic.P_data[i].Clone();
                                    }
                                    for (int i = 0; i <= ModulePublic.pH_channel_number - 1; i++)
                                    {
                                        // In this layout pH is stored at the impedance rate, so
                                        // each pH row is Impedance_data_length long and the
                                        // voltage rows stay at zero.
                                        ModulePublic.pH_data[i] = new float[ModulePublic.Impedance_data_length-1+1];
                                        ModulePublic.pH_voltage[i] = new float[ModulePublic.Impedance_data_length];
                                        for (int j = 0; j <= ModulePublic.Impedance_data_length - 1; j++)
                                        {
                                            ModulePublic.pH_data[i][j] = r.ReadSingle();
                                        }
                                    }
                                    ModulePublic.data_time = new long[ModulePublic.Impedance_data_length - 1 + 1];
                                    for (int i = 0; i <= ModulePublic.Impedance_data_length - 1; i++)
                                    {
                                        ModulePublic.data_time[i] = r.ReadInt64();
                                    }
                                    // T_data and data_time become the same array object, so a
                                    // change made through either name shows in both.
                                    ModulePublic.T_data = ModulePublic.data_time;
                                    ModulePublic.pH_data_length = ModulePublic.Impedance_data_length;
                                }

                                s = r.ReadString();
                                ModulePublic.temperatureData = null;
                                // Every record starts as valid, and there is no temperature for
                                // this format.
                                ModulePublic.Invalid_data = new bool[ModulePublic.pH_data_length];
                                if (s != "EVENT ARRAY LENGTH")
                                {
                                    bchange = true;
                                }
                                else
                                {
                                    int event_length = 0;
                                    event_length = r.ReadInt32();
                                    EnsureAvailable(myStream, event_length, 18);
                                    if (event_length > 0)
                                    {
                                        ModulePublic.Event_array = new ModulePublic.EventArray[event_length];
                                        for (int i = 0; i <= event_length - 1; i++)
                                        {
                                            // The event index is stored as written. SaveAs_SSIdata
                                            // multiplies it by Impedance_fz unless the source was
                                            // already SSI.
                                            ModulePublic.Event_array[i].index = r.ReadInt64();
                                            ModulePublic.Event_array[i].event_id = r.ReadInt32();
                                            ModulePublic.Event_array[i].sEventName = r.ReadString();
                                            ModulePublic.Event_array[i].sDaytime = r.ReadString();
                                            ModulePublic.Event_array[i].iday = r.ReadInt32();
                                        }
                                    }
                                    else
                                    {
                                        ModulePublic.Event_array = null;
                                    }
                                    s = r.ReadString();

                                    if (s != "FINISH END")
                                    {
                                        bchange = true;
                                    }else
                                        {
                                        if (ModulePublic.Impedance_channel_number != 4)
                                        {
                                            ModulePublic.MedPICatheter.sCatheterType = "";
                                        }else
                                        {
                                            ModulePublic.MedPICatheter.sCatheterType = "MS-p1-I5-04";
                                        }
                                    }

                                }

                            }
                        }
                    }

                    // Every failed marker check ends here. The message is shown, and both the
                    // reader and the stream are closed.
                    if (bchange)
                    {
                        MessageBox.Show("文件打开异常");    
                            r.Close();
                            myStream.Close();
                        return false;
                    }
                    
                    r.Close();
                    myStream.Close();
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "ReadSSI_DATA_ERROR");  
                return false;
            }
        }
        #endregion

        #region 统计诊断和分析评价参数读取
        //统计诊断和分析评价参数读取

        public bool AnalyseDataRead()
        {
            // CurrentlyFileId selects the stored analysis row for the study that is open.
            DataTable _table = studyBusiness.GetAnalyseDataByID(ModulePublic.CurrentlyFileId);

            if (_table != null && _table.Rows.Count > 0)
            {
                // Each statistic is copied as its string form, so blank database values become
                // empty strings.
                ModulePublic.iUprightTime = _table.Rows[0]["iUprightTime"].ToString(); 
                ModulePublic.iSupineTime = _table.Rows[0]["iSupineTime"].ToString();
                ModulePublic.iTime_sum = _table.Rows[0]["iTime_sum"].ToString();

                ModulePublic.iUprightPercentage = _table.Rows[0]["iUprightPercentage"].ToString();
                ModulePublic.iSupinePercentage = _table.Rows[0]["iSupinePercentage"].ToString();
                ModulePublic.iPercentage_sum = _table.Rows[0]["iPercentage_sum"].ToString();

                ModulePublic.iRefluxUprightTime = _table.Rows[0]["iRefluxUprightTime"].ToString();
                ModulePublic.iRefluxSupineTime = _table.Rows[0]["iRefluxSupineTime"].ToString();
                ModulePublic.iRefluxTime_sum = _table.Rows[0]["iRefluxTime_sum"].ToString();

                ModulePublic.iRefluxUprightPercentage = _table.Rows[0]["iRefluxUprightPercentage"].ToString();
                ModulePublic.iRefluxSupinePercentage = _table.Rows[0]["iRefluxSupinePercentage"].ToString();
                ModulePublic.iRefluxPercentage_sum = _table.Rows[0]["iRefluxPercentage_sum"].ToString();

                ModulePublic.iRefluxCircle_Upright = _table.Rows[0]["iRefluxCircle_Upright"].ToString();
                ModulePublic.iRefluxCircle_Supine = _table.Rows[0]["iRefluxCircle_Supine"].ToString();
                ModulePublic.iRefluxCircle_sum = _table.Rows[0]["iRefluxCircle_sum"].ToString();

                ModulePublic.iRefluxUprightL5 = _table.Rows[0]["iRefluxUprightL5"].ToString();
                ModulePublic.iRefluxSupineL5 = _table.Rows[0]["iRefluxSupineL5"].ToString();
                ModulePublic.iRefluxL5_sum = _table.Rows[0]["iRefluxL5_sum"].ToString();

                ModulePublic.iMaxRefluxUprightTime = _table.Rows[0]["iMaxRefluxUprightTime"].ToString();
                ModulePublic.iMaxRefluxSupineTime = _table.Rows[0]["iMaxRefluxSupineTime"].ToString();
                ModulePublic.iMaxRefluxTime_sum = _table.Rows[0]["iMaxRefluxTime_sum"].ToString();

                ModulePublic.iMinPHUprigth = _table.Rows[0]["iMinPHUprigth"].ToString();
                ModulePublic.iMinPHSupine = _table.Rows[0]["iMinPHSupine"].ToString();
                ModulePublic.iMinPH_sum = _table.Rows[0]["iMinPH_sum"].ToString();

                if (_table.Rows[0]["iUprightTime"] != null)
                {
                    ModulePublic.fDeMeester = (float)Convert.ToDouble( _table.Rows[0]["iUprightTime"].ToString());
                }
                
                return true;
            }
            else
            {
                // No stored row means the study has not been analysed yet. All the statistic
                // fields keep their earlier values.
                System.Windows.Forms.MessageBox.Show("此数据未进行分析参数和诊断报告！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return false;
            }

        }

        /// <summary>
        /// 通过传入ID读取诊断报告信息
        /// 
        /// </summary>
        public void DiagnoseResultRead()
        {
            // With no row, doctor_advice and diagnose_result keep their earlier values.
            DataTable _table = studyBusiness.GetDiagnoseReportByID(ModulePublic.CurrentlyFileId);
            if (_table != null && _table.Rows.Count > 0)
            {
                ModulePublic.doctor_advice = _table.Rows[0]["医生建议"].ToString();
                ModulePublic.diagnose_result = _table.Rows[0]["诊断结果"].ToString();
            }
        }

        #endregion

        #region 自动分析部分
        /// <summary>
        /// Finds acid reflux episodes in data. Raw runs below fAcidReflux are found first, then
        /// gaps shorter than RefluxCircleAlternation seconds are bridged, the runs are rebuilt, and
        /// only runs of at least DefineRefluxCircle-1 seconds are kept. The totals go into
        /// sAnalysisResult. iStart and iEnd are grown from their current contents, so callers pass
        /// null or empty arrays.
        /// </summary>
        public bool CalRefluxIndex3(float[] data, ref long[] iStart, ref long[] iEnd, int iHz)
        {
            try
            {
                bool[] tmpB = null;
                long[] tStart = null;
                long[] tEnd = null;
                // tmpB marks each acid sample that is still valid after the event masks. tStart
                // and tEnd bound the raw acid runs.
                if (!CalRefluxIndex_before(data, ref tStart, ref tEnd, ref tmpB))
                {
                    return false;
                }
                // A null tStart means no acid run started anywhere in the data.
                if (tStart == null)
                {
                    return false;
                }

                bool bflag = false;//判断是否为反酸为反
                float _min = 0;//计算当前阶段最小值
                // tEnd can be one shorter than tStart when the trace ends while still acid. Gaps
                // are bridged only between runs that have both ends.
                for (long i = 1; i <= tStart.Length - 1; i++)
                {
                    if (i > tEnd.Length)
                    {
                        break;
                    }

                    // durationTimes is the number of samples from the end of one run to the start
                    // of the next.
                    long durationTimes = Convert.ToInt64(tStart[i] - tEnd[i - 1]);

                    //两段反酸间隔小于交替时间，则中间这段时间也定为反酸
                    if (durationTimes < ModulePublic.RefluxCircleAlternation * iHz)
                    {
                        // Fills from the end of the previous run to the start of the next. For
                        // example, with an alternation of 2 s at 50 Hz, a gap under 100 samples
                        // becomes reflux.
                        for (long j = tEnd[i - 1]; j <= tStart[i]; j++)
                        {
                            // tmpB[tStart[i]] is already true, so only the gap between the two
                            // runs changes.
                            tmpB[j] = true;
                        }
                    }

                }

                // CalRefluxIndex_Deal2 rebuilds the run bounds from tmpB, so bridged gaps merge
                // runs and masked samples split them.
                if (!CalRefluxIndex_Deal2(ref tStart, ref tEnd, tmpB))
                {
                    return false;
                }

                if (tStart == null || tEnd == null)
                {
                    return false;
                }

                long ipos = 0;
                for (int i = 0; i <= tEnd.Length - 1; i++)
                {
                    // An end index of 0 is skipped along with its run.
                    if (tEnd[i] > 0)
                    {
                        long test = Convert.ToInt64(tEnd[i] - tStart[i]);
                        // With DefineRefluxCircle 10 at 50 Hz, runs need at least 450 samples.
                        if (test >= (ModulePublic.DefineRefluxCircle - 1) * iHz)
                        {
                            // iStart and iEnd grow by one per kept run, so their final length is
                            // the number of runs kept.
                            Array.Resize(ref iStart, (int)ipos + 1);
                            Array.Resize(ref iEnd, (int)ipos + 1);
                            iStart[ipos] = tStart[i];
                            iEnd[ipos] = tEnd[i];
                            ipos = ipos + 1;
                        }
                    }
                }
                string sAcidRefluxAllTime = "";
                // The three summaries take the kept runs. CalRefluxAllTime converts samples with
                // Impedance_fz, while the other two use iHz.
                if (!CalRefluxAllTime(iStart, iEnd, ref sAcidRefluxAllTime))
                {
                    return false;
                }

                int iContinuousAcidRefluxFiveMinute = 0;
                if (!CalLargeFiveMintueCount(iStart, iEnd, ref iContinuousAcidRefluxFiveMinute, iHz))
                {
                    return false;
                }

                // The episode count is the number of runs kept after the minimum-length filter.
                int iAcidRefluxTimes = iStart.Length;

                string sLongestAcidRefluxTime = "";

                if (!CalLongestRefluxTime(iStart, iEnd, ref sLongestAcidRefluxTime, iHz))
                {
                    return false;
                }

                // The four lines are joined with carriage returns.
                sAnalysisResult = "酸反流总时间(HH:MM):" + sAcidRefluxAllTime + "\r" +
                                    "持续酸反流大于5分钟次数:" + iContinuousAcidRefluxFiveMinute + "\r" +
                                    "反酸次数:" + iAcidRefluxTimes + "\r" +
                                    "最长酸反流持续时间（HH:MM）:" + sLongestAcidRefluxTime;
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show("自动分析计算反酸错误，错误原因：" + ex.Message.ToString(),"信息提示");   
                return false;
            }
        }

        //计算反酸中的最长反酸时间
        public bool CalLongestRefluxTime(long[] iStart, long[] iEnd, ref string str_second, int iHz)
        {
            try
            {
                int imaxlength = 0;
                if (iStart == null)
                {
                    return false;
                }
                for (int i = 0; i <= iStart.Length - 1; i++)
                {
                    // Each run length is counted in samples, end minus start.
                    imaxlength = Math.Max(imaxlength, Convert.ToInt32(iEnd[i] - iStart[i]));
                }
                // Samples are converted to whole seconds with rounding. For example, 45000 samples
                // at 50 Hz give 900 s, shown as "00:15".
                imaxlength = Convert.ToInt32(Math.Round(imaxlength * 1.0 / iHz));

                int ih = 0;
                int im = 0;
                // Only hours and minutes are shown. Leftover seconds are dropped.
                ih = imaxlength / 3600;
                im = Convert.ToInt32(Math.Floor((imaxlength - ih * 3600) / 60.0));
                string sReturnTime = "";
                if (ih < 10)
                {
                    sReturnTime = "0" + ih;
                }
                else
                {
                    sReturnTime = "" + ih;
                }
                if (im < 10)
                {
                    sReturnTime += ":0" + im;
                }
                else
                {
                    sReturnTime += ":" + im;
                }

                str_second = sReturnTime;
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// 计算超过大于5分钟的反酸次数
        /// </summary>
        /// <param name="iStart"></param>
        /// <param name="iEnd"></param>
        /// <param name="iCount"></param>
        /// <returns></returns>
        public bool CalLargeFiveMintueCount(long[] iStart, long[] iEnd, ref int iCount, int iHz)
        {
            try
            {
                iCount = 0;
                if (iStart == null)
                {
                    return false;
                }
                for (int i = 0; i <= iStart.Length - 1; i++)
                {
                    // The division is done in integers before the float conversion, so 14990
                    // samples at 50 Hz give 299 and are not counted, while 15000 give 300 and are.
                    float idxValue = Convert.ToSingle(Convert.ToInt32(iEnd[i] - iStart[i]) / iHz);
                    if (idxValue >= 5 * 60)
                    {
                        iCount = iCount + 1;
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// 计算反酸的总时间
        /// </summary>
        /// <param name="iStart"></param>
        /// <param name="iEnd"></param>
        /// <returns></returns>
        public bool CalRefluxAllTime(long[] iStart, long[] iEnd, ref string str_time)
        {
            try
            {
                if (iStart == null)
                {
                    return false;
                }
                long ipos = 0;
                for (int i = 0; i <= iStart.Length - 1; i++)
                {
                    // The lengths are added end minus start, so each run counts one sample fewer
                    // than it spans.
                    ipos += Convert.ToInt64(iEnd[i] - iStart[i]);
                }
                // Total samples become rounded seconds at Impedance_fz. For example, 270000
                // samples at 50 Hz give 5400 s, shown as "01:30".
                ipos = (long)Math.Round( Convert.ToDouble((double)ipos /(double)ModulePublic.Impedance_fz));
                int h = 0;
                int m = 0;
                int s = 0;
                // The output is hours and minutes only. s is computed but not part of the text.
                h = (int)(ipos / 3600);
                m = (int)(Convert.ToDouble(Math.Floor((double)(ipos - h * 3600) / 60)));
                s = Convert.ToInt32(Convert.ToInt32(ipos - h * 3600) - m * 60);
                string sReturnTime = "";
                if (h < 10)
                {
                    sReturnTime = "0" + h;
                }
                else
                {
                    sReturnTime =  h.ToString();
                }
                if (m < 10)
                {
                    sReturnTime += ":0" + m;
                }
                else
                {
                    sReturnTime += ":" + m;
                }
                str_time = sReturnTime;
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// 计算反酸指数，起始点重新拷贝
        /// </summary>
        /// <param name="data"></param>
        /// <param name="tStart"></param>
        /// <param name="tEnd"></param>
        /// <param name="tmpB"></param>
        /// <returns></returns>
        public bool CalRefluxIndex_before(float[] data, ref long[] tStart, ref long[] tEnd, ref bool[] tmpB)
        {
            try
            {
                tmpB = new bool[data.Length];
                // data.Length is read on the line above, so a null array throws first. The catch
                // then returns false.
                if (data == null)
                {
                    return false;
                }
                // isAcidity tracks whether a raw run is open. nPos counts the runs that have
                // closed.
                bool isAcidity = false;
                int nPos = 0;
                for (int k = 0; k <= data.Length - 1; k++)
                {

                    // A run starts only on a sample below fAcidReflux whose record is valid. Acid
                    // samples in invalid records do not open a run.
                    if (data[k] < ModulePublic.fAcidReflux && !isAcidity)
                    {

                        //如果不是沉积物生成过程中的反酸数据则进行数据梳理
                        if (!ModulePublic.Invalid_data[k / ModulePublic.Impedance_fz])
                        {
                            // data is at the impedance rate, so k/Impedance_fz maps the sample to
                            // its pH record for the Invalid_data lookup. For example, sample 149
                            // at 50 Hz uses entry 2.
                            Array.Resize(ref tStart, nPos + 1);
                            tStart[nPos] = k;
                            isAcidity = true;

                        }

                    }
                    else if (data[k] >= ModulePublic.fAcidReflux && isAcidity)
                    {
                        //如果不是沉积物生成过程中的反酸数据则进行数据梳理
                        if (!ModulePublic.Invalid_data[k / ModulePublic.Impedance_fz])
                        {
                            // A run closes only where the returning sample's record is valid.
                            // Otherwise the run stays open through invalid records.
                            Array.Resize(ref tEnd, nPos + 1);
                            // End indices are inclusive, the last acid sample before pH returns to
                            // fAcidReflux.
                            tEnd[nPos] = k - 1;
                            isAcidity = false;

                            nPos += 1;

                        }
                    }
                    // tStart and tEnd bound the raw runs only. The masks below change just tmpB,
                    // which CalRefluxIndex_Deal2 later turns back into runs.
                    if (isAcidity)
                    {
                        // Every sample in an open run starts as acid. Invalid records and flagged
                        // spans then clear it.
                        tmpB[k] = true;

                        if (ModulePublic.Invalid_data != null)
                        {
                            if (ModulePublic.Invalid_data[k / ModulePublic.Impedance_fz])
                            {
                                tmpB[k] = false;
                            }
                        }
                        
                            
                        if (tmpB[k])
                        {
                            if (ModulePublic.Event_array != null)
                            {
                                bool bmark = false;
                                long lKss = -1;
                                long lJss = -1;
                                for (int ii = 0; ii < ModulePublic.Event_array.Length; ii++)
                                {
                                    // Flagged events are paired in array order, so a 1003 opens a
                                    // span and the next flagged 1004 closes it. Event indices are
                                    // in pH records and are scaled by Impedance_fz, and only
                                    // samples strictly inside are cleared.
                                    if (ModulePublic.Event_array[ii].bflag && ModulePublic.Event_array[ii].event_id == 1003)
                                    {
                                        bmark = true;
                                        lKss = ModulePublic.Event_array[ii].index;
                                    }
                                    else if (bmark && ModulePublic.Event_array[ii].bflag && ModulePublic.Event_array[ii].event_id == 1004)
                                    {
                                        lJss = ModulePublic.Event_array[ii].index;
                                        if (k > lKss * ModulePublic.Impedance_fz && k < lJss * ModulePublic.Impedance_fz)
                                        {
                                            tmpB[k] = false;
                                        }
                                        bmark = false;

                                    }
                                }
                            }

                            if (ModulePublic.Event_array != null)
                            {
                                bool bmark2 = false;
                                long lKsj = -1;
                                long lJsj = -1;
                                for (int ii = 0; ii < ModulePublic.Event_array.Length; ii++)
                                {
                                    // The same pairing applies to the flagged 1103 and 1104
                                    // events, and samples inside their spans are cleared the same
                                    // way.
                                    if (ModulePublic.Event_array[ii].bflag && ModulePublic.Event_array[ii].event_id == 1103)
                                    {
                                        bmark2 = true;
                                        lKsj = ModulePublic.Event_array[ii].index;
                                    }
                                    else if (bmark2 && ModulePublic.Event_array[ii].bflag && ModulePublic.Event_array[ii].event_id == 1104)
                                    {
                                        lJsj = ModulePublic.Event_array[ii].index;
                                        if (k > lKsj * ModulePublic.Impedance_fz && k < lJsj * ModulePublic.Impedance_fz)
                                        {
                                            tmpB[k] = false;
                                        }
                                        bmark2 = false;
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        tmpB[k] = false;
                    }


                }
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// 计算反酸指数
        /// </summary>
        /// <param name="tstart"></param>
        /// <param name="tend"></param>
        /// <returns></returns>
        public bool CalAcidRefluxProperty(long[] tstart, long[] tend, int iHz)
        {
            try
            {
                if (tstart == null || tend == null)
                {
                    return false;
                }
                // One property entry per run, numbered from 1.
                int iCount = tstart.Length;
                ModulePublic.m_ARP = new ModulePublic.AcidRefluxProperty[iCount];
                for (int i = 0; i <= iCount - 1; i++)
                {
                    ModulePublic.m_ARP[i].iNumber = i + 1;  //序号 
                    ModulePublic.m_ARP[i].iStart = tstart[i];  //开始点 
                    ModulePublic.m_ARP[i].iEnd = tend[i];   //结束点

                    // The first eight characters are the "HH:mm:ss" part of the formatted start
                    // time.
                    ModulePublic.m_ARP[i].lstartTime = Convert.ToString(DataTime_ConverToStringSSI(tstart[i], "RealTime", ModulePublic.szDataVersion, false, false).Substring(0, 8));  //开始时间  
                    float fmin = 14;
                    float fmax = 0;
                    float fave = 0;
                    // The range is inclusive of both ends, and only the first pH channel is used.
                    for (long j = tstart[i]; j <= tend[i]; j++)
                    {
                        fmin = Math.Min(fmin, (float)Math.Round(ModulePublic.pH_data[0][j], 2));
                        fmax = Math.Max(fmax, (float)Math.Round(ModulePublic.pH_data[0][j], 2));
                        fave += (float)Math.Round(ModulePublic.pH_data[0][j], 2);
                    }
                    ModulePublic.m_ARP[i].iminPh = (float)Math.Round(fmin, 2);     //pH最小值
                    // fmin stays 14 only when no sample in the run was below 14. That case is
                    // stored as 1.
                    if (ModulePublic.m_ARP[i].iminPh == 14)
                    {
                        ModulePublic.m_ARP[i].iminPh = 1;
                    }
                    ModulePublic.m_ARP[i].imaxPh = (float)Math.Round(fmax, 2);     //pH最大值
                    // The range is inclusive, so the sample count is end−start+1. For example, 100
                    // to 149 gives 50 samples.
                    ModulePublic.m_ARP[i].iavePh = (float)Math.Round((fave / (tend[i] - tstart[i] + 1)), 2);     //pH平均值

                    // Ceiling turns a partial second into a whole one, so 49 samples at 50 Hz give
                    // 1 s.
                    ModulePublic.m_ARP[i].lContinueSecond = (int)(Math.Ceiling((tend[i] - tstart[i]) * 1.0 / iHz));   //持续时间 
                    // The area is the sum of the rounded pH values divided by iHz, rounded to two
                    // places.
                    ModulePublic.m_ARP[i].fArea = (float)Math.Round((fave / iHz), 2);  //反酸面积 

                    ModulePublic.m_ARP[i].strSAPName = "";
                }

                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        
        /// <summary>
        /// 自动分析结果记录
        /// 
        /// </summary>
        public bool GetAnalysisResult()
        {
            try
            {
                if (ModulePublic.m_ImpedanceRefluxResult != null)
                {
                    // Results come from the last impedance channel's result list.
                    ModulePublic.ImpedanceReflux[] m_ImpeRefl = ModulePublic.m_ImpedanceRefluxResult[ModulePublic.Impedance_channel_number - 1];
                    if (m_ImpeRefl != null)
                    {
                        ModulePublic.analysisResult = new ModulePublic.AnalysisResultProperty[m_ImpeRefl.Length];

                        //一般导管SSI导管第一个阻抗通道的数值会为空，要进行排空
                        long tTime = GetStartTime(ModulePublic.szDataVersion);
                        // tTime is the first timestamp of the study, which each start and end
                        // offset is added to.
                        for (int i = 0; i < m_ImpeRefl.Length; i++)
                        {
                            if (m_ImpeRefl[i].ilength == 0)
                            {
                                // The replacement is written back into the shared result array,
                                // not a copy.
                                m_ImpeRefl[i] = ModulePublic.m_ImpedanceRefluxResult[System.Math.Max(ModulePublic.Impedance_channel_number - 2, 0)][i];
                            }
                            ModulePublic.analysisResult[i].iNumber = i + 1;
                            // tTime is in milliseconds, so it is divided by 1000, and sample
                            // offsets are divided by Impedance_fz to get seconds.
                            ModulePublic.analysisResult[i].lstartTime = this.StampToDateTimeString(tTime / 1000 + m_ImpeRefl[i].istart / ModulePublic.Impedance_fz);   //开始时间
                            ModulePublic.analysisResult[i].lendTime = this.StampToDateTimeString(tTime / 1000 + (m_ImpeRefl[i].istart + m_ImpeRefl[i].ilength) / ModulePublic.Impedance_fz);                         //结束时间
                            // The duration is truncated to whole seconds.
                            ModulePublic.analysisResult[i].lduration = (int)((double)m_ImpeRefl[i].ilength / (ModulePublic.Impedance_fz*1.0));                         //持续时间
                            ModulePublic.analysisResult[i].refluxType = m_ImpeRefl[i].iRefluxType;
                            ModulePublic.analysisResult[i].acidType = m_ImpeRefl[i].iAcidType;
                            ModulePublic.analysisResult[i].imaxPh = m_ImpeRefl[i].iMaxPH;                                                              //pH最大值
                            ModulePublic.analysisResult[i].iminPh = m_ImpeRefl[i].iMinPH;                                                              //pH最小值
                            ModulePublic.analysisResult[i].iavePh = m_ImpeRefl[i].iAvePH;                                                              //pH平均值

                            //筛选出包含在反酸过程中的反流记录
                            for (int j = 0; j <= ModulePublic.Impedance_channel_number - 1; j++)
                            {
                                // Each channel's list is searched for a reflux that starts inside
                                // this result's span. Channels with a null list are skipped.
                                ModulePublic.ImpedanceReflux[] _reflux = ModulePublic.m_ImpedanceRefluxResult[j];
                                if (_reflux == null)
                                {
                                    continue;
                                }
                                for (int k = 0; k < _reflux.Length; k++)
                                {
                                    // A reflux matches when its start falls in [istart,
                                    // istart+ilength).
                                    if (_reflux[k].istart >= m_ImpeRefl[i].istart && _reflux[k].istart < m_ImpeRefl[i].istart + m_ImpeRefl[i].ilength)
                                    {
                                        // analysisResult is a struct, so it is boxed, changed
                                        // through FieldInfo, and stored back. Setting the field on
                                        // the array element directly would change only a copy.
                                        System.Type myType = ModulePublic.analysisResult[i].GetType();
                                        System.Reflection.FieldInfo myField = myType.GetField("iZ" + (j + 1).ToString());
                                        object newValue = ModulePublic.analysisResult[i];
                                        myField.SetValue(newValue, (int)((_reflux[k].ilength / ModulePublic.Impedance_fz*1.0) + 0.5));
                                        ModulePublic.analysisResult[i] = (ModulePublic.AnalysisResultProperty)newValue;
                                        // Only the first matching reflux of each channel is
                                        // recorded.
                                        break;
                                    }
                                }
                            }
                        }
                        return true;
                    }
                }

                return false;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// SolmeNo files take the first stretched T_data value and other sources take
        /// data_time[0]. Both must be loaded and non-empty.
        /// </summary>
        private long GetStartTime(string szDataVersion)
        {
            long returnTime=0;
            if (szDataVersion == "SolmeNo Inc")
            {
                returnTime = ModulePublic.T_data[0];
            }
            else
            {
                returnTime = ModulePublic.data_time[0];
            }
            return returnTime;
        }
        /// <summary>
        /// 毫秒转换
        /// </summary>
        /// <param name="timestamp"></param>
        /// <returns></returns>
        public string StampToDateTimeString(long timestamp,bool showDay=false)
        {
            // The stamp is read as Unix seconds. showDay adds the date in front of the time.
            DateTime dt = StampToDateTime(timestamp);
            return dt.ToString((showDay?"yyyy-MM-dd ":"")+"HH:mm:ss");
        }

        /// <summary>
        /// 根据数据时间戳获取日期和时间
        /// </summary>
        /// <param name="dataIndex"></param>
        /// <param name="showDay"></param>
        /// <param name="showTime"></param>
        /// <returns></returns>
        public string StampToDateAndTimeString(long dataIndex, bool showDay = false,bool showTime=true)
        {
            if (ModulePublic.T_data == null)
            {
                return "";
            }

            if (dataIndex >= ModulePublic.T_data.Length)
            {
                // When the index is past the end, the last raw T_data value is formatted with a
                // date pattern. This does not convert the stamp to a time.
                return ModulePublic.T_data[ModulePublic.T_data.Length-1].ToString((showDay ? "yyyy-MM-dd " : "") + (showTime ? "HH:mm:ss" : ""));
            }
             
            // T_data is in milliseconds, so it is cut to whole seconds before conversion.
            long sTime = Convert.ToInt64(ModulePublic.T_data[dataIndex] / 1000);

            DateTime dt = StampToDateTime(sTime);
            return dt.ToString((showDay ? "yyyy-MM-dd " : "")+ (showTime ? "HH:mm:ss" : ""));
        }

        /// <summary>
        /// 根据时间戳获取时间
        /// </summary>
        /// <param name="timestamp"></param>
        /// <returns></returns>
        public DateTime StampToDateTime(long timestamp)
        {
            // Whole seconds are added to the Unix epoch with no time-zone conversion, so a stamp
            // of 3600 gives 01:00:00.
            DateTime dateTimeStart = new DateTime(1970, 1, 1, 0, 0, 0, 0);
            return dateTimeStart.AddSeconds(timestamp); //时间戳转为时间 

        }

        /// <summary>
        /// 根据时间戳获取日期
        /// </summary>
        /// <param name="timestamp"></param>
        /// <returns></returns>
        public string StampToDateString(long timestamp)
        {
            DateTime dateTimeStart = new DateTime(1970, 1, 1, 0, 0, 0, 0);
            return dateTimeStart.AddSeconds(timestamp).ToString("yyyy-MM-dd");
        }
        /// <summary>
        /// 获取某个日期的时间戳（秒）
        /// </summary>
        /// <param name="time"></param>
        /// <returns></returns>
        public long DateTimeToStamp(DateTime time)
        {
            DateTime dateTimeStart = new DateTime(1970, 1, 1, 0, 0, 0, 0);
            // The long cast drops fractions of a second, so this inverts StampToDateTime for
            // whole-second times.
            return ((long)(time - dateTimeStart).TotalSeconds);
        }

        /// <summary>
        /// 将以秒为单位的时间格式化为hh:mm格式
        /// </summary>
        /// <param name="totaltime"></param>
        /// <returns></returns>
        public string GethhmmFormat(long totaltime)
        {
            int h = (int)(totaltime / 3600);
            // Minutes are rounded to the nearest whole minute, so 3599 s gives 60 and is carried
            // below.
            int m = (int)((totaltime - 3600 * h) / 60.0 + 0.5);
            if (m==60)
            {
                h++;
                m=0;
            }
            // Each part is padded to two digits, so 3599 s becomes "01:00".
            return (h > 9 ? h.ToString() : "0" + h.ToString()) + ":" + (m > 9 ? m.ToString() : "0" + m.ToString());
        }


        /// <summary>
        /// tmpB 记录发生反酸的数组，tStart和tEnd记录起始点
        /// </summary>
        /// <param name="tStart"></param>
        /// <param name="tEnd"></param>
        /// <param name="tmpB"></param>
        /// <returns></returns>
        public bool CalRefluxIndex_Deal2(ref long[] tStart, ref long[] tEnd, bool[] tmpB)
        {
            try
            {
                if (tmpB == null)
                {
                    return false;
                }
                bool bflag = false;
                long ipos = 0;
                // A run still open at the last entry gets a start but no end, so tEnd can be one
                // shorter than tStart.
                for (int i = 0; i <= tmpB.Length - 1; i++)
                {
                    if (tmpB[i] && bflag == false)
                    {
                        Array.Resize(ref tStart, (int)ipos + 1);
                        tStart[ipos] = i;
                        bflag = true;
                    }
                    else if (tmpB[i] == false && bflag)
                    {
                        Array.Resize(ref tEnd, (int)ipos + 1);
                        // End indices are inclusive, the last true entry before the first false
                        // one.
                        tEnd[ipos] = i - 1;
                        bflag = false;
                        ipos = ipos + 1;
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// 打开程序
        /// </summary>
        /// <param name="szFilePath">相对路径</param>
        /// <param name="szFileName">文件名称</param>
        /// <param name="bManager">是否管理员打开</param>
        /// <returns></returns>
        public bool OpenApplicationFun(string szFilePath,string szFileName,bool bManager=false)
        {
            try
            {

                string FilePath = "";
	            // The relative path is appended directly to the startup folder, so it must begin
	            // with a separator.
	            FilePath = Application.StartupPath + szFilePath;
                if(System.IO.File.Exists(FilePath))
                {
                    if (bManager)
                    {
                        WindowsIdentity wi = WindowsIdentity.GetCurrent();
                        var wp = new WindowsPrincipal(wi);

                        // A process that already has administrator rights starts the program
                        // directly, without the elevation prompt.
                        bool hasAdm = wp.IsInRole(WindowsBuiltInRole.Administrator);

                        if (hasAdm)
                        {
                            Process prs = new System.Diagnostics.Process();
                            prs = System.Diagnostics.Process.Start(FilePath);
                        }
                        else
                        {
                            ProcessStartInfo startInfo = new System.Diagnostics.ProcessStartInfo();
                            startInfo.UseShellExecute = true;
                            startInfo.WorkingDirectory = Environment.CurrentDirectory;
                            startInfo.FileName = FilePath;
                            // The "runas" verb with UseShellExecute asks Windows to run the
                            // program elevated. If the user declines, Process.Start throws, and
                            // the inner catch returns false.
                            startInfo.Verb = "runas";
                            //设定启动动作,确保以管理员身份运行 
                            try
                            {
                                Process.Start(startInfo);
                            }
                            catch
                            {
                                return false;
                            }
                        }
                    }else
                    {
                        System.Diagnostics.Process prs = new System.Diagnostics.Process();
                        // Without bManager the program is started with the caller's own rights.
                        prs = System.Diagnostics.Process.Start(FilePath);
                    }
                    return true;
                }else
                {
                    MessageBox.Show(szFileName+"文件不存在");
                    return false;
                }
            }
            catch (Exception ex)
            {
                CommonHelper.ShowMessage(ex.Message, "信息提示");   
                return false;
            }
        }
       #endregion

        #region 分析设备部分

        /// <summary>
        /// Per-channel min, max and mean over a sample window. The window is the whole of
        /// datas_length, or the span between the two times relative to dStartTime1. The last two
        /// samples of the window are left out. pH results are stored in reverse channel order, and
        /// impedance results come after them. A stored min of 0 counts as unset, so a real 0 is
        /// never kept as the minimum.
        /// </summary>
        public bool HardwareParameterAnalyse(int datas_length,bool dateFlag,DateTime dStartTime1, DateTime dStartTime,DateTime dEndTime)
        {
            try
            {
                int i = 0;
                double[] total_hard;
                int pH_Hz = 1;
                int Im_Hz = 50;
                // A collection time of 0 keeps the default rates of 1 and 50.
                if (ModulePublic.collection_time != 0)
                {
                    // Both rates come from whole-second counts. For example, 86400 pH samples over
                    // 86400 s give 1. The *100/100 step leaves the integer unchanged.
                    pH_Hz = Convert.ToInt32(ModulePublic.ph_Index * 1.00 / ModulePublic.collection_time) * 100 / 100;
                    Im_Hz = Convert.ToInt32(ModulePublic.Impedance_data_length * 1.00 / ModulePublic.collection_time) * 100 / 100;
                }
                total_hard = new double[ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number];
                ModulePublic.max_hard = new double[ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number];
                ModulePublic.average_hard = new double[ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number];
 
                ModulePublic.min_hard = new double[ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number];

                double[] average1 = new double[ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number];
                int iBegin = 0;
                int j1Length = datas_length;
                if (dateFlag)
                {
                    // The (int) cast applies to TotalSeconds before the multiplication, so 10.7 s
                    // at 1 Hz starts at sample 10.
                    iBegin = (int)(dStartTime - dStartTime1).TotalSeconds * pH_Hz;
                    j1Length = (int)(dEndTime - dStartTime1).TotalSeconds * pH_Hz;
                }

                for (int chanel = 0; chanel <= ModulePublic.pH_channel_number - 1; chanel++)
                {
                    for (i = iBegin; i <= j1Length - 1 - 2; i++)

                    {
                        if (ModulePublic.pH_data[chanel][i] > ModulePublic.max_hard[ModulePublic.pH_channel_number - 1 - chanel])
                        {
                            // pH extremes are rounded to one decimal as they are stored.
                            ModulePublic.max_hard[ModulePublic.pH_channel_number - 1 - chanel] = (float)Math.Round(ModulePublic.pH_data[chanel][i] * 1.0, 1);
                        }
                        if (ModulePublic.min_hard[ModulePublic.pH_channel_number - 1 - chanel] == 0 || ModulePublic.pH_data[chanel][i] < ModulePublic.min_hard[ModulePublic.pH_channel_number - 1 - chanel])
                        {
                            ModulePublic.min_hard[ModulePublic.pH_channel_number - 1 - chanel] = (float)Math.Round(ModulePublic.pH_data[chanel][i] * 1.0, 1);
                        }
                        total_hard[ModulePublic.pH_channel_number - 1 - chanel] = total_hard[ModulePublic.pH_channel_number - 1 - chanel] + ModulePublic.pH_data[chanel][i];
                    }
                    // The divisor is the window length minus the two left-out samples, so a
                    // 100-sample window averages 98 values.
                    ModulePublic.average_hard[ModulePublic.pH_channel_number - 1 - chanel] = (float)Math.Round( total_hard[ModulePublic.pH_channel_number - 1 - chanel] / ((j1Length - iBegin - 2) * 1.0),1);
                }
                for (int i1 = 0; i1 <= ModulePublic.Impedance_channel_number - 1; i1++)
                {
                    // The pH window is scaled to impedance samples by Im_Hz/pH_Hz. For example,
                    // seconds 10–20 at 1 and 50 Hz cover samples 500–997.
                    for (i = iBegin * Im_Hz / pH_Hz; i <= j1Length * Im_Hz / pH_Hz - 1 - 2; i++)
                    {
                        if (ModulePublic.Impedance_data[i1][i] > ModulePublic.max_hard[i1 + ModulePublic.pH_channel_number])
                        {
                            // Impedance extremes are stored without rounding, unlike the pH ones
                            // above.
                            ModulePublic.max_hard[i1 + ModulePublic.pH_channel_number] = ModulePublic.Impedance_data[i1][i];
                        }
                        if (ModulePublic.min_hard[i1 + ModulePublic.pH_channel_number] == 0 || ModulePublic.Impedance_data[i1][i] < ModulePublic.min_hard[i1 + ModulePublic.pH_channel_number])
                        {
                            ModulePublic.min_hard[i1 + ModulePublic.pH_channel_number] = ModulePublic.Impedance_data[i1][i];
                        }
                        total_hard[i1 + ModulePublic.pH_channel_number] = total_hard[i1 + ModulePublic.pH_channel_number] + ModulePublic.Impedance_data[i1][i];
                    }
                    ModulePublic.average_hard[i1 + ModulePublic.pH_channel_number] = (int)((total_hard[i1 + ModulePublic.pH_channel_number]) / (((j1Length - iBegin) * Im_Hz / pH_Hz) - 1 - 2) * 1);
                }
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                return false;
            }
        }
        /// <summary>
        /// 内部记录
        /// </summary>
        /// <param name="_pathfile"></param>
        /// <param name="_Byte"></param>
        /// <returns></returns>
        public bool ReadDeviceConfig(string _pathfile, ref byte[] _Byte)
        {
            System.IO.Stream myStream = null;
            System.IO.BinaryReader r = null;
            try
            {
                myStream = new System.IO.FileStream(_pathfile, System.IO.FileMode.Open);
                if (myStream != null)
                {
                    r = new System.IO.BinaryReader(myStream);
                    // The buffer is sized to the whole file, and the loop fills every byte.
                    _Byte = new byte[myStream.Length - 1 + 1];


                    // The bytes are read one at a time until the stream length is reached.
                    for (int i = 0; i <= (myStream.Length - 1); i++)
                    {
                        _Byte[i] = r.ReadByte();
                    }
                    r.Close();
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "ReadDeviceConfig_Error");  
                return false;
            }
            finally
            {
                if (r != null)
                {
                    r.Close();
                }
            }
        }

        /// <summary>
        /// 读取SD卡system.conf文件
        /// </summary>
        /// <param name="_filePath"></param>
        /// <param name="_char"></param>
        /// <param name="_bytes"></param>
        /// <returns></returns>
        public bool Read_SD_system(string _filePath,ref char[] _char,ref byte[] _bytes)
        {
            if (_filePath == null)
            {
                MessageBox.Show("文件不存在，请查看SD卡system.conf文件");    
                return false;
            }

            System.IO.BinaryReader r = null;
            System.IO.Stream myStream = null;
            bool bExiste = false;
            myStream = new System.IO.FileStream(_filePath, System.IO.FileMode.Open);
            if (myStream != null)
            {
                r = new System.IO.BinaryReader(myStream);
                bExiste = true;
            }else
            {
                MessageBox.Show("读取SD卡system.conf文件失败");    
                return false;
            }
            try
            {
                if (bExiste)
                {
                    _char = new char[1204];
                    _bytes = new byte[1204];

                    // i tracks the file offset. Each range below stores into _bytes or _chars at
                    // that same offset, so an index in either array is its position in the file.
                    int i = 0;
                    i = 0;
                    //第一段从0-11读出来
                    for (int j = 0; j <= 11; j++)
                    {
                        _bytes[i] = r.ReadByte();
                        i++;
                    }
                    //拆分，跳过12-255 为空

                    for (int j = 12; j <= 255; j++)
                    {
                        _bytes[i] = r.ReadByte();
                        i++;
                    }
                    //拆分，字符串信息，前面都是字符串，从256-261
                    for (int j = 256; j <= 261; j++)
                    {
                        // ReadChar decodes with the reader's UTF-8 encoding, so each call takes
                        // one byte only while these fields hold single-byte characters. The
                        // offsets line up with the file only in that case.
                        _char[i] = r.ReadChar();
                        i++;
                    }
                    //拆分，跳过 262-319 都是空的
                    for (int j = 262; j <= 319; j++)
                    {
                        _bytes[i] = r.ReadByte();
                        i++;
                    }
                    //拆分，字符串信息，前面都是字符串，从320-325
                    for (int j = 320; j <= 325; j++)
                    {
                        _char[i] = r.ReadChar();
                        i++;
                    }

                    //拆分，跳过 326-383 都是空的
                    for (int j = 326; j <= 383; j++)
                    {
                        _bytes[i] = r.ReadByte();
                        i++;
                    }
                    //拆分，字符串信息，前面都是字符串，从384-389
                    for (int j = 384; j <= 389; j++)
                    {
                        _char[i] = r.ReadChar();
                        i++;
                    }
                    //拆分，跳过 390-447 都是空的
                    for (int j = 390; j <= 447; j++)
                    {
                        _bytes[i] = r.ReadByte();
                        i++;
                    }
                    //拆分，字符串信息，前面都是字符串，从448-453
                    for (int j = 448; j <= 453; j++)
                    {
                        _char[i] = r.ReadChar();
                        i++;
                    }
                    //拆分，跳过 454-511 都是空的
                    for (int j = 454; j <= 511; j++)
                    {
                        _bytes[i] = r.ReadByte();
                        i++;
                    }
                    //拆分，字符串信息，前面都是字符串，从512-517
                    for (int j = 512; j <= 517; j++)
                    {
                        _char[i] = r.ReadChar();
                        i++;
                    }
                    //拆分，跳过 518-575 都是空的
                    for (int j = 518; j <= 575; j++)
                    {
                        _bytes[i] = r.ReadByte();
                        i++;
                    }
                    //拆分，字符串信息，前面都是字符串，从576-581
                    for (int j = 576; j <= 581; j++)
                    {
                        _char[i] = r.ReadChar();
                        i++;
                    }
                    //拆分，跳过 582-639 都是空的
                    for (int j = 582; j <= 639; j++)
                    {
                        _bytes[i] = r.ReadByte();
                        i++;
                    }
                    //拆分，字符串信息，前面都是字符串，从640-645
                    for (int j = 640; j <= 645; j++)
                    {
                        _char[i] = r.ReadChar();
                        i++;
                    }
                    //拆分，跳过 646-703 都是空的
                    for (int j = 646; j <= 703; j++)
                    {
                        _bytes[i] = r.ReadByte();
                        i++;
                    }
                    //拆分，字符串信息，前面都是字符串，从704-709
                    for (int j = 704; j <= 709; j++)
                    {
                        _char[i] = r.ReadChar();
                        i++;
                    }
                    //拆分，跳过 710-1023 都是空的
                    for (int j = 710; j <= 1023; j++)
                    {
                        _bytes[i] = r.ReadByte();
                        i++;
                    }


                    // 1024 file positions have been read by here. Slots above 1023 stay at zero.
                    return true;
                }
                return false;
            }
            catch(Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "Read_SD_system_Error");      
                return false;
            }
            finally
            {
                r.Close();
            }
        }

        /// <summary>
        /// Decodes the arrays from Read_SD_system into _EEPROMInfo and a readable summary, one
        /// "name:value" line per field at the fixed offsets shown. Multi-byte fields are
        /// concatenated decimal byte strings. Two-byte numbers are high*256+low.
        /// </summary>
        public bool ExplainChars(char[] _chars ,byte[] _bytes , ref string szResult)
        {
            try
            {
                // Both lists are replaced on each call, at 63 and 8 entries.
                ModulePublic._EEPROMInfo.fCalSolutionList = new float[63];
                ModulePublic._EEPROMInfo.szCatheterInfoList = new string[8];
                szResult = "";
                string sTemp = "";

                //品牌
                for (int i = 0; i <= 11; i++)
                {
                    // Each byte is added as decimal digits with no separator, so bytes 65 and 66
                    // give "6566".
                    sTemp += _bytes[i].ToString();
                }
                ModulePublic._EEPROMInfo.szBrand = sTemp;
                sTemp = "";


                szResult = "品牌:" + ModulePublic._EEPROMInfo.szBrand + "\r";
                //设备序列号
                for (int i = 12; i <= 27; i++)
                {
                    sTemp += _bytes[i].ToString();
                }
                ModulePublic._EEPROMInfo.szDeviceSerialNumber = sTemp;
                sTemp = "";
                szResult += "设备序列号:" + ModulePublic._EEPROMInfo.szDeviceSerialNumber + "\r";
                //设备使用时间

                for (int i = 28; i <= 31; i++)
                {
                    sTemp += _bytes[i].ToString();
                }
                ModulePublic._EEPROMInfo.szDeviceUsetime = sTemp;
                sTemp = "";
                szResult += "设备使用时间:" + ModulePublic._EEPROMInfo.szDeviceUsetime + "\r";
                //当前导管选项
                ModulePublic._EEPROMInfo.iCatheterType = _bytes[32];
                // The catheter byte indexes szCatheterType directly, so that table must have an
                // entry for every value the device stores.
                szResult += "当前导管选项:" + ModulePublic.szCatheterType[ModulePublic._EEPROMInfo.iCatheterType] + "\r";
                //采样总时长

                ModulePublic._EEPROMInfo.iSampleLength = Convert.ToInt64((_bytes[33] * 256 + _bytes[34]) / 60);
                szResult += "采样总时长(小时):" + ModulePublic._EEPROMInfo.iSampleLength.ToString() + "\r";
                //温度
                ModulePublic._EEPROMInfo.iTemperature = _bytes[35];
                szResult += "温度:" + ModulePublic._EEPROMInfo.iTemperature.ToString() + "\r";
                //szkeytone
                ModulePublic._EEPROMInfo.szkeytone = _bytes[36].ToString();
                szResult += "KeyTone:" + ModulePublic._EEPROMInfo.szkeytone + "\r";
                //alarmON
                ModulePublic._EEPROMInfo.szalarmON = _bytes[37].ToString();
                szResult += "alarmON:" + ModulePublic._EEPROMInfo.szalarmON + "\r";
                //语言
                if (_bytes[38] == 1)
                {
                    ModulePublic._EEPROMInfo.szLanguage = "English";
                }else
                {
                    ModulePublic._EEPROMInfo.szLanguage = "中文";
                }

                szResult += "语言:" + ModulePublic._EEPROMInfo.szLanguage + "\r";
                //Cal Type
                if (_bytes[39] == 1)
                {
                    ModulePublic._EEPROMInfo.szCalType = "联机";
                }
                else
                {
                    ModulePublic._EEPROMInfo.szCalType = "单机";
                }
                szResult += "校准方式:" + ModulePublic._EEPROMInfo.szCalType + "\r";
                //校准点数
                ModulePublic._EEPROMInfo.iCalCount = _bytes[40];
                szResult += "校准点数:" + ModulePublic._EEPROMInfo.iCalCount.ToString() + "\r";
                //校准点
                float fvalue = 0;
                sTemp = "";
                for (int i = 41; i <= 50; i = i + 2)
                {
                    // Integer division by 100 happens before the float conversion, so the shown
                    // calibration points always end in ".00". For example, 700 becomes 7.00 and
                    // 405 becomes 4.00.
                    fvalue = Convert.ToSingle((_bytes[i] * 256 + _bytes[i + 1]) / 100);
                    sTemp = sTemp + "   " + Strings.Format(fvalue, "0.00");

                }
                szResult += "校准点:" + sTemp + "\r";
                //锑电极是否开路
                if (_bytes[51] == 0)
                {
                    ModulePublic._EEPROMInfo.szVertifyAntimonyEle = "开路";
                }
                else
                {
                    ModulePublic._EEPROMInfo.szVertifyAntimonyEle = "正常";
                }

                szResult += "锑电极是否开路:" + ModulePublic._EEPROMInfo.szVertifyAntimonyEle + "\r";
                //校准液总数
                ModulePublic._EEPROMInfo.iCalSolutionCount = _bytes[65];
                szResult += "校准液总数:" + ModulePublic._EEPROMInfo.iCalSolutionCount.ToString() + "\r";
                //校准液列表
                int _i = 0;
                sTemp = "";
                // 63 two-byte entries from 66 to 191 fill fCalSolutionList. Only positive entries
                // are listed.
                for (int i = 66; i <= 191; i = i + 2)
                {
                    ModulePublic._EEPROMInfo.fCalSolutionList[_i] = Convert.ToSingle((_bytes[i] * 256 + _bytes[i + 1]) / 100);
                    if (ModulePublic._EEPROMInfo.fCalSolutionList[_i] >0 )
                    {
                        sTemp = sTemp + "    " + Strings.Format(ModulePublic._EEPROMInfo.fCalSolutionList[_i], "0.00");
                    }
                    _i += 1;
                }
                szResult += "校准液列表:" + sTemp + "\r";
                sTemp = "";
                //采样记录文件数
                ModulePublic._EEPROMInfo.iRecordfileCount = Convert.ToInt32(_bytes[192] * 256 + _bytes[193]);
                szResult += "采样记录文件数:" + ModulePublic._EEPROMInfo.iRecordfileCount.ToString() + "\r";
                //采样时间总数
                ModulePublic._EEPROMInfo.iRecordMinute = Convert.ToInt32(_bytes[194] * 256 + _bytes[195]);
                szResult += "采样时间总数(分钟):" + ModulePublic._EEPROMInfo.iRecordMinute.ToString() + "\r";
                //校准时间
                ModulePublic._EEPROMInfo.szCalTime = _bytes[200].ToString() + "年" + _bytes[201].ToString() + "月" + _bytes[202].ToString() + "日" + _bytes[203].ToString() + "时" + _bytes[204].ToString() + "分" + _bytes[205].ToString() + "秒";
                szResult += "校准时间:" + ModulePublic._EEPROMInfo.szCalTime.ToString() + "\r";
                //导管序列号
                ModulePublic._EEPROMInfo.szCatheterSerialNumber = _bytes[206].ToString();
                szResult += "导管序列号:" + ModulePublic._EEPROMInfo.szCatheterSerialNumber + "\r";
                //ph传感器数量
                ModulePublic._EEPROMInfo.iphChannelNumber = _bytes[207];
                szResult += "ph传感器数:" + ModulePublic._EEPROMInfo.iphChannelNumber.ToString() + "\r";
                //校准模式
                ModulePublic._EEPROMInfo.szCalMode = _bytes[208].ToString();
                szResult += "校准模式:" + ModulePublic._EEPROMInfo.szCalMode + "\r";
                //校准点数
                ModulePublic._EEPROMInfo.iCalPoints2 = _bytes[209];
                szResult += "校准点数:" + ModulePublic._EEPROMInfo.iCalPoints2.ToString() + "\r";
                //支持导管选项
                sTemp = "";
                for (int i = 256; i <= 261; i++)
                {
                    // Each catheter entry is six characters from a fixed offset, spaced 64
                    // positions apart, from 256 to 704.
                    sTemp += _chars[i].ToString();
                }
                ModulePublic._EEPROMInfo.szCatheterInfoList[0] = sTemp;
                sTemp = "";
                for (int i = 320; i <= 325; i++)
                {
                    sTemp += _chars[i].ToString();
                }
                ModulePublic._EEPROMInfo.szCatheterInfoList[1] = sTemp;
                sTemp = "";
                for (int i = 384; i <= 389; i++)
                {
                    sTemp += _chars[i].ToString();
                }
                ModulePublic._EEPROMInfo.szCatheterInfoList[2] = sTemp;
                sTemp = "";
                for (int i = 448; i <= 453; i++)
                {
                    sTemp += _chars[i].ToString();
                }
                ModulePublic._EEPROMInfo.szCatheterInfoList[3] = sTemp;
                sTemp = "";
                for (int i = 512; i <= 517; i++)
                {
                    sTemp += _chars[i].ToString();
                }

                ModulePublic._EEPROMInfo.szCatheterInfoList[4] = sTemp;
                sTemp = "";
                for (int i = 576; i <= 581; i++)
                {
                    sTemp += _chars[i].ToString();
                }
                ModulePublic._EEPROMInfo.szCatheterInfoList[5] = sTemp;
                sTemp = "";
                for (int i = 640; i <= 645; i++)
                {
                    sTemp += _chars[i].ToString();
                }
                ModulePublic._EEPROMInfo.szCatheterInfoList[6] = sTemp;
                sTemp = "";
                for (int i = 704; i <= 709; i++)
                {
                    sTemp += _chars[i].ToString();
                }
                ModulePublic._EEPROMInfo.szCatheterInfoList[7] = sTemp;
                //支持导管类型
                szResult += "支持导管类型:";
                sTemp = "";
                for (int i = 0; i <= 7; i++)
                {
                    sTemp = sTemp + "   " + ModulePublic._EEPROMInfo.szCatheterInfoList[i];
                }
                szResult += sTemp;
                return true;
            }
            catch(Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(),"ExplainChars_ERROR");  
                return false;
            }
        }
        #endregion

        /// <summary>
        /// 电标记校验过程，返回一些诊断建议
        /// </summary>
        /// <param name="eventArray"></param>
        /// <returns></returns>
        public List<string> CheckEvents(ModulePublic.EventArray[] eventArray)
        {

            // The list is returned even when an exception stops the checks part way through,
            // holding whatever was found up to that point.
            List<string> list = new List<string>();

            try
            {
                var len = eventArray.Length;

                int pre1 = 0;
                long pre1Index = 0;
                int pre2 = 0;
                long pre2Index = 0;

                //是否存在 喝水事件标记
                int pre3 = 0;
                long pre3Index = 0;

                var startDate = StampToDateTime(ModulePublic.data_time[0]);
                // Only flagged events are checked, sorted by index. OrderBy is stable, so events
                // with equal indexes keep their array order.
                var eventArrayTemp = eventArray.Where(t => t.bflag).OrderBy(t => t.index).ToArray();
                //把各阶段和食眠睡觉模块的事件逐步添加
                for (int i = 0; i < eventArrayTemp.Length; i++)
                {
                    var type = eventArrayTemp[i].event_id;//事件类型
                    switch (type)
                    {
                        case 1001:
                        case 1002:
                        case 1003:
                        case 1004:
                        case 1103:
                        case 1104:
                            {
                                //是否有开始而没有结束
                                if (type == 1001)
                                {
                                    // pre1 holds the last posture event seen. Two starts in a row
                                    // report the earlier start.
                                    if (pre1 == 1001)
                                    {
                                        DateTime okTime = StampToDateTime(ModulePublic.data_time[pre1Index]);
                                        list.Add(okTime.ToString("yyyy-MM-dd HH:mm:ss") + " 卧位开始,没有结束标记");
                                    }
                                    pre1 = type;
                                    pre1Index = eventArrayTemp[i].index;
                                }
                                else if (type == 1002)
                                {
                                    // Two ends in a row report the later end. Event indices are
                                    // used as data_time positions.
                                    if (pre1 == 1002)
                                    {
                                        var okTime = StampToDateTime(ModulePublic.data_time[eventArrayTemp[i].index]);
                                        list.Add(okTime.ToString("yyyy-MM-dd HH:mm:ss") + " 卧位结束,没有开始标记");
                                    }
                                    pre1 = type;
                                    pre1Index = eventArrayTemp[i].index;
                                }
                                else if (type == 1003)
                                {
                                    if (pre2 == 1003)
                                    {

                                        var okTime = StampToDateTime(ModulePublic.data_time[pre2Index]);
                                        list.Add(okTime.ToString("yyyy-MM-dd HH:mm:ss") + " 进餐开始,没有结束标记");
                                    }
                                    pre2 = type;
                                    pre2Index = eventArrayTemp[i].index;

                                }
                                else if (type == 1004)
                                {
                                    // A meal end with no start is reported. A meal end after a
                                    // start is checked for length.
                                    if (pre2 == 1004)
                                    {
                                        var okTime = StampToDateTime(ModulePublic.data_time[eventArrayTemp[i].index]);
                                        list.Add(okTime.ToString("yyyy-MM-dd HH:mm:ss") + " 进餐结束,没有开始标记");
                                    }
                                    else if (pre2 == 1003)
                                    {
                                        var okTime = StampToDateTime(ModulePublic.data_time[pre2Index]);
                                        var okTime1 = StampToDateTime(ModulePublic.data_time[eventArrayTemp[i].index]);
                                        // TotalMinutes/60 is hours. For example, a 130-minute meal
                                        // gives 2.17 and is reported.
                                        if ((okTime1 - okTime).TotalMinutes / 60 >= 2)
                                        {
                                            list.Add(okTime1.ToString("yyyy-MM-dd HH:mm:ss") + " 进餐结束,时间间隔超过2个小时");
                                        }
                                    }
                                    pre2 = type;
                                    pre2Index = eventArrayTemp[i].index;

                                }
                                else if (type == 1103)
                                {
                                    if (pre3 == 1103)
                                    {

                                        var okTime = StampToDateTime(ModulePublic.data_time[pre3Index]);
                                        list.Add(okTime.ToString("yyyy-MM-dd HH:mm:ss") + " 喝水开始,没有结束标记");
                                    }
                                    pre3 = type;
                                    pre3Index = eventArrayTemp[i].index;

                                }
                                else if (type == 1104)
                                {
                                    if (pre3 == 1104)
                                    {
                                        var okTime = StampToDateTime(ModulePublic.data_time[eventArrayTemp[i].index]);
                                        list.Add(okTime.ToString("yyyy-MM-dd HH:mm:ss") + " 喝水结束,没有开始标记");
                                    }
                                    else if (pre3 == 1103)
                                    {
                                        var okTime = StampToDateTime(ModulePublic.data_time[pre3Index]);
                                        var okTime1 = StampToDateTime(ModulePublic.data_time[eventArrayTemp[i].index]);
                                        if ((okTime1 - okTime).TotalMinutes / 60 >= 2)
                                        {
                                            list.Add(okTime1.ToString("yyyy-MM-dd HH:mm:ss") + " 喝水结束,时间间隔超过2个小时");
                                        }
                                    }
                                    pre3 = type;
                                    pre3Index = eventArrayTemp[i].index;


                                }
                            }
                            break;
                         default:
                           break;                   
                    }
                }

                // Spans still open after the last event are reported here, once each.
                if (pre1 == 1001)
                {
                    var okTime = StampToDateTime(ModulePublic.data_time[pre1Index]);
                    list.Add(okTime.ToString("yyyy-MM-dd HH:mm:ss") + " 卧位开始,没有结束标记");
                }
                if (pre2 == 1003)
                {
                    var okTime = StampToDateTime(ModulePublic.data_time[pre2Index]);
                    list.Add(okTime.ToString("yyyy-MM-dd HH:mm:ss") + " 进餐开始,没有结束标记");
                }
                if (pre3 == 1103)
                {
                    var okTime = StampToDateTime(ModulePublic.data_time[pre3Index]);
                    list.Add(okTime.ToString("yyyy-MM-dd HH:mm:ss") + " 喝水开始,没有结束标记");
                }
            }
            catch
            {

            }
            // Each message begins with a "yyyy-MM-dd HH:mm:ss" time, so sorting the strings puts
            // them in time order.
            list.Sort();
            return list;
        }

        #region 生成ph范围随机数
        /// <summary>
        /// One shared generator serves every call, so calls made close together do not start from
        /// the same time-based seed.
        /// </summary>
        private static readonly Random random = new Random();
        /// <summary>
        /// 超过阈值的pH值替换为阈值以下范围内的随机数(含小数)
        /// </summary>
        /// <param name="fdata">pH值</param>
        /// <param name="fMax_Threshold">阈值</param>
        /// <param name="fRand">随机范围</param>
        /// <returns></returns>
        public float CalPh_Rand(float fdata, float fMax_Threshold,float fRand)
        {
            // min is the threshold minus fRand.
            float min = fMax_Threshold - fRand;
            if (fdata > fMax_Threshold)
            {
                // randomdouble lies in [-fRand, 0), so with a threshold of 8 and fRand 0.5 the
                // result falls between 7.0 and 7.5.
                double randomdouble = random.NextDouble() * fRand -fRand;
                fdata = min + (float)randomdouble;
            }
            // Values at or below the threshold are returned unchanged.
            return fdata;

        }
        #endregion
    }

}

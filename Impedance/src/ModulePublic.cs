/*
 * Holds the program's shared state as public static fields of one static class, which any code in
 * the assembly can read or replace. The fields cover OleDb database objects and connection
 * strings, device and patient details, catheter layout, sampled data arrays, reflux and pH
 * analysis results, drawing resources and display settings. Fields with an array initializer are
 * allocated when the class initializes; every other reference field stays null until some other
 * code assigns it. Initializers run in declaration order, so arrays sized from another field
 * (PH24_data, tmpData, CalibratePHData) depend on that field being declared above them.
 * GetEmbeddedResource is the only method and reads resources from this assembly.
 */
using System;
using System.Linq;
using System.Data.OleDb;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Windows;
using System.Drawing;
using DevExpress.XtraEditors;
using DevExpress.LookAndFeel;
using System.Reflection;
namespace Impedance
{
    public static class ModulePublic
    {
        /// <summary>
        /// These ADO.NET objects start as null and are shared by every caller, so a reader or
        /// adapter left open by one piece of code is the same object another piece of code sees.
        /// </summary>
        public static OleDbConnection oleDbConnection1;
        public static DataSet ds;
        public static OleDbCommand oleDbCmd;
        public static OleDbDataReader oleDbReader;
        public static OleDbDataAdapter oleDbAdp;
        public static int productType = 0;
        //存储各条数据库连接字符串
        public static string strConncet;
        //存储连接Access的字符串
        public static string strConnAccess = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Application.StartupPath + @"\Data\GI.mdb";
        /// <summary>
        /// Used as a compile-time constant, so its value is copied into any code that uses it.
        /// Arrays sized MaxNumber + 1 have 300,001 elements, which makes indices 0 through 300000
        /// valid.
        /// </summary>
        public const long MaxNumber = 300000;//采集数据点的最大个数
        public const float MaxPHValue = 10.0f; //pH的量程10
        #region PH Data
        public const float PHCalibrationPara = 52.188553f;  //pH变送器ADC计算PH的系数
        #endregion
        public static float text1, text2, text3, text4, text22, text44;
        #region Device_info
        public static string Device_ID;         //设备编号
        public static string Device_Version;    //设备版本号
        public static string Device_type;       //设备类型
        public static string Sample_StartTime;  //采集时间           
        public static int    Total_length;      //采集数据长度      
        /// <summary>
        /// Device_setup starts true, while DeviceIsLink and DeviceTypeIsRight start false and stay
        /// false until some other code sets them.
        /// </summary>
        public static bool Device_setup = true;
        public static bool DeviceIsLink = false;
        public static bool DeviceTypeIsRight = false;
        public static string Error_Information = "";
        public static int Device_fz = 1;
        /// <summary>
        /// These are long rather than int, matching the long sample positions used by the reflux
        /// and event structs below.
        /// </summary>
        public static long ph_Index = 0;
        public static long Im_Index = 0;
        #endregion

        #region PatientInfo

        public static string p_PatientID;       //病人ID

        #endregion

        /// <summary>
        /// Declared const, so its value 30 is fixed at compile time, unlike the static fields
        /// around it.
        /// </summary>
        public  const int BASELINECYCLETIME = 30;
        public static string p_DoctorID;
        public static int iPHstart = 0;
        public static int iPHend = 0;
        public static int iPHdelete = 0;
        public static float fPHValifyData = 9.0f;
        public static float fPHRandData = 1.0f;
        //在诊断中使用日志表存储常见症状
        public static string[] szRefluxSymptomName;
        public static string[,] szRefluxSymptomCommon;
        public static string[,] szRefluxSymptomSI;
        public static string[,] szRefluxSymptomSSI;
        public static string[,] szRefluxSymptomSAP;
        public static string[,] PatientLogs;
        public static string frmAcidRefluxName;
        //7种反酸的性质
        public static string[,] szRefluxProperty;

        // vertify ph value from device
        public static int count = 0;
        public static bool insertEnsure = false;

        /// <summary>
        /// These string tables have fixed dimensions: 4, 7×5, 6, 4×4, 6×10, 3×5, 3×3 and 4×13.
        /// Every cell starts null, and writing outside those bounds throws
        /// IndexOutOfRangeException.
        /// </summary>
        public static string[] szContinueRecordingTime = new string[4];
        public static string[,] szRefluxAnalysis = new string[7, 5];
        public static string[,] szRefluxAnalysis2 = new string[7, 5];
        public static string[] szDeMessterAnalysis = new string[6];     //DeMessterResult
        public static string[,] szImpedanceReflux = new string[4, 4];
        public static string[,] szImpedanceRefluxResult = new string[6, 10];
        public static string[,] szImpedanceRefluxResult_GAS = new string[6, 10];

        public static string[,] szRefluxResultNormalValue1 = new string[3, 5];
        public static string[,] szRefluxResultNormalValue2 = new string[3, 3];
        public static string[,] szMedHopkins = new string[4, 13];

        /// <summary>
        /// A jagged array with nine rows. Each row is null until assigned its own int array.
        /// </summary>
        public static int[][] iImpedancePeaks = new int[9][];

        public static int iSwallowRange=30;

        public static string currentLoginUser = "";
        public static string currentLoginPhoneNumber = "";
        public static string mainVersion = "";
        public static string subVersion = "";
        public static string bluetoothVersion = "";
        public static string fileSoftVersion = "";
        public static string dataVersion = "";

        //v.2016-1-15 动态平均,sap,si,ssi;
        public struct MeanMaxMinData
        {
            public float fMean;
            public float fMax;
            public float fMin;
        }
        /// <summary>
        /// Stays null until some other code allocates it. meanMaxMinDataStart and meanMaxMinDataEnd
        /// are stored as strings, not numbers.
        /// </summary>
        public static MeanMaxMinData[] meanMaxMinData;
        public static string meanMaxMinDataStart;
        public static string meanMaxMinDataEnd;
        //v.2016-1-15 动态平均,sap,si,ssi；/电极序号

        public struct PICatheter
        {
            public int INumber;//阻抗通道数目 
            public int IPotNumber;//阻抗到pH的距离 
            public int PNumber;//PH测量点数       
            public float[] ZPot;//第i个阻抗环的坐标
            public float[] PPot;//第i个pH探头的坐标
            public float[] ZDirect;//第i个阻抗环的方向
            public string[] IChanCode;//第i个阻抗环的code
            public float ValidLength;//导管的长度
            public float[] fRealValue;
            public string sCatheterType;
        };
        /// <summary>
        /// Starts as the default struct: every count is 0, ValidLength is 0 and every array and
        /// string is null.
        /// </summary>
        public static PICatheter MedPICatheter;


        //标识
        public static int iMNBI = 2291;
        /// <summary>
        /// iMNBI starts at 2291 and bMNBI at false; nothing in this class reads or changes either
        /// one.
        /// </summary>
        public static bool bMNBI = false;


        #region public variables
        public static string publicPath;
        public static bool bPHRemote = false;
        public static bool bMedHIS = false;
        #endregion

        #region Biaochi
        /// <summary>
        /// Holds three rectangles, a caption, an integer range, a mouse-down flag and a colour.
        /// BRect is a null array until allocated.
        /// </summary>
        public struct Biaochi
        {
            public Rectangle upRect;
            public Rectangle downRect;
            public string txt;
            public int MaxValue;
            public int MinValue;
            public Rectangle allRect;
            public bool bLeftMouseDown;
            public Color clr;
        }
        public static Biaochi[] BRect;
        public static bool bAllChannle;
        public static bool bAutoAdjust;
        public static int frm_x;
        public static int frm_y;
        public static int DownloadType;
        #endregion


        //v.2014-11-17 几大诊断结论文章
        public static string diagnose_Description;
        public static string diagnose_result;

        public static string doctor_advice;

        public static int iDiagnosticCode;
        public static int iAdultOrChild;
        public static float RecoveryRatio;
        //v.2014-11-17 几大诊断结论文章


        #region Display

        public static string OpenPH24FileName;    //相对路径
        public static string OpenPhFilePath;           //绝对路径


        public static string OptionID;
        /// <summary>
        /// The data-line positions and counts are long. They start at 0 until some other code sets
        /// them.
        /// </summary>
        public static long datalinestartptr;
        public static long datalineemptyptr;
        public static long datalinefullnumber;
        public static long datalineemptynumber;
        public static long phDataTotal;
        #endregion
        #region dataFile.c
        public static string OpenPhFileName;
        public static string option_ID;
        #endregion
        #region PatientInfo
        public static string PatientID;
        public static string PatientName;
        public static string Gender;
        public static string age;
        public static string birthday;
        public static string p_bar;
        public static string p_mariage;
        public static string p_high;
        public static string p_Address;
        public static string MainStatus;
        public static string Diagnosis;
        public static string PatientRemark;
        public static string DateOfExamination;
        public static string RegistrateDate;
        public static string p_movePhone;
        public static string p_AdmissionNumber;
        //创建结构
        public struct Patient
        {             
            //p1的信息 
           public string ID;    
           public string PatientName;     
           public string Gender;   
           /// <summary>
           /// Age is an int here, while the separate static field age above is a string. Both exist
           /// side by side, and nothing in this class keeps them in step.
           /// </summary>
           public int Age;
           public string p_high;
           public string p_Bar;
           public string p_Mariage;
           public string p_Birthday;
           public string p_movePhone;
           public string p_Address;
           public string p_symptom;
           public string p_AdmissionNumber;
           public string p_ClinicalDiagnosis;
           public string p_MedicationSituation;
           public string p_remark;
           public string RegistrateDate;
           public string DateOfInspection;

            /// <summary>
            /// CurrentlyFileId reads this field, so setting current_patient.studyId is how that id
            /// changes.
            /// </summary>
            public string studyId;
        }
        //Store 读取的档案号，姓名，性别，年龄，身高，体重，手机码，住址，临床表现，确诊 ，用药情况 ，备注 
        //编号，姓名，性别，年龄，身高（cm），体重（kg），联系方式，通讯地址，临床症状，入院号，临床诊断，服药情况，备注，登记时间，检查时间
        public static Patient current_patient;

        #endregion

        #region 测试
        public static double[] max_hard,average_hard,min_hard;
        public static int AD17H, AD17L, AD27H, AD27L, AD11H, AD11L, AD21H, AD21L;


        public static float[] Impedance_sensor_distance;
        public static float[] pH_sensor_distance;
        /// <summary>
        /// Jagged arrays start null: both the outer array and each inner row must be allocated
        /// before any element is written.
        /// </summary>
        public static float[][] Impedance_data;
        public static float[][] P_data;
        public static long[] T_data;
        public static float[][] pH_data;
        public static float[][] pH_voltage;
        public static int[] CurrentA;
        public static float[] temperatureData;
        public static int[] _EventM;
        public static long[] data_time;
        public static bool[] Invalid_data;
    /// <summary>
    /// The nested struct E holds five int arrays. _EventDraw starts with all five set to null.
    /// </summary>
    public struct E
    {
	    public int[] XT;// 新型食物
	    public int[] CF;// 厨房食物
	    public int[] SJ;// 水剂
	    public int[] CY;// -- 菜油
	    public int[] FS;// -- 复水
    }
    #endregion
        public static E _EventDraw;
        //30950.pdf,第47页
        public static int[] ImpedanceVerify;
        public static int ImpedanceMetalNum;
        /// <summary>
        /// channelNumber starts with a null Font and Color.Empty until some other code sets it.
        /// </summary>
        public struct ManometryG
        {           
            public Font fFont;
            public Color fColor;
        }
        public static ManometryG channelNumber;//通道名称
        public static Color channel20line;
        /// <summary>
        /// Pairs a sample sum and event position with an event id, a name and supine/after-meal
        /// flags. RefluxStatistic starts null, while RefluxStatistic2 further down is allocated
        /// with one element.
        /// </summary>
        public struct RefluxStatisticStr
        {
            public int index;
            public long DataSum;
            public int event_id;
            public String strEventName;
            public int iRefluxProperty;
            public long event_index;
            public bool SupineReflux;
            public bool AftermealReflux;
        };
        public static  RefluxStatisticStr[] RefluxStatistic;
        public static float fDeMeester;
        public struct EventArray
        {
            public long index;
            public int event_id;
            public int iday;
            public string sDaytime;
            public string sEventName;
            public bool bflag;
        };
        /// <summary>
        /// A null array until allocated. Event_array_length is kept separately, so the filled count
        /// and the array's Length can differ.
        /// </summary>
        public static EventArray[] Event_array;
        public static byte[] pData;
        public static int[] pixData;
        public static int[,] pixIData;
        //v19
        public struct RefluxMark
        {
            public long iStart;
            public long iEnd;
        };
        public static RefluxMark[] m_Reflux ;
    
        /// <summary>
        /// istart is a long sample position while ilength is an int. iMaxPH, iMinPH and iAvePH hold
        /// float pH values despite their prefix.
        /// </summary>
        public struct ImpedanceReflux
        {
            public long istart;
            public int ilength;
            public int _area;
            public bool bflag;
            public float fBaselineValue;
            public int iRefluxType;
            public int iAcidType;
            public int iFoodClearTime;
            public float iMaxPH;
            public float iMinPH;
            public float iAvePH;
            public bool bManualAnalysed;
            public bool bShow;
            public int iRefluxNo;
            public long iMaxIndex;
            public long iMinIndex;
        };
        /// <summary>
        /// Each of these three arrays starts null and is allocated separately, so they never share
        /// storage unless code assigns one to another.
        /// </summary>
        public static ImpedanceReflux[] tmpImpedanceReflux;
        public static ImpedanceReflux[] sumImpedanceReflux;
        public static ImpedanceReflux[] AciRefluxImpedance;
        /// <summary>
        /// Carries the same position, baseline and display fields as ImpedanceReflux, plus
        /// bSelected and bYellow, but has no pH or acid fields.
        /// </summary>
        public struct ImpedancePSPW
        {
            public long istart;
            public int ilength;
            public bool bflag;
            public float fBaselineValue;
            public bool bManualAnalysed;
            public bool bShow;
            public int iRefluxNo;
            public bool bSelected;
            public bool bYellow;
        };
        public static ImpedancePSPW[] sumImpedancePSPW;
        public struct AcidRefluxProperty
        {
            public int iNumber;
            public long iStart;
            public long iEnd;
            public string lstartTime;
            public int lContinueSecond;
            public float iminPh;
            public float imaxPh;
            public float iavePh;
            public float fArea;
            public string strSAPName;
        };
        public static AcidRefluxProperty[] m_ARP;

        /// <summary>
        /// iZ1 to iZ6 give six separate integer fields in one record, instead of an array.
        /// </summary>
        public struct AnalysisResultProperty
        {
            public int iNumber;
            public string lstartTime;
            public string lendTime;
            public int lduration;
            public float iminPh;
            public float imaxPh;
            public float iavePh;
            public int acidType;
            public int refluxType;
            public int iZ6;
            public int iZ5;
            public int iZ4;
            public int iZ3;
            public int iZ2;
            public int iZ1;
        };

        public static AnalysisResultProperty[] analysisResult;

        #region EEPROM
        /// <summary>
        /// _EEPROMInfo starts as the default struct, so fCalSolutionList and szCatheterInfoList are
        /// null and every count is 0.
        /// </summary>
        public struct EEPROMInfo
        {
            public string szBrand;
            public string szDeviceSerialNumber;
            public string szDeviceUsetime;
            public int iCatheterType;
            public long iSampleLength;
            public int iTemperature;
            public string szkeytone;
            public string szalarmON;
            public string szLanguage;
            public string szCalType;
            public int iCalCount;
            public string szCalPoints;
            public string szVertifyAntimonyEle;
            public int iCalSolutionCount;
            public float[] fCalSolutionList;
            public int iRecordfileCount;
            public int iRecordMinute;
            public string szCalTime;
            public string szCatheterSerialNumber;
            public int iphChannelNumber;
            public string szCalMode;
            public int iCalPoints2;
            public string[] szCatheterInfoList;
        }
        public static EEPROMInfo _EEPROMInfo;

        public struct DeviceInfo
        {
            public string _Title;
            public string _Value;
            public int _len;
        }
        /// <summary>
        /// Allocated with 51 entries. Each entry starts with null _Title and _Value and _len 0.
        /// </summary>
        public static DeviceInfo[] _DeviceInfo = new DeviceInfo[51];
        public static bool bDownload = false;
        #endregion

        public static int[] feakData;

        /// <summary>
        /// GetExecutingAssembly returns the assembly that contains this method, so resources are
        /// looked up in this assembly even when the caller lives elsewhere. strname must be the
        /// full manifest resource name, and it is case-sensitive. The result is null when no
        /// resource has that name, and the caller owns and should dispose a returned stream.
        /// </summary>
        public static Stream GetEmbeddedResource(string strname)
        {
            return Assembly.GetExecutingAssembly().GetManifestResourceStream(strname);
        }


        public struct ToolDisplay
        {
            public bool bpot;
            public bool bphBar;
            public bool bImpedanceLine;
        }

        public struct ShowView
        {
            public int iStartIndex;
            public int iMax;
            public int iStep;
            public long fdisplayDatalength;
            public String showRate;
        }
        /// <summary>
        /// Seven entries; each starts with zero indices, zero length and a null showRate.
        /// </summary>
        public static ShowView[] showView = new ShowView[7];

        //1. 第一段指的是从文件开 始到第一阻抗基线形成 的指定时间段。本项目中 对这个时间段进行的分析 不作为讨论
        //2. 第二段是指从第一个阻抗基线到最后一个阻抗基线的时间段,这一段是我 们关注的重点,是每个导管要采集的26小时的数据                    
        //3. 第三段是指最后一个阻抗基线到采集结束的时间段,这个时间段可以视为第二段的一部分,可以包括在后面多干脆就把它当成第二段
        public struct DeleteMark
        {
            public int iStartIndex;
            public int iEndIndex;
        }
        public static DeleteMark[] deleteMark = new DeleteMark[100];
        public static bool binfoPatient = false;
        /// <summary>
        /// Eight entries, all null until filled.
        /// </summary>
        public static string[] infoHospital = new string[8];
        #region 读取数据

        #region 全局变量
        public static int iWave_width;//读取数据结果wave宽度
        public static int iWave_high;//读取数据结果wave高度
        /// <summary>
        /// A single shared Graphics object. Any code drawing through it draws on whatever surface
        /// it was last created for.
        /// </summary>
        public static Graphics g;//全局变量，画图
        public static Rectangle rect;//wave区域

        public static float chan_h;
        public static Pen pen_chan, pen_zero;
        /// <summary>
        /// The default horizontal compression factor is 5.0.
        /// </summary>
        public static float DisplayPix = 5.0f;           //PH图水平方向压缩5倍
        public static Font font_kedu;  // 用于显示刻度
        public static Font font_Chan; // 用于显示CH1
        public static Font font_realData;
        #endregion

        #region .dat中的数据
        #region auto save parameters
        /// <summary>
        /// Null until a writer is opened. Whoever assigns it is responsible for closing it.
        /// </summary>
        public static BinaryWriter autobw;
        #endregion

        /// <summary>
        /// Eight slots, all null until Pen objects are created for them.
        /// </summary>
        public static Pen[] WaveColor = new Pen[8];

        #region DOWNload存储整个数据的变量
        public static long datalen = 0;
        public static int pen_size = 2;
        /// <summary>
        /// datavalue1 and datavalue2 each hold MaxNumber + 1 = 300,001 floats. datavalue_index
        /// starts at 0.
        /// </summary>
        public static float[] datavalue1 = new float[MaxNumber + 1];		// 第一路待显示的数据           // 总的数据个数
        public static float[] datavalue2 = new float[MaxNumber + 1];		// 第二路
        public static long datavalue_index = 0;
        #endregion

        /// <summary>
        /// Eleven entries, all zero at start.
        /// </summary>
        public static float[] Stability = new float[11];//系泊稳定性


        #endregion
        #endregion
        #region dat
        //currently doctor's Name, option's Name
        public static string DoctorName="";
        public static string OptionName="";
        public static int start_hour = 0;
        public static int start_minute = 0;
        public static int start_second = 0;
        public static int End_hour = 0;
        public static int End_minute =0;
        public static int End_second =0;
        public static long collection_time = 0;
        public static string End_collection_time;
        public static int file_type = 401;
        public static int Impedance_fz = 50;
        public static int pH_fz =1;
        public static int Impedance_channel_number = 6;
        public static int pH_channel_number = 1;
        public static long Start_time = 0;
        public static int Impedance_sensor_number = 6;
        public static int pH_sensor_number = 1;
        public static long Impedance_data_length = 0;
        public static long pH_data_length = 1500;
        public static int Event_array_length = 0;//事件实际长度
        /// <summary>
        /// strEvent has five labels padded with spaces, and clrColor also has five colours.
        /// </summary>
        public static string[] strEvent = new string[] { "烧         心", "进         餐", "卧         位", "吃         药", "反酸预览" };
        public static Color[] clrColor = new Color[] {Color.FromArgb(52, 106, 161), Color.FromArgb(167, 217, 179), Color.FromArgb(137, 137, 221),
                                            Color.FromArgb(187, 137, 255),Color.FromArgb(72,112,36)};

        #endregion

        #region Upload
        /// <summary>
        /// PH24_data is declared after Total_Number, so it gets 345,600 elements. If it were moved
        /// above Total_Number, the initializer would still see 0 and create an empty array.
        /// </summary>
        public static int Total_Number = 345600;
        public static float[] PH24_data = new float[Total_Number];	//原始数据（8*24，每小时8点）
        #endregion
        public static bool bRefluxState=false;
        /// <summary>
        /// Two entries, both 0 at start.
        /// </summary>
        public static int[] ImportCatheterDeep = new int[2];
        #region AddEnter
        public static int RunChannels=0;
        //加入事件窗口选项 v1.0.12.0
        public static bool bfrmEventEnter = true;
        public static bool bfrmDataviewbar = false;

        #endregion

        #region OpenPh 事件读取

        #region datafile.c中的参数 和统计分析表中的参数
        public static int display_x=1;
        public static int display_y = 14;
        public static float iShowRate = 1.0f;
        /// <summary>
        /// display_Max_V, ScaleZeroPos, ampY, chan_rect and brush_wave each have length 2, so valid
        /// indices are 0 and 1.
        /// </summary>
        public static int[] display_Max_V = new int[] { 140, 140 };

        public static int[] ScaleZeroPos = new int[2];		//每个chan的缩放点在形图中的位置（像素）（0~COLOR_SCALE）
        public static float[] ampY = new float[2];		//每个chan刻度值==0的点在形图中的位置 
        public static Rectangle[] chan_rect = new Rectangle[2];
        public static SolidBrush[] brush_wave = new SolidBrush[2];
        /// <summary>
        /// Twelve colours, indices 0 to 11.
        /// </summary>
        public static Color[] bar_color = new Color[] { Color.FromArgb(64, 0, 0), Color.FromArgb(151, 0, 0), Color.FromArgb(198, 2, 4), Color.FromArgb(255, 99, 2),
                                            Color.FromArgb(255, 125, 4), Color.FromArgb(255, 163, 10), Color.FromArgb(252, 238, 51), Color.FromArgb(255, 210, 21),
                                            Color.FromArgb(178, 145, 30), Color.FromArgb(73, 56, 0), Color.FromArgb(20, 19, 0), Color.FromArgb(1, 1, 49) };
        #endregion

        #region Freesetion.cs中的参数=scaleandScrollSet.cs中的参数
        public static string comText = "";
        public static int comboboxtext=-1;
        #endregion

        #region getSaveMeaning.cs中的参数 //处理表格

        /// <summary>
        /// tmpCount is set before the three arrays below, so each gets 1,000,001 floats, about 4 MB
        /// apiece, allocated when the class initializes.
        /// </summary>
        public static int tmpCount = 1000000;
        public static float[] tmpData = new float[tmpCount + 1];
        public static float[] tmpData2 = new float[tmpCount + 1];
        public static float[] TotalData = new float[tmpCount + 1];
        public static int tmpIndex = 0;                       //一个小时内读到的数据
        #endregion

        #region pea.c中的参数 //重新处理数据程序(PH24平均值，划分pH数据段)
        /// <summary>
        /// tmpIndex is still 0 when these initializers run, so each array gets one element. Later
        /// changes to tmpIndex do not resize them.
        /// </summary>
        public static float[] CalibratePHData = new float[tmpIndex + 1];
        public static float[] CalibratePHData2 = new float[tmpIndex + 1];
        /// <summary>
        /// numpoints sets DisplayData and DisplayData2 to 1,000,001 floats each. DisplayDataIndex
        /// starts at 0.
        /// </summary>
        public static int numpoints = 1000000;// showorkey.c 和 plotdata.c 定义显示的数据的个数                  // 最多显示绘图的个数
        public static float[] DisplayData = new float[numpoints + 1]; // 绘图过滤后的数据
        public static float[] DisplayData2 = new float[numpoints + 1];
        public static int DisplayDataIndex = 0;								 // 一路绘图数据的读写指针,
        #endregion

        #region plotdata.c中的调用dll的参数
        /// <summary>
        /// dataline holds 1,000,001 bytes and pagebuff holds 139.
        /// </summary>
        public static byte[] dataline = new byte[1000001];
        public static byte[] pagebuff = new byte[139];
        public static float[] advalue1 = new float[MaxNumber + 1];// 第一路待显示的数据 //总的数据个数
        public static float[] advalue2 = new float[MaxNumber + 1];		// 第二路
        /// <summary>
        /// advalue1 and advalue2 are sized from MaxNumber, like datavalue1 and datavalue2, so each
        /// has 300,001 elements.
        /// </summary>
        public static int advalue_index = 0;
        #endregion

        #region Phcalibrate和Phoptioncalibrate中的定标程序
        public static bool CalibrationSuccess = false;
        public static bool CalibrationOptionSuccess = false;
        public static int coll_time1 = 15;
        /// <summary>
        /// coll_time1 starts at 15 and coll_time2 at 180.
        /// </summary>
        public static int coll_time2 = 180;
        //存储PH1,PH7产品的温度和PH值的数据值
        public struct expiation
        {
            public int temperature;
            public float ph_value;
        }

        public struct select_event_stru
        {
            public long event_index;
            public int position_x;
            public int position_y;
            public int position_width;
            public int position_height ;
        };
        /// <summary>
        /// Each table has 101 entries, indices 0 to 100, pairing an int temperature with a float pH
        /// value.
        /// </summary>
        public static expiation[] ph1expiation_value = new expiation[100 + 1];
        public static expiation[] ph7expiation_value = new expiation[100 + 1];
        public static bool pass = false;
        #endregion
        public static string ph1file;
        public static string ph7file;
        public static int ph1section_sum;
        public static int ph7section_sum;
        public static int GetPH1Temperature;
        public static int GetPH7Temperature;
        public static int GetPH1Expiation_value;
        public static int GetPH7Expiation_value;
        public static float WaterPH_min;
        public static float WaterPH_max;
        public static float PH1Calibrate_min;
        public static float PH1Calibrate_max;
        public static float PH7Calibrate_min;
        public static float PH7Calibrate_max;
        public static string[] TemperatureExpiationFile;

        #region displaydata.c中的参数
        public static string p_DoctorName;
        /// <summary>
        /// TEventEnter (1,000,001 longs, about 8 MB) and MEventEnter (1,000,001 string slots, all
        /// null) are allocated when the class initializes. Evententer_sum starts at 0.
        /// </summary>
        public static long[] TEventEnter = new long[1000001];
        public static bool modification = false;
        public static string[] MEventEnter = new string[1000001];							// 事件字符串
        public static int Evententer_sum = 0;
        #endregion

        #region opendate()中的输入参数
        //*.ph24
        public static string Open_datapath;
        public static int TotalEvent_sum;
        #endregion

        #region read_PH24_start_info()中将文件的信息读入相应的内存中
        //以下为*.ph24文件中所要的信息
        public static bool Open_databool=false;
        public struct TotalEvert
        {
            public int TEvent;
            public int TEvent_over;
            public string MEvert;
        };
        /// <summary>
        /// 500,001 entries, each with two ints and a string reference. select_event below stays
        /// null until allocated.
        /// </summary>
        public static TotalEvert[] TotalEvent1 = new TotalEvert[500001];
        public static select_event_stru[] select_event;
        public static int select_event_num = 0;

        public static int current_time;
        #endregion
        #endregion

        #region DownloadCalculate
        //存储当前查看的doctor ID,Option ID, File ID(AddnewID(),InsertDataAnalysisResultData())
        public static string CurrentlyDoctorId = "";
        public static string CurrentlyOptionId = "";
        /// <summary>
        /// An expression-bodied, read-only property. It reads current_patient.studyId every time it
        /// is called, so it always reflects the patient currently stored there.
        /// </summary>
        public static string CurrentlyFileId => current_patient.studyId;
        public static string version = "";
        public static string CurrentlyFileOptionTime = "";
        public static string HospitalName = "";//医疗机构名称
        public static string szDataFilePath;
        public static string ApplyID;
        #endregion

        #region 统计分析结果
        /// <summary>
        /// All of these statistics are strings and start null. The second group repeats the first
        /// group's names with a trailing 2, so each value exists twice.
        /// </summary>
        public static string iUprightTime;
        public static string iSupineTime;
        public static string iAftermealTime;
        public static string iTime_sum;
        public static string iTime_sum_hour;
        public static string iHaveDinnerTime;
        public static string iUprightPercentage;
        public static string iSupinePercentage;
        public static string iAftermealPercentage;
        public static string iPercentage_sum;
        public static string iRefluxTime_sum;
        public static string iRefluxUprightTime;
        public static string iRefluxSupineTime;
        public static string iRefluxAftermealTime;
        public static string iRefluxUprightPercentage;
        public static string iRefluxSupinePercentage;
        public static string iRefluxAftermealPercentage;
        public static string iRefluxPercentage_sum;
        public static string iRefluxCircle_sum;
        public static string iRefluxCircle_Upright;
        public static string iRefluxCircle_Supine;
        public static string iRefluxCircle_Aftermeal;
        public static string iRefluxCircleHour_Upright;
        public static string iRefluxCircleHour_Supine;
        public static string iRefluxCircleHour_Aftermeal;
        public static string iRefluxCircleHour_sum;
        public static string iRefluxUprightL5;
        public static string iRefluxSupineL5;
        public static string iRefluxAftermealL5;
        public static string iRefluxL5_sum;
        public static string iMaxRefluxUprightTime;
        public static string iMaxRefluxSupineTime;
        public static string iMaxRefluxAftermealTime;
        public static string iMaxRefluxTime_sum;
        public static string iMinPHUprigth;
        public static string iMinPHSupine;
        public static string iMinPHAftermeal;
        public static string iMinPH_sum;
        public static string iRefluxTime_sum2;
        public static string iRefluxUprightTime2;
        public static string iRefluxSupineTime2;
        public static string iRefluxAftermealTime2;
        public static string iRefluxUprightPercentage2;
        public static string iRefluxSupinePercentage2;
        public static string iRefluxAftermealPercentage2;
        public static string iRefluxPercentage_sum2;
        public static string iRefluxCircle_sum2;
        public static string iRefluxCircle_Upright2;
        public static string iRefluxCircle_Supine2;
        public static string iRefluxCircle_Aftermeal2;
        public static string iRefluxCircleHour_Upright2;
        public static string iRefluxCircleHour_Supine2;
        public static string iRefluxCircleHour_Aftermeal2;
        public static string iRefluxCircleHour_sum2;
        public static string iRefluxUprightL52;
        public static string iRefluxSupineL52;
        public static string iRefluxAftermealL52;
        public static string iRefluxL5_sum2;
        public static string iMaxRefluxUprightTime2;
        public static string iMaxRefluxSupineTime2;
        public static string iMaxRefluxAftermealTime2;
        public static string iMaxRefluxTime_sum2;
        public static string iMinPHUprigth2;
        public static string iMinPHSupine2;
        public static string iMinPHAftermeal2;
        public static string iMinPH_sum2;
        public static string szReportAETDescription;
        #endregion

        #region DownloadLine
        //v.2014-6-6   各条信号线的起止范围
        public struct DrawTimeLine
        {
            public int type;
            public int start_x;
            public int end_x;
        };
        //[7]: 0-Event,1-Eat,2-Supine,3-Drink,4-swalLow,5-DeMeester,6-PosturalClass
        public static DrawTimeLine[] DrawTimeLineTest = new DrawTimeLine[500 + 1];
        //进出餐,卧位,有效分析时间(单位:分钟)
        public static DrawTimeLine[] EatSleepTotalEventSum = new DrawTimeLine[500 + 1];
        public static int TimeLineSum;							//进出餐,卧位计数器
        public static int EatSleepTotalSum;						//进出餐,卧位,有效分析时间总数
        /// <summary>
        /// Defaults: DefineRefluxCircle 2, both alternation values 0, fAftermealMinute 60 and
        /// fSymptomRelatePeriod 120. DefineRegurgitationCircle starts at 0.
        /// </summary>
        public static float DefineRefluxCircle = 2;       //间隔时长度
        public static float DefineRegurgitationCircle;
        public static float RefluxCircleAlternation = 0;   //组间隔时长度
        public static float RegurgitationCircleAlternation = 0;   //组间隔时长度
        public static float fAftermealMinute = 60;//体位变化分析时段
        public static float fSymptomRelatePeriod=120;
        #endregion

        #region DownImpedence
        public static bool RefluxCircleDisjunction;
        public static float fInvalidAnalysisBeforeTimes = 0.0f;  //未达有效反流,反酸分析时长
        /// <summary>
        /// The defaults are fValidAnalysisAllTimes 16.0 and fInvalidAnalysisBeforeTimes 0.0, with
        /// bValidAnalysisAllTimes true.
        /// </summary>
        public static float fValidAnalysisAllTimes =16.0f;
        public static bool bValidAnalysisAllTimes = true;  //true:全部数据有效 false:指定有效反流,反酸分析时长
        public static float fImpendanceCorrectionValue = 100; //阻抗阈值
        public static float fPHCorrectionValue = 0;    //pH阈值        
        public static bool bMoveFilterWindows = false ;   //移动窗口处理
        /// <summary>
        /// The window length defaults to 50, and the bMoveFilterWindows switch starts false.
        /// </summary>
        public static int iMoveFilterWindowlength = 50;   //移动窗口长度
        public static bool bBaselineChange = false; //基线是否为一条直线
        public static bool bDeleteDeviceData = true;
        public static bool bShowVoltage = false;
        public static bool bCalBaseLine = false;
        #endregion  
       
        #region DownImpedence_1
        public static float fAcidReflux;
        public static float fWeaklyAcidReflux;
        /// <summary>
        /// Defaults: 4.0 is the acid limit and 6.5 is the weak-acid limit.
        /// </summary>
        public static float fpHAcidic = 4.0f;    // pH<4为酸
        public static float fpHWeakAcidic = 6.5f; //fWeaklyAcidReflux<pH<7为弱酸
        public static float fWeaklyAlkaline;
        /// <summary>
        /// Each of these three jagged arrays has six rows, and each row is null until assigned its
        /// own array.
        /// </summary>
        public static ImpedanceReflux[][] m_ImpedanceReflux = new ImpedanceReflux[6][];      // 保存反流事件的时间段
        public static ImpedanceReflux[][] m_ImpedanceRefluxResult = new ImpedanceReflux[6][]; 
        public static ImpedancePSPW[][] m_ImpedancePSPWReslut = new ImpedancePSPW[6][];      
        #endregion
        #region DownPH
        /// <summary>
        /// Eight catheter type codes, indices 0 to 7.
        /// </summary>
        public static string[] szCatheterType = new string[] { "IT0208", "IT0108", "IT0200", "IT0100",
                                                                "SB0208", "SB0108", "SB0200", "SB0100"};
        //导管的种类
        public static string[] szPH_CatheterSpec = new string[] {"MS-p1-I8-01", "MS-p1-I7-02","MS-p1-I7-03","MS-p1-01","MS-p1-03","MS-p2-I8-01","MS-p2-I7-02","MS-p2-I8-11",
                                                                "MS-p2-I8-12","MS-p2-I8-13","MS-p2-I8-14","MS-p2-I7-15","MS-p2-I7-16","MS-p2-02"};

        /// <summary>
        /// bPH_RefluxHigh, bImpedanceCatheter and bChildren each hold 14 entries, the same count as
        /// szPH_CatheterSpec. With an explicit [14], any other number of initializers will not
        /// compile. Index 1 of each gives false, true and true.
        /// </summary>
        public static bool[] bPH_RefluxHigh = new bool[14]{ true,false,true,false,false,false,true,true,
                                                            true,true,true,false,false,false};

        //阻抗导管分类表
        public static bool[] bImpedanceCatheter = new bool[14]{ true,true,true,false,false,true,true,true,
                                                                true,true,true,true,true,false};

        //儿童导管分类表
        public static bool[] bChildren = new bool[]{false, true, false, true, false, false, false, false,
                                                false, false, false, true, true, false};
        public static string szDataVersion = ""; //导管版本号

        #endregion

        #region DownReflux
        public static bool Download_Succeed = false;
        public static string[] STR_ReportTitle = new string[] { "", "", "", "" };
        public static string fDeMeesterString = "DeMeester评分";
        public static float fDeMeesterNomal = 14.72f;   //14.72内数据为FS,>14.72为Abnormal
        /// <summary>
        /// fMNBI starts at -1, and bMNBIAnalysis starts false.
        /// </summary>
        public static float fMNBI = -1;    //MNBI          
        public static bool bMNBIAnalysis = false;
        public static RefluxStatisticStr[] RefluxStatistic2 = new RefluxStatisticStr[1];
        #endregion

        #region DownSend
        /// <summary>
        /// Nine entries, all null until filled.
        /// </summary>
        public static string[] p_PHDeMeesterResult = new string[9];
        #endregion

        #region DownVoltage
        public static bool bGetMeaning=false;//通过数据点读取含义
        /// <summary>
        /// Both meaning-range positions start at 0.
        /// </summary>
        public static int iMeaningStart=0; //记录数据含义分析开始时间
        public static int iMeaningEnd = 0;//记录数据含义分析结束时间
        public static bool iMeanRefresh =false;
        #endregion

        #region Plot.cs中的参数
        public static int r_dataStart = 0;								// 绘图数据的开始指针
        #endregion

        #region STAT.cs中的参数
        public static string msgError="";
        #endregion

        public static int colorMax = 200;
        public static int colorMin = 0;
        /// <summary>
        /// pColor has 401 entries, indices 0 to 400. colorMax starts at 200 and colorMin at 0.
        /// </summary>
        public static Color[] pColor = new Color[401];
        /// <summary>
        /// A fixed table of 27 integers.
        /// </summary>
        public static int[] ColorArray = new int[]{ 0,0,190,55,205,219,
                                                           63,231,30,198,250,17,
                                                           251,184,18,241,76,10,
                                                           234,15,19,154,5,105,
                                                           78,23,66};
        //交替出现
        public static bool bCloudDisplay = false;

        /// <summary>体位统计：与 StatisticalEvent 的 iEventCount 下标一致</summary>
        public enum AchPhStatTime { Upright = 0, Supine = 1, WaitingForMeal = 2 }
        /// <summary>反流酸度：1 酸反流，2 弱酸反流，3 非酸反流</summary>
        public enum enumAcidReflux { AcidReflux = (int)AcidType.Acidly, WeaklyAcidReflux = (int)AcidType.WeakAcidly, NoAcidReflux = (int)AcidType.Alkalic }
        /// <summary>FindPeaks 的分析类型：0 反流，1 气体吞咽，2 蠕动</summary>
        public enum AIFlag { AIFewFlash = 0, AIAlot = 1, AIPeristalsis = 2 }
        /// <summary>各通道反流类型不同时的混合类型</summary>
        public enum enumRefluxType { MainProximalRefluxAndDistalReflux = (int)ImpedanceRefluxType.Liq_Gas_Reflux }
        /// <summary>
        /// Both values are cast from EventMessage, so they stay equal to 1001 and 1002 unless those
        /// EventMessage members change.
        /// </summary>
        public enum EventIndex
        {
            I1001_PatinetOnPositionLying = (int)ModuleEnums.EventMessage.卧位开始,
            I1002_PatinetOnPositionStanding = (int)ModuleEnums.EventMessage.卧位结束
        }
    }
}

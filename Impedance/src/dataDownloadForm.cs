/*
 * Copies recorder files from a device folder into a local Datafile folder on a background thread,
 * then parses them one file per timer tick into the shared ModulePublic arrays and saves the
 * result as a study. The Download button resets state, counts the device's system.conf and .dat
 * files, starts run() to copy them, and enables tmDown. tmDown_Tick shows copy progress until
 * every slot is filled. It then reads slot 0 as the catheter configuration and later slots as
 * measurement records: the first data file allocates the arrays and later ones append to them.
 * Once all files are read and more than 60 pH samples exist, the data is saved as a study file and
 * database record, the device's .dat files are optionally deleted, and the form closes.
 */
using System;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.IO;
using System.Drawing;
using Impedance;
using System.Diagnostics;
using ImpedanceBusiness;
using Model;


namespace Impedance
{
    /// <summary>
    /// Dialog whose fields hold the copy bookkeeping shared between the copy thread and the UI
    /// timer; parsed measurement data is written to ModulePublic, not kept in the form.
    /// </summary>
    public class dataDownloadForm : DevExpress.XtraEditors.XtraForm
    { 
        /// <summary>
        /// Used to locate the device folder, format record times, convert times to stamps and write
        /// the study file.
        /// </summary>
        ClsData clsData = new ClsData();
        /// <summary>
        /// Supplies the new study id and stores the study record after the file is written.
        /// </summary>
        StudyBusiness studyBusiness = new StudyBusiness();
        /// <summary>
        /// Filled by GetFilePath; it is the copy source in run() and the folder whose .dat files
        /// may be deleted after a successful save.
        /// </summary>
        string dataFilePath = ""; //数据文件路径
        bool bClear = false;   //是否重发标志(PC发送指令前的标志设置)
        bool bFirstSend = false;  //是否已经发送标志（PC接收时的标志设置）
        private int total_Pages = 10;  //读取数据总页数
        private int current_page = 0;  //当前读取数据的页数
        private int writePro07 = 0;   //用来统计写进度条个数
        private bool bWritePro = true;  //存储数据时用来作业判断
        private long data_index = 0;  //存储从仪器上读取的数据
        private int end_download = 1; //是否结束下载
        private string strPatientID;
        /// <summary>
        /// True from the Download click until a success or failure path clears it; FormClosing asks
        /// for confirmation while it is set, and tmDown_Tick closes the form once it is cleared.
        /// </summary>
        private bool running = false;
        private string Error_Str;
        private long proBar_max = 0;
        private long proBar_value = 0;

        private System.Threading.Thread DrawThread;
        /// <summary>
        /// Executes run(); tmDown_Tick checks IsAlive and stops it through runThreadClose once
        /// every file is copied.
        /// </summary>
        private System.Threading.Thread runThread;
        private bool first_collection = true;

        private string str_year;
        private string str_month;
        private string str_day;
        private string str_hour;
        private string str_minute;
        private string str_second;
        private string start_time_str = "";

        private DateTime startCollectionTime;   //开始采集时间
        private DateTime endCollectionTime;     //结束采集时间
        private int collectionTimeCount;         //采集时间统计
        private DateTime startTime;
        private DateTime endTime;

        private int firststart_year = 0;
        private int firststart_month = 0;
        private int firststart_day = 0;
        private int firststart_hour = 0;
        private int firststart_minute = 0;
        private int firststart_second = 0;

        private int latelystart_year = 0;
        private int latelystart_month = 0;
        private int latelystart_day = 0;
        private int latelystart_hour = 0;
        private int latelystart_minute = 0;
        private int latelystart_second = 0;

        private string strDoctorID;
        private int currentdowndata_year = 0;
        private int currentdowndata_month = 0;
        private int currentdowndata_day = 0;
        private int currentdowndata_hour = 0;
        private int currentdowndata_minute = 0;
        private int currentdowndata_second = 0;

        private int downdata_day = 0;
        private int downdata_hour = 0;
        private int downdata_minute = 0;
        private int downdata_second = 0;

        private int fz_index = 0;
        private int currentstart_time = 0;
        private int dataFilePage = 0;
        private int readDataPageIndex = 0;

        private int[] tempdata = new int[10000000];

        /// <summary>
        /// Slot i becomes true once its file has been copied; tmDown_Tick treats any false entry at
        /// the end of copying as a failed download.
        /// </summary>
        private bool[] file_down;
        /// <summary>
        /// Local copy path per slot. system.conf, when present, takes slot 0 and the .dat files
        /// follow, so slot 0 is the one parsed as configuration.
        /// </summary>
        private string[] file_path;
        /// <summary>
        /// Number of .dat files plus system.conf, counted in the click handler; file_down and
        /// file_path are allocated with this length.
        /// </summary>
        private int file_sum = 0;
        /// <summary>
        /// Advanced by the copy thread after each copy and read by the timer for progress; parsing
        /// does not start until it equals file_sum.
        /// </summary>
        private int file_down_index = 0;
        /// <summary>
        /// Next slot to parse; it advances by one per timer tick, so each tick handles at most one
        /// file.
        /// </summary>
        private int file_read_index = 0;

        private DevExpress.XtraEditors.PanelControl panelControl1;
        internal DevExpress.XtraEditors.SimpleButton btnDownload;
        internal System.Windows.Forms.Label lblFileSum;
        internal System.Windows.Forms.Timer tmDown;
        private DevExpress.XtraEditors.ProgressBarControl ProBar_download;
        private System.ComponentModel.IContainer components = null;

        public struct PICatheter                              //定义结构体       
        {
            public int INumber;                  //电极数    
            public int IPotNumber;               //阻抗电极点数    
            public int PNumber;                  //pH电极数
            public float[] ZPot;                 //阻抗电极位置    
            public float[] PPot;                 //pH电极位置    
            public float[] ZDirect;              //阻抗通道方向位置    
            public string[] IChanCode;           //阻抗通道编码    
            public float ValidLength;            //有效长度    
            public float[] fRealValue;           //测量实际值=八通道阻抗值+两通道pH值    
        }

        /// <summary>
        /// Only builds the controls; all download state is set up in btnDownload_Click.
        /// </summary>
        public dataDownloadForm()
        {
            InitializeComponent();
        }

        #region 步骤一：点击下载按钮进行判断
        /// <summary>
        /// Any close attempted while running is true, including one the form itself starts, asks
        /// for confirmation; choosing anything but OK cancels the close and the download continues.
        /// </summary>
        private void dataDownloadForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (running)
            {
                if (CommonHelper.MessageDilog("数据正在下载，确实要关闭吗？", "操作提示", MessageBoxButtons.OKCancel) != DialogResult.OK)
                {
                    e.Cancel = true;
                }
            }
        }

        /// <summary>
        /// Gets the device folder again before each download; if that fails, the helper has already
        /// shown its message and nothing else changes.
        /// </summary>
        private void btnDownload_Click(object sender, EventArgs e)
        {
            if (!GetFilePath())
                return;

            // Reset per-download state. ph_Index and Im_Index are the write positions the parser
            // advances, and Start_time is refilled from the first data record.
            bClear = false;
            bFirstSend = false; //是否第一次发送标志（PC接收时的标志设置）
            total_Pages = 0;
            current_page = 0;
            ModulePublic.ph_Index = 0; //初始化数据显示的标志位
            ModulePublic.Im_Index = 0; //初始化阻抗显示的标志位
            writePro07 = 0;
            ModulePublic.pH_data_length = 0;//显示数据时的初始值改置为零
            data_index = 0;
            ModulePublic.start_hour = 0; //初始时候改置为零
            ModulePublic.start_minute = 0; //初始时候改置为零
            ModulePublic.start_second = 0; //初始时候改置为零
            ModulePublic.Start_time = 0; //初始化开始时间设置为0
            first_collection = true;
            fz_index = 0;      //fz_index的值初始化为0
            collectionTimeCount = 0;   //采集时间赋初值
            startCollectionTime = DateTime.Now;  //开始时间
            startTime = DateTime.Now;
            ModulePublic.Download_Succeed = false;
            // Clearing both toggles makes the first lying or meal marker of this download count as
            // a start, not an end.
            eatLastEventid = 0;
            sleepLastEventid = 0;
            running = true;

            string msgError = "";
            // Empties the local Datafile folder, creating it if needed, because File.Copy without
            // overwrite throws if the target name already exists.
            bool bflag = ClearFolderFiles(Application.StartupPath + "\\Datafile", ref msgError);
            if (!bflag)
                CommonHelper.ShowMessage(msgError, "信息提示");
            else
            {
                // With no .dat files on the device there is nothing to parse, so the download
                // stops here.
                string[] files = Directory.GetFiles(dataFilePath, "*.dat", SearchOption.TopDirectoryOnly);
                if (files == null || files.Length == 0)
                {
                    CommonHelper.ShowMessage("数据文件不存在，无法进行下载操作", "信息提示");
                    return;
                }
                if (files != null && files.Length > 0)
                {
                    // Each match adds one slot, so file_sum ends as the number of .dat files plus
                    // one if system.conf exists.
                    foreach (string s in files)
                    {
                        this.file_sum++;
                    }
                }
                files = Directory.GetFiles(dataFilePath, "system.conf", SearchOption.TopDirectoryOnly);
                if (files != null && files.Length > 0)
                {
                    foreach (string s in files)
                    {
                        this.file_sum++;
                    }
                }

                // During copying the bar runs from 0 to file_sum and shows file_down_index.
                ProBar_download.Properties.Maximum = this.file_sum;
                ProBar_download.Position = 0;
                file_down = new bool[file_sum];
                file_path = new string[file_sum];
                file_down_index = 0;
                file_read_index = 0;

                //步骤三：开始下载数据
                runThread = new System.Threading.Thread(new System.Threading.ThreadStart(run));
                // The copy thread starts before the timer is enabled; the timer only polls the
                // counters and never waits on the thread.
                runThread.Start();

                tmDown.Enabled = true;
                // Disabling the button prevents a second download from starting over the same slot
                // arrays.
                btnDownload.Enabled = false;
            }
        }
        #endregion

        #region 步骤二：开始下载数据 根据不同的数据线程池启用
        /// <summary>
        /// Runs on runThread. system.conf is copied first so that it lands in slot 0, which
        /// tmDown_Tick parses as configuration. The .dat files follow, sorted by full path with the
        /// default string comparison: a name ending "10.dat" sorts before one ending "2.dat", and
        /// data files are appended in that order.
        /// </summary>
        private void run()
        {
            try
            {
                // Restarts the event list so this download's events begin at Event_array index 0.
                EI = 0;

                //下载*.conf文件
                string[] files = Directory.GetFiles(dataFilePath, "system.conf", SearchOption.TopDirectoryOnly);
                foreach (string s in from t in files orderby t select t)
                {
                    string fileName = Path.GetFileName(s);
                    string localFilePath = Application.StartupPath + "\\Datafile\\";
                    System.IO.File.Copy(s, localFilePath + fileName);
                    // The slot is recorded only after File.Copy returns, so an exception leaves
                    // the current and remaining slots unset and file_down_index short of file_sum.
                    file_path[file_down_index] = localFilePath + fileName;
                    file_down[file_down_index] = true;
                    file_down_index++;
                }

                //下载*.dat文件
                files = Directory.GetFiles(dataFilePath, "*.dat", SearchOption.TopDirectoryOnly);
                foreach (string s in from t in files orderby t select t)
                {
                    string fileName = Path.GetFileName(s);
                    string localFilePath = Application.StartupPath + "\\Datafile\\";
                    System.IO.File.Copy(s, localFilePath + fileName);
                    file_path[file_down_index] = localFilePath + fileName;
                    file_down[file_down_index] = true;
                    file_down_index++;
                }
            }
            catch (Exception)
            {
                // This catch runs on the worker thread, so the timer, message box and Close are
                // marshalled to the UI thread.
                this.BeginInvoke(new MethodInvoker(delegate
                {
                    tmDown.Enabled = false;
                    running = false;
                    CommonHelper.ShowMessage("数据下载失败，请重新连接设备后，再进行下载操作；如果还是下载失败，请联系系统管理员!", "信息提示");
                    runThreadClose(runThread);
                    this.Close();
                }));
            }
        }

        bool ClearFolderFiles(string _filepath, ref string msgError, string fileExtension = "*")
        {
            // Deletes files in _filepath whose names match "*." plus fileExtension. The default
            // "*" gives "*.*", and "dat" gives "*.dat". A missing folder is created and counts as
            // success. On any exception msgError receives the exception text and the result is
            // false.
            try
            {
                bool result = false;
                result = Directory.Exists(_filepath);
                if (!result)
                {
                    Directory.CreateDirectory(_filepath);
                    return true;
                }
                FileInfo[] files;
                System.IO.DirectoryInfo d = new System.IO.DirectoryInfo(_filepath + @"\");

                //循环读临时目录所有文件
                files = d.GetFiles("*." + fileExtension);
                // An empty folder returns true and leaves msgError unchanged.
                if (files.Length == 0)
                    return true;
                //循环删除每个文件
                foreach (FileInfo x in files)
                {
                    // Read-only files cannot be deleted, so each file's attributes are set to
                    // Normal first.
                    File.SetAttributes(x.FullName, FileAttributes.Normal);//去掉文件的所有属性 
                    File.Delete(x.FullName);
                    x.Delete();
                }
                // On success msgError holds a count message, but callers display msgError only
                // when the result is false.
                msgError = "删除子文件数为" + files.Length.ToString() + "个文件";
                return true;
            }
            catch (Exception ex)
            {
                msgError = ex.Message.ToString();
                return false;
            }
        }

        //获取设备中数据文件的路径
        private bool GetFilePath()
        {
            // Asks clsData.GetDrivesFile for the device data folder. On failure it shows the
            // returned message and returns false, leaving dataFilePath unchanged. On success it
            // stores the folder in dataFilePath.
            string filePath = "";
            string msgError = "";
            bool bflag = clsData.GetDrivesFile(ref filePath, ref msgError);
            if (!bflag)
            {
                CommonHelper.ShowMessage(msgError, "数据下载");
                return false;
            }
            else
            {
                dataFilePath = filePath;
                return true;
            }
        }

        //安全退出进度条线程
        private bool runThreadClose(Thread _ThreadName)
        {
            // Aborts the thread if it is still alive and waits for it to end with Join. After a 50
            // ms pause it reports true when the thread is stopped or no longer alive, otherwise
            // false.
            if (_ThreadName.IsAlive)
            {
                _ThreadName.Abort();
                _ThreadName.Join();
            }
            Thread.Sleep(50);
            if (_ThreadName.ThreadState == System.Threading.ThreadState.Stopped)
                return true;
            else if (!_ThreadName.IsAlive)
                return true;
            return false;
        }
        #endregion

        /// <summary>
        /// Makes sure the phfiles folder exists. If the device folder is found but has no .dat
        /// files, the button is disabled and the form closes. If the folder is not found,
        /// GetFilePath has already shown its message and the form stays open.
        /// </summary>
        private void dataDownloadForm_Load(object sender, EventArgs e)
        {
            if (!Directory.Exists(Application.StartupPath + "\\phfiles"))
            {
                Directory.CreateDirectory(Application.StartupPath + "\\phfiles");
            }
            bool bflag = GetFilePath();
            if (bflag)
            {
                string[] files = Directory.GetFiles(dataFilePath, "*.dat", SearchOption.TopDirectoryOnly);
                if (files.Length == 0)
                {
                    btnDownload.Enabled = false;
                    CommonHelper.ShowMessage("设备中没有可下载文件，请确认！", "信息提示");
                    this.Close();
                }
            }
        }

        /// <summary>
        /// Fires every 300 ms. While copying it only updates the progress display. After copying it
        /// stops the copy thread, then parses one file per tick. Once the last file has been parsed
        /// it checks the sample count and saves.
        /// </summary>
        private void tmDown_Tick(object sender, EventArgs e)
        {
            // Success and failure paths clear running; a tick that finds it cleared closes the
            // form.
            if (!this.running)
                this.Close();

            bool bflag = false;
            bool bflag2 = true;
            // Copy phase: the bar and label follow file_down_index.
            if (file_down_index < file_sum)
            {
                ProBar_download.Position = file_down_index;
                lblFileSum.Text = "文件总数:" + file_sum.ToString() + " ,正在下载第:" + file_down_index.ToString() + "个文件";
            }
            // With all slots counted, any slot not marked as copied aborts the whole download.
            if (file_down_index == file_sum && runThread.IsAlive)
            {
                for (int i = 0; i <= file_down.Length - 1; i++)
                {
                    if (!file_down[i])
                    {
                        bflag2 = false;
                        break;
                    }
                }
                if (!bflag2)
                {
                    bflag = runThreadClose(runThread);
                    tmDown.Enabled = false;
                    running = false;
                    CommonHelper.ShowMessage("数据下载失败，请重新连接设备后，再进行下载操作；如果还是下载失败，请联系系统管理员!", "信息提示");
                    this.Close();
                }
            }
            // Parsing waits until every file has been copied.
            if (file_down_index < file_sum)
                return;

            // Stops the finished copy thread and resets the bar for the parsing phase. If the stop
            // is not confirmed, this tick ends and the next tick tries again.
            if (bflag2 && file_down_index == file_sum && runThread.IsAlive)
            {
                bflag = runThreadClose(runThread);
                ProBar_download.Position = 0;
                ProBar_download.Properties.Maximum = this.file_sum;
                ProBar_download.Properties.Minimum = 0;
                if (!bflag)
                    return;
            }

            byte[] result = new byte[0];
            //解析本地下载的文件
            if (file_read_index < file_sum)
            {
                try
                {
                    // The whole file is read byte by byte into result; bflag2 is true only when
                    // the read completed.
                    if (file_down[file_read_index])
                    {
                        if (file_path[file_read_index] != "")
                        {
                            Stream inputFilestream = new FileStream(file_path[file_read_index], FileMode.Open);
                            bflag2 = false;
                            if (inputFilestream != null)
                            {
                                BinaryReader Reader = new BinaryReader(inputFilestream);
                                result = new byte[inputFilestream.Length];
                                for (int i = 0; i <= inputFilestream.Length - 1; i++)
                                {
                                    result[i] = Reader.ReadByte();
                                }
                                bflag2 = true;
                                Reader.Close();
                            }
                        }
                        string msgError = "";
                        if (bflag2)
                        {
                            // Slot 0 is the configuration file and every later slot is a data
                            // file. The last argument is false only for slot 1, so the first data
                            // file allocates the arrays and slots 2 and above append to them.
                            if (file_read_index > 0 && file_read_index < file_path.Length)
                            {
                                // A parse failure shows the parser's message, stops the timer and
                                // closes the form.
                                if (!DatadisposeMPH28ZV40(result.Length, result, ref msgError, file_read_index > 1))
                                {
                                    CommonHelper.ShowMessage("解析数据异常退出:" + msgError, "信息提示");
                                    tmDown.Enabled = false;
                                    this.Close();
                                }
                            }
                            else
                            {
                                // Configuration files of 256 bytes or fewer are skipped without a
                                // message, because the configuration fields start at byte 256.
                                if (result.Length > 256)
                                    DatadisposeConfig(result.Length, result, ref msgError);
                            }
                        }
                        // The slot advances even when the read failed, so a failed file is skipped
                        // and the next tick moves on.
                        file_read_index++;
                        lblFileSum.Text = "已下载文件总数:" + file_down_index.ToString() + ",正在处理第" + file_read_index.ToString() + "个文件";
                        if (ProBar_download.Position < ProBar_download.Properties.Maximum)
                            ProBar_download.Position = file_read_index;
                        // The final save happens only when the last file's read succeeded.
                        if (bflag2 && file_read_index == file_sum)
                        {
                            //数据量得保证超过1分钟
                            if (ModulePublic.ph_Index > 60)
                            {
                                // More than 60 pH samples are required. With pH_fz set to 1 here,
                                // collection_time equals the sample count, for example 3600
                                // samples give 3600.
                                ModulePublic.pH_data_length = ModulePublic.ph_Index;
                                ModulePublic.Impedance_data_length = ModulePublic.Im_Index;
                                // These rates are assigned after parsing, so the record layout
                                // used while parsing came from whatever Impedance_fz held
                                // beforehand.
                                ModulePublic.Impedance_fz = 50;
                                ModulePublic.pH_fz = 1;
                                ModulePublic.collection_time = ModulePublic.ph_Index / ModulePublic.pH_fz;
                                if (Save_data())
                                {
                                    tmDown.Enabled = false;
                                    ModulePublic.Download_Succeed = true;
                                    running = false;
                                    string ct = "";
                                    // Deletes the device's .dat files only when the global setting
                                    // asks for it. A failed delete still counts as a completed
                                    // download, only with a different message.
                                    if (ModulePublic.bDeleteDeviceData)
                                    {
                                        if (!ClearFolderFiles(dataFilePath, ref ct, "dat"))
                                        {
                                            CommonHelper.ShowMessage("数据下载完成，但数据删除失败！", "信息提示");
                                        }
                                        else
                                        {
                                            CommonHelper.ShowMessage("数据下载完成！", "信息提示");
                                        }
                                    }
                                    else
                                    {
                                        CommonHelper.ShowMessage("数据下载完成！", "信息提示");
                                    }
                                    this.Close();
                                }
                                else
                                {
                                    CommonHelper.ShowMessage("数据保存失败，请重新操作！", "信息提示");
                                    // The timer stays enabled, but file_read_index already equals
                                    // file_sum, so later ticks skip parsing and the form stays
                                    // open.
                                    return;   //数据库存储失败
                                }
                            }
                            else
                            {
                                //数据长度少于1分钟的不存储
                                CommonHelper.ShowMessage("数据长度少于1分钟将不存储数据！", "信息提示");
                            }
                        }
                    }
                }
                catch (Exception)
                {
                    // A read or parse exception stops the timer, clears running, names the file in
                    // the current slot and closes the form.
                    tmDown.Enabled = false;
                    running = false;
                    CommonHelper.ShowMessage("数据读取失败，请检查文件[" + file_path[file_read_index] + "]是否异常或为只读!", "信息提示");
                    this.Close();
                }
            }
        }

        //把数据转换成数据库存储的格式
        private bool Save_data()
        {
            // Sets the shared lengths from the first channel's array: Impedance_data_length is 0
            // when there is no impedance data, while pH and event lengths both take
            // pH_data[0].Length. A missing pH array throws, is caught, shows a message and returns
            // false.
            try
            {
                if (ModulePublic.Impedance_data == null || ModulePublic.Impedance_data.Length == 0)
                    ModulePublic.Impedance_data_length = 0;
                else
                    ModulePublic.Impedance_data_length = ModulePublic.Impedance_data[0].Length;
                ModulePublic.pH_data_length = ModulePublic.pH_data[0].Length;
                ModulePublic.Event_array_length = ModulePublic.pH_data[0].Length;
                //存储数据到病人检测文件中
                return OverDataSaveV40();
            }
            catch
            {
                CommonHelper.ShowMessage("数据存储失败！", "信息提示");
                return false;
            }
        }

        //存储成数据库的Datata格式
        private bool OverDataSaveV40()
        {
            //新的病人只需要存储Study数据即可，病人的数据直接在病人管理里面插入数据
            int newStudyID = studyBusiness.GetStudyID();
            // The study file name joins the new study id, the patient name and ".phm"; for
            // example, id 12 gives "12", then the name, then ".phm".
            string currentPath = newStudyID.ToString() + ModulePublic.current_patient.PatientName;
            currentPath += ".phm";
                
            // Short date in the current culture, passed to the file writer.
            string strDate = DateTime.Now.ToShortDateString();

            Stream writeFilestream = null;
            // A null stream is passed in; the writer gets only the name, date and mode.
            bool bflag = clsData.SolmenoWrite_DataV14(strDate, currentPath, "download", writeFilestream);
            if (bflag)
            {
                //成功时候的操作
                ModulePublic.bDownload = true;                //设置是否为下载的数据属性
                // StartTime is the yyyyMMddHHmmss number that GetStartTime read from the first
                // data record, and OperateDate is today's date as yyyy-MM-dd.
                Model.StudyEntity model = new Model.StudyEntity() { PatientCode = ModulePublic.current_patient.ID, OperateCode = newStudyID.ToString(), OperateType = "24ph监测", DataPath = currentPath, DoctorName = ModulePublic.DoctorName, OptionName = ModulePublic.OptionName , OperateDate = System.DateTime.Now.ToString("yyyy-MM-dd"), StartTime = ModulePublic.Start_time.ToString(), Analysis="否", Print="否"};
                // Success needs both the file write and a study record added by AddStudy.
                int isAdd = studyBusiness.AddStudy(model);
                return isAdd > 0;  //存储成功
            }
            else
            {
                return false;
            }
        }

        //将，_data的时间赋给_startTime
        private bool GetStartTime(byte[] _data, ref long _startTime)
        {
            // Builds a 14-digit number from bytes 1 to 6 of the first record: "20", then year,
            // month, day, hour, minute and second, each padded to two digits. For example, a month
            // byte of 3 adds "03". The result is parsed with Convert.ToInt64. A failed length
            // check or any exception returns false, and the caller then rejects the file.
            try
            {
                if (_data.Length < 6)   //保证长度小于6的数量
                    return false;
                string retextstrYear = "";
                string retextstrStringOut = "";      //设置一个空值
                //年
                retextstrYear = _data[1].ToString();
                if (_data[1] >= 0 && _data[1] <= 9)
                {
                    //小于10需要进行位置对齐
                    retextstrYear = "0" + _data[1].ToString();
                }
                retextstrStringOut = "20" + retextstrYear;
                //月
                retextstrYear = _data[2].ToString();
                if (_data[2] >= 0 && _data[2] <= 9)
                {
                    //小于10需要进行位置对齐
                    retextstrYear = "0" + _data[2].ToString();
                }
                retextstrStringOut += retextstrYear;
                //日
                retextstrYear = _data[3].ToString();
                if (_data[3] >= 0 && _data[3] <= 9)
                {
                    //小于10需要进行位置对齐
                    retextstrYear = "0" + _data[3].ToString();
                }
                retextstrStringOut += retextstrYear;
                //小时
                retextstrYear = _data[4].ToString();
                if (_data[4] >= 0 && _data[4] <= 9)
                {
                    //小于10需要进行位置对齐
                    retextstrYear = "0" + _data[4].ToString();
                }
                retextstrStringOut += retextstrYear;
                //分钟
                retextstrYear = _data[5].ToString();
                if (_data[5] >= 0 && _data[5] <= 9)
                {
                    //小于10需要进行位置对齐
                    retextstrYear = "0" + _data[5].ToString();
                }
                retextstrStringOut += retextstrYear;
                //秒
                retextstrYear = _data[6].ToString();
                if (_data[6] >= 0 && _data[6] <= 9)
                {
                    //小于10需要进行位置对齐
                    retextstrYear = "0" + _data[6].ToString();
                }
                retextstrStringOut += retextstrYear;
                // All parts are digits, so the string parses directly as a long.
                _startTime = Convert.ToInt64(retextstrStringOut);
                return true;
            }
            catch (Exception)
            {
                return false;      //解析出现异常 
            }

        }


        //仪器的存储的配置文件
        //产品类型16字节
        public bool DatadisposeConfig(long lLength, byte[] _data, ref String msgError)
        {
            // Fills ModulePublic.MedPICatheter from fixed offsets of the configuration file. The
            // type name comes from bytes 256 to 271, the pH channel count from byte 272, the
            // impedance channel count from byte 273, and the impedance electrode count from byte
            // 295. Electrode positions follow those counts. It always returns true and never sets
            // msgError; a too-short array throws to the caller's catch.
            string _type = "";
            // Zero bytes are skipped wherever they occur, and each remaining byte becomes one
            // char.
            for (int i = 0; i < 16; i++)
            {
                if (_data[256 + i] != 0)
                    _type += Convert.ToString((char)_data[256 + i]);
            }
            ModulePublic.MedPICatheter.sCatheterType = _type;     //例MedPi28Z-0V40
            ModulePublic.MedPICatheter.PNumber = _data[272];      //pH通道
            ModulePublic.MedPICatheter.INumber = _data[273];      //阻抗通道
            ModulePublic.MedPICatheter.IPotNumber = _data[295];   //阻抗电极数量
            //MedPi28阻抗电极位置
            ModulePublic.MedPICatheter.ZPot = new float[ModulePublic.MedPICatheter.IPotNumber];
            for (int i = 0; i < ModulePublic.MedPICatheter.IPotNumber; i++)
            {
                if (_data[296 + i] == 123)
                    break;
                ModulePublic.MedPICatheter.ZPot[i] = (CommonHelper.HexToSInt(_data[296 + i]) * 5) / 10;
            }

            //MedPi28  pH电极位置
            ModulePublic.MedPICatheter.PPot = new float[ModulePublic.MedPICatheter.PNumber];
            for (int i = 0; i < ModulePublic.MedPICatheter.PNumber; i++)
            {
                if (_data[291 + i] == 123)
                    break;
                ModulePublic.MedPICatheter.PPot[i] = (CommonHelper.HexToSInt(_data[291 + i]) * 5) / 10;
            }

            // Six impedance channel labels. With 7 electrodes they are consecutive pairs 0-1 to
            // 5-6; with any other count the pair 4-5 is skipped and the last two are 5-6 and 6-7.
            ModulePublic.MedPICatheter.IChanCode = new string[6];
            ModulePublic.MedPICatheter.IChanCode[0] = "0-1";
            ModulePublic.MedPICatheter.IChanCode[1] = "1-2";
            ModulePublic.MedPICatheter.IChanCode[2] = "2-3";
            ModulePublic.MedPICatheter.IChanCode[3] = "3-4";
            if (ModulePublic.MedPICatheter.IPotNumber == 7)
            {
                ModulePublic.MedPICatheter.IChanCode[4] = "4-5";
                ModulePublic.MedPICatheter.IChanCode[5] = "5-6";
            }
            else
            {
                ModulePublic.MedPICatheter.IChanCode[4] = "5-6";
                ModulePublic.MedPICatheter.IChanCode[5] = "6-7";
            }
            //MedPi28ZV40 阻抗混合位置
            if (ModulePublic.MedPICatheter.INumber > 0)
            {
                // Each channel position is the midpoint of its two electrodes, matching the labels
                // above; for example, electrodes at 2 and 4 give 3.
                ModulePublic.MedPICatheter.ZDirect = new float[6];
                ModulePublic.MedPICatheter.ZDirect[0] = (ModulePublic.MedPICatheter.ZPot[0] + ModulePublic.MedPICatheter.ZPot[1]) / 2f;
                ModulePublic.MedPICatheter.ZDirect[1] = (ModulePublic.MedPICatheter.ZPot[1] + ModulePublic.MedPICatheter.ZPot[2]) / 2f;
                ModulePublic.MedPICatheter.ZDirect[2] = (ModulePublic.MedPICatheter.ZPot[2] + ModulePublic.MedPICatheter.ZPot[3]) / 2f;
                ModulePublic.MedPICatheter.ZDirect[3] = (ModulePublic.MedPICatheter.ZPot[3] + ModulePublic.MedPICatheter.ZPot[4]) / 2f;
                if (ModulePublic.MedPICatheter.IPotNumber == 7)
                {
                    ModulePublic.MedPICatheter.ZDirect[4] = (ModulePublic.MedPICatheter.ZPot[4] + ModulePublic.MedPICatheter.ZPot[5]) / 2f;
                    ModulePublic.MedPICatheter.ZDirect[5] = (ModulePublic.MedPICatheter.ZPot[5] + ModulePublic.MedPICatheter.ZPot[6]) / 2f;
                }
                else
                {
                    // This branch reads ZPot[7], so it relies on at least 8 impedance electrode
                    // positions.
                    ModulePublic.MedPICatheter.ZDirect[4] = (ModulePublic.MedPICatheter.ZPot[5] + ModulePublic.MedPICatheter.ZPot[6]) / 2f;
                    ModulePublic.MedPICatheter.ZDirect[5] = (ModulePublic.MedPICatheter.ZPot[6] + ModulePublic.MedPICatheter.ZPot[7]) / 2f;
                }
                float bottom;
                bottom = ModulePublic.MedPICatheter.ZPot[0];
                // Length is the last electrode position plus 1, plus the distance below zero of
                // the first electrode when it is negative. For example, a first electrode at -1.5
                // and a last at 15 give 15 + 1.5 + 1 = 17.5.
                ModulePublic.MedPICatheter.ValidLength = ModulePublic.MedPICatheter.ZPot[ModulePublic.MedPICatheter.IPotNumber - 1] + ((bottom < 0) ? (-1.0f * bottom) : 0) + 1.0f;
            }
            // One value slot per impedance channel plus one per pH channel.
            ModulePublic.MedPICatheter.fRealValue = new float[ModulePublic.MedPICatheter.INumber + ModulePublic.MedPICatheter.PNumber];

            // Version bytes 322 and 323 are taken only when byte 325 holds 0x11; otherwise the
            // version fields keep their earlier values.
            if ((lLength >= 325) && (_data[325] == 0x11))
            {
                ModulePublic.mainVersion = _data[322].ToString();
                ModulePublic.subVersion = _data[323].ToString();
            }
            return true;
        }

        //解析仪器存储的数据文件
        public bool DatadisposeMPH28ZV40(long lLength, byte[] _data, ref String msgError, bool bIni)
        {
            // Splits the file into fixed-length records and appends their samples at
            // ModulePublic.ph_Index (one per record) and Im_Index (Impedance_fz per record).
            // Channel counts come from bytes 7 and 8 of the file's first record. With bIni false,
            // the indices restart and all arrays are reallocated. Otherwise the arrays grow and
            // earlier files' data stays in place. It returns false with msgError "0" for files of
            // 9 bytes or less or with a pH count other than 1 or 2.
            try
            {
                int nPh, nIm;
                int index = 0;

                if (lLength > 9)   //先判断数据长度是否是大于9，检测起始时间
                {
                    nPh = _data[index + 7];  //7 数据第七个位置是ph通道
                    nIm = _data[index + 8];  //8 数据第八个位置是阻抗通道
                    ModulePublic.MedPICatheter.PNumber = nPh;
                    ModulePublic.pH_channel_number = nPh;   //储存ph通道数
                    ModulePublic.MedPICatheter.INumber = nIm; //储存阻抗通道数
                    ModulePublic.Impedance_channel_number = nIm;   //储存阻抗通道数
                    Array.Resize(ref ModulePublic.pH_data, nPh);  //调整数据区的大小
                    Array.Resize(ref ModulePublic.MedPICatheter.PPot, nPh); //调整数据区的大小
                }
                else
                {
                    msgError = "0";
                    return false;
                }
                // The impedance sample rate fixes how many impedance samples each record holds,
                // and the device rate scales the pH block length.
                int iImDataFrequency = ModulePublic.Impedance_fz;

                int iDevicefrequency = ModulePublic.Device_fz; //仪器采集频率

                int iHeadlen = 1;
                int iTimelen = 6;
                int iDatatimetype = 1;
                int iTemplen = 1;
                int iCollenpos = 1;
                int iValuelen = 2;
                int iQValuelen = 2;
                int iflag = 1;
                int iPhvaluelen = 4 * nPh * iDevicefrequency;
                int iImpedancevaluelen = 2 * nIm * iImDataFrequency;

                bool isValid = false;

                // Record length is the 15 header bytes plus both blocks. For example, nPh 2,
                // device rate 1, nIm 6 and impedance rate 50 give 15 + 8 + 600 = 623 bytes.
                int ilen = iHeadlen + iTimelen + iDatatimetype + iTemplen + iCollenpos
                    + iValuelen + iQValuelen + iflag + iPhvaluelen + iImpedancevaluelen;
                // Integer division: only whole records are parsed, and trailing bytes are ignored.
                long num = (long)(Math.Floor((double)(lLength / ilen)));  //一次读几行数据

                int cur_slen = (int)(lLength % ilen);   //当前行
                // A partial trailing record sets msgError to "0", but parsing continues and
                // success later overwrites it with "1".
                if (cur_slen != 0)
                {
                    msgError = "0";
                }

                int i;
                int j = 0;
                int m = 0;
                index = 0;
                float item = 0;
                long pHLength = 0;    //ph数据长度
                long ImpedanceLength = 0;  //阻抗数据长度
                // First data file: restart both write positions and size the arrays to exactly
                // this file's records.
                if (!bIni)         //判断初始化数据是否为真
                {
                    ModulePublic.ph_Index = 0;  //初始化读取标识为0
                    ModulePublic.Im_Index = 0; //初始化显示数据的板书为0
                    //存储数据
                    pHLength = num;
                    ImpedanceLength = num * iImDataFrequency;
                    //读取时间格式
                    if (!GetStartTime(_data, ref ModulePublic.Start_time))
                    {
                        return false;
                    }

                    long _startTime_num = ModulePublic.Start_time;

                    ModulePublic.pH_voltage = new float[ModulePublic.pH_channel_number][];  //初始化 ph数据电压矩阵

                    for (index = 0; index < ModulePublic.pH_channel_number; index++)
                    {
                        ModulePublic.pH_voltage[index] = new float[pHLength];  //表ph数据电压矩阵 1行  pHLength列
                    }
                    //根据阻抗通过调整矩阵长短
                    ModulePublic.Impedance_data = new float[ModulePublic.Impedance_channel_number][];  //初始化  阻抗通道行 ImpedanceLength数据列
                    for (index = 0; index < ModulePublic.Impedance_channel_number; index++)
                    {
                        ModulePublic.Impedance_data[index] = new float[ImpedanceLength];
                    }
                }
                else
                {
                    //ph存储数据与阻抗储存数据
                    pHLength = ModulePublic.ph_Index + num;
                    ImpedanceLength = ModulePublic.Im_Index + num * iImDataFrequency;
                }
                //调整数据区的长短
                Array.Resize(ref ModulePublic.temperatureData, (int)pHLength); //ph数据区的长短
                Array.Resize(ref ModulePublic.CurrentA, (int)pHLength);//阻抗
                Array.Resize(ref ModulePublic.Invalid_data, (int)pHLength);  //无效数据
                Array.Resize(ref ModulePublic._EventM, (int)pHLength);  //事件状态
                for (index = 0; index < nPh; index++)
                {
                    Array.Resize(ref ModulePublic.pH_data[index], (int)pHLength);//数据区的大小
                    Array.Resize(ref ModulePublic.pH_voltage[index], (int)pHLength);  //数据区的电压大小（除以案例）
                }
                Array.Resize(ref ModulePublic.data_time, (int)pHLength); //数据区的显示时间大小
                for (index = 0; index < ModulePublic.Impedance_channel_number; index++)
                {
                    //阻抗数据开辟的行
                    Array.Resize(ref ModulePublic.Impedance_data[index], (int)ImpedanceLength); //阻抗数据区的大小
                }

                for (i = 0; i <= num - 1; i++)
                {
                    // desindex is the first byte of record i; every field below is read at a fixed
                    // offset from it.
                    int desindex = i * ilen;
                    long time = 0;
                    // If the time bytes do not form a valid date, this record's data_time slot
                    // keeps its previous value.
                    bool bflag = ConvertToTime(_data[desindex + 1], _data[desindex + 2], _data[desindex + 3],
                        _data[desindex + 4], _data[desindex + 5], _data[desindex + 6], ref time);   //计算出图谱上的时间

                    string strCurrentTime = clsData.ConvertFormatTime(_data[desindex + 4], _data[desindex + 5], _data[desindex + 6]);
                    int iday = _data[desindex + 3];
                    if (bflag)
                    {
                        ModulePublic.data_time[ModulePublic.ph_Index] = time;
                    }
                    //IM CU EVENTM
                    ModulePublic.temperatureData[ModulePublic.ph_Index] = _data[desindex + 9] * 256 + _data[desindex + 10];
                    ModulePublic.CurrentA[ModulePublic.ph_Index] = _data[desindex + 11] * 256 + _data[desindex + 12];
                    ModulePublic._EventM[ModulePublic.ph_Index] = _data[desindex + 13];  //事件状态

                    #region 事件检测
                    // Event byte 0 means no event; nonzero codes outside the switch are ignored.
                    if (ModulePublic._EventM[ModulePublic.ph_Index] > 0)
                    {
                        bool bEventFlag = false;
                        int eventid = ModulePublic._EventM[ModulePublic.ph_Index];
                        int event_id = 0;
                        string event_name = "";
                        switch (eventid)
                        {
                            case 0xff:
                                event_id = (int)PhEvent.Start;      //开始记录
                                event_name = "开始记录";
                                bEventFlag = true;
                                break;
                            case 0x1e:
                                event_id = (int)PhEvent.Cough;      //咳嗽
                                event_name = "咳嗽";
                                bEventFlag = true;
                                break;
                            case 0x32:
                                event_id = (int)PhEvent.Reflux;     //反流（烧心）
                                event_name = "烧心";
                                bEventFlag = true;
                                break;
                            case 0x46:
                                event_id = (int)PhEvent.Self;     //自定义
                                event_name = "自定义";
                                bEventFlag = true;
                                break;                         
                            case 0x5A:
                                // Lying and meal markers toggle: the first occurrence starts the
                                // period, the next ends it, and a third starts a new one. The
                                // toggle state persists across files of the same download.
                                if (sleepLastEventid == (int)PhEvent.Sleep)
                                {
                                    sleepLastEventid = (int)PhEvent.Sleep_End;
                                    event_id = sleepLastEventid;
                                    event_name = "卧位结束";
                                }
                                else
                                {
                                    sleepLastEventid = (int)PhEvent.Sleep;
                                    event_id = sleepLastEventid;
                                    event_name = "卧位";
                                }
                                bEventFlag = true;
                                break;
                            case 0x6E:
                                if (eatLastEventid == (int)PhEvent.Eat)
                                {
                                    eatLastEventid = (int)PhEvent.Eat_End;
                                    event_id = eatLastEventid;
                                    event_name = "进餐结束";
                                }
                                else
                                {
                                    eatLastEventid = (int)PhEvent.Eat;
                                    event_id = eatLastEventid;
                                    event_name = "进餐";
                                }
                                bEventFlag = true;
                                break;
                            case 0x82:
                                event_id = (int)PhEvent.Drug;      //吃药
                                event_name = "吃药";
                                bEventFlag = true;
                                break;
                        }
                        if (bEventFlag)
                        {
                            // Event_array grows by one per event, and EI is both its length and
                            // the next slot.
                            Array.Resize(ref ModulePublic.Event_array, EI + 1);
                            // The event is tied to this record's pH sample index, taken before
                            // ph_Index is incremented.
                            ModulePublic.Event_array[EI].index = ModulePublic.ph_Index;
                            ModulePublic.Event_array[EI].event_id = event_id;
                            ModulePublic.Event_array[EI].sEventName = event_name ;
                            ModulePublic.Event_array[EI].sDaytime = strCurrentTime;
                            ModulePublic.Event_array[EI].iday = iday;
                            ModulePublic.Event_array[EI].bflag = true;
                            EI++;
                        }
                    }
                    #endregion

                    //补充Mph2的描述
                    if (nPh == 1)
                    {
                        //MPH2
                        ModulePublic.pH_voltage[0][ModulePublic.ph_Index] = _data[desindex + 14] * 256 + _data[desindex + 15];
                        ModulePublic.pH_data[0][ModulePublic.ph_Index] = (float)(((_data[desindex + 16]) * 256 + _data[desindex + 17]) / 100.0);
                        index = desindex + 18;
                    }
                    else if (nPh == 2)
                    {
                        //MPH28
                        ModulePublic.pH_voltage[0][ModulePublic.ph_Index] = _data[desindex + 14] * 256 + _data[desindex + 15];
                        ModulePublic.pH_data[0][ModulePublic.ph_Index] = (float)(((_data[desindex + 16]) * 256 + _data[desindex + 17]) / 100.0);
                        ModulePublic.pH_voltage[1][ModulePublic.ph_Index] = _data[desindex + 18] * 256 + _data[desindex + 19];
                        ModulePublic.pH_data[1][ModulePublic.ph_Index] = (float)(((_data[desindex + 20]) * 256 + _data[desindex + 21]) / 100.0);
                        index = desindex + 22;
                    }
                    else
                    {
                        // Any other pH channel count rejects the whole file, even if earlier
                        // records were already stored.
                        msgError = "0";
                        return false;
                    }
                    ModulePublic.ph_Index++;  //标志位向上加1

                    // Each record holds Impedance_fz samples, and each sample holds one two-byte
                    // big-endian value per impedance channel.
                    for (j = 0; j <= iImDataFrequency - 1; j++)
                    {
                        isValid = false;
                        for (m = 0; m <= nIm - 1; m++)
                        {
                            item = _data[index] * 256 + _data[index + 1] ;
                            // From the second sample onward, channel 0 is checked: if its value is
                            // between 240 and 270 and every channel in this sample holds the same
                            // value, the sample is flagged. For example, six channels all reading
                            // 250 are flagged.
                            if ((ModulePublic.Im_Index > 0) && (m == 0)
                                && item >= 240 && item <= 270
                                &&(!isValid))
                            {
                                isValid = true;
                                for (int k = 1; k <= nIm - 1; k++)
                                {
                                    isValid = (isValid)? ((_data[index + (k - 1) * 2 ] * 256 + _data[index + 1 + (k - 1) * 2 ] )
                                        == (_data[index + k * 2 ] * 256 + _data[index  + 1 + k * 2 ])):false ;
                                    if (!isValid)
                                        break;
                                }
                            }

                            //判断判断阻抗值是否相等
                            if (!isValid)
                            {
                               ModulePublic.Impedance_data[m][ModulePublic.Im_Index] =item;  //为m行，ph_Index的变量赋值
                            }
                            else
                            {
                                // A flagged sample is not stored; each channel repeats its value
                                // from the previous sample instead.
                                ModulePublic.Impedance_data[m][ModulePublic.Im_Index] = ModulePublic.Impedance_data[m][ModulePublic.Im_Index -1];
                            }
                            index = index + 2;
                        }
                        if (ModulePublic.Im_Index > 0 & isValid)
                        {
                            for (m = 1; m <= nIm - 1; m++)
                            {
                                isValid = (isValid) ? (ModulePublic.Impedance_data[m][ModulePublic.Im_Index]
                                    == ModulePublic.Impedance_data[m - 1][ModulePublic.Im_Index]) : false;
                            }
                        }
                        ModulePublic.Im_Index++;
                    }
                }

                msgError = "1";
                return true;
            }
            catch (Exception ex)
            {
                // On an exception msgError carries the stack trace and message, which tmDown_Tick
                // shows before closing.
                msgError = ex.StackTrace.ToString() + Environment.NewLine + ex.Message.ToString();

                return false;
            }

        }

        /// <summary>
        /// Number of events stored in Event_array for this download; reset in run() and advanced by
        /// the parser.
        /// </summary>
        int EI = 0;
        /// <summary>
        /// Last meal and lying marker states used by the parser's toggles; reset by the Download
        /// click.
        /// </summary>
        int eatLastEventid = 0;
        int sleepLastEventid = 0;

        //将时间转换成Datatime格式
        private bool ConvertToTime(byte iyear, byte imonth, byte iday, byte ihour, byte iminute, byte isecond, ref long iDatatime)
        {
            // Takes the century from the first two digits of the current year and builds
            // "CCYY-MM-DD hh:mm:ss" using format strings that append each separator, so a month of
            // 3 becomes "03-". Convert.ToDateTime parses the text in the current culture, and
            // clsData turns it into a stamp. Out-of-range parts make parsing throw, and the method
            // returns false.
            try
            {
                string year_century = System.DateTime.Now.Year.ToString().Substring(0, 2);
                iDatatime = clsData.DateTimeToStamp(
                    Convert.ToDateTime(
                    year_century + iyear.ToString("00-")
                    + imonth.ToString("00-")
                    + iday.ToString("00 ")
                    + ihour.ToString("00:")
                    + iminute.ToString("00:")
                    + isecond.ToString("00")));
                return true;
            }
            catch (System.Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Disposes the designer components container, which owns tmDown, then the base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. tmDown runs every 300 ms, which sets the pace of both progress updates
        /// and file parsing, and the button, Load and FormClosing handlers are connected here.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(dataDownloadForm));
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.ProBar_download = new DevExpress.XtraEditors.ProgressBarControl();
            this.btnDownload = new DevExpress.XtraEditors.SimpleButton();
            this.lblFileSum = new System.Windows.Forms.Label();
            this.tmDown = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ProBar_download.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.ProBar_download);
            this.panelControl1.Controls.Add(this.btnDownload);
            this.panelControl1.Controls.Add(this.lblFileSum);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(709, 162);
            this.panelControl1.TabIndex = 0;
            // 
            // ProBar_download
            // 
            this.ProBar_download.Location = new System.Drawing.Point(22, 68);
            this.ProBar_download.Name = "ProBar_download";
            this.ProBar_download.Size = new System.Drawing.Size(541, 50);
            this.ProBar_download.TabIndex = 17;
            // 
            // btnDownload
            // 
            this.btnDownload.AllowFocus = false;
            this.btnDownload.Location = new System.Drawing.Point(570, 68);
            this.btnDownload.Name = "btnDownload";
            this.btnDownload.Size = new System.Drawing.Size(121, 50);
            this.btnDownload.TabIndex = 16;
            this.btnDownload.Text = "开始下载";
            this.btnDownload.Click += new System.EventHandler(this.btnDownload_Click);
            // 
            // lblFileSum
            // 
            this.lblFileSum.AutoSize = true;
            this.lblFileSum.Font = new System.Drawing.Font("宋体", 14F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.lblFileSum.Location = new System.Drawing.Point(17, 30);
            this.lblFileSum.Name = "lblFileSum";
            this.lblFileSum.Size = new System.Drawing.Size(315, 19);
            this.lblFileSum.TabIndex = 15;
            this.lblFileSum.Text = "请点击\"开始下载\",已下载文件数：0";
            // 
            // tmDown
            // 
            this.tmDown.Interval = 300;
            this.tmDown.Tick += new System.EventHandler(this.tmDown_Tick);
            // 
            // dataDownloadForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(709, 162);
            this.Controls.Add(this.panelControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "dataDownloadForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "数据下载";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.dataDownloadForm_FormClosing);
            this.Load += new System.EventHandler(this.dataDownloadForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.panelControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ProBar_download.Properties)).EndInit();
            this.ResumeLayout(false);

        }
    }
}

namespace Impedance
{
	partial class eventEnterForm
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(eventEnterForm));
			this.pnlAll = new DevExpress.XtraEditors.PanelControl();
			this.Panel1 = new System.Windows.Forms.Panel();
			this.Panel2 = new System.Windows.Forms.Panel();
			this.GroupBox2 = new System.Windows.Forms.GroupBox();
			this.gridData = new DevExpress.XtraGrid.GridControl();
			this.cmenuLog = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.bdsEventLog = new System.Windows.Forms.BindingSource(this.components);
			this.gridView2 = new DevExpress.XtraGrid.Views.Grid.GridView();
			this.Checked = new DevExpress.XtraGrid.Columns.GridColumn();
			this.colCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
			this.gridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
			this.gridColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
			this.gridColumn3 = new DevExpress.XtraGrid.Columns.GridColumn();
			this.gridColumn4 = new DevExpress.XtraGrid.Columns.GridColumn();
			this.Panel4 = new System.Windows.Forms.Panel();
			this.pnlLeft = new System.Windows.Forms.Panel();
			this.grpCGXX = new System.Windows.Forms.GroupBox();
			this.label15 = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.txtDeep2 = new System.Windows.Forms.TextBox();
			this.txtDeep1 = new System.Windows.Forms.TextBox();
			this.label7 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.GroupBox4 = new System.Windows.Forms.GroupBox();
			this.LabEnd_time = new System.Windows.Forms.Label();
			this.Label12 = new System.Windows.Forms.Label();
			this.LabStart_time = new System.Windows.Forms.Label();
			this.Label11 = new System.Windows.Forms.Label();
			this.LabBeizhu = new System.Windows.Forms.Label();
			this.LabM = new System.Windows.Forms.Label();
			this.LabAge = new System.Windows.Forms.Label();
			this.LabGender = new System.Windows.Forms.Label();
			this.LabName = new System.Windows.Forms.Label();
			this.LabID = new System.Windows.Forms.Label();
			this.Label6 = new System.Windows.Forms.Label();
			this.Label5 = new System.Windows.Forms.Label();
			this.Label4 = new System.Windows.Forms.Label();
			this.Label3 = new System.Windows.Forms.Label();
			this.Label8 = new System.Windows.Forms.Label();
			this.Label9 = new System.Windows.Forms.Label();
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.rdbWater = new System.Windows.Forms.RadioButton();
			this.radiobtnPectoralgia = new System.Windows.Forms.RadioButton();
			this.RadioButton10 = new System.Windows.Forms.RadioButton();
			this.RadioButton9 = new System.Windows.Forms.RadioButton();
			this.RadioButton8 = new System.Windows.Forms.RadioButton();
			this.RadioButton7 = new System.Windows.Forms.RadioButton();
			this.RadioButton6 = new System.Windows.Forms.RadioButton();
			this.rdbcustom = new System.Windows.Forms.RadioButton();
			this.RadioButton4 = new System.Windows.Forms.RadioButton();
			this.RadioButton3 = new System.Windows.Forms.RadioButton();
			this.RadioButton2 = new System.Windows.Forms.RadioButton();
			this.RadioButton1 = new System.Windows.Forms.RadioButton();
			this.GroupBox3 = new System.Windows.Forms.GroupBox();
			this.GroupBox6 = new System.Windows.Forms.GroupBox();
			this.ComboBox2 = new System.Windows.Forms.DateTimePicker();
			this.Label14 = new System.Windows.Forms.Label();
			this.MaskedTextBox2 = new System.Windows.Forms.MaskedTextBox();
			this.GroupBox5 = new System.Windows.Forms.GroupBox();
			this.ComboBox1 = new System.Windows.Forms.DateTimePicker();
			this.MaskedTextBox1 = new System.Windows.Forms.MaskedTextBox();
			this.Label13 = new System.Windows.Forms.Label();
			this.txtcustom = new System.Windows.Forms.TextBox();
			this.Label1 = new System.Windows.Forms.Label();
			this.Panel3 = new System.Windows.Forms.Panel();
			this.btn_Del = new DevExpress.XtraEditors.SimpleButton();
			this.btn_Add = new DevExpress.XtraEditors.SimpleButton();
			this.btn_Save = new DevExpress.XtraEditors.SimpleButton();
			this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.smChangeLog = new System.Windows.Forms.ToolStripMenuItem();
			this.smFS = new System.Windows.Forms.ToolStripMenuItem();
			this.smXT = new System.Windows.Forms.ToolStripMenuItem();
			this.smSX = new System.Windows.Forms.ToolStripMenuItem();
			this.smAQ = new System.Windows.Forms.ToolStripMenuItem();
			this.smYBBS = new System.Windows.Forms.ToolStripMenuItem();
			this.smKS = new System.Windows.Forms.ToolStripMenuItem();
			this.smEX = new System.Windows.Forms.ToolStripMenuItem();
			((System.ComponentModel.ISupportInitialize)(this.pnlAll)).BeginInit();
			this.pnlAll.SuspendLayout();
			this.Panel1.SuspendLayout();
			this.Panel2.SuspendLayout();
			this.GroupBox2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.gridData)).BeginInit();
			this.cmenuLog.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.bdsEventLog)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.gridView2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.colCheckEdit)).BeginInit();
			this.Panel4.SuspendLayout();
			this.pnlLeft.SuspendLayout();
			this.grpCGXX.SuspendLayout();
			this.GroupBox4.SuspendLayout();
			this.GroupBox1.SuspendLayout();
			this.GroupBox3.SuspendLayout();
			this.GroupBox6.SuspendLayout();
			this.GroupBox5.SuspendLayout();
			this.Panel3.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlAll
			// 
			this.pnlAll.Controls.Add(this.Panel1);
			this.pnlAll.Controls.Add(this.Panel3);
			this.pnlAll.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnlAll.Location = new System.Drawing.Point(0, 0);
			this.pnlAll.Name = "pnlAll";
			this.pnlAll.Size = new System.Drawing.Size(1242, 644);
			this.pnlAll.TabIndex = 0;
			// 
			// Panel1
			// 
			this.Panel1.Controls.Add(this.Panel2);
			this.Panel1.Controls.Add(this.Panel4);
			this.Panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.Panel1.Location = new System.Drawing.Point(2, 2);
			this.Panel1.Margin = new System.Windows.Forms.Padding(6);
			this.Panel1.Name = "Panel1";
			this.Panel1.Size = new System.Drawing.Size(1238, 577);
			this.Panel1.TabIndex = 2;
			// 
			// Panel2
			// 
			this.Panel2.Controls.Add(this.GroupBox2);
			this.Panel2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.Panel2.Location = new System.Drawing.Point(729, 0);
			this.Panel2.Margin = new System.Windows.Forms.Padding(6);
			this.Panel2.Name = "Panel2";
			this.Panel2.Size = new System.Drawing.Size(509, 577);
			this.Panel2.TabIndex = 3;
			// 
			// GroupBox2
			// 
			this.GroupBox2.Controls.Add(this.gridData);
			this.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.GroupBox2.Font = new System.Drawing.Font("宋体", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.GroupBox2.Location = new System.Drawing.Point(0, 0);
			this.GroupBox2.Name = "GroupBox2";
			this.GroupBox2.Size = new System.Drawing.Size(509, 577);
			this.GroupBox2.TabIndex = 1;
			this.GroupBox2.TabStop = false;
			this.GroupBox2.Text = "日志记录表";
			// 
			// gridData
			// 
			this.gridData.ContextMenuStrip = this.cmenuLog;
			this.gridData.DataSource = this.bdsEventLog;
			this.gridData.Dock = System.Windows.Forms.DockStyle.Fill;
			this.gridData.Font = new System.Drawing.Font("Tahoma", 10.5F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.gridData.Location = new System.Drawing.Point(3, 25);
			this.gridData.MainView = this.gridView2;
			this.gridData.Name = "gridData";
			this.gridData.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
			this.colCheckEdit});
			this.gridData.Size = new System.Drawing.Size(503, 549);
			this.gridData.TabIndex = 2;
			this.gridData.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
			this.gridView2});
			// 
			// cmenuLog
			// 
			this.cmenuLog.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.smChangeLog});
			this.cmenuLog.Name = "cmenuLog";
			this.cmenuLog.Size = new System.Drawing.Size(181, 48);
			this.cmenuLog.Opening += new System.ComponentModel.CancelEventHandler(this.cmenuLog_Opening);
			// 
			// gridView2
			// 
			this.gridView2.Appearance.EvenRow.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(242)))), ((int)(((byte)(255)))), ((int)(((byte)(249)))));
			this.gridView2.Appearance.EvenRow.Options.UseBackColor = true;
			this.gridView2.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
			this.Checked,
			this.gridColumn1,
			this.gridColumn2,
			this.gridColumn3,
			this.gridColumn4});
			this.gridView2.DetailHeight = 408;
			this.gridView2.GridControl = this.gridData;
			this.gridView2.Name = "gridView2";
			this.gridView2.OptionsView.EnableAppearanceEvenRow = true;
			this.gridView2.OptionsView.ShowGroupPanel = false;
			this.gridView2.CellValueChanging += new DevExpress.XtraGrid.Views.Base.CellValueChangedEventHandler(this.gridView2_CellValueChanging);
			// 
			// Checked
			// 
			this.Checked.Caption = "选中";
			this.Checked.ColumnEdit = this.colCheckEdit;
			this.Checked.FieldName = "Checked";
			this.Checked.Name = "Checked";
			this.Checked.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False;
			this.Checked.Visible = true;
			this.Checked.VisibleIndex = 0;
			this.Checked.Width = 46;
			// 
			// colCheckEdit
			// 
			this.colCheckEdit.AutoHeight = false;
			this.colCheckEdit.Name = "colCheckEdit";
			this.colCheckEdit.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked;
			// 
			// gridColumn1
			// 
			this.gridColumn1.Caption = "日期";
			this.gridColumn1.FieldName = "Day_index";
			this.gridColumn1.MinWidth = 23;
			this.gridColumn1.Name = "gridColumn1";
			this.gridColumn1.OptionsColumn.AllowEdit = false;
			this.gridColumn1.OptionsColumn.AllowFocus = false;
			this.gridColumn1.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False;
			this.gridColumn1.Visible = true;
			this.gridColumn1.VisibleIndex = 1;
			this.gridColumn1.Width = 110;
			// 
			// gridColumn2
			// 
			this.gridColumn2.Caption = "时间";
			this.gridColumn2.FieldName = "Event_date";
			this.gridColumn2.MinWidth = 23;
			this.gridColumn2.Name = "gridColumn2";
			this.gridColumn2.OptionsColumn.AllowEdit = false;
			this.gridColumn2.OptionsColumn.AllowFocus = false;
			this.gridColumn2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False;
			this.gridColumn2.Visible = true;
			this.gridColumn2.VisibleIndex = 2;
			this.gridColumn2.Width = 139;
			// 
			// gridColumn3
			// 
			this.gridColumn3.Caption = "事件";
			this.gridColumn3.FieldName = "Event_str";
			this.gridColumn3.MinWidth = 23;
			this.gridColumn3.Name = "gridColumn3";
			this.gridColumn3.OptionsColumn.AllowEdit = false;
			this.gridColumn3.OptionsColumn.AllowFocus = false;
			this.gridColumn3.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False;
			this.gridColumn3.Visible = true;
			this.gridColumn3.VisibleIndex = 3;
			this.gridColumn3.Width = 190;
			// 
			// gridColumn4
			// 
			this.gridColumn4.Caption = "事件代码";
			this.gridColumn4.FieldName = "Event_code";
			this.gridColumn4.MinWidth = 23;
			this.gridColumn4.Name = "gridColumn4";
			this.gridColumn4.OptionsColumn.AllowEdit = false;
			this.gridColumn4.OptionsColumn.AllowFocus = false;
			this.gridColumn4.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False;
			this.gridColumn4.Width = 121;
			// 
			// Panel4
			// 
			this.Panel4.Controls.Add(this.pnlLeft);
			this.Panel4.Controls.Add(this.GroupBox1);
			this.Panel4.Controls.Add(this.GroupBox3);
			this.Panel4.Dock = System.Windows.Forms.DockStyle.Left;
			this.Panel4.Location = new System.Drawing.Point(0, 0);
			this.Panel4.Name = "Panel4";
			this.Panel4.Size = new System.Drawing.Size(729, 577);
			this.Panel4.TabIndex = 2;
			// 
			// pnlLeft
			// 
			this.pnlLeft.Controls.Add(this.grpCGXX);
			this.pnlLeft.Controls.Add(this.GroupBox4);
			this.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left;
			this.pnlLeft.Location = new System.Drawing.Point(0, 0);
			this.pnlLeft.Name = "pnlLeft";
			this.pnlLeft.Size = new System.Drawing.Size(287, 577);
			this.pnlLeft.TabIndex = 22;
			// 
			// grpCGXX
			// 
			this.grpCGXX.Controls.Add(this.label15);
			this.grpCGXX.Controls.Add(this.label10);
			this.grpCGXX.Controls.Add(this.txtDeep2);
			this.grpCGXX.Controls.Add(this.txtDeep1);
			this.grpCGXX.Controls.Add(this.label7);
			this.grpCGXX.Controls.Add(this.label2);
			this.grpCGXX.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.grpCGXX.Font = new System.Drawing.Font("宋体", 14.25F);
			this.grpCGXX.Location = new System.Drawing.Point(0, 477);
			this.grpCGXX.Name = "grpCGXX";
			this.grpCGXX.Size = new System.Drawing.Size(287, 100);
			this.grpCGXX.TabIndex = 22;
			this.grpCGXX.TabStop = false;
			this.grpCGXX.Text = "插管信息";
			// 
			// label15
			// 
			this.label15.AutoSize = true;
			this.label15.Location = new System.Drawing.Point(186, 62);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(29, 19);
			this.label15.TabIndex = 24;
			this.label15.Text = "cm";
			// 
			// label10
			// 
			this.label10.AutoSize = true;
			this.label10.Location = new System.Drawing.Point(186, 33);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(29, 19);
			this.label10.TabIndex = 23;
			this.label10.Text = "cm";
			// 
			// txtDeep2
			// 
			this.txtDeep2.Location = new System.Drawing.Point(115, 59);
			this.txtDeep2.Name = "txtDeep2";
			this.txtDeep2.Size = new System.Drawing.Size(66, 29);
			this.txtDeep2.TabIndex = 22;
			this.txtDeep2.TextChanged += new System.EventHandler(this.txtDeep2_TextChanged);
			this.txtDeep2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtDeep2_KeyPress);
			// 
			// txtDeep1
			// 
			this.txtDeep1.Location = new System.Drawing.Point(115, 26);
			this.txtDeep1.Name = "txtDeep1";
			this.txtDeep1.Size = new System.Drawing.Size(66, 29);
			this.txtDeep1.TabIndex = 21;
			this.txtDeep1.TextChanged += new System.EventHandler(this.txtDeep1_TextChanged);
			this.txtDeep1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtDeep1_KeyPress);
			// 
			// label7
			// 
			this.label7.AutoSize = true;
			this.label7.Location = new System.Drawing.Point(14, 62);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(95, 19);
			this.label7.TabIndex = 20;
			this.label7.Text = "拔管深度:";
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Location = new System.Drawing.Point(14, 33);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(95, 19);
			this.label2.TabIndex = 19;
			this.label2.Text = "插管深度:";
			// 
			// GroupBox4
			// 
			this.GroupBox4.Controls.Add(this.LabEnd_time);
			this.GroupBox4.Controls.Add(this.Label12);
			this.GroupBox4.Controls.Add(this.LabStart_time);
			this.GroupBox4.Controls.Add(this.Label11);
			this.GroupBox4.Controls.Add(this.LabBeizhu);
			this.GroupBox4.Controls.Add(this.LabM);
			this.GroupBox4.Controls.Add(this.LabAge);
			this.GroupBox4.Controls.Add(this.LabGender);
			this.GroupBox4.Controls.Add(this.LabName);
			this.GroupBox4.Controls.Add(this.LabID);
			this.GroupBox4.Controls.Add(this.Label6);
			this.GroupBox4.Controls.Add(this.Label5);
			this.GroupBox4.Controls.Add(this.Label4);
			this.GroupBox4.Controls.Add(this.Label3);
			this.GroupBox4.Controls.Add(this.Label8);
			this.GroupBox4.Controls.Add(this.Label9);
			this.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill;
			this.GroupBox4.Font = new System.Drawing.Font("宋体", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.GroupBox4.Location = new System.Drawing.Point(0, 0);
			this.GroupBox4.Name = "GroupBox4";
			this.GroupBox4.Size = new System.Drawing.Size(287, 577);
			this.GroupBox4.TabIndex = 21;
			this.GroupBox4.TabStop = false;
			this.GroupBox4.Text = "基本信息";
			// 
			// LabEnd_time
			// 
			this.LabEnd_time.AutoSize = true;
			this.LabEnd_time.Font = new System.Drawing.Font("宋体", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.LabEnd_time.Location = new System.Drawing.Point(21, 336);
			this.LabEnd_time.Name = "LabEnd_time";
			this.LabEnd_time.Size = new System.Drawing.Size(86, 19);
			this.LabEnd_time.TabIndex = 31;
			this.LabEnd_time.Text = "Label12";
			// 
			// Label12
			// 
			this.Label12.AutoSize = true;
			this.Label12.Location = new System.Drawing.Point(14, 312);
			this.Label12.Name = "Label12";
			this.Label12.Size = new System.Drawing.Size(95, 19);
			this.Label12.TabIndex = 30;
			this.Label12.Text = "结束时间:";
			// 
			// LabStart_time
			// 
			this.LabStart_time.AutoSize = true;
			this.LabStart_time.Font = new System.Drawing.Font("宋体", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.LabStart_time.Location = new System.Drawing.Point(21, 270);
			this.LabStart_time.Name = "LabStart_time";
			this.LabStart_time.Size = new System.Drawing.Size(86, 19);
			this.LabStart_time.TabIndex = 29;
			this.LabStart_time.Text = "Label12";
			// 
			// Label11
			// 
			this.Label11.AutoSize = true;
			this.Label11.Location = new System.Drawing.Point(14, 245);
			this.Label11.Name = "Label11";
			this.Label11.Size = new System.Drawing.Size(95, 19);
			this.Label11.TabIndex = 28;
			this.Label11.Text = "开始时间:";
			// 
			// LabBeizhu
			// 
			this.LabBeizhu.Font = new System.Drawing.Font("宋体", 10.5F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.LabBeizhu.Location = new System.Drawing.Point(15, 411);
			this.LabBeizhu.Name = "LabBeizhu";
			this.LabBeizhu.Size = new System.Drawing.Size(262, 63);
			this.LabBeizhu.TabIndex = 27;
			this.LabBeizhu.Text = "Remark";
			this.LabBeizhu.Visible = false;
			// 
			// LabM
			// 
			this.LabM.AutoSize = true;
			this.LabM.Font = new System.Drawing.Font("宋体", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.LabM.Location = new System.Drawing.Point(117, 204);
			this.LabM.Name = "LabM";
			this.LabM.Size = new System.Drawing.Size(86, 19);
			this.LabM.TabIndex = 25;
			this.LabM.Text = "Label13";
			// 
			// LabAge
			// 
			this.LabAge.AutoSize = true;
			this.LabAge.Font = new System.Drawing.Font("宋体", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.LabAge.Location = new System.Drawing.Point(117, 163);
			this.LabAge.Name = "LabAge";
			this.LabAge.Size = new System.Drawing.Size(86, 19);
			this.LabAge.TabIndex = 24;
			this.LabAge.Text = "Label10";
			// 
			// LabGender
			// 
			this.LabGender.AutoSize = true;
			this.LabGender.Font = new System.Drawing.Font("宋体", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.LabGender.Location = new System.Drawing.Point(117, 122);
			this.LabGender.Name = "LabGender";
			this.LabGender.Size = new System.Drawing.Size(86, 19);
			this.LabGender.TabIndex = 23;
			this.LabGender.Text = "Label11";
			// 
			// LabName
			// 
			this.LabName.AutoSize = true;
			this.LabName.Font = new System.Drawing.Font("宋体", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.LabName.Location = new System.Drawing.Point(117, 82);
			this.LabName.Name = "LabName";
			this.LabName.Size = new System.Drawing.Size(75, 19);
			this.LabName.TabIndex = 22;
			this.LabName.Text = "Label9";
			// 
			// LabID
			// 
			this.LabID.AutoSize = true;
			this.LabID.Font = new System.Drawing.Font("宋体", 14F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.LabID.Location = new System.Drawing.Point(117, 41);
			this.LabID.Name = "LabID";
			this.LabID.Size = new System.Drawing.Size(75, 19);
			this.LabID.TabIndex = 21;
			this.LabID.Text = "Label8";
			// 
			// Label6
			// 
			this.Label6.AutoSize = true;
			this.Label6.Location = new System.Drawing.Point(14, 383);
			this.Label6.Name = "Label6";
			this.Label6.Size = new System.Drawing.Size(66, 19);
			this.Label6.TabIndex = 19;
			this.Label6.Text = "备注：";
			this.Label6.Visible = false;
			// 
			// Label5
			// 
			this.Label5.AutoSize = true;
			this.Label5.Location = new System.Drawing.Point(14, 204);
			this.Label5.Name = "Label5";
			this.Label5.Size = new System.Drawing.Size(95, 19);
			this.Label5.TabIndex = 18;
			this.Label5.Text = "主要症状:";
			// 
			// Label4
			// 
			this.Label4.AutoSize = true;
			this.Label4.Location = new System.Drawing.Point(50, 163);
			this.Label4.Name = "Label4";
			this.Label4.Size = new System.Drawing.Size(57, 19);
			this.Label4.TabIndex = 17;
			this.Label4.Text = "年龄:";
			// 
			// Label3
			// 
			this.Label3.AutoSize = true;
			this.Label3.Location = new System.Drawing.Point(50, 122);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(57, 19);
			this.Label3.TabIndex = 16;
			this.Label3.Text = "性别:";
			// 
			// Label8
			// 
			this.Label8.AutoSize = true;
			this.Label8.Location = new System.Drawing.Point(50, 82);
			this.Label8.Name = "Label8";
			this.Label8.Size = new System.Drawing.Size(57, 19);
			this.Label8.TabIndex = 15;
			this.Label8.Text = "姓名:";
			// 
			// Label9
			// 
			this.Label9.AutoSize = true;
			this.Label9.Location = new System.Drawing.Point(50, 41);
			this.Label9.Name = "Label9";
			this.Label9.Size = new System.Drawing.Size(57, 19);
			this.Label9.TabIndex = 14;
			this.Label9.Text = "编号:";
			// 
			// GroupBox1
			// 
			this.GroupBox1.Controls.Add(this.rdbWater);
			this.GroupBox1.Controls.Add(this.radiobtnPectoralgia);
			this.GroupBox1.Controls.Add(this.RadioButton10);
			this.GroupBox1.Controls.Add(this.RadioButton9);
			this.GroupBox1.Controls.Add(this.RadioButton8);
			this.GroupBox1.Controls.Add(this.RadioButton7);
			this.GroupBox1.Controls.Add(this.RadioButton6);
			this.GroupBox1.Controls.Add(this.rdbcustom);
			this.GroupBox1.Controls.Add(this.RadioButton4);
			this.GroupBox1.Controls.Add(this.RadioButton3);
			this.GroupBox1.Controls.Add(this.RadioButton2);
			this.GroupBox1.Controls.Add(this.RadioButton1);
			this.GroupBox1.Font = new System.Drawing.Font("宋体", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.GroupBox1.Location = new System.Drawing.Point(287, 0);
			this.GroupBox1.Margin = new System.Windows.Forms.Padding(6);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Padding = new System.Windows.Forms.Padding(6);
			this.GroupBox1.Size = new System.Drawing.Size(183, 577);
			this.GroupBox1.TabIndex = 0;
			this.GroupBox1.TabStop = false;
			this.GroupBox1.Text = "事件内容";
			// 
			// rdbWater
			// 
			this.rdbWater.AutoSize = true;
			this.rdbWater.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.rdbWater.Location = new System.Drawing.Point(9, 136);
			this.rdbWater.Name = "rdbWater";
			this.rdbWater.Size = new System.Drawing.Size(76, 28);
			this.rdbWater.TabIndex = 10;
			this.rdbWater.Text = "喝水";
			this.rdbWater.UseVisualStyleBackColor = true;
			this.rdbWater.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// radiobtnPectoralgia
			// 
			this.radiobtnPectoralgia.AutoSize = true;
			this.radiobtnPectoralgia.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.radiobtnPectoralgia.Location = new System.Drawing.Point(9, 68);
			this.radiobtnPectoralgia.Name = "radiobtnPectoralgia";
			this.radiobtnPectoralgia.Size = new System.Drawing.Size(76, 28);
			this.radiobtnPectoralgia.TabIndex = 0;
			this.radiobtnPectoralgia.Text = "胸痛";
			this.radiobtnPectoralgia.UseVisualStyleBackColor = true;
			this.radiobtnPectoralgia.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// RadioButton10
			// 
			this.RadioButton10.AutoSize = true;
			this.RadioButton10.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.RadioButton10.Location = new System.Drawing.Point(9, 374);
			this.RadioButton10.Name = "RadioButton10";
			this.RadioButton10.Size = new System.Drawing.Size(76, 28);
			this.RadioButton10.TabIndex = 9;
			this.RadioButton10.Text = "反酸";
			this.RadioButton10.UseVisualStyleBackColor = true;
			this.RadioButton10.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// RadioButton9
			// 
			this.RadioButton9.AutoSize = true;
			this.RadioButton9.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.RadioButton9.Location = new System.Drawing.Point(9, 340);
			this.RadioButton9.Name = "RadioButton9";
			this.RadioButton9.Size = new System.Drawing.Size(76, 28);
			this.RadioButton9.TabIndex = 8;
			this.RadioButton9.Text = "咳嗽";
			this.RadioButton9.UseVisualStyleBackColor = true;
			this.RadioButton9.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// RadioButton8
			// 
			this.RadioButton8.AutoSize = true;
			this.RadioButton8.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.RadioButton8.Location = new System.Drawing.Point(9, 306);
			this.RadioButton8.Name = "RadioButton8";
			this.RadioButton8.Size = new System.Drawing.Size(124, 28);
			this.RadioButton8.TabIndex = 7;
			this.RadioButton8.Text = "咽部不适";
			this.RadioButton8.UseVisualStyleBackColor = true;
			this.RadioButton8.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// RadioButton7
			// 
			this.RadioButton7.AutoSize = true;
			this.RadioButton7.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.RadioButton7.Location = new System.Drawing.Point(9, 272);
			this.RadioButton7.Name = "RadioButton7";
			this.RadioButton7.Size = new System.Drawing.Size(76, 28);
			this.RadioButton7.TabIndex = 6;
			this.RadioButton7.Text = "嗳气";
			this.RadioButton7.UseVisualStyleBackColor = true;
			this.RadioButton7.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// RadioButton6
			// 
			this.RadioButton6.AutoSize = true;
			this.RadioButton6.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.RadioButton6.Location = new System.Drawing.Point(9, 238);
			this.RadioButton6.Name = "RadioButton6";
			this.RadioButton6.Size = new System.Drawing.Size(76, 28);
			this.RadioButton6.TabIndex = 5;
			this.RadioButton6.Text = "恶心";
			this.RadioButton6.UseVisualStyleBackColor = true;
			this.RadioButton6.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// rdbcustom
			// 
			this.rdbcustom.AutoSize = true;
			this.rdbcustom.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.rdbcustom.Location = new System.Drawing.Point(9, 408);
			this.rdbcustom.Name = "rdbcustom";
			this.rdbcustom.Size = new System.Drawing.Size(100, 28);
			this.rdbcustom.TabIndex = 4;
			this.rdbcustom.Text = "自定义";
			this.rdbcustom.UseVisualStyleBackColor = true;
			this.rdbcustom.CheckedChanged += new System.EventHandler(this.RadioButton5_CheckedChanged);
			this.rdbcustom.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// RadioButton4
			// 
			this.RadioButton4.AutoSize = true;
			this.RadioButton4.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.RadioButton4.Location = new System.Drawing.Point(9, 204);
			this.RadioButton4.Name = "RadioButton4";
			this.RadioButton4.Size = new System.Drawing.Size(76, 28);
			this.RadioButton4.TabIndex = 3;
			this.RadioButton4.Text = "吃药";
			this.RadioButton4.UseVisualStyleBackColor = true;
			this.RadioButton4.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// RadioButton3
			// 
			this.RadioButton3.AutoSize = true;
			this.RadioButton3.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.RadioButton3.Location = new System.Drawing.Point(9, 170);
			this.RadioButton3.Name = "RadioButton3";
			this.RadioButton3.Size = new System.Drawing.Size(76, 28);
			this.RadioButton3.TabIndex = 2;
			this.RadioButton3.Text = "卧位";
			this.RadioButton3.UseVisualStyleBackColor = true;
			this.RadioButton3.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// RadioButton2
			// 
			this.RadioButton2.AutoSize = true;
			this.RadioButton2.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.RadioButton2.Location = new System.Drawing.Point(9, 102);
			this.RadioButton2.Name = "RadioButton2";
			this.RadioButton2.Size = new System.Drawing.Size(76, 28);
			this.RadioButton2.TabIndex = 1;
			this.RadioButton2.Text = "进餐";
			this.RadioButton2.UseVisualStyleBackColor = true;
			this.RadioButton2.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// RadioButton1
			// 
			this.RadioButton1.AutoSize = true;
			this.RadioButton1.Font = new System.Drawing.Font("宋体", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.RadioButton1.Location = new System.Drawing.Point(9, 34);
			this.RadioButton1.Name = "RadioButton1";
			this.RadioButton1.Size = new System.Drawing.Size(76, 28);
			this.RadioButton1.TabIndex = 0;
			this.RadioButton1.Text = "烧心";
			this.RadioButton1.UseVisualStyleBackColor = true;
			this.RadioButton1.Click += new System.EventHandler(this.RadioButton_Click);
			// 
			// GroupBox3
			// 
			this.GroupBox3.Controls.Add(this.GroupBox6);
			this.GroupBox3.Controls.Add(this.GroupBox5);
			this.GroupBox3.Controls.Add(this.txtcustom);
			this.GroupBox3.Controls.Add(this.Label1);
			this.GroupBox3.Dock = System.Windows.Forms.DockStyle.Right;
			this.GroupBox3.Font = new System.Drawing.Font("宋体", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.GroupBox3.Location = new System.Drawing.Point(470, 0);
			this.GroupBox3.Name = "GroupBox3";
			this.GroupBox3.Size = new System.Drawing.Size(259, 577);
			this.GroupBox3.TabIndex = 1;
			this.GroupBox3.TabStop = false;
			this.GroupBox3.Text = "时间设定";
			// 
			// GroupBox6
			// 
			this.GroupBox6.Controls.Add(this.ComboBox2);
			this.GroupBox6.Controls.Add(this.Label14);
			this.GroupBox6.Controls.Add(this.MaskedTextBox2);
			this.GroupBox6.Location = new System.Drawing.Point(13, 231);
			this.GroupBox6.Name = "GroupBox6";
			this.GroupBox6.Size = new System.Drawing.Size(237, 154);
			this.GroupBox6.TabIndex = 28;
			this.GroupBox6.TabStop = false;
			this.GroupBox6.Text = "结束时间（24小时制）";
			// 
			// ComboBox2
			// 
			this.ComboBox2.CustomFormat = "yyyy-MM-dd";
			this.ComboBox2.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.ComboBox2.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.ComboBox2.Location = new System.Drawing.Point(68, 71);
			this.ComboBox2.Name = "ComboBox2";
			this.ComboBox2.Size = new System.Drawing.Size(142, 29);
			this.ComboBox2.TabIndex = 38;
			// 
			// Label14
			// 
			this.Label14.AutoSize = true;
			this.Label14.ForeColor = System.Drawing.SystemColors.ActiveCaption;
			this.Label14.Location = new System.Drawing.Point(9, 76);
			this.Label14.Name = "Label14";
			this.Label14.Size = new System.Drawing.Size(66, 19);
			this.Label14.TabIndex = 35;
			this.Label14.Text = "日期：";
			// 
			// MaskedTextBox2
			// 
			this.MaskedTextBox2.Font = new System.Drawing.Font("宋体", 16F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.MaskedTextBox2.Location = new System.Drawing.Point(68, 34);
			this.MaskedTextBox2.Mask = "99:00:00";
			this.MaskedTextBox2.Name = "MaskedTextBox2";
			this.MaskedTextBox2.Size = new System.Drawing.Size(142, 32);
			this.MaskedTextBox2.TabIndex = 7;
			this.MaskedTextBox2.MaskInputRejected += new System.Windows.Forms.MaskInputRejectedEventHandler(this.MaskedTextBox2_MaskInputRejected);
			this.MaskedTextBox2.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MaskedTextBox2_KeyUp);
			// 
			// GroupBox5
			// 
			this.GroupBox5.Controls.Add(this.ComboBox1);
			this.GroupBox5.Controls.Add(this.MaskedTextBox1);
			this.GroupBox5.Controls.Add(this.Label13);
			this.GroupBox5.Location = new System.Drawing.Point(13, 44);
			this.GroupBox5.Name = "GroupBox5";
			this.GroupBox5.Size = new System.Drawing.Size(237, 179);
			this.GroupBox5.TabIndex = 27;
			this.GroupBox5.TabStop = false;
			this.GroupBox5.Text = "开始时间（24小时制）";
			// 
			// ComboBox1
			// 
			this.ComboBox1.CustomFormat = "yyyy-MM-dd";
			this.ComboBox1.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
			this.ComboBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.ComboBox1.Location = new System.Drawing.Point(68, 85);
			this.ComboBox1.Name = "ComboBox1";
			this.ComboBox1.Size = new System.Drawing.Size(142, 29);
			this.ComboBox1.TabIndex = 33;
			// 
			// MaskedTextBox1
			// 
			this.MaskedTextBox1.Font = new System.Drawing.Font("宋体", 16F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			this.MaskedTextBox1.Location = new System.Drawing.Point(68, 47);
			this.MaskedTextBox1.Mask = "99:00:00";
			this.MaskedTextBox1.Name = "MaskedTextBox1";
			this.MaskedTextBox1.Size = new System.Drawing.Size(142, 32);
			this.MaskedTextBox1.TabIndex = 5;
			this.MaskedTextBox1.MaskInputRejected += new System.Windows.Forms.MaskInputRejectedEventHandler(this.MaskedTextBox1_MaskInputRejected);
			this.MaskedTextBox1.KeyUp += new System.Windows.Forms.KeyEventHandler(this.MaskedTextBox1_KeyUp);
			// 
			// Label13
			// 
			this.Label13.AutoSize = true;
			this.Label13.ForeColor = System.Drawing.SystemColors.ActiveCaption;
			this.Label13.Location = new System.Drawing.Point(9, 90);
			this.Label13.Name = "Label13";
			this.Label13.Size = new System.Drawing.Size(66, 19);
			this.Label13.TabIndex = 32;
			this.Label13.Text = "日期：";
			// 
			// txtcustom
			// 
			this.txtcustom.Location = new System.Drawing.Point(26, 418);
			this.txtcustom.Name = "txtcustom";
			this.txtcustom.Size = new System.Drawing.Size(205, 29);
			this.txtcustom.TabIndex = 9;
			// 
			// Label1
			// 
			this.Label1.AutoSize = true;
			this.Label1.Location = new System.Drawing.Point(22, 396);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(123, 19);
			this.Label1.TabIndex = 5;
			this.Label1.Text = "自定义内容：";
			// 
			// Panel3
			// 
			this.Panel3.Controls.Add(this.btn_Del);
			this.Panel3.Controls.Add(this.btn_Add);
			this.Panel3.Controls.Add(this.btn_Save);
			this.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.Panel3.Font = new System.Drawing.Font("宋体", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.Panel3.Location = new System.Drawing.Point(2, 579);
			this.Panel3.Name = "Panel3";
			this.Panel3.Size = new System.Drawing.Size(1238, 63);
			this.Panel3.TabIndex = 3;
			// 
			// btn_Del
			// 
			this.btn_Del.AllowFocus = false;
			this.btn_Del.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btn_Del.Location = new System.Drawing.Point(894, 9);
			this.btn_Del.Name = "btn_Del";
			this.btn_Del.Size = new System.Drawing.Size(154, 45);
			this.btn_Del.TabIndex = 11;
			this.btn_Del.Text = "删除";
			this.btn_Del.Click += new System.EventHandler(this.btn_Del_Click);
			// 
			// btn_Add
			// 
			this.btn_Add.AllowFocus = false;
			this.btn_Add.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btn_Add.Location = new System.Drawing.Point(733, 9);
			this.btn_Add.Name = "btn_Add";
			this.btn_Add.Size = new System.Drawing.Size(154, 45);
			this.btn_Add.TabIndex = 10;
			this.btn_Add.Text = "添加";
			this.btn_Add.Click += new System.EventHandler(this.btn_Add_Click);
			// 
			// btn_Save
			// 
			this.btn_Save.AllowFocus = false;
			this.btn_Save.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.btn_Save.Location = new System.Drawing.Point(1055, 9);
			this.btn_Save.Name = "btn_Save";
			this.btn_Save.Size = new System.Drawing.Size(154, 45);
			this.btn_Save.TabIndex = 12;
			this.btn_Save.Text = "保存修改";
			this.btn_Save.Click += new System.EventHandler(this.btn_Save_Click);
			// 
			// ToolTip1
			// 
			this.ToolTip1.IsBalloon = true;
			// 
			// smChangeLog
			// 
			this.smChangeLog.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.smFS,
			this.smXT,
			this.smSX,
			this.smAQ,
			this.smYBBS,
			this.smKS,
			this.smEX});
			this.smChangeLog.Name = "smChangeLog";
			this.smChangeLog.Size = new System.Drawing.Size(180, 22);
			this.smChangeLog.Text = "修改为";
			// 
			// smFS
			// 
			this.smFS.Name = "smFS";
			this.smFS.Size = new System.Drawing.Size(180, 22);
			this.smFS.Tag = "1600";
			this.smFS.Text = "反酸";
			this.smFS.Click += new System.EventHandler(this.tsbChangeLog_Click);
			// 
			// smXT
			// 
			this.smXT.Name = "smXT";
			this.smXT.Size = new System.Drawing.Size(180, 22);
			this.smXT.Tag = "1007";
			this.smXT.Text = "胸痛";
			this.smXT.Click += new System.EventHandler(this.tsbChangeLog_Click);
			// 
			// smSX
			// 
			this.smSX.Name = "smSX";
			this.smSX.Size = new System.Drawing.Size(180, 22);
			this.smSX.Tag = "1006";
			this.smSX.Text = "烧心";
			this.smSX.Click += new System.EventHandler(this.tsbChangeLog_Click);
			// 
			// smAQ
			// 
			this.smAQ.Name = "smAQ";
			this.smAQ.Size = new System.Drawing.Size(180, 22);
			this.smAQ.Tag = "1300";
			this.smAQ.Text = "嗳气";
			this.smAQ.Click += new System.EventHandler(this.tsbChangeLog_Click);
			// 
			// smYBBS
			// 
			this.smYBBS.Name = "smYBBS";
			this.smYBBS.Size = new System.Drawing.Size(180, 22);
			this.smYBBS.Tag = "1400";
			this.smYBBS.Text = "咽部不适";
			this.smYBBS.Click += new System.EventHandler(this.tsbChangeLog_Click);
			// 
			// smKS
			// 
			this.smKS.Name = "smKS";
			this.smKS.Size = new System.Drawing.Size(180, 22);
			this.smKS.Tag = "1500";
			this.smKS.Text = "咳嗽";
			this.smKS.Click += new System.EventHandler(this.tsbChangeLog_Click);
			// 
			// smEX
			// 
			this.smEX.Name = "smEX";
			this.smEX.Size = new System.Drawing.Size(180, 22);
			this.smEX.Tag = "1200";
			this.smEX.Text = "恶心";
			this.smEX.Click += new System.EventHandler(this.tsbChangeLog_Click);
			// 
			// eventEnterForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(1242, 644);
			this.Controls.Add(this.pnlAll);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "eventEnterForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "日志录入";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.eventEnterForm_FormClosing);
			this.Load += new System.EventHandler(this.eventEnterForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.pnlAll)).EndInit();
			this.pnlAll.ResumeLayout(false);
			this.Panel1.ResumeLayout(false);
			this.Panel2.ResumeLayout(false);
			this.GroupBox2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.gridData)).EndInit();
			this.cmenuLog.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.bdsEventLog)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.gridView2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.colCheckEdit)).EndInit();
			this.Panel4.ResumeLayout(false);
			this.pnlLeft.ResumeLayout(false);
			this.grpCGXX.ResumeLayout(false);
			this.grpCGXX.PerformLayout();
			this.GroupBox4.ResumeLayout(false);
			this.GroupBox4.PerformLayout();
			this.GroupBox1.ResumeLayout(false);
			this.GroupBox1.PerformLayout();
			this.GroupBox3.ResumeLayout(false);
			this.GroupBox3.PerformLayout();
			this.GroupBox6.ResumeLayout(false);
			this.GroupBox6.PerformLayout();
			this.GroupBox5.ResumeLayout(false);
			this.GroupBox5.PerformLayout();
			this.Panel3.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		private DevExpress.XtraEditors.PanelControl pnlAll;
		internal System.Windows.Forms.Panel Panel1;
		internal System.Windows.Forms.Panel Panel4;
		internal System.Windows.Forms.GroupBox GroupBox1;
		internal System.Windows.Forms.RadioButton RadioButton10;
		internal System.Windows.Forms.RadioButton RadioButton9;
		internal System.Windows.Forms.RadioButton RadioButton8;
		internal System.Windows.Forms.RadioButton RadioButton7;
		internal System.Windows.Forms.RadioButton RadioButton6;
		internal System.Windows.Forms.RadioButton rdbcustom;
		internal System.Windows.Forms.RadioButton RadioButton4;
		internal System.Windows.Forms.RadioButton RadioButton3;
		internal System.Windows.Forms.RadioButton RadioButton2;
		internal System.Windows.Forms.RadioButton RadioButton1;
		internal System.Windows.Forms.GroupBox GroupBox4;
		internal System.Windows.Forms.Label LabEnd_time;
		internal System.Windows.Forms.Label Label12;
		internal System.Windows.Forms.Label LabStart_time;
		internal System.Windows.Forms.Label Label11;
		internal System.Windows.Forms.Label LabBeizhu;
		internal System.Windows.Forms.Label LabM;
		internal System.Windows.Forms.Label LabAge;
		internal System.Windows.Forms.Label LabGender;
		internal System.Windows.Forms.Label LabName;
		internal System.Windows.Forms.Label LabID;
		internal System.Windows.Forms.Label Label6;
		internal System.Windows.Forms.Label Label5;
		internal System.Windows.Forms.Label Label4;
		internal System.Windows.Forms.Label Label3;
		internal System.Windows.Forms.Label Label8;
		internal System.Windows.Forms.Label Label9;
		internal System.Windows.Forms.GroupBox GroupBox3;
		internal System.Windows.Forms.GroupBox GroupBox6;
		internal System.Windows.Forms.TextBox txtcustom;
		internal System.Windows.Forms.Label Label14;
		internal System.Windows.Forms.MaskedTextBox MaskedTextBox2;
		internal System.Windows.Forms.Label Label1;
		internal System.Windows.Forms.GroupBox GroupBox5;
		internal System.Windows.Forms.MaskedTextBox MaskedTextBox1;
		internal System.Windows.Forms.Panel Panel3;
		internal DevExpress.XtraEditors.SimpleButton btn_Del;
		internal DevExpress.XtraEditors.SimpleButton btn_Add;
		internal DevExpress.XtraEditors.SimpleButton btn_Save;
		internal System.Windows.Forms.Panel Panel2;
		internal System.Windows.Forms.GroupBox GroupBox2;
		private DevExpress.XtraGrid.GridControl gridData;
		private DevExpress.XtraGrid.Views.Grid.GridView gridView2;
		private DevExpress.XtraGrid.Columns.GridColumn gridColumn1;
		private DevExpress.XtraGrid.Columns.GridColumn gridColumn2;
		private DevExpress.XtraGrid.Columns.GridColumn gridColumn3;
		private DevExpress.XtraGrid.Columns.GridColumn gridColumn4;
		internal System.Windows.Forms.ToolTip ToolTip1;
		private System.Windows.Forms.BindingSource bdsEventLog;
		internal System.Windows.Forms.RadioButton radiobtnPectoralgia;
		private System.Windows.Forms.DateTimePicker ComboBox2;
		private System.Windows.Forms.DateTimePicker ComboBox1;
		internal System.Windows.Forms.Label Label13;
		internal System.Windows.Forms.RadioButton rdbWater;
		private System.Windows.Forms.ContextMenuStrip cmenuLog;
		private System.Windows.Forms.Panel pnlLeft;
		private System.Windows.Forms.GroupBox grpCGXX;
		internal System.Windows.Forms.Label label15;
		internal System.Windows.Forms.Label label10;
		internal System.Windows.Forms.TextBox txtDeep2;
		internal System.Windows.Forms.TextBox txtDeep1;
		internal System.Windows.Forms.Label label7;
		internal System.Windows.Forms.Label label2;
		private DevExpress.XtraGrid.Columns.GridColumn Checked;
		private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit colCheckEdit;
		private System.Windows.Forms.ToolStripMenuItem smChangeLog;
		private System.Windows.Forms.ToolStripMenuItem smFS;
		private System.Windows.Forms.ToolStripMenuItem smXT;
		private System.Windows.Forms.ToolStripMenuItem smSX;
		private System.Windows.Forms.ToolStripMenuItem smAQ;
		private System.Windows.Forms.ToolStripMenuItem smYBBS;
		private System.Windows.Forms.ToolStripMenuItem smKS;
		private System.Windows.Forms.ToolStripMenuItem smEX;
	}
}

/*
 * Edits the shared analysis settings held in static ModulePublic fields. On load it creates a
 * ClsData instance, calls SetAnalyseParameter(true), and only then copies the ModulePublic values
 * into the controls. On confirm it parses every control back into ModulePublic, calls
 * SetAnalyseParameter(false) on the same instance, and sets bSaved only if that call returns true.
 * The defaults button rewrites some of the controls and then runs the confirm path itself, so
 * defaults are validated and stored at once.
 */
using System;
using Microsoft.VisualBasic;

namespace Impedance
{
    public partial class frmAnalyseSet
    {
        public frmAnalyseSet()
        {
            InitializeComponent();
        }

        public void frmAnalyseSet_Load(System.Object sender, System.EventArgs e)
        {
            // The pH index-range panel is shown only when productType is positive; zero or a
            // negative value hides it.
            if (ModulePublic.productType > 0)
            {
                this.pnlPHDeal.Visible = true;
            }
            else
            {
                this.pnlPHDeal.Visible = false;
            }
            //允许有效分析总时长
            this.txtAnalysisAllTimes.ReadOnly = true;

            // instclass is kept in a field because Bt_OK_Click calls SetAnalyseParameter(false) on
            // this same instance, so Load must run before the confirm button is used.
            instclass = new ClsData();
            instclass.SetAnalyseParameter(true);
            this.TBRefluxCircle.Text = Convert.ToString(ModulePublic.DefineRefluxCircle);
            this.TBRefluxCirclePeriod.Text = Convert.ToString(ModulePublic.RefluxCircleAlternation);

            this.TBRegurgitationCircle.Text = Convert.ToString(ModulePublic.DefineRegurgitationCircle);
            this.TBRegurgitationCirclePeriod.Text = Convert.ToString(ModulePublic.RegurgitationCircleAlternation);
            this.chkSection.Checked = ModulePublic.RefluxCircleDisjunction;

            // "0.0#" shows one or two decimals (4 gives "4.0", 6.25 gives "6.25"); "0.#" below
            // shows at most one (60 gives "60", 0.5 gives "0.5").
            this.txtAcidity.Text = Strings.Format(ModulePublic.fAcidReflux, "0.0#");
            this.txtFaintlyAcid.Text = Strings.Format(ModulePublic.fWeaklyAcidReflux, "0.0#");
            this.txtOther.Text = Strings.Format(ModulePublic.fWeaklyAlkaline, "0.0#");
            this.txtAftermeal.Text = Strings.Format(ModulePublic.fAftermealMinute, "0.#");
            this.txtSymptomRelatePeriod.Text = Strings.Format(ModulePublic.fSymptomRelatePeriod, "0.#");
            this.txtAnalysisAllTimes.Text = Strings.Format(ModulePublic.fValidAnalysisAllTimes, "0.#");
            this.chboxAnalysisAllTimes.Checked = ModulePublic.bValidAnalysisAllTimes;
            this.txtImpendanceCorrectionValue.Text = Strings.Format(ModulePublic.fImpendanceCorrectionValue, "0.#");
            this.txtPHMaxValue.Text = Strings.Format(ModulePublic.fPHValifyData,"0.0");
            this.chkDeleteDate.Checked = ModulePublic.bDeleteDeviceData;
            this.chkFilterWindowLength.Checked = ModulePublic.bMoveFilterWindows;
            this.txtFilterWindowLength.Text = ModulePublic.iMoveFilterWindowlength.ToString();
            // Setting Checked above raises CheckedChanged only if the value actually changes, so
            // the enabled state is synced here explicitly as well.
            this.txtFilterWindowLength.Enabled = this.chkFilterWindowLength.Checked;
            this.txtMNBI.Text = ModulePublic.iMNBI.ToString();
            this.chkMNBI.Checked = ModulePublic.bMNBI;
            this.ckbShowVoltage.Checked = ModulePublic.bShowVoltage;
            this.txtInvalidTime.Text = ModulePublic.fInvalidAnalysisBeforeTimes.ToString();
            this.txtPHCorrectionValue.Text = ModulePublic.fPHCorrectionValue.ToString();

            // txtOther is not user-editable here; TextBox3_Leave copies the weakly acid threshold
            // into it, so both thresholds stay equal.
            this.txtOther.Enabled = false;
            // Code 1 checks rbLyon and code 0 checks rbTradition; any other code clears both
            // radios, and saving then stores 0 because rbLyon is unchecked.
            this.rbLyon.Checked = (ModulePublic.iDiagnosticCode == 1);
            this.rbTradition.Checked = (ModulePublic.iDiagnosticCode == 0);
            this.ckbBaselineChange.Checked = ModulePublic.bBaselineChange;
        }

        public void TextBox3_Leave(System.Object sender, System.EventArgs e)
        {
            // Only checks that the text is numeric, not its range. A failure just shows a 5-second
            // tooltip; focus still leaves and the text is still copied below, so bad input
            // surfaces later as a parse error in Bt_OK_Click.
            if (!Information.IsNumeric(this.txtFaintlyAcid.Text))
            {
                this.ToolTip1.ToolTipTitle = "输入无效";
                this.ToolTip1.Show("只允许输入4-7整数.", this.txtFaintlyAcid, 5000);
            }
            this.txtOther.Text = this.txtFaintlyAcid.Text;
        }

        public void TextBox2_Leave(System.Object sender, System.EventArgs e)
        {
            if (!Information.IsNumeric(this.txtAcidity.Text))
            {
                this.ToolTip1.ToolTipTitle = "输入无效";
                this.ToolTip1.Show("只允许输入1-4整数.", this.txtAcidity, 5000);
            }
        }

        public void Button1_Click(System.Object sender, System.EventArgs e)
        {
            this.Close();
        }

        public void Bt_OK_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Validation order is: impedance correction must be above zero, then pH maximum
                // must be in 9 to 14 inclusive (8.5 is rejected, 14.0 accepted). A failed check
                // returns before any ModulePublic field is written.
                float YZ = float.Parse(txtImpendanceCorrectionValue.Text);
                if (YZ <= 0)
                {                     
                    System.Windows.Forms.MessageBox.Show("阻抗修正值必须大于零");
                    return;
                }
                YZ = float.Parse(txtPHMaxValue.Text);
                if (YZ < 9 || YZ > 14)
                {
                    System.Windows.Forms.MessageBox.Show("pH最大限制值必须输入9.0~14.0之间数字");
                    return;
                }

                // From here each parse writes straight into ModulePublic. If a later parse throws
                // (empty or non-numeric text), the catch shows one generic message, but the fields
                // assigned before it keep their new values.
                ModulePublic.DefineRefluxCircle = float.Parse(this.TBRefluxCircle.Text);
                ModulePublic.RefluxCircleAlternation = float.Parse(this.TBRefluxCirclePeriod.Text);
                ModulePublic.RefluxCircleDisjunction = this.chkSection.Checked;

                ModulePublic.DefineRegurgitationCircle = float.Parse(this.TBRegurgitationCircle.Text);
                ModulePublic.RegurgitationCircleAlternation = float.Parse(this.TBRegurgitationCirclePeriod.Text);
                ModulePublic.fAcidReflux = float.Parse(this.txtAcidity.Text);
                ModulePublic.fWeaklyAcidReflux = float.Parse(this.txtFaintlyAcid.Text);
                ModulePublic.fWeaklyAlkaline = float.Parse(this.txtOther.Text);
                ModulePublic.fAftermealMinute = float.Parse(this.txtAftermeal.Text);
                ModulePublic.fSymptomRelatePeriod = float.Parse(this.txtSymptomRelatePeriod.Text);
                ModulePublic.fValidAnalysisAllTimes = float.Parse(this.txtAnalysisAllTimes.Text);
                ModulePublic.bValidAnalysisAllTimes = this.chboxAnalysisAllTimes.Checked;
                ModulePublic.fImpendanceCorrectionValue = float.Parse(this.txtImpendanceCorrectionValue.Text);
                ModulePublic.bDeleteDeviceData = this.chkDeleteDate.Checked;
                ModulePublic.bMoveFilterWindows = this.chkFilterWindowLength.Checked;
                ModulePublic.iMoveFilterWindowlength = int.Parse(this.txtFilterWindowLength.Text);
                ModulePublic.iMNBI = int.Parse(this.txtMNBI.Text);
                ModulePublic.bMNBI = this.chkMNBI.Checked;
                ModulePublic.bShowVoltage = this.ckbShowVoltage.Checked;
                ModulePublic.fInvalidAnalysisBeforeTimes = float.Parse(this.txtInvalidTime.Text);
                ModulePublic.fPHCorrectionValue = float.Parse(this.txtPHCorrectionValue.Text);
                ModulePublic.iDiagnosticCode = this.rbLyon.Checked ? 1 : 0;
                ModulePublic.bBaselineChange = this.ckbBaselineChange.Checked;
                ModulePublic.fPHValifyData = float.Parse(this.txtPHMaxValue.Text);

                // If the ClsData call reports failure, the method returns without a message.
                // ModulePublic is already updated, but bSaved stays false.
                if (instclass.SetAnalyseParameter(false) == false)
                    return;

                // bSaved is set only after every parse and the ClsData call succeed; the form
                // stays open.
                bSaved = true;
                System.Windows.Forms.MessageBox.Show("参数设置成功！", "提示");
            }
            catch (Exception)
            {
                System.Windows.Forms.MessageBox.Show("请输入有效数字。", "出错提示信息", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        private void txtAnalysisAllTimes_TextChanged(object sender, EventArgs e)
        {

        }

        private void txtSymptomRelatePeriod_TextChanged(object sender, EventArgs e)
        {

        }

        private void txtAftermeal_TextChanged(object sender, EventArgs e)
        {

        }

        private void txtFilterWindowLength_TextChanged(object sender, EventArgs e)
        {

        }

        private void chkFilterWindowLength_CheckedChanged(object sender, EventArgs e)
        {
            // Same rule as in Load: the window length can be edited only while the filter is
            // switched on.
            this.txtFilterWindowLength.Enabled = this.chkFilterWindowLength.Checked;
        }

        private void btnDefault_Click(object sender, EventArgs e)
        {
            // Only the controls listed below are reset. Impedance correction, pH correction,
            // filter, MNBI, voltage display, device-data deletion and diagnostic standard keep
            // their current text or state.
            if (System.Windows.Forms.MessageBox.Show("确定要将参数恢复到默认值吗?", "操作提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Asterisk) == System.Windows.Forms.DialogResult.OK)
            {
                this.TBRegurgitationCircle.Text = "4";
                this.TBRegurgitationCirclePeriod.Text = "3";
                this.TBRefluxCircle.Text = "2";
                this.TBRefluxCirclePeriod.Text = "2";
                this.chkSection.Checked = false;

                this.txtAcidity.Text = "4.0";
                this.txtFaintlyAcid.Text = "7.0";
                this.txtOther.Text = "7.0";
                this.txtAftermeal.Text = "60";
                this.txtSymptomRelatePeriod.Text = "120";
                this.txtInvalidTime.Text = "30";
                this.txtAnalysisAllTimes.Text = "16";
                this.chboxAnalysisAllTimes.Checked = true;
                this.ckbBaselineChange.Checked = false;
                // "9.0" sits on the lower bound of the 9–14 check in Bt_OK_Click, so it passes.
                this.txtPHMaxValue.Text = "9.0";
                // Runs Bt_OK_Click, so the defaults go through the same validation, parsing and
                // save as a manual confirm.
                this.Bt_OK.PerformClick();
            }
        }
    }
}

/*
 * Runs an automatic renewal. On load the form fills the oLegalValue table and shows the date from
 * SelectKod.xDate. The button asks the Tamdid web service for the next renewal date and stores it
 * with three values from SelectKod.S1–S3. It then requests three codes from GetSerial and saves
 * them only if they match values recomputed locally. Row 0 of ds.oLegalValue is the shared state:
 * controls are bound to it through bindingSourceoLegalValue, and oLegalValueTableAdapter writes
 * each change back. Credentials come from frmMain.xUser and xPass, which must be set before the
 * form loads.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Threading;
using System.Data.SqlClient;
using TozinPelledor;
using SetConfigFile;
using WebApplication1TowzinTonage;

namespace WebApplication1TowzinTonage
{
    public class frmAutomaticTamdid : Form
    {
        private System.ComponentModel.IContainer components = null;
        private GroupBox groupBox1;
        private TextBox txtk1;
        private Label pelledorLabel2;
        private Label pelledorLabel3;
        private TextBox txtk2;
        private TextBox txtk3;
        private Label pelledorLabel4;
        private TextBox txtDate;
        private Label pelledorLabel7;
        private Button btn_tamdidNext;
        private ProgressBar progressBar1;
        private TextBox tbLog;
        private BindingSource bindingSourceoLegalValue;
        private ds ds;
        private dsTableAdapters.oLegalValueTableAdapter oLegalValueTableAdapter;
        /// <summary>
        /// Helper whose methods supply the date, the S1–S3 values and the check routines used by
        /// the renewal; one instance is created with the form and reused throughout.
        /// </summary>
        private dsTableAdapters.SelectKol SelectKod = new dsTableAdapters.SelectKol();
        public frmAutomaticTamdid()
        {
            InitializeComponent();

        }
        /// <summary>
        /// Credentials copied from frmMain during Load and sent with both web service calls.
        /// </summary>
        private string xUserName { get; set; }
        private string xPassWord { get; set; }
        /// <summary>
        /// If filling or reading the date throws, the message is shown, plus the failing procedure
        /// name for a SqlException, and the config dialog opens so the connection can be changed;
        /// the form stays open either way.
        /// </summary>
        private void frmAutomaticTamdid_Load(object sender, EventArgs e)
        {
            try
            {
                this.oLegalValueTableAdapter.Fill(this.ds.oLegalValue);

                xUserName = frmMain.xUser;
                xPassWord = frmMain.xPass;

                //بارگزاری اطلاعات در فرم
                this.oLegalValueTableAdapter.Fill(this.ds.oLegalValue);
                // txtDate is read-only, so this value is the date both web calls send.
                txtDate.Text = SelectKod.xDate();
                xUserName = frmMain.xUser;
                xPassWord = frmMain.xPass;
            }
            catch (Exception ex)
            {
                SqlException sqlEx = ex as SqlException;
                if (sqlEx != null)
                    MessageBox.Show(sqlEx.Procedure);
                MessageBox.Show(ex.InnerException == null ? ex.Message : ex.InnerException.Message);

                SetConfigFile.frmSetConfigFile SetConfig = new SetConfigFile.frmSetConfigFile();
                SetConfig.ShowDialog();
            }
        }

        /// <summary>
        /// The button stays disabled after this handler, whether it finishes or returns early, so
        /// each opened form runs the renewal once. The progress bar has Maximum 4 and Step 1 and
        /// reaches 4 only when the final step succeeds.
        /// </summary>
        private void btn_tamdidNext_Click(object sender, EventArgs e)
        {
            try
            {
                btn_tamdidNext.Enabled = false;
                //1
                progressBar1.PerformStep();
                TamdidServiceReference.Tamdid ws = new TamdidServiceReference.Tamdid();
                tbLog.Text = " در حال دريافت تاريخ بعدي تمديد ....\r\n";

                // txtk1 is bound to column xk1 of row 0, so the system code sent is the stored
                // one.
                TamdidServiceReference.Select_Genereator_TamdidWeb_ServiceNextData_Result vNextT = ws.TamdidNextDate(this.xUserName, this.xPassWord, this.txtk1.Text, this.txtDate.Text);
                // A VTmdidR of 0 is treated as refusal; the log lists possible causes and the run
                // stops before anything is written.
                if (vNextT.VTmdidR.ToString() == "0")
                {
                    tbLog.AppendText(" تاريخ بعدي تمديد دريافت نشد\r\n");
                    tbLog.AppendText(".نام کاربري يا رمز عبور اشتباه است\r\n");
                    tbLog.AppendText(".وضعيت پشتيباني خود را در سايت مشخص نماييد\r\n");
                    tbLog.AppendText(".وضعيت بدهی خود را چک نماييد\r\n");
                    return;
                }
                else
                {
                    tbLog.AppendText(" تاريخ بعدي تمديد دريافت شد\r\n");
                }

                //2

                progressBar1.PerformStep();
                var xExpD = vNextT.VTmdid.ToString();
                // VTmdidR is nullable, so .Value unwraps it; with no value this throws and the
                // outer catch reports it.
                var xExpR = vNextT.VTmdidR.Value;


                //3
                tbLog.AppendText(" در حال دريافت سريال تمديد ....\r\n");
                // Pending edits are committed, the row is refilled, and the new expiry date and
                // value are saved before S1–S3 are called.
                bindingSourceoLegalValue.EndEdit();
                this.oLegalValueTableAdapter.Fill(this.ds.oLegalValue);
                this.ds.oLegalValue[0].xExpD = xExpD;
                this.ds.oLegalValue[0].xExpR = xExpR;
                this.oLegalValueTableAdapter.Update(this.ds.oLegalValue);
                var xST1 = this.SelectKod.S1().ToString();
                var xST2 = this.SelectKod.S2().ToString();
                var xST3 = this.SelectKod.S3().ToString();
                // xT is set to 0 while the renewal is in progress and becomes 1 only after the
                // returned codes pass the check.
                this.ds.oLegalValue.Rows[0]["xT"] = 0;
                bindingSourceoLegalValue.EndEdit();
                this.ds.oLegalValue[0].xST1 = xST1;
                this.ds.oLegalValue[0].xST2 = xST2;
                this.ds.oLegalValue[0].xST3 = xST3;
                // Saving and then refilling reloads row 0 from the database, so the check below
                // reads the stored xST columns.
                this.oLegalValueTableAdapter.Update(this.ds.oLegalValue);
                this.oLegalValueTableAdapter.Fill(this.ds.oLegalValue);
                tbLog.AppendText(" سريال تمديد دريافت شد\r\n");
                tbLog.AppendText(xST1 + "-" + xST2 + "-" + xST3 + "\r\n");

                //4
                progressBar1.PerformStep();
                Thread.Sleep(500);
                try
                {
                    tbLog.AppendText(" در حال دريافت رمز تمديد ....\r\n");

                    Thread.Sleep(100);
                    bindingSourceoLegalValue.EndEdit();
                    this.oLegalValueTableAdapter.Update(this.ds.oLegalValue);

                    // int.Parse throws on a non-numeric S value; the inner catch then reports a
                    // failed code request.
                    TamdidServiceReference.Select_Genereator_TamdidWeb_Service_Result vSerial = ws.GetSerial(this.xUserName, this.xPassWord, this.txtk1.Text, this.txtDate.Text, xExpD, int.Parse(xST1), int.Parse(xST2), int.Parse(xST3), xExpR);

                    var xRT1 = vSerial.Ramz1.ToString();
                    var xRT2 = vSerial.Ramz2.ToString();
                    var xRT3 = vSerial.Ramz3.ToString();
                    // The codes are placed in the row here but reach the database only through the
                    // success branch.
                    this.ds.oLegalValue[0].xRT1 = xRT1; 
                    this.ds.oLegalValue[0].xRT2 = xRT2;
                    this.ds.oLegalValue[0].xRT3 = xRT3;
                    tbLog.AppendText(vSerial.Error.ToString() + " "+ vSerial.kod.ToString() + "\r\n");
                    tbLog.AppendText(" رمز تمديد دريافت شد\r\n");
                    tbLog.AppendText(xRT1 + "-" + xRT2 + "-" + xRT3 + "\r\n");
                    Thread.Sleep(500);
                    //بررسی صحت اطلاعات و کپی در جدول اصلی

                    if ((xRT1 == this.SelectKod.Rt12(SelectKod.KodRt1(this.ds.oLegalValue.Rows[0]["xg1"].ToString(), this.ds.oLegalValue.Rows[0]["xg3"].ToString(), this.ds.oLegalValue.Rows[0]["xg2"].ToString(), this.ds.oLegalValue.Rows[0]["xg5"].ToString(), this.ds.oLegalValue.Rows[0]["xg4"].ToString(), this.ds.oLegalValue.Rows[0]["xp2"].ToString(), this.ds.oLegalValue.Rows[0]["xp3"].ToString(), this.ds.oLegalValue.Rows[0]["xp1"].ToString(), this.ds.oLegalValue.Rows[0]["xp4"].ToString(), this.ds.oLegalValue.Rows[0]["xp5"].ToString()).ToString()).ToString())
                        && (xRT2 == this.SelectKod.Rt12(this.SelectKod.KodRt2(this.ds.oLegalValue.Rows[0]["xST1"].ToString(), this.ds.oLegalValue.Rows[0]["xST3"].ToString(), this.ds.oLegalValue.Rows[0]["xST2"].ToString()).ToString()).ToString())
                        && (xRT3 == this.SelectKod.Rt3(this.SelectKod.KodRt3(this.SelectKod.KodRt1(this.ds.oLegalValue.Rows[0]["xg1"].ToString(), this.ds.oLegalValue.Rows[0]["xg3"].ToString(), this.ds.oLegalValue.Rows[0]["xg2"].ToString(), this.ds.oLegalValue.Rows[0]["xg5"].ToString(), this.ds.oLegalValue.Rows[0]["xg4"].ToString(), this.ds.oLegalValue.Rows[0]["xp2"].ToString(), this.ds.oLegalValue.Rows[0]["xp3"].ToString(), this.ds.oLegalValue.Rows[0]["xp1"].ToString(), this.ds.oLegalValue.Rows[0]["xp4"].ToString(), this.ds.oLegalValue.Rows[0]["xp5"].ToString()).ToString(), this.SelectKod.KodRt2(this.ds.oLegalValue.Rows[0]["xST1"].ToString(), this.ds.oLegalValue.Rows[0]["xST3"].ToString(), this.ds.oLegalValue.Rows[0]["xST2"].ToString()).ToString()).ToString()).ToString()))
                    {
                       
                        // The success branch saves in three Updates, each preceded by EndEdit:
                        // first the codes and expiry date, then xSaghRec, xSD and xED from
                        // SelectKod, then xESD, xRDM, xT and the hash.
                        this.ds.oLegalValue.Rows[0]["xST1"] = xST1;
                        this.ds.oLegalValue.Rows[0]["xST2"] = xST2;
                        this.ds.oLegalValue.Rows[0]["xST3"] = xST3;
                        this.ds.oLegalValue.Rows[0]["xRT1"] = xRT1;
                        this.ds.oLegalValue.Rows[0]["xRT2"] = xRT2;
                        this.ds.oLegalValue.Rows[0]["xRT3"] = xRT3;
                        this.ds.oLegalValue.Rows[0]["xExpD"] = xExpD;
                        bindingSourceoLegalValue.EndEdit();
                        this.oLegalValueTableAdapter.Update(this.ds.oLegalValue);
                        this.ds.oLegalValue.Rows[0]["xSaghRec"] = this.SelectKod.UP(this.ds.oLegalValue.Rows[0]["xST2"].ToString(), this.ds.oLegalValue.Rows[0]["xExpR"].ToString(), this.SelectKod.xDate().ToString());
                        this.ds.oLegalValue.Rows[0]["xSD"] = this.SelectKod.USD();
                        this.ds.oLegalValue.Rows[0]["xED"] = this.SelectKod.UED();
                        bindingSourceoLegalValue.EndEdit();
                        this.oLegalValueTableAdapter.Update(this.ds.oLegalValue);
                        this.ds.oLegalValue.Rows[0]["xESD"] = this.SelectKod.ESD();
                        this.ds.oLegalValue.Rows[0]["xRDM"] = this.SelectKod.RDM();
                        this.ds.oLegalValue.Rows[0]["xT"] = 1;
                        // xChRCHash holds COUNTx passed through ClassApp.Encrypt, with the row's
                        // xk1 value as the second argument.
                        this.ds.oLegalValue.Rows[0]["xChRCHash"] = ClassApp.Encrypt(this.SelectKod.COUNTx().ToString(), this.ds.oLegalValue.Rows[0]["xk1"].ToString());
                        bindingSourceoLegalValue.EndEdit();
                        this.oLegalValueTableAdapter.Update(this.ds.oLegalValue);
                        tbLog.AppendText(" تمديد با موفقيت انجام شد");
                        // This fourth step fills the bar to its Maximum of 4.
                        progressBar1.PerformStep();
                    }
                    else
                    {
                        // On a mismatch nothing from the success branch is saved, so xT stays 0 as
                        // written earlier.
                        tbLog.AppendText("رمز تمديد اشتباه است");
                        return;
                    }
                }
                catch (Exception ex)
                {
                    // Failures from GetSerial, parsing or the saves in this block are shown and
                    // end the run.
                    MessageBox.Show(ex.Message.ToString());
                    tbLog.AppendText(" رمز تمديد دريافت نشد");
                    return;
                }
            }
            catch (Exception ex)
            {
                // Covers the date request and the first saves; the user is told to check the
                // internet connection, then the raw message is shown.
                MessageBox.Show(".اتصال از طريق سايت با مشکل مواجه شد لطفا اتصال اينترنت خود را چک نماييد و مجدد تلاش فرماييد");
                MessageBox.Show(ex.Message.ToString());
            }
        }

        /// <summary>
        /// components owns bindingSourceoLegalValue, so disposing the form releases it too.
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
        /// Binds txtk1, txtk2 and txtk3 to columns xk1, xk2 and xk3 of oLegalValue, limits txtk2
        /// and txtk3 to 4 characters, sets a fixed-size right-to-left window, and wires the Load
        /// and Click handlers. ClearBeforeFill makes each Fill replace the table's rows instead of
        /// appending.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmAutomaticTamdid));
            this.groupBox1 = new GroupBox();
            this.txtk1 = new TextBox();
            this.pelledorLabel2 = new Label();
            this.pelledorLabel3 = new Label();
            this.txtk2 = new TextBox();
            this.txtk3 = new TextBox();
            this.pelledorLabel4 = new Label();
            this.txtDate = new TextBox();
            this.pelledorLabel7 = new Label();
            this.btn_tamdidNext = new Button();
            this.progressBar1 = new ProgressBar();
            this.tbLog = new TextBox();
            this.bindingSourceoLegalValue = new BindingSource(this.components);
            this.ds = new ds();
            this.oLegalValueTableAdapter = new dsTableAdapters.oLegalValueTableAdapter();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSourceoLegalValue)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ds)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.groupBox1.Controls.Add(this.txtk1);
            this.groupBox1.Controls.Add(this.pelledorLabel2);
            this.groupBox1.Controls.Add(this.pelledorLabel3);
            this.groupBox1.Controls.Add(this.txtk2);
            this.groupBox1.Controls.Add(this.txtk3);
            this.groupBox1.Controls.Add(this.pelledorLabel4);
            this.groupBox1.Controls.Add(this.txtDate);
            this.groupBox1.Controls.Add(this.pelledorLabel7);
            this.groupBox1.Location = new System.Drawing.Point(10, 12);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(518, 83);
            this.groupBox1.TabIndex = 27;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "اطلاعات سيستم";
            // 
            // txtk1
            // 
            this.txtk1.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.txtk1.DataBindings.Add(new Binding("Text", this.bindingSourceoLegalValue, "xk1", true));
            this.txtk1.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtk1.Location = new System.Drawing.Point(273, 19);
            this.txtk1.Name = "txtk1";
            this.txtk1.ReadOnly = true;
            this.txtk1.Size = new System.Drawing.Size(121, 24);
            this.txtk1.TabIndex = 4;
            this.txtk1.TabStop = false;
            this.txtk1.TextAlign = HorizontalAlignment.Center;
            // 
            // pelledorLabel2
            // 
            this.pelledorLabel2.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.pelledorLabel2.AutoSize = true;
            this.pelledorLabel2.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(178)));
            this.pelledorLabel2.Location = new System.Drawing.Point(436, 22);
            this.pelledorLabel2.Name = "pelledorLabel2";
            this.pelledorLabel2.Size = new System.Drawing.Size(69, 14);
            this.pelledorLabel2.TabIndex = 1;
            this.pelledorLabel2.Text = "کد سيستم:";
            // 
            // pelledorLabel3
            // 
            this.pelledorLabel3.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.pelledorLabel3.AutoSize = true;
            this.pelledorLabel3.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(178)));
            this.pelledorLabel3.Location = new System.Drawing.Point(451, 52);
            this.pelledorLabel3.Name = "pelledorLabel3";
            this.pelledorLabel3.Size = new System.Drawing.Size(53, 14);
            this.pelledorLabel3.TabIndex = 2;
            this.pelledorLabel3.Text = "کد مالي:";
            // 
            // txtk2
            // 
            this.txtk2.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.txtk2.DataBindings.Add(new Binding("Text", this.bindingSourceoLegalValue, "xk2", true));
            this.txtk2.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtk2.Location = new System.Drawing.Point(273, 49);
            this.txtk2.MaxLength = 4;
            this.txtk2.Name = "txtk2";
            this.txtk2.Size = new System.Drawing.Size(121, 24);
            this.txtk2.TabIndex = 0;
            this.txtk2.TextAlign = HorizontalAlignment.Center;
            // 
            // txtk3
            // 
            this.txtk3.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.txtk3.DataBindings.Add(new Binding("Text", this.bindingSourceoLegalValue, "xk3", true));
            this.txtk3.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtk3.Location = new System.Drawing.Point(6, 19);
            this.txtk3.MaxLength = 4;
            this.txtk3.Name = "txtk3";
            this.txtk3.ReadOnly = true;
            this.txtk3.Size = new System.Drawing.Size(153, 24);
            this.txtk3.TabIndex = 1;
            this.txtk3.TextAlign = HorizontalAlignment.Center;
            // 
            // pelledorLabel4
            // 
            this.pelledorLabel4.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.pelledorLabel4.AutoSize = true;
            this.pelledorLabel4.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(178)));
            this.pelledorLabel4.Location = new System.Drawing.Point(189, 22);
            this.pelledorLabel4.Name = "pelledorLabel4";
            this.pelledorLabel4.Size = new System.Drawing.Size(65, 14);
            this.pelledorLabel4.TabIndex = 3;
            this.pelledorLabel4.Text = "کد رهگيري:";
            // 
            // txtDate
            // 
            this.txtDate.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.txtDate.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDate.Location = new System.Drawing.Point(6, 49);
            this.txtDate.Name = "txtDate";
            this.txtDate.ReadOnly = true;
            this.txtDate.Size = new System.Drawing.Size(153, 24);
            this.txtDate.TabIndex = 10;
            this.txtDate.TabStop = false;
            this.txtDate.TextAlign = HorizontalAlignment.Center;
            // 
            // pelledorLabel7
            // 
            this.pelledorLabel7.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.pelledorLabel7.AutoSize = true;
            this.pelledorLabel7.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(178)));
            this.pelledorLabel7.Location = new System.Drawing.Point(194, 52);
            this.pelledorLabel7.Name = "pelledorLabel7";
            this.pelledorLabel7.Size = new System.Drawing.Size(60, 14);
            this.pelledorLabel7.TabIndex = 7;
            this.pelledorLabel7.Text = "تاريخ امروز:";
            // 
            // btn_tamdidNext
            // 
            this.btn_tamdidNext.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.btn_tamdidNext.Font = new System.Drawing.Font("Tahoma", 8.5F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(178)));
            this.btn_tamdidNext.Location = new System.Drawing.Point(10, 101);
            this.btn_tamdidNext.Name = "btn_tamdidNext";
            this.btn_tamdidNext.Size = new System.Drawing.Size(518, 28);
            this.btn_tamdidNext.TabIndex = 30;
            this.btn_tamdidNext.Text = "آغاز عمليات تمديد";
            this.btn_tamdidNext.UseVisualStyleBackColor = true;
            this.btn_tamdidNext.Click += new EventHandler(this.btn_tamdidNext_Click);
            // 
            // progressBar1
            // 
            this.progressBar1.Location = new System.Drawing.Point(10, 135);
            this.progressBar1.Maximum = 4;
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(518, 23);
            this.progressBar1.Step = 1;
            this.progressBar1.TabIndex = 31;
            // 
            // tbLog
            // 
            this.tbLog.BorderStyle = BorderStyle.FixedSingle;
            this.tbLog.Location = new System.Drawing.Point(10, 164);
            this.tbLog.Multiline = true;
            this.tbLog.Name = "tbLog";
            this.tbLog.ReadOnly = true;
            this.tbLog.ScrollBars = ScrollBars.Vertical;
            this.tbLog.Size = new System.Drawing.Size(518, 87);
            this.tbLog.TabIndex = 32;
            this.tbLog.Text = "عمليات آغاز نشده است";
            // 
            // bindingSourceoLegalValue
            // 
            this.bindingSourceoLegalValue.DataMember = "oLegalValue";
            this.bindingSourceoLegalValue.DataSource = this.ds;
            // 
            // ds
            // 
            this.ds.DataSetName = "ds";
            this.ds.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema;
            // 
            // oLegalValueTableAdapter
            // 
            this.oLegalValueTableAdapter.ClearBeforeFill = true;
            // 
            // frmAutomaticTamdid
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(540, 263);
            this.Controls.Add(this.tbLog);
            this.Controls.Add(this.progressBar1);
            this.Controls.Add(this.btn_tamdidNext);
            this.Controls.Add(this.groupBox1);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(178)));
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmAutomaticTamdid";
            this.RightToLeft = RightToLeft.Yes;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "تمديد خودکار";
            this.Load += new EventHandler(this.frmAutomaticTamdid_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSourceoLegalValue)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ds)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}

/*
 * Lets the user edit the connection string named by oLegalValueTableAdapter.ConnectionName. The
 * text box starts with the value in the executable's configuration file, and Save writes the
 * edited text back with ConfigurationSaveMode.Modified and closes the dialog.
 */
using System.Configuration;
using System.Windows.Forms;
using WebApplication1TowzinTonage.dsTableAdapters;

namespace SetConfigFile
{
    // The connection dialog: shows the program's database connection string and saves a changed
    // one back to the program's .config file, which the next start reads.
    public class frmSetConfigFile : Form
    {
        readonly Configuration config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
        readonly TextBox txtConnectionString = new TextBox { Dock = DockStyle.Top };
        readonly Button btnSave = new Button { Text = "ذخيره", Dock = DockStyle.Bottom };

        public frmSetConfigFile()
        {
            Text = "اتصال به پايگاه داده";
            RightToLeft = RightToLeft.Yes;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new System.Drawing.Size(520, 56);
            txtConnectionString.RightToLeft = RightToLeft.No;
            // The collection gives null for a name it does not hold, so a .config without this
            // entry makes the dialog throw NullReferenceException here.
            txtConnectionString.Text = config.ConnectionStrings.ConnectionStrings[oLegalValueTableAdapter.ConnectionName].ConnectionString;
            btnSave.Click += (sender, e) =>
            {
                config.ConnectionStrings.ConnectionStrings[oLegalValueTableAdapter.ConnectionName].ConnectionString = txtConnectionString.Text;
                config.Save(ConfigurationSaveMode.Modified);
                Close();
            };
            Controls.Add(txtConnectionString);
            Controls.Add(btnSave);
            // Pressing Enter in the text box saves, as a click would.
            AcceptButton = btnSave;
        }
    }
}

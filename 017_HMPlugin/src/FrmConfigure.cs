using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace HM_Plugin
{
    // Settings of the SMTP check: interval, switches, the server, sender and receiver of the test
    // mail and the optional SMTP login. Save writes them to the registry through WriteValues.
    public class FrmConfigure : Form
    {
        internal TextBox CheckTime = new TextBox();
        internal TextBox txtSmtpServer = new TextBox();
        internal TextBox txtEmailFrom = new TextBox();
        internal TextBox txtEmailTo = new TextBox();
        internal TextBox txtUsername = new TextBox();
        internal TextBox txtPassword = new TextBox { PasswordChar = '*' };
        internal CheckBox chkAuthenticated = new CheckBox { Text = "SMTP server requires authentication" };
        internal CheckBox CheckBox1 = new CheckBox { Text = "Check enabled" };
        internal CheckBox CheckBox2 = new CheckBox { Text = "Logging enabled" };
        internal CheckBox CheckBox3 = new CheckBox { Text = "Notify enabled" };
        internal CheckBox chkSMSNotify = new CheckBox { Text = "SMS notify enabled" };
        internal Button btnSave = new Button { Text = "Save" };

        public FrmConfigure()
        {
            Text = "Check SMTP Configuration";
            ClientSize = new Size(340, 370);
            int Top = 12;
            foreach (var Row in new[] { Tuple.Create("Check every (seconds):", CheckTime), Tuple.Create("SMTP server:", txtSmtpServer), Tuple.Create("E-mail from:", txtEmailFrom), Tuple.Create("E-mail to:", txtEmailTo), Tuple.Create("User name:", txtUsername), Tuple.Create("Password:", txtPassword) })
            {
                Controls.Add(new Label { Text = Row.Item1, Location = new Point(12, Top + 3), Width = 140 });
                Row.Item2.SetBounds(160, Top, 165, 20);
                Controls.Add(Row.Item2);
                Top += 28;
            }
            foreach (CheckBox Box in new[] { chkAuthenticated, CheckBox1, CheckBox2, CheckBox3, chkSMSNotify })
            {
                Box.SetBounds(12, Top, 310, 22);
                Controls.Add(Box);
                Top += 24;
            }
            btnSave.Location = new Point(250, Top + 8);
            Controls.Add(btnSave);
            Load += FrmConfigure_Load;
            btnSave.Click += btnSave_Click;
        }

        private void FrmConfigure_Load(object sender, EventArgs e)
        {
            try
            {
                Module1.ReadValues();
                CheckTime.Text = Conversions.ToString(Module1.CheckSeconds);
                txtSmtpServer.Text = Module1.SmtpServer;
                txtEmailFrom.Text = Module1.EmailFrom;
                txtEmailTo.Text = Module1.EmailTo;
                chkAuthenticated.Checked = Module1.SMTPAuthenticated;
                txtUsername.Text = Module1.SMTPAuthUsername;
                txtPassword.Text = Module1.SMTPAuthPassword;
                CheckBox1.Checked = Module1.CheckEnabled;
                CheckBox2.Checked = Module1.LoggingEnabled;
                CheckBox3.Checked = Module1.NotifyEnabled;
                chkSMSNotify.Checked = Module1.SMSNotifyEnable;
            }
            catch (Exception ex)
            {
                Module1.Log(ex.ToString());
            }
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            if (!Information.IsNumeric(CheckTime.Text) || Conversions.ToDouble(CheckTime.Text) < 60)
            {
                Interaction.MsgBox("The value is incorrect, minimum time is 60 seconds", MsgBoxStyle.Exclamation, "Pelvenia Interface");
                return;
            }
            Module1.CheckSeconds = Conversions.ToInteger(CheckTime.Text);
            Module1.SmtpServer = txtSmtpServer.Text.Trim();
            Module1.EmailFrom = txtEmailFrom.Text.Trim();
            Module1.EmailTo = txtEmailTo.Text.Trim();
            Module1.SMTPAuthenticated = chkAuthenticated.Checked;
            Module1.SMTPAuthUsername = txtUsername.Text;
            Module1.SMTPAuthPassword = txtPassword.Text;
            Module1.CheckEnabled = CheckBox1.Checked;
            Module1.LoggingEnabled = CheckBox2.Checked;
            Module1.NotifyEnabled = CheckBox3.Checked;
            Module1.SMSNotifyEnable = chkSMSNotify.Checked;
            Module1.WriteValues();
            Close();
        }
    }
}

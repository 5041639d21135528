/*
 * Main window. On construction it picks the interface language, asking through FrmTaal while the
 * Language setting is empty, loads that language's text table and sets its captions from it. Its
 * button opens FrmLicense modally, passing values read from the current user's key
 * Software\CalsaRia. The public methods here are called back from that dialog: they write registry
 * values or settings and confirm each change with a message box whose text comes from the table by
 * number. A startup-license change can set a flag that closes the window once the dialog has
 * returned.
 */
using System;
using System.Drawing;
using System.IO;
using System.Net;
using System.Windows.Forms;
using Microsoft.Win32;

namespace CalsaRia
{
    /// <summary>
    /// Main window: shows the title and opens FrmLicense, which writes every change back through
    /// the methods here. The settings last in the current user's registry, the language in the
    /// Language setting.
    /// </summary>
    public class FrmIM : Form
    {
        private const string SettingsKey = "Software\\CalsaRia";
        private Label lbl_title;
        private Button btn_license;
        /// <summary>
        /// Text table of the chosen language, where GetID(n) gives text n. It is set in the
        /// constructor before any other method uses it.
        /// </summary>
        private IMLanguages MyObjectTEXT = null;
        /// <summary>
        /// Holds the open FrmLicense only while its dialog runs and is null otherwise, so
        /// WriteTypeAsStartup knows what to close.
        /// </summary>
        private FrmLicense mLicenseForm = null;
        /// <summary>
        /// Set by WriteTypeAsStartup and checked in btn_license_Click after ShowDialog returns.
        /// </summary>
        private bool mCloseProgram = false;

        public FrmIM()
        {
            InitializeComponent();
            // While no language was ever chosen, FrmTaal asks for one; empty means the first.
            if (Properties.Settings.Default.Language == "")
            {
                ChooseLanguage();
            }
            string s = Properties.Settings.Default.Language;
            // The setting holds the IM_Languages number as text, so "3" gives French. It can still
            // be empty here only when nothing was picked in FrmTaal, and then Dutch is used.
            MyObjectTEXT = OpenLanguage(s == "" ? IM_Languages.Dutch : (IM_Languages)Convert.ToInt32(s));
            this.Text = MyObjectTEXT.GetID(1);
            lbl_title.Text = MyObjectTEXT.GetID(1);
            btn_license.Text = MyObjectTEXT.GetID(5);
        }

        private void InitializeComponent()
        {
            this.lbl_title = new Label();
            this.btn_license = new Button();
            this.SuspendLayout();
            this.lbl_title.AutoSize = true;
            this.lbl_title.Font = new Font("Segoe UI", 12F, FontStyle.Bold);
            this.lbl_title.Location = new Point(12, 15);
            this.lbl_title.Name = "lbl_title";
            this.btn_license.Location = new Point(12, 60);
            this.btn_license.Name = "btn_license";
            this.btn_license.Size = new Size(150, 26);
            this.btn_license.Click += new EventHandler(this.btn_license_Click);
            this.ClientSize = new Size(360, 100);
            this.Controls.Add(this.lbl_title);
            this.Controls.Add(this.btn_license);
            this.Name = "FrmIM";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// The language's table, written first where its file is not yet in the program folder.
        /// </summary>
        private static IMLanguages OpenLanguage(IM_Languages language)
        {
            // The file name is the lowercase enum name, so German gives german.xml in the program
            // folder.
            string name = language.ToString().ToLowerInvariant();
            IMLanguages table = new IMLanguages(language);
            if (!File.Exists(Path.Combine(Application.StartupPath, name + ".xml")))
            {
                table.CreateNewLanguageFile(name);
            }
            return table;
        }

        private void ChooseLanguage()
        {
            // No language is chosen yet, so the four language names come from the Dutch table, ids
            // 1000 to 1003.
            IMLanguages names = OpenLanguage(IM_Languages.Dutch);
            using (FrmTaal taal = new FrmTaal())
            {
                // Entry i stands for IM_Languages number i + 1.
                for (int i = 0; i < 4; i++)
                {
                    taal.combotaal.Items.Add(names.GetID(1000 + i));
                }
                taal.ShowDialog();
                // SelectedIndex is -1 when nothing was chosen. The setting then stays empty and
                // the constructor falls back to Dutch.
                if (taal.combotaal.SelectedIndex >= 0)
                {
                    // Index 2 is stored as "3", which is French.
                    Properties.Settings.Default.Language = (taal.combotaal.SelectedIndex + 1).ToString();
                    Properties.Settings.Default.Save();
                }
            }
        }

        private static RegistryKey OpenSettings()
        {
            // CreateSubKey opens the key or creates it, so reads never meet a missing key. Each
            // caller disposes the key it gets.
            return Registry.CurrentUser.CreateSubKey(SettingsKey);
        }

        private static int ReadSetting(string name, int defaultValue)
        {
            using (RegistryKey key = OpenSettings())
            {
                // A missing value yields defaultValue. Convert.ToInt32 turns the stored DWORD back
                // into an int.
                return Convert.ToInt32(key.GetValue(name, defaultValue));
            }
        }

        private static void WriteSetting(string name, object value)
        {
            using (RegistryKey key = OpenSettings())
            {
                key.SetValue(name, value);
            }
        }

        private void Inform(int textID)
        {
            MessageBox.Show(MyObjectTEXT.GetID(textID), MyObjectTEXT.GetID(1), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        private void btn_license_Click(object sender, EventArgs e)
        {
            string password;
            using (RegistryKey key = OpenSettings())
            {
                // A missing password reaches FrmLicense as an empty string.
                password = (string)key.GetValue("AdminPassword", "");
            }
            // Type 1, the free license, is always held; types 2-4 only through a license the
            // license server accepted, and none is held here.
            using (FrmLicense license = new FrmLicense(true, false, false, false, ReadSetting("StartupLicense", 1), this, password,
                ReadSetting("AutoNotification", 0) == 1, ReadSetting("ErrorLog", 0) == 1, MyObjectTEXT))
            {
                // Kept while the dialog runs so that WriteTypeAsStartup, called from inside it,
                // can close it.
                mLicenseForm = license;
                license.ShowDialog(this);
                mLicenseForm = null;
            }
            // Closed once the dialog is, so Application.Run ends on every platform.
            if (mCloseProgram)
            {
                Close();
            }
        }

        public bool GetWebChatFromRegistry()
        {
            // A stored 1 means disabled. A missing value counts as 0, which is not disabled.
            return ReadSetting("WebChatDisabled", 0) == 1;
        }

        public void SaveSettings(bool bAutoNot, bool bErrorLog, bool bWebChatDisabled)
        {
            // Each flag is stored as 1 or 0, which btn_license_Click reads back with a default of
            // 0.
            WriteSetting("AutoNotification", bAutoNot ? 1 : 0);
            WriteSetting("ErrorLog", bErrorLog ? 1 : 0);
            WriteSetting("WebChatDisabled", bWebChatDisabled ? 1 : 0);
            Inform(47);
        }

        public void WriteLanguage(int NewTaal)
        {
            // Only saved for the next start. The captions of this window stay as they are.
            Properties.Settings.Default.Language = NewTaal.ToString();
            Properties.Settings.Default.Save();
            Inform(98);
        }

        /// <summary>
        /// Stores the type number of a license item ("TYPE n : ...") as the startup license; with
        /// bCloseProgram the program then closes, as text 51 tells the user.
        /// </summary>
        public void WriteTypeAsStartup(string LicenseItem, bool bCloseProgram)
        {
            // "TYPE 1 : Free License - No Encryption protection" splits into "TYPE", "1", and so
            // on, which gives type 1. An empty item splits into one empty word and is refused with
            // text 52.
            string[] words = LicenseItem.Split(' ');
            int type;
            if (words.Length < 2 || words[0] != "TYPE" || !int.TryParse(words[1], out type))
            {
                MessageBox.Show(MyObjectTEXT.GetID(52), MyObjectTEXT.GetID(1), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Read back by btn_license_Click as the StartupLicense passed to FrmLicense, with 1 as
            // the default.
            WriteSetting("StartupLicense", type);
            Inform(51);
            if (bCloseProgram)
            {
                // Set before the dialog is closed, so that btn_license_Click sees it as soon as
                // ShowDialog returns.
                mCloseProgram = true;
                if (mLicenseForm != null)
                {
                    mLicenseForm.Close();
                }
            }
        }

        public void SetPasswordForSettings(string NewPassword)
        {
            WriteSetting("AdminPassword", NewPassword);
            Inform(50);
        }

        public void SetPasswordForClean()
        {
            using (RegistryKey key = OpenSettings())
            {
                // Passing false means no exception is thrown when the value is already absent.
                key.DeleteValue("AdminPassword", false);
            }
        }

        /// <summary>
        /// Asks for a license code and sends it to the license server, then shows its answer;
        /// text 56 when the code is not found or the server can't be reached. bAtStartup is false
        /// when FrmLicense asks.
        /// </summary>
        public void InputCheckLicenseOnline(bool bAtStartup)
        {
            string code = AskLicenseCode();
            // Null means the dialog was cancelled, and nothing is shown.
            if (code == null)
            {
                return;
            }
            // AskLicenseCode trims the input, so a code made only of spaces arrives here empty and
            // triggers warning 64 without any request.
            if (code == "")
            {
                MessageBox.Show(MyObjectTEXT.GetID(64), MyObjectTEXT.GetID(1), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            string answer;
            try
            {
                using (WebClient web = new WebClient())
                {
                    // The code is escaped into the query string of the LicenseServer address, and
                    // the whole response body becomes the message text.
                    answer = web.DownloadString(Properties.Settings.Default.LicenseServer + "?code=" + Uri.EscapeDataString(code));
                }
            }
            catch (WebException)
            {
                // WebClient throws WebException both when the server can't be reached and on an
                // HTTP error status. Both cases show text 56.
                answer = MyObjectTEXT.GetID(56);
            }
            MessageBox.Show(answer, MyObjectTEXT.GetID(1), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// The code the user enters, or null when the dialog is cancelled.
        /// </summary>
        private string AskLicenseCode()
        {
            using (Form ask = new Form())
            {
                Label label = new Label { Text = MyObjectTEXT.GetID(54), Location = new Point(12, 15), AutoSize = true };
                // Tests look this box up by the name txt_code.
                TextBox code = new TextBox { Name = "txt_code", Location = new Point(120, 12), Width = 220 };
                Button ok = new Button { Text = MyObjectTEXT.GetID(65), DialogResult = DialogResult.OK, Location = new Point(184, 44) };
                Button cancel = new Button { Text = MyObjectTEXT.GetID(66), DialogResult = DialogResult.Cancel, Location = new Point(265, 44) };
                ask.Text = MyObjectTEXT.GetID(53);
                ask.ClientSize = new Size(352, 80);
                ask.FormBorderStyle = FormBorderStyle.FixedDialog;
                ask.StartPosition = FormStartPosition.CenterParent;
                ask.MaximizeBox = false;
                ask.MinimizeBox = false;
                ask.Controls.AddRange(new Control[] { label, code, ok, cancel });
                // Enter triggers OK and Esc triggers Cancel.
                ask.AcceptButton = ok;
                ask.CancelButton = cancel;
                // Any result other than OK, closing the window included, yields null.
                return ask.ShowDialog(this) == DialogResult.OK ? code.Text.Trim() : null;
            }
        }
    }
}

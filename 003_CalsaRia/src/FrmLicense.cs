/*
 * Dialog that shows license, administrator password, settings and language choices, and hands each
 * confirmed action to the owning FrmIM instance, which does the actual storing. The constructor
 * builds the controls and replaces their captions with texts looked up by numeric id in
 * IMLanguages. It then loads the current state passed in by the caller, plus the language stored
 * in application settings. Button handlers read the controls and call FrmIM methods, two of them
 * only after a Yes/No confirmation. The buy and website buttons open the address kept in their
 * Tag, and closing the dialog writes nothing back.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace CalsaRia
{
    public class FrmLicense : Form
    {
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.PictureBox pictureBox2;
        private DevExpress.XtraEditors.SimpleButton CmdOK;
        private System.Windows.Forms.TabControl TAB_MASTER_CONTROL;
        private System.Windows.Forms.TabPage TAB_LICENSE;
        private System.Windows.Forms.TabPage TAB_ADMIN;
        private System.Windows.Forms.TabPage TAB_SETTINGS;
        private System.Windows.Forms.TabPage TAB_LANGUAGE;
        private System.Windows.Forms.PictureBox pictureBox3;
        private DevExpress.XtraEditors.LabelControl LBL_LICENSE;
        private System.Windows.Forms.ComboBox comboBox1;
        private DevExpress.XtraEditors.SimpleButton CmdSetAsDefault;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.SimpleButton CmdAddLicense;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private System.Windows.Forms.TextBox textBox1;
        private DevExpress.XtraEditors.SimpleButton simpleButton1;
        private System.Windows.Forms.CheckBox LBL_ALLOW_ERROR;
        private System.Windows.Forms.CheckBox LBL_ALLOW_AUTO;
        private DevExpress.XtraEditors.SimpleButton CmdSaveSettings;
        private DevExpress.XtraEditors.SimpleButton cmd_set_language;
        private DevExpress.XtraEditors.LabelControl lbltaal;
        private System.Windows.Forms.ComboBox combotaal;
        private System.Windows.Forms.CheckBox LBL_CHECK_FBWENCHAT_DISABLE;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private DevExpress.XtraEditors.SimpleButton CmdRemovePW;
        public DevExpress.XtraEditors.SimpleButton CmdSelnetra;
        public DevExpress.XtraEditors.SimpleButton CmdBuyLic;
        /// <summary>
        /// Owner form that receives every change made here; set once in the constructor and used by
        /// each handler that changes state.
        /// </summary>
        private FrmIM mMySourceToUse;

        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Maps numeric ids to captions and messages; it is dereferenced throughout the
        /// constructor, so a null argument throws there.
        /// </summary>
        private IMLanguages MyObjectTEXT = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-built layout of four tab pages under one TabControl; layout is suspended while
        /// controls are added and resumed at the end so positions are computed once. Most captions
        /// set here are overwritten by the constructor.
        /// </summary>
        private void InitializeComponent()
        {
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrmLicense));
            this.CmdOK = new DevExpress.XtraEditors.SimpleButton();
            this.TAB_MASTER_CONTROL = new System.Windows.Forms.TabControl();
            this.TAB_LICENSE = new System.Windows.Forms.TabPage();
            this.CmdSelnetra = new DevExpress.XtraEditors.SimpleButton();
            this.CmdBuyLic = new DevExpress.XtraEditors.SimpleButton();
            this.pictureBox3 = new System.Windows.Forms.PictureBox();
            this.LBL_LICENSE = new DevExpress.XtraEditors.LabelControl();
            this.comboBox1 = new System.Windows.Forms.ComboBox();
            this.CmdSetAsDefault = new DevExpress.XtraEditors.SimpleButton();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.CmdAddLicense = new DevExpress.XtraEditors.SimpleButton();
            this.TAB_ADMIN = new System.Windows.Forms.TabPage();
            this.CmdRemovePW = new DevExpress.XtraEditors.SimpleButton();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.simpleButton1 = new DevExpress.XtraEditors.SimpleButton();
            this.TAB_SETTINGS = new System.Windows.Forms.TabPage();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.LBL_CHECK_FBWENCHAT_DISABLE = new System.Windows.Forms.CheckBox();
            this.LBL_ALLOW_ERROR = new System.Windows.Forms.CheckBox();
            this.LBL_ALLOW_AUTO = new System.Windows.Forms.CheckBox();
            this.CmdSaveSettings = new DevExpress.XtraEditors.SimpleButton();
            this.TAB_LANGUAGE = new System.Windows.Forms.TabPage();
            this.cmd_set_language = new DevExpress.XtraEditors.SimpleButton();
            this.lbltaal = new DevExpress.XtraEditors.LabelControl();
            this.combotaal = new System.Windows.Forms.ComboBox();
            this.pictureBox2 = new System.Windows.Forms.PictureBox();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.TAB_MASTER_CONTROL.SuspendLayout();
            this.TAB_LICENSE.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).BeginInit();
            this.TAB_ADMIN.SuspendLayout();
            this.TAB_SETTINGS.SuspendLayout();
            this.TAB_LANGUAGE.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // CmdOK
            // 
            this.CmdOK.Location = new System.Drawing.Point(545, 288);
            this.CmdOK.LookAndFeel.SkinName = "Blue";
            this.CmdOK.LookAndFeel.UseDefaultLookAndFeel = false;
            this.CmdOK.Name = "CmdOK";
            this.CmdOK.Size = new System.Drawing.Size(103, 23);
            this.CmdOK.TabIndex = 15;
            this.CmdOK.Tag = "0";
            this.CmdOK.Text = "&Sluiten";
            this.CmdOK.Click += new System.EventHandler(this.CmdOK_Click);
            // 
            // TAB_MASTER_CONTROL
            // 
            this.TAB_MASTER_CONTROL.Controls.Add(this.TAB_LICENSE);
            this.TAB_MASTER_CONTROL.Controls.Add(this.TAB_ADMIN);
            this.TAB_MASTER_CONTROL.Controls.Add(this.TAB_SETTINGS);
            this.TAB_MASTER_CONTROL.Controls.Add(this.TAB_LANGUAGE);
            this.TAB_MASTER_CONTROL.Location = new System.Drawing.Point(12, 36);
            this.TAB_MASTER_CONTROL.Name = "TAB_MASTER_CONTROL";
            this.TAB_MASTER_CONTROL.SelectedIndex = 0;
            this.TAB_MASTER_CONTROL.Size = new System.Drawing.Size(653, 236);
            this.TAB_MASTER_CONTROL.TabIndex = 16;
            // 
            // TAB_LICENSE
            // 
            this.TAB_LICENSE.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.TAB_LICENSE.Controls.Add(this.CmdSelnetra);
            this.TAB_LICENSE.Controls.Add(this.CmdBuyLic);
            this.TAB_LICENSE.Controls.Add(this.pictureBox3);
            this.TAB_LICENSE.Controls.Add(this.LBL_LICENSE);
            this.TAB_LICENSE.Controls.Add(this.comboBox1);
            this.TAB_LICENSE.Controls.Add(this.CmdSetAsDefault);
            this.TAB_LICENSE.Controls.Add(this.labelControl2);
            this.TAB_LICENSE.Controls.Add(this.CmdAddLicense);
            this.TAB_LICENSE.Location = new System.Drawing.Point(4, 22);
            this.TAB_LICENSE.Name = "TAB_LICENSE";
            this.TAB_LICENSE.Padding = new System.Windows.Forms.Padding(3);
            this.TAB_LICENSE.Size = new System.Drawing.Size(645, 210);
            this.TAB_LICENSE.TabIndex = 0;
            this.TAB_LICENSE.Text = "Licentie";
            // 
            // CmdSelnetra
            // 
            this.CmdSelnetra.Appearance.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CmdSelnetra.Appearance.Options.UseFont = true;
            this.CmdSelnetra.Image = global::CalsaRia.Properties.Resources.web;
            this.CmdSelnetra.Location = new System.Drawing.Point(351, 96);
            this.CmdSelnetra.LookAndFeel.UseDefaultLookAndFeel = false;
            this.CmdSelnetra.Name = "CmdSelnetra";
            this.CmdSelnetra.Size = new System.Drawing.Size(184, 27);
            superToolTip1.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem1.Appearance.Image = global::CalsaRia.Properties.Resources.safe;
            toolTipTitleItem1.Appearance.Options.UseImage = true;
            toolTipTitleItem1.Image = global::CalsaRia.Properties.Resources.safe;
            toolTipTitleItem1.Text = "Bezoek - Visit - besuchen - visiter";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = " Selnetra Software Website";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            this.CmdSelnetra.SuperTip = superToolTip1;
            this.CmdSelnetra.TabIndex = 34;
            this.CmdSelnetra.Tag = "http://www.vendor.example";
            this.CmdSelnetra.Text = "Website Selnetra Software";
            this.CmdSelnetra.Click += new System.EventHandler(this.CmdSelnetra_Click);
            // 
            // CmdBuyLic
            // 
            this.CmdBuyLic.Appearance.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CmdBuyLic.Appearance.Options.UseFont = true;
            this.CmdBuyLic.Image = global::CalsaRia.Properties.Resources.buy;
            this.CmdBuyLic.Location = new System.Drawing.Point(351, 63);
            this.CmdBuyLic.LookAndFeel.UseDefaultLookAndFeel = false;
            this.CmdBuyLic.Name = "CmdBuyLic";
            this.CmdBuyLic.Size = new System.Drawing.Size(184, 27);
            superToolTip2.AllowHtmlText = DevExpress.Utils.DefaultBoolean.True;
            toolTipTitleItem2.Appearance.Image = global::CalsaRia.Properties.Resources.safe;
            toolTipTitleItem2.Appearance.Options.UseImage = true;
            toolTipTitleItem2.Image = global::CalsaRia.Properties.Resources.safe;
            toolTipTitleItem2.Text = "License / Licentie / Lizenz";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Buy - Koop - Acheter \r\n\r\n<B> Selnetra Webshop</B>";
            superToolTip2.Items.Add(toolTipTitleItem2);
            superToolTip2.Items.Add(toolTipItem2);
            this.CmdBuyLic.SuperTip = superToolTip2;
            this.CmdBuyLic.TabIndex = 33;
            this.CmdBuyLic.Tag = "";
            this.CmdBuyLic.Text = "Ok";
            this.CmdBuyLic.Click += new System.EventHandler(this.CmdBuyLic_Click);
            // 
            // pictureBox3
            // 
            this.pictureBox3.Image = global::CalsaRia.Properties.Resources.licenses;
            this.pictureBox3.Location = new System.Drawing.Point(557, 119);
            this.pictureBox3.Name = "pictureBox3";
            this.pictureBox3.Size = new System.Drawing.Size(64, 64);
            this.pictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBox3.TabIndex = 11;
            this.pictureBox3.TabStop = false;
            // 
            // LBL_LICENSE
            // 
            this.LBL_LICENSE.Location = new System.Drawing.Point(75, 19);
            this.LBL_LICENSE.Name = "LBL_LICENSE";
            this.LBL_LICENSE.Size = new System.Drawing.Size(105, 13);
            this.LBL_LICENSE.TabIndex = 12;
            this.LBL_LICENSE.Text = "Te gebruiken licentie :";
            // 
            // comboBox1
            // 
            this.comboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox1.FormattingEnabled = true;
            this.comboBox1.Location = new System.Drawing.Point(203, 16);
            this.comboBox1.Name = "comboBox1";
            this.comboBox1.Size = new System.Drawing.Size(297, 21);
            this.comboBox1.TabIndex = 15;
            // 
            // CmdSetAsDefault
            // 
            this.CmdSetAsDefault.Image = global::CalsaRia.Properties.Resources.child_protected1;
            this.CmdSetAsDefault.Location = new System.Drawing.Point(510, 13);
            this.CmdSetAsDefault.Name = "CmdSetAsDefault";
            this.CmdSetAsDefault.Size = new System.Drawing.Size(111, 26);
            this.CmdSetAsDefault.TabIndex = 16;
            this.CmdSetAsDefault.Text = "&Bevestig";
            this.CmdSetAsDefault.Click += new System.EventHandler(this.CmdSetAsDefault_Click_1);
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(47, 70);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(133, 13);
            this.labelControl2.TabIndex = 14;
            this.labelControl2.Text = "Nieuwe licentie toevoegen :";
            // 
            // CmdAddLicense
            // 
            this.CmdAddLicense.Image = global::CalsaRia.Properties.Resources.addLic;
            this.CmdAddLicense.Location = new System.Drawing.Point(205, 63);
            this.CmdAddLicense.Name = "CmdAddLicense";
            this.CmdAddLicense.Size = new System.Drawing.Size(140, 26);
            this.CmdAddLicense.TabIndex = 13;
            this.CmdAddLicense.Text = "&Toevoegen";
            this.CmdAddLicense.Click += new System.EventHandler(this.CmdAddLicense_Click_1);
            // 
            // TAB_ADMIN
            // 
            this.TAB_ADMIN.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.TAB_ADMIN.Controls.Add(this.CmdRemovePW);
            this.TAB_ADMIN.Controls.Add(this.labelControl1);
            this.TAB_ADMIN.Controls.Add(this.textBox1);
            this.TAB_ADMIN.Controls.Add(this.simpleButton1);
            this.TAB_ADMIN.Location = new System.Drawing.Point(4, 22);
            this.TAB_ADMIN.Name = "TAB_ADMIN";
            this.TAB_ADMIN.Padding = new System.Windows.Forms.Padding(3);
            this.TAB_ADMIN.Size = new System.Drawing.Size(645, 210);
            this.TAB_ADMIN.TabIndex = 1;
            this.TAB_ADMIN.Text = "Beheerder";
            // 
            // CmdRemovePW
            // 
            this.CmdRemovePW.Image = global::CalsaRia.Properties.Resources.removepw;
            this.CmdRemovePW.Location = new System.Drawing.Point(281, 45);
            this.CmdRemovePW.Name = "CmdRemovePW";
            this.CmdRemovePW.Size = new System.Drawing.Size(170, 26);
            this.CmdRemovePW.TabIndex = 16;
            this.CmdRemovePW.Text = "&Verwijder wachtwoord";
            this.CmdRemovePW.Click += new System.EventHandler(this.CmdRemovePW_Click);
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(20, 20);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(124, 13);
            this.labelControl1.TabIndex = 13;
            this.labelControl1.Text = "Beheerderswachtwoord  :";
            // 
            // textBox1
            // 
            this.textBox1.Location = new System.Drawing.Point(164, 17);
            this.textBox1.MaxLength = 75;
            this.textBox1.Name = "textBox1";
            this.textBox1.PasswordChar = '*';
            this.textBox1.Size = new System.Drawing.Size(328, 20);
            this.textBox1.TabIndex = 15;
            this.textBox1.UseSystemPasswordChar = true;
            // 
            // simpleButton1
            // 
            this.simpleButton1.Image = global::CalsaRia.Properties.Resources.password;
            this.simpleButton1.Location = new System.Drawing.Point(164, 45);
            this.simpleButton1.Name = "simpleButton1";
            this.simpleButton1.Size = new System.Drawing.Size(111, 26);
            this.simpleButton1.TabIndex = 14;
            this.simpleButton1.Text = "&Opslaan";
            this.simpleButton1.Click += new System.EventHandler(this.simpleButton1_Click_1);
            // 
            // TAB_SETTINGS
            // 
            this.TAB_SETTINGS.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.TAB_SETTINGS.Controls.Add(this.labelControl3);
            this.TAB_SETTINGS.Controls.Add(this.LBL_CHECK_FBWENCHAT_DISABLE);
            this.TAB_SETTINGS.Controls.Add(this.LBL_ALLOW_ERROR);
            this.TAB_SETTINGS.Controls.Add(this.LBL_ALLOW_AUTO);
            this.TAB_SETTINGS.Controls.Add(this.CmdSaveSettings);
            this.TAB_SETTINGS.Location = new System.Drawing.Point(4, 22);
            this.TAB_SETTINGS.Name = "TAB_SETTINGS";
            this.TAB_SETTINGS.Padding = new System.Windows.Forms.Padding(3);
            this.TAB_SETTINGS.Size = new System.Drawing.Size(645, 210);
            this.TAB_SETTINGS.TabIndex = 2;
            this.TAB_SETTINGS.Text = "Instellingen";
            // 
            // labelControl3
            // 
            this.labelControl3.Appearance.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.labelControl3.Location = new System.Drawing.Point(44, 103);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Size = new System.Drawing.Size(43, 13);
            this.labelControl3.TabIndex = 17;
            this.labelControl3.Text = "(Reboot)";
            // 
            // LBL_CHECK_FBWENCHAT_DISABLE
            // 
            this.LBL_CHECK_FBWENCHAT_DISABLE.AutoSize = true;
            this.LBL_CHECK_FBWENCHAT_DISABLE.Location = new System.Drawing.Point(25, 86);
            this.LBL_CHECK_FBWENCHAT_DISABLE.Name = "LBL_CHECK_FBWENCHAT_DISABLE";
            this.LBL_CHECK_FBWENCHAT_DISABLE.Size = new System.Drawing.Size(443, 17);
            this.LBL_CHECK_FBWENCHAT_DISABLE.TabIndex = 16;
            this.LBL_CHECK_FBWENCHAT_DISABLE.Text = "Vergrendel chatten op www.facebook.com webpagina. (Via Mivinix SE FB Chat Disabler)";
            this.LBL_CHECK_FBWENCHAT_DISABLE.UseVisualStyleBackColor = true;
            // 
            // LBL_ALLOW_ERROR
            // 
            this.LBL_ALLOW_ERROR.AutoSize = true;
            this.LBL_ALLOW_ERROR.Location = new System.Drawing.Point(25, 53);
            this.LBL_ALLOW_ERROR.Name = "LBL_ALLOW_ERROR";
            this.LBL_ALLOW_ERROR.Size = new System.Drawing.Size(462, 17);
            this.LBL_ALLOW_ERROR.TabIndex = 0;
            this.LBL_ALLOW_ERROR.Text = "Toestaan om foutenlogboek te versutren naar Selnetra Software (Aanbevolen bij problemen)";
            this.LBL_ALLOW_ERROR.UseVisualStyleBackColor = true;
            // 
            // LBL_ALLOW_AUTO
            // 
            this.LBL_ALLOW_AUTO.AutoSize = true;
            this.LBL_ALLOW_AUTO.Location = new System.Drawing.Point(25, 21);
            this.LBL_ALLOW_AUTO.Name = "LBL_ALLOW_AUTO";
            this.LBL_ALLOW_AUTO.Size = new System.Drawing.Size(195, 17);
            this.LBL_ALLOW_AUTO.TabIndex = 0;
            this.LBL_ALLOW_AUTO.Text = "Online/Ofline notificatie weergeven.";
            this.LBL_ALLOW_AUTO.UseVisualStyleBackColor = true;
            this.LBL_ALLOW_AUTO.CheckedChanged += new System.EventHandler(this.LBL_ALLOW_AUTO_CheckedChanged);
            // 
            // CmdSaveSettings
            // 
            this.CmdSaveSettings.Image = global::CalsaRia.Properties.Resources.setting;
            this.CmdSaveSettings.Location = new System.Drawing.Point(25, 154);
            this.CmdSaveSettings.Name = "CmdSaveSettings";
            this.CmdSaveSettings.Size = new System.Drawing.Size(128, 26);
            this.CmdSaveSettings.TabIndex = 15;
            this.CmdSaveSettings.Text = "&Bewaar Instellingen";
            this.CmdSaveSettings.Click += new System.EventHandler(this.CmdSaveSettings_Click);
            // 
            // TAB_LANGUAGE
            // 
            this.TAB_LANGUAGE.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.TAB_LANGUAGE.Controls.Add(this.cmd_set_language);
            this.TAB_LANGUAGE.Controls.Add(this.lbltaal);
            this.TAB_LANGUAGE.Controls.Add(this.combotaal);
            this.TAB_LANGUAGE.Location = new System.Drawing.Point(4, 22);
            this.TAB_LANGUAGE.Name = "TAB_LANGUAGE";
            this.TAB_LANGUAGE.Size = new System.Drawing.Size(645, 210);
            this.TAB_LANGUAGE.TabIndex = 3;
            this.TAB_LANGUAGE.Text = "Talen";
            // 
            // cmd_set_language
            // 
            this.cmd_set_language.Image = global::CalsaRia.Properties.Resources.child_protected1;
            this.cmd_set_language.Location = new System.Drawing.Point(510, 13);
            this.cmd_set_language.Name = "cmd_set_language";
            this.cmd_set_language.Size = new System.Drawing.Size(111, 26);
            this.cmd_set_language.TabIndex = 18;
            this.cmd_set_language.Text = "&Bevestig";
            this.cmd_set_language.Click += new System.EventHandler(this.cmd_set_language_Click);
            // 
            // lbltaal
            // 
            this.lbltaal.Location = new System.Drawing.Point(75, 19);
            this.lbltaal.Name = "lbltaal";
            this.lbltaal.Size = new System.Drawing.Size(90, 13);
            this.lbltaal.TabIndex = 17;
            this.lbltaal.Text = "Te gebruiken taal :";
            // 
            // combotaal
            // 
            this.combotaal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.combotaal.FormattingEnabled = true;
            this.combotaal.Location = new System.Drawing.Point(203, 16);
            this.combotaal.Name = "combotaal";
            this.combotaal.Size = new System.Drawing.Size(297, 21);
            this.combotaal.TabIndex = 16;
            // 
            // pictureBox2
            // 
            this.pictureBox2.Image = global::CalsaRia.Properties.Resources.text;
            this.pictureBox2.Location = new System.Drawing.Point(12, 12);
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.Size = new System.Drawing.Size(224, 12);
            this.pictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBox2.TabIndex = 1;
            this.pictureBox2.TabStop = false;
            // 
            // pictureBox1
            // 
            this.pictureBox1.Dock = System.Windows.Forms.DockStyle.Top;
            this.pictureBox1.Image = global::CalsaRia.Properties.Resources.bottom;
            this.pictureBox1.Location = new System.Drawing.Point(0, 0);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(673, 30);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBox1.TabIndex = 0;
            this.pictureBox1.TabStop = false;
            // 
            // FrmLicense
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(673, 321);
            this.Controls.Add(this.TAB_MASTER_CONTROL);
            this.Controls.Add(this.CmdOK);
            this.Controls.Add(this.pictureBox2);
            this.Controls.Add(this.pictureBox1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FrmLicense";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "License";
            this.TAB_MASTER_CONTROL.ResumeLayout(false);
            this.TAB_LICENSE.ResumeLayout(false);
            this.TAB_LICENSE.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).EndInit();
            this.TAB_ADMIN.ResumeLayout(false);
            this.TAB_ADMIN.PerformLayout();
            this.TAB_SETTINGS.ResumeLayout(false);
            this.TAB_SETTINGS.PerformLayout();
            this.TAB_LANGUAGE.ResumeLayout(false);
            this.TAB_LANGUAGE.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        public FrmLicense(bool bLicType1, bool bLicType2, bool bLicType3, bool bLicType4, int DefaultLic, FrmIM MySource, string MyPass, bool bUseAutoNot, bool bUseErrorLog, IMLanguages OObjectTEXT)
        {
            // Controls must exist before captions and items can be set on them, so this runs
            // first.
            InitializeComponent();
            MyObjectTEXT = OObjectTEXT;

            mMySourceToUse = MySource;
            // The current password is shown masked so the admin tab can resave or clear it.
            textBox1.Text = MyPass;

            //translation
            TAB_ADMIN.Text = MyObjectTEXT.GetID(80);
            TAB_LANGUAGE.Text = MyObjectTEXT.GetID(81);
            TAB_LICENSE.Text = MyObjectTEXT.GetID(82);
            TAB_SETTINGS.Text = MyObjectTEXT.GetID(83);
            LBL_LICENSE.Text = MyObjectTEXT.GetID(84);
            labelControl2.Text = MyObjectTEXT.GetID(85);
            CmdSetAsDefault.Text = MyObjectTEXT.GetID(86);
            CmdAddLicense.Text = MyObjectTEXT.GetID(87);
            labelControl1.Text = MyObjectTEXT.GetID(88);
            simpleButton1.Text = MyObjectTEXT.GetID(89);
            LBL_ALLOW_AUTO.Text = MyObjectTEXT.GetID(90);
            LBL_ALLOW_ERROR.Text = MyObjectTEXT.GetID(91);
            LBL_CHECK_FBWENCHAT_DISABLE.Text = MyObjectTEXT.GetID(100);
            CmdSaveSettings.Text = MyObjectTEXT.GetID(92);

            this.Text = MyObjectTEXT.GetID(93);
            CmdOK.Text = MyObjectTEXT.GetID(94);

            lbltaal.Text = MyObjectTEXT.GetID(95);

            cmd_set_language.Text = MyObjectTEXT.GetID(96);
            CmdRemovePW.Text = MyObjectTEXT.GetID(107);
            //kopen
            string Vendor = "https://secure.avangate.com/order/product.php?PRODS=4597791,4597793&QTY=1,1";
            // The designer leaves this Tag empty; the order address is stored here for
            // CmdBuyLic_Click to open.
            CmdBuyLic.Text = MyObjectTEXT.GetID(121);
            CmdBuyLic.Tag = Vendor;

            string s = CalsaRia.Properties.Settings.Default.Language;

            // Items are added in id order 1000 to 1003, so list position n shows text id 1000+n,
            // and the stored language number is that position plus one.
            combotaal.Items.Clear();
            combotaal.Items.Add(MyObjectTEXT.GetID(1000));
            combotaal.Items.Add(MyObjectTEXT.GetID(1001));
            combotaal.Items.Add(MyObjectTEXT.GetID(1002));
            combotaal.Items.Add(MyObjectTEXT.GetID(1003));

            // An empty setting selects the first language; otherwise the stored one-based number
            // picks the id, so "3" gives index 2 and id 1002. A value that is not an integer makes
            // Convert.ToInt32 throw.
            if (s == "")
            {
                combotaal.Text = MyObjectTEXT.GetID(1000);
            }
            else
            {
                int mytaalnummer = Convert.ToInt32(s) - 1;
                combotaal.Text = MyObjectTEXT.GetID(1000 + mytaalnummer);
            }
            // Only enabled types are listed, so an item's position depends on which flags are set;
            // the default is chosen by taking the last item right after it is added. With types 1
            // and 3 enabled and DefaultLic 3, the list is [type 1, type 3] and index 1 is
            // selected. If DefaultLic names an unlisted type, nothing is selected.
            if (bLicType1)
            {
                //type1
                comboBox1.Items.Add("TYPE 1 : Free License - No Encryption protection");
                if (DefaultLic == 1)
                {
                    comboBox1.Text = comboBox1.Items[comboBox1.Items.Count - 1].ToString();
                }

            }
            if (bLicType2)
            {
                //type2
                comboBox1.Items.Add("TYPE 2 : Personal Encryption License");
                if (DefaultLic == 2)
                {
                    comboBox1.Text = comboBox1.Items[comboBox1.Items.Count - 1].ToString();
                }
            }

            if (bLicType3)
            {
                comboBox1.Items.Add("TYPE 3 : Personal Encryption eID -17 / KidsID - License");
                if (DefaultLic == 3)
                {
                    comboBox1.Text = comboBox1.Items[comboBox1.Items.Count - 1].ToString();
                }
            }

            if (bLicType4)
            {
                comboBox1.Items.Add("TYPE 4 : City Encryption eID -17 / KidsID - License");
                if (DefaultLic == 4)
                {
                    comboBox1.Text = comboBox1.Items[comboBox1.Items.Count - 1].ToString();
                }
            }

            // Checkboxes start unchecked, so only the true cases need setting.
            if (bUseAutoNot)
            {
                LBL_ALLOW_AUTO.CheckState = CheckState.Checked;
            }
            if (bUseErrorLog)
            {
                LBL_ALLOW_ERROR.CheckState = CheckState.Checked;
            }

            // This flag is read from the owner rather than taken as a constructor argument.
            if (mMySourceToUse.GetWebChatFromRegistry())
            {
                LBL_CHECK_FBWENCHAT_DISABLE.CheckState = CheckState.Checked;
            }
           
        }

        private void CmdSetAsDefault_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Only closes the form; checkbox and text changes not saved with their own buttons are not
        /// applied.
        /// </summary>
        private void CmdOK_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void simpleButton1_Click(object sender, EventArgs e)
        {
           

        }

        private void CmdAddLicense_Click_1(object sender, EventArgs e)
        {

            // Entering and checking the new license is left entirely to the owner.
            mMySourceToUse.InputCheckLicenseOnline(false);
        }

        private void CmdSetAsDefault_Click_1(object sender, EventArgs e)
        {
            // The displayed item text, not an index, is passed to the owner, so the item strings
            // built in the constructor are the values it receives.
            if (MessageBox.Show("'" + comboBox1.Text + "' " + MyObjectTEXT.GetID(77), MyObjectTEXT.GetID(1), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                mMySourceToUse.WriteTypeAsStartup(comboBox1.Text,true);
            }
        }

        private void simpleButton1_Click_1(object sender, EventArgs e)
        {
            // Requires at least six characters; a five-character entry shows the warning and
            // nothing is saved.
            if (textBox1.Text.Length > 5)
            {
                //apply now
                mMySourceToUse.SetPasswordForSettings(textBox1.Text);
            }
            else
            {
                //error
                MessageBox.Show(MyObjectTEXT.GetID(78), MyObjectTEXT.GetID(79), MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void LBL_ALLOW_AUTO_CheckedChanged(object sender, EventArgs e)
        {

        }

        private void CmdSaveSettings_Click(object sender, EventArgs e)
        {
            bool bAutoNot = false;
            bool bErrorLog = false;
            if (LBL_ALLOW_AUTO.Checked)
            {
                bAutoNot = true;
            }
            if (LBL_ALLOW_ERROR.Checked)
            {
                bErrorLog = true;
            }
            // The first two flags are copied out of their checkboxes; the third is passed straight
            // from its control.
            mMySourceToUse.SaveSettings(bAutoNot, bErrorLog, LBL_CHECK_FBWENCHAT_DISABLE.Checked);
        }

        private void cmd_set_language_Click(object sender, EventArgs e)
        {
            int NewTaal = combotaal.SelectedIndex;
            string NewTaalName = combotaal.Text;
            if (MessageBox.Show("'" + NewTaalName + "' " + MyObjectTEXT.GetID(97), MyObjectTEXT.GetID(1), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                // SelectedIndex is zero-based while the stored number is one-based, mirroring the
                // decoding in the constructor: the third entry, index 2, is written as 3.
                mMySourceToUse.WriteLanguage(NewTaal + 1);
               
            }
        }

        private void CmdRemovePW_Click(object sender, EventArgs e)
        {
            // The owner clears the password; textBox1 is left as it is.
            mMySourceToUse.SetPasswordForClean();
        }

        private void CmdBuyLic_Click(object sender, EventArgs e)
        {
           // Process.Start hands the address to the shell, which opens it with the default handler
           // for that scheme.
           System.Diagnostics.Process.Start(CmdBuyLic.Tag.ToString());
        }

        private void CmdSelnetra_Click(object sender, EventArgs e)
        {
            
            // Works like the buy button, but uses the address the designer put in this button's
            // Tag.
            System.Diagnostics.Process.Start(CmdSelnetra.Tag.ToString());
        }
    }
}

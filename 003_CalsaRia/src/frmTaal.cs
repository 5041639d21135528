/*
 * Shows a small fixed-size dialog with a pick-only language drop-down and an OK button. The form
 * never fills or reads the list itself.
 */
using System;
using System.Windows.Forms;

namespace CalsaRia
{
	public class FrmTaal : Form {

		public DevExpress.XtraEditors.LabelControl lbltaal;
		public ComboBox combotaal;
		public DevExpress.XtraEditors.SimpleButton cmd_set_language;
		private System.ComponentModel.IContainer components = null;

	public FrmTaal() {
		InitializeComponent();
		
    	}
			
		/// <summary>
		/// Closes without reading combotaal or setting a DialogResult.
		/// </summary>
		private void cmd_set_language_Click(object sender, EventArgs e) {	
			this.Close();
		}		

		protected override void Dispose(bool disposing) {
			if (disposing && components != null) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrmTaal));
			this.lbltaal = new DevExpress.XtraEditors.LabelControl();
			this.combotaal = new ComboBox();
			this.cmd_set_language = new DevExpress.XtraEditors.SimpleButton();
			this.SuspendLayout();
			// 
			// lbltaal
			// 
			this.lbltaal.Location = new System.Drawing.Point(12, 28);
			this.lbltaal.Name = "lbltaal";
			this.lbltaal.Size = new System.Drawing.Size(81, 13);
			this.lbltaal.TabIndex = 18;
			this.lbltaal.Text = "Taal, Language :";
			// 
			// combotaal
			// 
			this.combotaal.DropDownStyle = ComboBoxStyle.DropDownList;
			this.combotaal.FormattingEnabled = true;
			this.combotaal.Location = new System.Drawing.Point(108, 25);
			this.combotaal.Name = "combotaal";
			this.combotaal.Size = new System.Drawing.Size(297, 21);
			this.combotaal.TabIndex = 19;
			// 
			// cmd_set_language
			// 
			this.cmd_set_language.Image = CalsaRia.Properties.Resources.child_protected1;
			this.cmd_set_language.Location = new System.Drawing.Point(323, 62);
			this.cmd_set_language.Name = "cmd_set_language";
			this.cmd_set_language.Size = new System.Drawing.Size(82, 26);
			this.cmd_set_language.TabIndex = 20;
			this.cmd_set_language.Text = "&OK";
			this.cmd_set_language.Click += new EventHandler(this.cmd_set_language_Click);
			// 
			// FrmTaal
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(418, 101);
			this.Controls.Add(this.cmd_set_language);
			this.Controls.Add(this.combotaal);
			this.Controls.Add(this.lbltaal);
			this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FrmTaal";
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Language";
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}

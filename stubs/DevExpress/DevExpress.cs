// Stand-in for the DevExpress control suite, which no package registry here serves. It holds only
// the members that CalsaRia's FrmLicense and FrmTaal use, on the WinForms Label and Button: what
// the forms set through Appearance takes effect, and a SuperTip is shown as the control's tooltip.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace DevExpress.Utils
{
	public enum DefaultBoolean { True, False, Default }

	public class AppearanceOptions
	{
		public bool UseFont { get; set; }
		public bool UseForeColor { get; set; }
		public bool UseImage { get; set; }
	}

	/// <summary>
	/// Font, colour and image of a control or tooltip item; setting one also turns on its Use option.
	/// </summary>
	public class AppearanceObject
	{
		private Font font;
		private Color foreColor;
		private Image image;
		private readonly Action<AppearanceObject> changed;

		public AppearanceObject(Action<AppearanceObject> changed = null)
		{
			this.changed = changed ?? (a => { });
			Options = new AppearanceOptions();
		}

		public AppearanceOptions Options { get; private set; }
		public Font Font { get { return font; } set { font = value; Options.UseFont = true; changed(this); } }
		public Color ForeColor { get { return foreColor; } set { foreColor = value; Options.UseForeColor = true; changed(this); } }
		public Image Image { get { return image; } set { image = value; Options.UseImage = true; changed(this); } }
	}

	public class ToolTipItem
	{
		public ToolTipItem()
		{
			Appearance = new AppearanceObject();
		}

		public AppearanceObject Appearance { get; private set; }
		public string Text { get; set; }
		public Image Image { get; set; }
		public int LeftIndent { get; set; }
	}

	public class ToolTipTitleItem : ToolTipItem
	{
	}

	public class SuperToolTip
	{
		public SuperToolTip()
		{
			Items = new List<ToolTipItem>();
		}

		public DefaultBoolean AllowHtmlText { get; set; }
		public List<ToolTipItem> Items { get; private set; }

		/// <summary>
		/// The items' text, one line each; with HTML text allowed the tags are taken out.
		/// </summary>
		public override string ToString()
		{
			List<string> lines = new List<string>();
			foreach (ToolTipItem item in Items)
				lines.Add(AllowHtmlText == DefaultBoolean.True ? Regex.Replace(item.Text ?? "", "<[^>]*>", "") : item.Text);
			return string.Join(Environment.NewLine, lines);
		}
	}
}

namespace DevExpress.LookAndFeel
{
	/// <summary>
	/// Skin choice; WinForms draws its own look, so the values are only kept.
	/// </summary>
	public class UserLookAndFeel
	{
		public string SkinName { get; set; }
		public bool UseDefaultLookAndFeel { get; set; }
	}
}

namespace DevExpress.XtraEditors
{
	using DevExpress.Utils;

	public class LabelControl : Label
	{
		public LabelControl()
		{
			AutoSize = true;
			Appearance = new AppearanceObject(a => { if (a.Options.UseFont) Font = a.Font; if (a.Options.UseForeColor) ForeColor = a.ForeColor; });
		}

		public AppearanceObject Appearance { get; private set; }
	}

	public class SimpleButton : Button
	{
		private readonly ToolTip toolTip = new ToolTip();
		private SuperToolTip superTip;

		public SimpleButton()
		{
			ImageAlign = ContentAlignment.MiddleLeft;
			TextImageRelation = TextImageRelation.ImageBeforeText;
			Appearance = new AppearanceObject(a => { if (a.Options.UseFont) Font = a.Font; if (a.Options.UseForeColor) ForeColor = a.ForeColor; if (a.Options.UseImage) Image = a.Image; });
			LookAndFeel = new DevExpress.LookAndFeel.UserLookAndFeel();
		}

		public AppearanceObject Appearance { get; private set; }
		public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; private set; }

		public SuperToolTip SuperTip
		{
			get { return superTip; }
			set { superTip = value; toolTip.SetToolTip(this, value == null ? null : value.ToString()); }
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				toolTip.Dispose();
			base.Dispose(disposing);
		}
	}
}

using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

/// <summary>
/// Answers the modal dialogs that open while it lives, in the order they open, and records the
/// text of each message box. A dialog with no answer left is cancelled and recorded.
/// </summary>
sealed class Dialogs : IDisposable
{
	static readonly Type MessageBoxForm = typeof(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm");
	readonly Queue<Action<Form>> answers;
	readonly HashSet<Form> seen = new HashSet<Form>();
	readonly Timer timer = new Timer { Interval = 50 };
	readonly DateTime deadline = DateTime.Now.AddSeconds(60);
	public readonly List<string> Messages = new List<string>();

	public Dialogs(params Action<Form>[] answers)
	{
		this.answers = new Queue<Action<Form>>(answers);
		timer.Tick += Tick;
		timer.Start();
	}

	void Tick(object sender, EventArgs e)
	{
		foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
		{
			if (DateTime.Now > deadline && f.Modal)
				f.DialogResult = DialogResult.Cancel;
			if (!f.Modal || !f.Visible || !seen.Add(f))
				continue;
			if (f.GetType() == MessageBoxForm)
				Messages.Add((string)MessageBoxForm.GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f));
			if (answers.Count == 0)
			{
				Messages.Add("unexpected dialog " + f.Text);
				f.DialogResult = DialogResult.Cancel;
			}
			else
			{
				// Run outside this tick: the timer doesn't tick again until the handler returns.
				Action<Form> answer = answers.Dequeue();
				f.BeginInvoke(answer, f);
			}
			return;
		}
	}

	public static Action<Form> Reply(DialogResult result)
	{
		return f => f.DialogResult = result;
	}

	/// <summary>
	/// Clicks a button of the form as a user would, bringing its tab page to the front first.
	/// </summary>
	public static void Click(Form form, string name)
	{
		Control button = form.Controls.Find(name, true)[0];
		TabPage page = button.Parent as TabPage;
		if (page != null)
			((TabControl)page.Parent).SelectedTab = page;
		((Button)button).PerformClick();
	}

	public static T Find<T>(Form form, string name) where T : Control
	{
		return (T)form.Controls.Find(name, true)[0];
	}

	public void Dispose()
	{
		timer.Dispose();
	}
}

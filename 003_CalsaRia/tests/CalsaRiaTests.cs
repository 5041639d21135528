/*
 * Integration tests that drive FrmIM and FrmLicense through real windows. Each test starts from a
 * deleted registry key, a saved Language of "1" and a fresh German language table. It then clicks
 * buttons while Dialogs answers the modal dialogs in the order they open and records message box
 * texts. T reads expected texts by id from that German table. Dispose deletes the language files
 * again, and one test runs a local license server on a free loopback port.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using CalsaRia;
using Microsoft.Win32;
using Xunit;
using static Dialogs;

// The tests share the registry, the settings and the language files, so they run one by one in
// this class. HOME points at a test folder (tests.runsettings).
public class CalsaRiaTests : IDisposable
{
	/// <summary>
	/// This is the key FrmIM uses. Deleting its tree with false raises no error when it is absent,
	/// and gives every test empty registry settings.
	/// </summary>
	const string Key = "Software\\CalsaRia";
	readonly IMLanguages table = new IMLanguages(IM_Languages.German);

	public CalsaRiaTests()
	{
		Registry.CurrentUser.DeleteSubKeyTree(Key, false);
		// A saved language keeps FrmIM from opening FrmTaal, except in the test that clears it.
		CalsaRia.Properties.Settings.Default.Language = "1";
		CalsaRia.Properties.Settings.Default.Save();
		DeleteLanguageFiles();
		table.CreateNewLanguageFile("german");
		table.GetID(1);
	}

	public void Dispose()
	{
		DeleteLanguageFiles();
	}

	/// <summary>
	/// Deletes the .xml and .xsd file of every IM_Languages member. File.Delete does nothing when a
	/// file is missing.
	/// </summary>
	static void DeleteLanguageFiles()
	{
		// FrmIM names each language's table after its IM_Languages name.
		foreach (string name in Enum.GetNames(typeof(IM_Languages)).Select(n => n.ToLowerInvariant()))
		{
			File.Delete(Path.Combine(Application.StartupPath, name + ".xml"));
			File.Delete(Path.Combine(Application.StartupPath, name + ".xsd"));
		}
	}

	string T(int id)
	{
		return table.GetID(id);
	}

	/// <summary>
	/// Shown so that the window's button is visible and PerformClick in Click acts on it.
	/// </summary>
	static FrmIM StartWindow()
	{
		FrmIM window = new FrmIM();
		window.Show();
		return window;
	}

	/// <summary>
	/// Opens FrmLicense from the window's button; act works in it, the further answers take the
	/// dialogs that act opens. The dialog is closed with its close button afterwards.
	/// </summary>
	static Dialogs OpenLicense(FrmIM window, Action<Form> act, params Action<Form>[] answers)
	{
		// The first answer runs act inside FrmLicense and then presses CmdOK, unless act has
		// already closed the dialog. The remaining answers take the dialogs that follow, in order.
		Dialogs dialogs = new Dialogs(new Action<Form>[] { f => { act(f); if (!f.IsDisposed) Click(f, "CmdOK"); } }.Concat(answers).ToArray());
		// Returns only after FrmLicense closes, because the click runs ShowDialog. The Dialogs
		// timer keeps ticking inside that modal loop.
		Click(window, "btn_license");
		// Stops the timer; the returned object still holds Messages.
		dialogs.Dispose();
		return dialogs;
	}

	[Fact]
	public void FirstStartAsksTheLanguageAndStoresIt()
	{
		CalsaRia.Properties.Settings.Default.Language = "";
		object[] names = null;
		FrmIM window;
		// The empty Language makes the constructor open FrmTaal. The answer reads its four names,
		// then picks index 2.
		using (new Dialogs(f => { ComboBox combo = ((FrmTaal)f).combotaal; names = combo.Items.Cast<object>().ToArray(); combo.SelectedIndex = 2; Click(f, "cmd_set_language"); }))
			window = new FrmIM();
		Assert.Equal(new object[] { "Nederlands", "English", "Français", "Deutsch" }, names);
		CalsaRia.Properties.Settings.Default.Reload();
		// Reload rereads the saved value, which shows that index 2 was saved as "3".
		Assert.Equal("3", CalsaRia.Properties.Settings.Default.Language);
		// The French file was deleted in setup, so OpenLanguage had to write it.
		Assert.True(File.Exists(Path.Combine(Application.StartupPath, "french.xml")));
		Assert.Equal(T(1), window.Text);
		Assert.Equal(T(5), Find<Button>(window, "btn_license").Text);
	}

	[Fact]
	public void LicenseDialogShowsCaptionsAndStoredValues()
	{
		// These values give the expected checkboxes true, false, true: AutoNotification is 1,
		// ErrorLog is absent and WebChatDisabled is 1.
		using (RegistryKey key = Registry.CurrentUser.CreateSubKey(Key))
		{
			key.SetValue("AdminPassword", "geheim1");
			key.SetValue("AutoNotification", 1);
			key.SetValue("WebChatDisabled", 1);
		}
		// Language "2" makes combotaal show English. It is read from memory without a Save.
		CalsaRia.Properties.Settings.Default.Language = "2";
		string seen = null;
		OpenLicense(StartWindow(), f => seen = string.Join("|", f.Text, Find<TabPage>(f, "TAB_ADMIN").Text, Find<Button>(f, "CmdRemovePW").Text, Find<TextBox>(f, "textBox1").Text,
			Find<CheckBox>(f, "LBL_ALLOW_AUTO").Checked, Find<CheckBox>(f, "LBL_ALLOW_ERROR").Checked, Find<CheckBox>(f, "LBL_CHECK_FBWENCHAT_DISABLE").Checked,
			string.Join(",", Find<ComboBox>(f, "comboBox1").Items.Cast<object>()), Find<ComboBox>(f, "comboBox1").Text, Find<ComboBox>(f, "combotaal").Text));
		// comboBox1 lists only the type 1 item, because FrmIM passes only the first license as
		// held.
		Assert.Equal(string.Join("|", T(93), T(80), T(107), "geheim1", true, false, true,
			"TYPE 1 : Free License - No Encryption protection", "TYPE 1 : Free License - No Encryption protection", "English"), seen);
	}

	[Fact]
	public void StartupLicenseIsStoredAndTheProgramCloses()
	{
		// A stored type that is not held preselects nothing.
		Registry.CurrentUser.CreateSubKey(Key).SetValue("StartupLicense", 3);
		FrmIM window = StartWindow();
		// The first click has nothing selected and passes an empty item, which is refused with
		// text 52. After index 0 is selected, the second click stores type 1 and closes the
		// program.
		Dialogs d = OpenLicense(window, f => {
			Click(f, "CmdSetAsDefault");
			Find<ComboBox>(f, "comboBox1").SelectedIndex = 0;
			Click(f, "CmdSetAsDefault");
		}, Reply(DialogResult.Yes), Reply(DialogResult.OK), Reply(DialogResult.Yes), Reply(DialogResult.OK));
		// The messages arrive in order: confirmation for the empty item, refusal 52, confirmation
		// for type 1, then text 51. The Yes replies answer the confirmations.
		Assert.Equal(new[] { "'' " + T(77), T(52), "'TYPE 1 : Free License - No Encryption protection' " + T(77), T(51) }, d.Messages);
		Assert.Equal(1, Registry.CurrentUser.OpenSubKey(Key).GetValue("StartupLicense"));
		// WriteTypeAsStartup closed the dialog and set the flag, and btn_license_Click then closed
		// the window.
		Assert.True(window.IsDisposed);
	}

	[Fact]
	public void AdminPasswordIsStoredOnlyFromSixCharactersAndRemoved()
	{
		FrmIM window = StartWindow();
		Dialogs d = OpenLicense(window, f => {
			// Five characters are refused with text 78, while six are stored and confirmed with
			// text 50.
			Find<TextBox>(f, "textBox1").Text = "abcde";
			Click(f, "simpleButton1");
			Find<TextBox>(f, "textBox1").Text = "geheim";
			Click(f, "simpleButton1");
		}, Reply(DialogResult.OK), Reply(DialogResult.OK));
		Assert.Equal(new[] { T(78), T(50) }, d.Messages);
		string shown = null;
		// A new window passes the stored password to FrmLicense, where CmdRemovePW deletes it.
		// Reopening from the first window shows an empty box, since every click reads the registry
		// anew.
		OpenLicense(StartWindow(), f => { shown = Find<TextBox>(f, "textBox1").Text; Click(f, "CmdRemovePW"); });
		Assert.Equal("geheim", shown);
		OpenLicense(window, f => shown = Find<TextBox>(f, "textBox1").Text);
		Assert.Equal("", shown);
	}

	[Fact]
	public void SettingsAreSavedAndShownAgain()
	{
		Dialogs d = OpenLicense(StartWindow(), f => {
			// LBL_ALLOW_AUTO is left unchecked, so it is saved as 0.
			Find<CheckBox>(f, "LBL_ALLOW_ERROR").Checked = true;
			Find<CheckBox>(f, "LBL_CHECK_FBWENCHAT_DISABLE").Checked = true;
			Click(f, "CmdSaveSettings");
		}, Reply(DialogResult.OK));
		Assert.Equal(new[] { T(47) }, d.Messages);
		FrmIM window = StartWindow();
		// A fresh window reads WebChatDisabled from the registry.
		Assert.True(window.GetWebChatFromRegistry());
		string seen = null;
		OpenLicense(window, f => seen = string.Join("|", Find<CheckBox>(f, "LBL_ALLOW_AUTO").Checked, Find<CheckBox>(f, "LBL_ALLOW_ERROR").Checked, Find<CheckBox>(f, "LBL_CHECK_FBWENCHAT_DISABLE").Checked));
		Assert.Equal("False|True|True", seen);
	}

	[Fact]
	public void LanguageChosenOnTheLanguageTab()
	{
		Dialogs d = OpenLicense(StartWindow(), f => {
			// Index 3 is German, stored as "4". Yes answers confirmation T(97) and OK answers text
			// 98.
			Find<ComboBox>(f, "combotaal").SelectedIndex = 3;
			Click(f, "cmd_set_language");
		}, Reply(DialogResult.Yes), Reply(DialogResult.OK));
		Assert.Equal(new[] { "'Deutsch' " + T(97), T(98) }, d.Messages);
		Assert.Equal("4", CalsaRia.Properties.Settings.Default.Language);
		string shown = null;
		OpenLicense(StartWindow(), f => shown = Find<ComboBox>(f, "combotaal").Text);
		Assert.Equal("Deutsch", shown);
	}

	[Fact]
	public void LicenseCodeIsRefusedAndAnEmptyCodeIsNotSent()
	{
		// Binding port 0 lets the system pick a free port. The listener is stopped so the license
		// server can listen on that port.
		TcpListener free = new TcpListener(IPAddress.Loopback, 0);
		free.Start();
		string prefix = "http://127.0.0.1:" + ((IPEndPoint)free.LocalEndpoint).Port + "/license/";
		free.Stop();
		HttpListener server = LicenseServer.Program.Start(prefix);
		// The setting has no setter, so the indexer is used. The value holds in memory for this
		// process.
		CalsaRia.Properties.Settings.Default["LicenseServer"] = prefix;
		// Fills txt_code and sets DialogResult to OK, which closes AskLicenseCode's form.
		Action<Form> enter(string code) => f => { Find<TextBox>(f, "txt_code").Text = code; f.DialogResult = DialogResult.OK; };
		Dialogs d = OpenLicense(StartWindow(), f => {
			// The first click sends the code, and the test expects text 56 for it. The second
			// enters a single space, which is trimmed to empty and gives 64 without any request.
			Click(f, "CmdAddLicense");
			Click(f, "CmdAddLicense");
		}, enter("ABCD-1234-EFGH"), Reply(DialogResult.OK), enter(" "), Reply(DialogResult.OK));
		server.Stop();
		Assert.Equal(new[] { T(56), T(64) }, d.Messages);
	}

	[Fact]
	public void LanguageTableGivesTextByIdAndEmptyForUnknown()
	{
		Assert.Equal("Licentie", table.GetID(5));
		Assert.Equal("Deutsch", table.GetID(1003));
		// An unknown id gives an empty string.
		Assert.Equal("", table.GetID(4242));
	}

	[Fact]
	public void UserStateQueueKeepsOneEntryPerUserId()
	{
		// Adding an existing user id replaces that entry in its place. Id "1" added twice
		// therefore leaves Anna first and Bob second, each path built as PATHX\ plus the id.
		// Que_CLEAN empties the same list object.
		UserStateQues queue = new UserStateQues();
		var list = queue.Que_List;
		queue.Que_ADD("Ann", "1", false);
		queue.Que_ADD("Bob", "2", false);
		queue.Que_ADD("Anna", "1", true);
		Assert.Equal(new[] { "Anna:True:PATHX\\1", "Bob:False:PATHX\\2" }, list.Select(u => u.USER_Name + ":" + u.USER_State + ":" + u.USER_Path));
		queue.Que_CLEAN();
		Assert.Same(list, queue.Que_List);
		Assert.Empty(list);
	}
}

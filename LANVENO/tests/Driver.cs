using System;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;

namespace LANVENO.Tests
{
	/// <summary>
	/// The child process that InstallerTest starts with the client's argument, since FrmInstall reads
	/// the process's own arguments. It runs the installer's entry point, prints the window (title,
	/// headline, folder) and presses the button named in PRESS, and prints and closes every message
	/// box, which Mono's Windows Forms shows as a form (text in its field msgbox_text).
	/// </summary>
	static class Driver
	{
		[STAThread]
		static void Main()
		{
			Console.OutputEncoding = new UTF8Encoding(false);
			string press = Environment.GetEnvironmentVariable("PRESS");
			var timer = new Timer { Interval = 100, Enabled = true };
			timer.Tick += (s, e) => {
				foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToArray()) {
					if (form is FrmInstall) {
						if (press == null) continue;
						Console.WriteLine("[window] {0} | {1} | {2}", form.Text, form.Controls["lblHeadLine"].Text, form.Controls["txtDest"].Text);
						form.BeginInvoke((Action)((Button)form.Controls[press]).PerformClick);
						press = null;
					} else {
						var text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
						Console.WriteLine("[message box] {0}: {1}", form.Text, text);
						form.Close();
					}
				}
			};
			typeof(FrmInstall).Assembly.EntryPoint.Invoke(null, null);
		}
	}
}

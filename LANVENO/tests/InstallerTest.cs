/*
 * Runs the installer in a Mono child process the way the client would start it, then checks the
 * printed lines in order, the files on disk and the registry value. xUnit builds a new instance
 * for each test, so each test gets its own random temporary folder and its own copy of the
 * registry value from before the test. Dispose puts that value back afterwards. Every test goes
 * through Run, which passes the client's argument and the button to press.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.Win32;
using Xunit;

namespace LANVENO.Tests
{
	/// <summary>
	/// Each job as the client starts it: the installer runs in a child process (Driver) whose output
	/// holds the window, the lines of the AddOnInstallAPI stand-in and the message boxes, in order.
	/// Each test puts back HKLM\SOFTWARE value QUARIREX.EXT and removes its temporary folder.
	/// </summary>
	public class InstallerTest : IDisposable
	{
		private const string Api = "[AddOnInstallAPI] ";
		/// <summary>
		/// Also serves as the folder of AddOnInstallAPI.dll in the client's argument. The installer
		/// strips the last 19 characters, "AddOnInstallAPI.dll", from that path, so
		/// "_dir/AddOnInstallAPI.dll" becomes "_dir/".
		/// </summary>
		private readonly string _dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
		/// <summary>
		/// Null when the value is absent; SetRegistryValue then deletes the value again instead of
		/// writing it.
		/// </summary>
		private readonly string _found = RegistryValue();

		public void Dispose()
		{
			SetRegistryValue(_found);
			Directory.Delete(_dir, true);
		}

		[Fact]
		public void InstallExtractsTheFilesAndTellsTheClient()
		{
			// Does not exist yet; Install creates it before extracting.
			string dest = Path.Combine(_dir, "QUARIREX");
			var version = typeof(FrmInstall).Assembly.GetName().Version;
			// The argument is split at '|': the part before it becomes the destination shown in
			// txtDest, and the part after it locates the API. The driver prints the window line
			// before it presses the button.
			Assert.Equal(new[] {
				"[window] Instalação de AddOn | Welvinex extensões - vs " + version + " | " + dest,
				Api + "add-on folder: " + dest,
				Api + "install ended, success: yes",
				"[message box] Sucesso: Instalação finalizada com sucesso" }, Run("cmdInstall", dest + "|" + _dir + "/AddOnInstallAPI.dll"));
			// These follow the installer's file list; the config entry is the name
			// "QUARIREX.EXT.exe" with the extension "config".
			var names = new[] { "QUARIREX.EXT.exe", "B1.Forms.dll", "Interop.SAPbobsCOM.dll", "Interop.SAPbouiCOM.dll", "QUARIREX.EXT.exe.config" };
			Assert.Equal(names.OrderBy(n => n), Directory.GetFiles(dest).Select(Path.GetFileName).OrderBy(n => n));
			foreach (string name in names) {
				var embedded = new MemoryStream();
				// Resource names are the namespace, a dot and the file name, the same name
				// ExtractFile looks up.
				typeof(FrmInstall).Assembly.GetManifestResourceStream("LANVENO." + name).CopyTo(embedded);
				Assert.Equal(embedded.ToArray(), File.ReadAllBytes(Path.Combine(dest, name)));
			}
			Assert.Equal(dest, RegistryValue());
		}

		[Fact]
		public void UninstallDeletesTheFolderInTheRegistry()
		{
			// The folder holds a file because UnInstall deletes all of its contents.
			string folder = Directory.CreateDirectory(Path.Combine(_dir, "QUARIREX")).FullName;
			File.WriteAllText(Path.Combine(folder, "QUARIREX.EXT.exe"), "");
			SetRegistryValue(folder);
			// The message box comes first because UnInstall shows it before it calls EndUninstall.
			Assert.Equal(new[] {
				"[message box] Sucesso: Addon QUARIREX.EXT foi removido com sucesso.",
				Api + "uninstall ended, success: yes" }, Run(null, "/U"));
			Assert.False(Directory.Exists(folder));
		}

		[Fact]
		public void UninstallWhenTheFolderIsGoneShowsTheError()
		{
			// The value names a folder that does not exist, so UnInstall throws before
			// EndUninstall and no API line appears.
			SetRegistryValue(Path.Combine(_dir, "QUARIREX"));
			Assert.Equal(new[] { "[message box] Erro: Erro ao desinstalar: Pasta do addon QUARIREX.EXT não foi encontrada" }, Run(null, "/U"));
		}

		[Fact]
		public void CancelTellsTheClientTheInstallDidNotEnd()
		{
			string dest = Path.Combine(_dir, "QUARIREX");
			var lines = Run("cmdCancel", dest + "|" + _dir + "/AddOnInstallAPI.dll");
			// Skip(1) drops the window line. Cancel extracts nothing and leaves the registry as it
			// was.
			Assert.Equal(new[] { Api + "install ended, success: no", "[message box] Instalação cancelada: Instalação cancelada" }, lines.Skip(1));
			Assert.False(Directory.Exists(dest));
			Assert.Equal(_found, RegistryValue());
		}

		[Fact]
		public void WithoutArgumentItAsksForTheRunningClient()
		{
			// Without an argument the installer finds only one command line entry, shows its error
			// and exits.
			string line = Assert.Single(Run(null, null));
			Assert.StartsWith("[message box] Erro: ", line);
			Assert.Contains("esteja em execução", line);
		}

		/// <summary>
		/// Starts the driver under Mono with the client's argument and the button to press; fails
		/// when it has not ended within a minute.
		/// </summary>
		private static string[] Run(string press, string argument)
		{
			string driver = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LANVENO.Tests.exe");
			// The quotes keep the argument, with its '|', as a single command line entry.
			var start = new ProcessStartInfo("mono", "\"" + driver + "\"" + (argument == null ? "" : " \"" + argument + "\"")) {
				UseShellExecute = false,
				RedirectStandardOutput = true,
				StandardOutputEncoding = Encoding.UTF8
			};
			// Lets Mono resolve the installer's backslash-joined paths.
			start.EnvironmentVariables["MONO_IOMAP"] = "all";
			start.EnvironmentVariables["PRESS"] = press;
			using (var process = Process.Start(start)) {
				// The output is read before the wait, so a full pipe cannot stall the child.
				var output = process.StandardOutput.ReadToEndAsync();
				if (!process.WaitForExit(60000)) {
					process.Kill();
					Assert.Fail("The installer did not end.");
				}
				// Empty entries are dropped, so the trailing newline adds no line.
				return output.Result.Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries);
			}
		}

		/// <summary>Opened afresh each time: Mono keeps an open key's values from when it was read.</summary>
		private static string RegistryValue()
		{
			using (var key = Registry.LocalMachine.OpenSubKey("SOFTWARE"))
				return (string)key?.GetValue("QUARIREX.EXT");
		}

		private static void SetRegistryValue(string value)
		{
			// DeleteValue with false does not throw when the value is missing. Flush writes the
			// change out for the child process to read.
			using (var key = Registry.LocalMachine.CreateSubKey("SOFTWARE")) {
				if (value == null)
					key.DeleteValue("QUARIREX.EXT", false);
				else
					key.SetValue("QUARIREX.EXT", value);
				key.Flush();
			}
		}
	}
}

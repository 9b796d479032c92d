/*
 * Starts the installer by running FrmInstall as the application's main form.
 */
using System;
using System.Windows.Forms;

namespace LANVENO
{
	static class Program
	{
		[STAThread]
		static void Main()
		{
			Application.Run(new FrmInstall());
		}
	}
}

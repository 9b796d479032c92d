using Microsoft.VisualBasic.ApplicationServices;
using Microsoft.VisualBasic.Devices;

namespace LANVENO.My
{
	/// <summary>
	/// What FrmInstall takes from Visual Basic's My: the computer (its file system) and this
	/// program's assembly information.
	/// </summary>
	internal static class MyProject
	{
		internal static readonly Computer Computer = new Computer();

		internal static class Application
		{
			internal static readonly AssemblyInfo Info = new AssemblyInfo(typeof(MyProject).Assembly);
		}
	}
}

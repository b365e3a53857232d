using System;
using System.Windows.Forms;

namespace Velvibex.GaldaTia.Mds.Gui
{
	/// <summary>Start of MeasurementView: the main window, which connects to the runtime itself.</summary>
	internal static class Program
	{
		[STAThread]
		static void Main()
		{
			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(false);
			Application.Run(new MainForm());
		}
	}
}

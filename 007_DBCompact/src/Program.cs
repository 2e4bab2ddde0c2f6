using System;
using System.Windows.Forms;

namespace DB_Compact
{
	internal static class Program
	{
		/// <summary>
		/// Runs the application context, which compacts the databases and ends after its message.
		/// </summary>
		[STAThread]
		static void Main()
		{
			Application.Run(new AppContext());
		}
	}
}

/*
 * Compacts the databases when constructed, then again on the first timer tick, after which a
 * message box reports completion and pressing OK ends the application.
 */
using System.Windows.Forms;

namespace DB_Compact
{

	internal class AppContext : ApplicationContext
	{

		DBCompact DBCompact1 = new DBCompact();
		Timer Timer1 = new Timer();

		public AppContext()
		{
			Timer1.Tick += new System.EventHandler(TimerEventProcess);
			Timer1.Interval = 2;
			Timer1.Start();
			DBCompact1.StartCompact();
		}

		private void TimerEventProcess(System.Object myObject, System.EventArgs myEventArgs)
		{
			// Stopped first so the tick handler runs only once.
			Timer1.Stop();
			DBCompact1.StartCompact();
			if (MessageBox.Show("Komprimierung abgeschlossen !", "Fertig", MessageBoxButtons.OK, MessageBoxIcon.Asterisk) == DialogResult.OK)
			{
				System.Windows.Forms.Application.Exit();
			}
		}

	}
}

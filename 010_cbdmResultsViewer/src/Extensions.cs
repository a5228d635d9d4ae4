using System;
using System.Windows.Forms;

namespace cbdmResultsViewer
{
	public static class Extensions
	{
		public static void SafeInvoke(this Control control, Action handler)
		{
			// Quit out if disposing is in progress.
			if (control.Disposing || control.IsDisposed)
				return;
			try
			{
				if (control.InvokeRequired)
				{
					// Call the current delegate on the main thread
					control.Invoke(handler);
				}
				else
				{
					handler();
				}
			}
			catch (Exception ex)
			{
				// Failures are written to the console and swallowed, so the caller never sees
				// them.
				Console.WriteLine("Save invoke failed: " + ex.Message);
			}

		}

		public static TimeSpan RoundToHour(this TimeSpan dt)
		{

			// Rounds up to the next whole hour; example: 07:20 becomes 08:00 and 07:00 stays as it
			// is.
			if (dt.Minutes > 0)
			{
				dt = dt.Add(new TimeSpan(1, 0, 0));
				dt = dt.Subtract(new TimeSpan(0, dt.Minutes, 0));
			}

			return dt;

		}

	}

}

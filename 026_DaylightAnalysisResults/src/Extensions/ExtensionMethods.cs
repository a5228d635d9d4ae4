using System.Collections.Generic;
using System.Linq;
using EDSL.Controls;
using System.Windows.Forms;
using System.Threading;
using EDSL.Controls.TasDrawZones;
using DaylightAnalysisResults.data;
using ZoneData = EDSL.Controls.TasDrawZones.ZoneData;

namespace DaylightAnalysisResults.Extensions
{
    public static class ExtensionMethods
    {
        public static string Truncate(this string value, int maxChars)
        {
            // The "..." is added after the cut, so the result can be up to maxChars + 3 long. E.g.
            // "Kitchen", 3 gives "Kit...". A null value throws.
            return value.Length <= maxChars ? value : value.Substring(0, maxChars) + "...";
        }

        public static void LoadWalls(this ZoneData zd, IList<wrTasLine> walls)
        {
            foreach (wrTasLine wall in walls)
            {
                // Only the endpoints are copied into new TasLine objects, and they are appended
                // without clearing existing walls.
                zd.Zone_Walls.Add(new TasLine(wall.x0, wall.y0, wall.x1, wall.y1));
            }
        }

        public static void LoadWindows(this ZoneData zd, IList<wrTasLine> windows)
        {
            foreach (wrTasLine window in windows)
            {
                zd.Zone_Windows.Add(new ZoneWindow(new TasLine(window.x0, window.y0, window.x1, window.y1)));
            }
        }

        /// <summary>
        /// Only each window's location is used, in dictionary value order.
        /// </summary>
        public static void LoadWindows(this ZoneData zd, IDictionary<string, wrWindow> windows)
        {
            foreach (wrWindow window in windows.Values)
            {
                zd.Zone_Windows.Add(new ZoneWindow(new TasLine(window.Location.x0, window.Location.y0, window.Location.x1, window.Location.y1)));
            }
        }
    }

    public static class ThreadStuff
    {
        /// <summary>
        /// Runs the action on the control's thread, invoking if required.
        /// </summary>
        /// <param name="control"></param>
        /// <param name="action"></param>
        public static void InvokeIfRequired(this Control control, MethodInvoker action)
        {
            // Blocks a thread without a UI context, polling every 50 ms, until the control has a
            // handle to invoke on. A control whose handle is never created keeps it waiting forever.
            while (!control.IsHandleCreated && !(SynchronizationContext.Current is WindowsFormsSynchronizationContext))
            {
                Thread.Sleep(50);
            }

            // see if we need to call back from the control thread
            if (control.InvokeRequired)
            {
                // invoke the actual command
                control.Invoke(action);
            }
            else
            {
                // just do it since this thread has the control
                action();
            }
        }
    }
}

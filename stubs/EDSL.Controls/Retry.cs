// Replacement for the maker's controls library (EDSL.Controls): Retry, repeats an action that can fail for a moment (object creation, file copy).
using System;
using System.Threading;

namespace EDSL.Controls
{
    public static class Retry
    {
        /// <summary>Runs <paramref name="action"/>; on an exception waits <paramref name="delayMilliseconds"/>
        /// and tries again, up to <paramref name="retries"/> tries in all; the last failure is thrown.</summary>
        public static void RetryAction(Action action, int retries, int delayMilliseconds)
        {
            if (retries < 1) retries = 1;
            for (int attempt = 1; ; attempt++)
            {
                try
                {
                    action();
                    return;
                }
                catch (Exception)
                {
                    if (attempt >= retries) throw;
                    Thread.Sleep(delayMilliseconds);
                }
            }
        }
    }
}

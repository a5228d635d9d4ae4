/*
 * Carries a progress percentage and a message to ProgressUpdate handlers, which must cast the
 * EventArgs they receive to read them.
 */
using System;

namespace DaylightAnalysisResults.ReportCode
{
    public class ProgressChangedEventArgs : EventArgs
    {
        public int value;
        public string msg;

        public ProgressChangedEventArgs()
        {

        }

        public ProgressChangedEventArgs(int Value, string Msg)
        {
            this.value = Value;
            this.msg = Msg;
        }
    }
}

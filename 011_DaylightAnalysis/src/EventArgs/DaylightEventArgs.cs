/*
 * Event data for daylight runs: each instance carries an event type, a numeric value and a
 * message, all read-only after construction.
 */
using System;

namespace DaylightAnalysis.EventArgs
{
    public enum DaylightEventType
    {
        Error,
        ProgressReport,
        Complete
    }


    public class DaylightEventArgs : System.EventArgs
    {
        private DaylightEventType typeField;

        double valueField;

        private string msgField;
        /// <summary>
        /// The message defaults to an empty string rather than null, so readers of message need no
        /// null check.
        /// </summary>
        public DaylightEventArgs(DaylightEventType type, double value)
        {
            typeField = type;
            valueField = value;
            msgField = "";
        }

        public DaylightEventArgs(DaylightEventType type, double value, string msg)
        {
            typeField = type;
            valueField = value;
            msgField = msg;
        }

        public DaylightEventType EventType
        {
            get
            {

                return this.typeField;
            }
        }

        /// <summary>
        /// What the number means depends on the event type; nothing here limits its range.
        /// </summary>
        public double value
        {
            get
            {

                return this.valueField;
            }
        }

        public string message
        {
            get
            {

                return msgField;
            }
        }
    }
}

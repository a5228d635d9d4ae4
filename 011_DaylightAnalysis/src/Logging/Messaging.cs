/*
 * Collects log entries in one process-wide list. Entry holds a stage, a type, a message and an
 * optional zone name, and FullMessage joins all but the stage into one line. MsgLog is a lazily
 * created single instance reached through getLog: addEntry appends each entry and echoes it to the
 * console, and EntryCount tallies entries by stage.
 */
using System;
using System.Collections.Generic;

namespace DaylightAnalysis.Logging
{
    public enum Stage
    {
        Simulation,
        ImportingT3Ds,
        Reporting,
        Unassigned
    }

    public enum EntryType
    {
        Information,
        Error,
        Warning
    }

    public class Entry
    {
        private EntryType typeField;
        private string messageField;
        private Stage stageField;

        private string associatedZoneNameField;
        public string AssociatedZoneName
        {
          get
            {
                return associatedZoneNameField;
            }
        }

        public Entry(Stage stage, EntryType type, string message)
        {
            typeField = type;
            messageField = message;
            stageField = stage;
        }
        /// <summary>
        /// Chains to the three-argument constructor, then adds the zone name, which FullMessage
        /// puts in front of the text.
        /// </summary>
        public Entry(Stage stage, EntryType type, string message, string associatedZoneName)
            : this(stage, type, message)
        {
            associatedZoneNameField = associatedZoneName;
            typeField = type;
        }

        /// <summary>
        /// Zone "Room1", type Warning and message "No data" give "Room1: Warning: No data"; without
        /// a zone name the line starts at the type, and the stage is never included.
        /// </summary>
        public String FullMessage()
        {
            String totalmessage = "";

            if (associatedZoneNameField != null)
            {
                totalmessage += associatedZoneNameField + ": ";
            }
            
            totalmessage+=typeField.ToString() + ": " + messageField;

            return totalmessage;
        }


        public EntryType Type
        {
            get
            {
                return this.typeField;
            }
        }

        public string Message
        {
            get
            {
                return this.messageField;
            }
        }

        public Stage Stage{
        
            get{


                return this.stageField;
            }
        }


    }


    public class MsgLog
    {
        /// <summary>
        /// Private, so instances come only from getLog.
        /// </summary>
        private MsgLog() { }

        private static MsgLog logField;

        /// <summary>
        /// Creates the instance on the first call and returns that same one afterwards, so all
        /// callers share one entry list.
        /// </summary>
        public static MsgLog getLog()
        {
            if (logField == null)
            {
                logField = new MsgLog();
            }

            return logField;
        }
        
        public void addEntry(Entry newEntry)
        {
            Entries.Add(newEntry);
            Console.WriteLine( newEntry.FullMessage());
        }

        private List<Entry> entriesField;

        public List<Entry> Entries
        {
            get
            {
                if (entriesField == null)
                {
                    entriesField = new List<Entry>();
                }

                return entriesField;
            }
        }

        /// <summary>
        /// Returns the number of entries for a given stage
        /// </summary>
        public int EntryCount(Stage stage)
        {
            int count = 0;

            // Reads entriesField directly so that counting does not create the list; with no
            // entries yet the count is 0.
            if (this.entriesField == null)
            {
                return 0;
            }

            foreach (Entry entry in this.entriesField)
            {
                if (entry.Stage == stage)
                {
                    count++;
                }
            }

            return count;
        }

        

    }

}

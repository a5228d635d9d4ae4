/*
 * Defines the persisted records of a results document: the document info with its file version and
 * two lazily created model-file records, labelled points, the overshadowing time window, and the
 * annual probable sunlight hours set. Members are virtual so NHibernate can proxy these types. The
 * IXMLSerialise classes pass their fields by ref to an XmlWrapper. DAResultDocument.Load compares
 * Version with currentFileVersion before reading the rest of a file.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace DaylightAnalysisResults.data
{
    public class DAResDocInfo
    {

        /// <summary>
        /// A new record takes the current version, so a file saved from a new instance passes the
        /// version check in Load.
        /// </summary>
        public DAResDocInfo()
        {
            Version = DAResultDocument.currentFileVersion;
        }

        protected virtual Guid Id { get; set; }

        public virtual string FullPath { get; set; }
        public virtual DateTime DateCreated { get; set; }
        public virtual DateTime LastSaved { get; set; }
        public virtual string Notes { get; set; }
        public virtual int Version { get; set; }

        private t3dFileInfo existingT3D { get; set; }
        public virtual t3dFileInfo ExistingT3D
        {
            // Created on first read, and again after null is assigned, so the getter never returns
            // null.
            get { return existingT3D ?? (existingT3D = new t3dFileInfo()); }
            set { existingT3D = value; }
        }

        private t3dFileInfo proposedT3D { get; set; }
        public virtual t3dFileInfo ProposedT3D
        {
            // Same lazy creation as ExistingT3D.
            get { return proposedT3D ?? (proposedT3D = new t3dFileInfo()); }
            set { proposedT3D = value; }
        }
    }

    public class PointLabel : IXMLSerialise
    {
        float x, y;
        string label;

        public PointLabel()
        {

        }
        public PointLabel(float X, float Y, string Label)
        {
            this.x = X;
            this.y = Y;
            this.label = Label;
        }

        public float X
        {
            get { return this.x; }
            set { this.x = value; }
        }

        public float Y
        {
            get { return this.y; }
            set { this.y = value; }
        }

        public string Label
        {
            get { return this.label; }
            set { this.label = value; }
        }

        public void Serialise(XmlWrapper node)
        {
            // Passing the fields by ref lets the wrapper assign them as well as read them.
            node.Serialise("x", ref x);
            node.Serialise("y", ref y);
            node.Serialise("label", ref label);
        }
    }

    public class POSettings : IXMLSerialise
    {
        public POSettings()
        {
            
        }
        /// <summary>
        /// Parameter order is both hours, then both minutes, then the interval, not start and end
        /// pairs; e.g. (6, 18, 0, 0, 10) matches the defaults.
        /// </summary>
        public POSettings(int Start_Hour, int End_Hour, int Start_Minute, int End_Minute, int Interval_Minutes)
        {
            this.startHour = Start_Hour;
            this.endHour = End_Hour;
            this.startMinute = Start_Minute;
            this.endMinute = End_Minute;
            this.interval_Minutes = Interval_Minutes;

        }



        /// <summary>
        /// Without other values the window runs from 06:00 to 18:00 in 10 minute steps.
        /// </summary>
        int startHour = 6;
        public virtual int Start_Hour
        {
            get { return startHour; }
            // Setters are private, so once constructed the values change only from inside this
            // class, such as Serialise writing the fields.
            private set { startHour = value; }
        }

        int endHour = 18;
        public virtual int End_Hour
        {
            get { return endHour; }
            private set { endHour = value; }
        }

        int startMinute = 0;
        public virtual int Start_Minute
        {
            get { return startMinute; }
            private set { startMinute = value; }
        }

        int endMinute = 0;
        public virtual int End_Minute
        {
            get { return endMinute; }
            private set { endMinute = value; }
        }

        /// <summary>
        /// rptZoneReport divides 120 by this value, so it must not be zero.
        /// </summary>
        int interval_Minutes = 10;
        public virtual int Interval_Minutes
        {
            get { return interval_Minutes; }
            private set { interval_Minutes = value; }
        }

        public void Serialise(XmlWrapper node)
        {
            node.Serialise("startHour", ref startHour);
            node.Serialise("endHour", ref endHour);
            node.Serialise("startMinute", ref startMinute);
            node.Serialise("endMinute", ref endMinute);
            node.Serialise("interval_Minutes", ref interval_Minutes);
        }
    }

    public class resAPSHSet : iSingleResult, IXMLSerialise
    {
        IList<winResAPSH> results = new List<winResAPSH>();

        /// <summary>
        /// Mandatory Id tag for Nhibernate.
        /// </summary>
        public virtual Guid Id { get; set; }

        public virtual int TotalAnnualSunnyHours { get; set; }
        public virtual bool[] PotentialAnnualSunnyHours { get; set; }

        public virtual WeatherSet Weather { get; set; }
        public virtual IList<winResAPSH> Results
        {
            get { return results; }
            set { results = value; }
        }

        #region IXMLSerialise
        void IXMLSerialise.Serialise(XmlWrapper node)
        {

        }
        #endregion

        /// <summary>
        /// Built fresh on each read with one entry per result, so a zone with several results
        /// appears several times, and edits to the list do not touch Results.
        /// </summary>
        public virtual List<ZoneData> ZoneData
        {
            get
            {
                List<ZoneData> list = new List<ZoneData>();
                foreach(winResAPSH res in Results)
                    list.Add(res.ZoneData);

                return list;
            }
        }

        /// <summary>
        /// Caches the total below; once computed it is not recomputed, even if
        /// PotentialAnnualSunnyHours changes.
        /// </summary>
        private int? TotalPotWinterSunnyHours;
        public virtual int TotalPotentialWinterSunnyHours
        {
            get
            {
                if (!TotalPotWinterSunnyHours.HasValue)
                {
                    //housekeeping for finding DST
                    DateTime startofdst = new DateTime(2007, 09, 21);
                    DateTime endofdst = new DateTime(2007, 03, 21);

                    // Counts true entries in the hourly array, where index (DayOfYear - 1) * 24 +
                    // Hour names an hour, e.g. day 2 at hour 0 is 24. The span wraps past year
                    // end: the first loop runs from one hour before the first date's day to 8759,
                    // the last hour of a 365 day year, and the second from 0 up to the second
                    // date's day. A null array or one shorter than 8760 throws.
                    int tot = 0;
                    //add all the hours from the September date to the end of the year
                    for (int i = (startofdst.DayOfYear - 1) * 24 + startofdst.Hour - 1; i < 8760; i++)
                    {
                        if (PotentialAnnualSunnyHours[i]) tot++;
                    }

                    //and now all the hours from the start of the year to the March date.
                    for (int i = 0; i < (endofdst.DayOfYear - 1) * 24 + startofdst.Hour; i++)
                    {
                        if (PotentialAnnualSunnyHours[i]) tot++;
                    }

                    TotalPotWinterSunnyHours = tot;
                }

                return TotalPotWinterSunnyHours.Value;
            }
        }
    }
}

using DaylightAnalysis;
using DaylightAnalysisResults.data;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.IO;
using System.Drawing.Imaging;

namespace DaylightAnalysisResults.data
{
    /// <summary>
    /// This class stores serialisable data extracted from the user created zone entries
    /// </summary>
    public class ZoneData : IXMLSerialise
    {
        /// <summary>
        /// The tas generated guid for the zone
        /// </summary>
        public virtual Guid Id
        {
            get;
            set;
        }
        /// <summary>
        /// The name of the zone, as entered by the user
        /// </summary>
        private string name;

        /// <summary>
        /// The use of the room cannot be a simple property, as enums cannot be mapped to database columns
        /// </summary>
        private string RoomUse
        {
            get;
            set;
        }
        /// <summary>
        /// The floor that the zone resides on
        /// </summary>
        private string floorRef;
        /// <summary>
        /// The building that the zone is within
        /// </summary>
        private string buildingRef;
        /// <summary>
        /// The total floor area of the zone
        /// </summary>
        private double floorArea;
        /// <summary>
        /// The walls of the zone
        /// </summary>
        private IList<wrTasLine> walls;
        /// <summary>
        /// The windows of the zone
        /// </summary>
        private IList<wrWindow> windows;
        /// <summary>
        /// The windows of the zone, represetned as lines
        /// </summary>
        private IList<wrTasLine> windowLines;
        /// <summary>
        /// The current, last, report image (only ever serialised once the file has been closed)
        /// </summary>
        private Bitmap currentReportImage;
        /// <summary>
        /// Constructor for NHibernate
        /// </summary>
        public ZoneData()
        {
            
        }
        /// <summary>
        /// Constructor for library created zones
        /// </summary>
        /// <param name="z">The DaylightAnalysisLibrary.Zone to serialise</param>
        public ZoneData(Zone z)
        {
            // Only name, floor, building, use and area are taken from the zone; walls, windows,
            // window lines and the report image start empty and are filled in later.
            this.name = z.Name;
            this.floorRef = z.FloorName;
            this.buildingRef = z.BuildingName;
            this.RoomUse = z.RoomUse;
            // This goes through the public FloorArea property rather than the field, so the stored
            // value is whatever that setter keeps.
            this.FloorArea = z.FloorArea;
        }
        #region properties
        /// <summary>
        /// Name
        /// </summary>
        public virtual string Name
        {
            get { return this.name; }
            set { this.name = value; }
        }
        /// <summary>
        /// The floor reference that the zone was created on
        /// </summary>
        public virtual string FloorRef
        {
            get { return this.floorRef; }
            set { this.floorRef = value; }
        }
        /// <summary>
        /// The building that the zone resides in
        /// </summary>
        public virtual string BuildingRef
        {
            get { return this.buildingRef; }
            set { this.buildingRef = value; }
        }
        /// <summary>
        /// The functional use of the zone (properties have to be mapped as strings for the database
        /// </summary>
        public virtual string RoomUseProp
        {
            // RoomUseProp is the public face of the private RoomUse string, so the room use is
            // kept as plain text rather than as an enum value.
            get { return this.RoomUse; }
            set { this.RoomUse = value; }
        }
        /// <summary>
        /// The floor area of the zone
        /// </summary>
        public virtual double FloorArea
        {
            get { return this.floorArea; }
            set { this.floorArea = value; }
        }
        /// <summary>
        /// The list of the zone walls
        /// </summary>
        public virtual IList<wrTasLine> Walls
        {
            get
            {
                // The list is created the first time it is read, so callers can add to Walls
                // straight away without a null check, even on an object NHibernate built through
                // the empty constructor.
                if (this.walls == null) this.walls = new List<wrTasLine>();
                return this.walls;
            }
            set { this.walls = value; }
        }
        /// <summary>
        /// The list of windows
        /// </summary>
        public virtual IList<wrWindow> Windows 
        {
            get
            {
                // The same first-read creation as Walls, so Windows never hands back null.
                if (this.windows == null) this.windows = new List<wrWindow>();
                return this.windows;
            }
            set { this.windows = value; }
        }
        /// <summary>
        /// The list of window lines
        /// </summary>
        public virtual IList<wrTasLine> WindowLines
        {
            get
            {
                // The same first-read creation again, so WindowLines never hands back null.
                if (this.windowLines == null) this.windowLines = new List<wrTasLine>();
                return this.windowLines;
            }
            set { this.windowLines = value; }
        }
        /// <summary>
        /// The current report image!
        /// </summary>
        public virtual byte[] CurrentReportImage
        {
            // A fresh PNG encoding is made on every read of a set image, so each call returns a new
            // array (null when no image was set); there is no setter, and the image can only be
            // changed through setCurrentReportImage.
            get { return currentReportImage == null ? null : ImageToByte2(currentReportImage); }
        }
        /// <summary>
        /// Sets the current report image - IE called when the current zone is selected and we need an image
        /// </summary>
        /// <param name="image">The image to be stored</param>
        public virtual void setCurrentReportImage(Bitmap image)
        {
            // Only the reference is stored, with no copy, so later changes to the caller's bitmap
            // show up in the next CurrentReportImage read.
            this.currentReportImage = image;
        }
        /// <summary>
        /// Converts the bitmap to a serialisable byte array
        /// </summary>
        /// <param name="img">The image ot be converted</param>
        /// <returns>The image as a byte array</returns>
        private static byte[] ImageToByte2(Image img)
        {
            using(MemoryStream ms = new MemoryStream()){
                // PNG is lossless, so the stored bytes decode back to the same pixels.
                img.Save(ms, ImageFormat.Png);
                return ms.ToArray();
            }
        }
        #endregion
        #region IXMLSerialise Members

        /// <summary>
        /// Called by the XML serialisation framework
        /// </summary>
        /// <param name="node">The XML node in the XML document to write this class to</param>
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
        }

        #endregion
    }
}

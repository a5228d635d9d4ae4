/*
 * Keeps state for the user interface and plain copies of model data taken from a loaded T3D
 * document. UIData is a single shared instance, created lazily behind a private constructor.
 * t3dFileInfo records a document's path, description, count of used zones and last write time.
 * wrWindow and wrTasLine copy a window's references, area, orientation, element name and position
 * into settable properties.
 */
using System;
using TAS3D;
using T3DDocument = DaylightAnalysis.T3DDocument;
using Zone = DaylightAnalysis.Zone;
using EDSL.Controls.TasDrawZones;
using DaylightAnalysis;
using System.Windows.Forms;

namespace DaylightAnalysisResults.data
{
    /// <summary>
    /// This is a singleton class that will hold objects that are pertitnent to the UI state.
    /// </summary>
    public class UIData
    {
        private static UIData instance = null;

        public static UIData getInstance
        {
            get
            {
                // Created on the first read of getInstance, and later reads return that same
                // object.
                if(instance == null)
                {
                    instance = new UIData();
                }

                return instance;
            }
        }

        /// <summary>
        /// The version of UI data file. It doesn't mean much in this version, but in the future it'll mean that we can set backwards compatibility and continue to import older versions of these files.
        /// </summary>
        public static int CurrentFileVersion = 1;

        /// <summary>
        /// A private constructor leaves getInstance as the only way to get a UIData.
        /// </summary>
        UIData()
        {
        }
    }

    /// <summary>
    /// This class represents the essential T3dFile information.
    /// </summary>
    public class t3dFileInfo : IXMLSerialise
    {
        public virtual int NumUsedZones { get; set; }

        /// <summary>
        /// This is as a database primary key.
        /// </summary>
        public virtual Guid Id{ get; set; }
        public virtual string OriginalFilePath { get; set; }
        public virtual DateTime DateSaved { get; set; }
        public virtual string Description { get; set; }
        public t3dFileInfo() { }
        public t3dFileInfo(T3DDocument doc)
        {
            OriginalFilePath = doc.FilePath;
            Description = doc.Description;

            // Only zones whose IsUsed is true are counted, so zones that exist but are not used do
            // not add to NumUsedZones.
            int numUsedZones = 0;
            foreach(Zone z in doc.Zones.Values)
            {
                if (z.IsUsed)
                    numUsedZones++;
            }
            NumUsedZones = numUsedZones;

            // File.GetLastWriteTime throws for a null or malformed path. The catch then leaves
            // DateSaved at its default and only writes the message to the console.
            try
            {
                DateSaved = System.IO.File.GetLastWriteTime(doc.FilePath);
            }
            catch (Exception e)
            {
                System.Console.WriteLine("Couldnt get date modified because: " + e.Message);
            }

        }   

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
        }
        #endregion
    }

    public class wrWindow : IXMLSerialise
    {
        public virtual Guid Id { get; set; }

        public wrWindow() { }
        public wrWindow(Window window)
        {
            windowReferenceExistingField = window.WindowReference;
            zoneNameField = window.ParentZone.Name;
            areaField = (float)window.Area;
            orientationField = (float)window.Orientation;
            // The line runs from corner pointA to corner pointD using X and Y only. The height is
            // kept apart in z0 because the copy constructor of wrTasLine takes no Z value.
            locationField = new wrTasLine(new TasLine((float)window.Location.pointA.X, (float)window.Location.pointA.Y, (float)window.Location.pointD.X, (float)window.Location.pointD.Y));
            locationField.z0 = (float)window.Location.pointA.Z;
            isTransparentField = window.IsTransparent;
            elementNameField = window.ElementName;
        }
        /// <summary>
        /// Chains to the single-window constructor, then adds the proposed design's window
        /// reference.
        /// </summary>
        public wrWindow(Window ExWindow, String prWinRef)
        :
        this(ExWindow)
        {
            windowReferenceProposedField = prWinRef;
        }

        private string windowReferenceExistingField;
        private string windowReferenceProposedField;
        /// <summary>
        /// Starts as true for objects built without a window; the window constructor overwrites it.
        /// </summary>
        private bool isTransparentField = true;
        private string zoneNameField;
        private float areaField;
        private float orientationField;
        private wrTasLine locationField;
        private string elementNameField;
        #region public variables
        public virtual string WindowReferenceExisting { get { return windowReferenceExistingField; } set { windowReferenceExistingField = value; } }
        public virtual string WindowReferenceProposed { get { return windowReferenceProposedField; } set { windowReferenceProposedField = value; } }
        public virtual float Area { get { return areaField; } set { areaField = value; } }
        public virtual float Orientation { get { return orientationField; } set { orientationField = value; } }
        public virtual string BuildingElementName { get { return elementNameField; } set { elementNameField = value; } }
        public virtual wrTasLine Location { get { return locationField; } set { locationField = value; } }
        #endregion

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
        }
        #endregion
    }

    public class wrTasLine : IXMLSerialise
    {
        public virtual Guid LineId { get; set; }

        public wrTasLine() { }
        /// <summary>
        /// Copies the four plane coordinates. z0 stays 0 unless the caller sets it.
        /// </summary>
        public wrTasLine(TasLine copy)
        {
            x0 = copy.X0;
            x1 = copy.X1;
            y0 = copy.Y0;
            y1 = copy.Y1;
        }
        
        public virtual float x0 { get; set; }
        public virtual float x1 { get; set; }
        public virtual float y0 { get; set; }
        public virtual float y1 { get; set; }
        public virtual float z0 { get; set; }

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
        }
        #endregion
    }
}

/*
 * Wraps objects read from the native TAS3D document model in daylight-analysis types that load and
 * cache their values on first read. WeatherYear copies a weather year's location data and two
 * hourly annual series into fixed arrays, which are read by 1-based hour of year. Zone caches
 * native properties and tags, and treats room use and building name as tags matched by substring.
 * Zone keeps its windows in a dictionary keyed by window reference. That dictionary is created on
 * first read, when the parent document's GetWindowData is called, and results are merged into it
 * with addMergeWindow. Window reads its geometry, area and orientation once at construction, and
 * WindowLocation compares four ordered corners within a tolerance.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using TAS3D;
using System.Collections;



using Microsoft.CSharp;

using DaylightAnalysis.Logging;
using DaylightAnalysis.EventArgs;

namespace DaylightAnalysis
{
    public enum T3DType
    {
        Existing = 0,
        Proposed = 1
    }

    /// <summary>
    /// Snapshot of a native weather year: metadata and both annual series are copied once in the
    /// constructor, so later changes to the native object are not seen.
    /// </summary>
    public class WeatherYear
    {
        private double longitudeField;
    
        private double latitudeField;
    
        private float timeZoneField;
    
        private int yearField;
        private string nameField;

        public string Name
        {
            get
            {
                return this.nameField;
            }
            set
            {
                this.nameField = value;
            }
        }

        /// <summary>
        /// One value per hour of a 365-day year (365 × 24 = 8760); index 0 holds hour 1.
        /// </summary>
        private float[] solarGlobalField = new float[8760];
        private float[] solarDiffuseField = new float[8760];

        public WeatherYear(GALDAVIA.WeatherYear TasWeatherYear)
        {
            Name = TasWeatherYear.name;
            timeZoneField = TasWeatherYear.timeZone;
            latitudeField = TasWeatherYear.latitude;
            longitudeField = TasWeatherYear.longitude;
            yearField = TasWeatherYear.year;

            // Parameter 2 fills the global array and parameter 3 the diffuse one; the foreach
            // loops below cast each element to float, so each element must unbox as a float.
            IEnumerable solarGlobalIenumerable = TasWeatherYear.GetAnnualParameter(2) as IEnumerable;
            IEnumerable solarDiffuseIenumerable = TasWeatherYear.GetAnnualParameter(3) as IEnumerable;

            // Values are copied in enumeration order; a series longer than 8760 values throws
            // IndexOutOfRangeException, and a shorter one leaves the remaining hours at 0.
            int i = 0;
            foreach (float globalVal in solarGlobalIenumerable)
            {
                solarGlobalField[i] = globalVal;
                i++;
            }

            // The index is reset so the diffuse series also starts at hour 1.
            i = 0;
            foreach (float val in solarDiffuseIenumerable)
            {
                solarDiffuseField[i] = val;
                i++;
            }
        }

        /// <summary>
        /// hourOfYear is 1-based: hour 1 reads index 0 and hour 8760 reads index 8759; 0 or
        /// anything above 8760 throws IndexOutOfRangeException.
        /// </summary>
        public float getSolarGlobal(int hourOfYear)
        {
            return solarGlobalField[hourOfYear - 1];
        }

        /// <summary>
        /// Uses the same 1-based indexing as getSolarGlobal.
        /// </summary>
        public float getSolarDiffuse(int hourOfYear)
        {
            return solarDiffuseField[hourOfYear - 1];
        }

        public double Longitude
        {
            get
            {
                return this.longitudeField;
            }
        }

        public double Latitude
        {
            get
            {
                return this.latitudeField;
            }
        }

        public float TimeZone
        {
            get
            {
                return this.timeZoneField;
            }
        }

        public int Year
        {
            get
            {
                return this.yearField;
            }
        }

    }

    public enum CalculationTypes
    {
        EquivalentFirstZone=0,
        DaylightFactor=1,
        DaylightDistribution=2,
        permanentOvershadowing = 3,
        VerticalSkyComponent = 4,
        AnnualProbableSunlightHours = 5,
        Custom = 6
        
    }

    public enum EFZZone
    {
        Front = 0,
        First = 1,
        Second = 2,
        Makeweight = 3
    }

    
    /// <summary>
    /// A window read from the native document and linked to this module's Zone of the same name,
    /// plus result slots (VSC, APSH) that Zone.addMergeWindow can update.
    /// </summary>
    public class Window
    {
        /// <summary>Tolerance in metres within which two windows' corners count as the same window.</summary>
        public const double GeometryMargin = 0.01;

        string windowReferenceField;

        /// <summary>
        /// Null until a VSC result is set; addMergeWindow treats null as no result and keeps the
        /// existing value.
        /// </summary>
        double? vscField;

        Zone parentZoneField;

        window nativeWindowField;

        double areaField;

        double orientationField;

        APSH apshField = new APSH();
        
        WindowLocation locationField;

        bool isTransparentField = true;

        /// <summary>
        /// Cached rooflight flag; null until isRooflight is first read.
        /// </summary>
        bool? isRooflightField;

        string elementNameField;


        /// <summary>
        /// Constructor for creating a daylight module window from the native TAS dll.
        /// </summary>
        public Window(T3DDocument parentDoc, TAS3D.T3DDocument nativeT3DDocument, string windowRef)
        {
            TAS3D.Zone zone;
            // The cast below replaces this array with the native one; each of its four rows is one
            // corner as X, Y, Z.
            double[,] vertices = new double[4, 3];
            object vertices_obj;

            // One native call returns the owning native zone, the native window, its area, its
            // orientation and its corner coordinates; the out parameters write straight into this
            // object's fields.
            nativeT3DDocument.GetWindowData(windowRef, out zone, out nativeWindowField, out areaField, out orientationField, out vertices_obj);

            vertices = (double[,])vertices_obj;

            this.windowReferenceField = windowRef;

            // The native zone is mapped to this module's Zone by name; if the parent document
            // returns null, the constructor throws.
            this.parentZoneField = parentDoc.getZone(zone.name);

            if (parentZoneField == null)
            {
                throw new System.Exception("Failed to link window instance to a zone.");
            }

            // Corners keep the native order A to D; WindowLocation.Equals and
            // Zone.getWindowViaCoordinates compare them in that same order. The first write goes
            // through Location, which creates the instance.
            this.Location.pointA=new Point3D(vertices[0, 0], vertices[0, 1], vertices[0, 2]);
            this.Location.pointB=new Point3D(vertices[1, 0], vertices[1, 1], vertices[1, 2]);
            this.Location.pointC=new Point3D(vertices[2, 0], vertices[2, 1], vertices[2, 2]);
            this.Location.pointD=new Point3D(vertices[3, 0], vertices[3, 1], vertices[3, 2]);

            this.isTransparentField = nativeWindowField.transparent;
            
        }

        public string WindowReference
        {
            get
            {
                return this.windowReferenceField;
            }
        }

        public double? VSC
        {
            get
            {
                return this.vscField;
            }
            set
            {
                vscField = value;
            }
        }

        public APSH APSH
        {
            get
            {
                return apshField;
            }
            set
            {
                apshField = value;
            }
        }

        public double Area
        {
            get
            {
                return this.areaField;
            }
            set
            {
                this.areaField = value;
            }
        }

        public double Orientation
        {
            get
            {
                return orientationField;
            }
            set
            {
                orientationField = value;
            }
        }

        public Zone ParentZone
        {
            get
            {
                return this.parentZoneField;
            }
            set
            {
                this.parentZoneField = value;
            }
        }

        /// <summary>
        /// Created on first read, so the constructor's four writes through this property land on
        /// one shared instance.
        /// </summary>
        public WindowLocation Location
        {
            get
            {
                if (locationField == null)
                {
                    locationField = new WindowLocation();
                }

                return locationField;
            }
        }

        public bool IsTransparent
        {
            get
            {
                return this.isTransparentField;
            }
        }

        /// <summary>
        /// Computed once from the native window: only a position type of 1 counts as a rooflight,
        /// and every other value is cached as false.
        /// </summary>
        public bool isRooflight
        {
            get
            {
                if (!isRooflightField.HasValue)
                {
                    if (this.nativeWindowField.positionType == 1)
                    {
                        this.isRooflightField = true;
                    }
                    else
                    {
                        this.isRooflightField = false;
                    }
                }

                return this.isRooflightField.Value;
            }
        }

        /// <summary>
        /// Read from the native window on first access and cached; a null native name is read again
        /// next time.
        /// </summary>
        public string ElementName
        {
            get
            {
                if (elementNameField == null)
                {
                    elementNameField = nativeWindowField.name;
                }

                return elementNameField;
            }
        }
    }

    /// <summary>
    /// Four corner points of a window, kept in the order the native document supplied them.
    /// </summary>
    public class WindowLocation
    {
        public Point3D pointA,pointB,pointC,pointD;

        public double normalAngle()
        {
            Point3D vectorAB = new Point3D(pointB.X - pointA.X, pointB.Y - pointA.Y, pointB.Z-pointA.Z);
            Point3D vectorBC = new Point3D(pointC.X - pointA.X, pointC.Y-pointA.Y, pointC.Z - pointC.Z);


            return 0.0;
        }

        /// <summary>
        /// An overload, not an override of object.Equals. It matches only when each corner equals
        /// the corner of the same letter within toleranceMeters, so the same rectangle listed from
        /// another starting corner does not match.
        /// </summary>
        public bool Equals(WindowLocation location, double toleranceMeters)
        {
            if(
                location.pointA.areEqual(this.pointA,toleranceMeters) &&
                location.pointB.areEqual(this.pointB,toleranceMeters) &&
                location.pointC.areEqual(this.pointC,toleranceMeters) &&
                location.pointD.areEqual(this.pointD,toleranceMeters)
                )
            {
                return true;
            }

            return false;
        }


    }

    /// <summary>
    /// Wrapper around a native zone that caches each native value on first read; the tag-based
    /// values are reset by RefreshTags or by their setters.
    /// </summary>
    public class Zone
    {
        TAS3D.Zone zoneField;

        private Guid guidField;

        T3DDocument T3DDocumentField;

        DaylightResults daylightResultsField;

        string floorNameField;
        string roomUseField;

        double? floorAreaField;

        string buildingNameField;
        List<string> tagsField;

        private bool? isExternalField;

        private bool? isUsedField;

        string nameField = "";

        private ZoneSet zoneSetField;

        private Dictionary<string, Window> windowsField;


        /// <summary>
        /// Constructor for a Daylight Module Zone based on an exisiting TAS Zone
        /// </summary>
        public Zone(TAS3D.Zone tasZone, T3DDocument tdoc)
        {
            

            this.zoneField = tasZone;

            // The native GUID string is parsed here; a string not in a Guid format makes the
            // constructor throw FormatException.
            this.guidField = new Guid(tasZone.GUID);

            this.T3DDocumentField = tdoc;

            

            

        }

        public Guid GUID
        {
            get
            {
                return this.guidField;
            }
        }

        public string Name
        {
            get
            {
                // An empty string marks the name as not yet read, so a zone whose native name is
                // empty is read again on every access.
                if (this.nameField == "")
                {
                    this.nameField = this.zoneField.name;
                }

                return this.nameField;
            }
        }

        /// <summary>
        /// Created once per zone on first read, with this zone as its owner.
        /// </summary>
        public DaylightResults DaylightResults
        {
            get
            {
                if(daylightResultsField==null)
                {
                    daylightResultsField = new DaylightResults(this);
                }

                return daylightResultsField;
            }
        }

        internal TAS3D.Zone nativeZone
        {
            get
            {
                return this.zoneField;
            }
        }

        /// <summary>
        /// The first read caches the native floor area. The setter only replaces the cached value
        /// and does not write to the native zone, and ClearFloorArea makes the next read fetch the
        /// native value again.
        /// </summary>
        public double FloorArea
        {
            get
            {
                if (this.floorAreaField == null)
                {
                    this.floorAreaField = zoneField.floorArea;
                }

                return floorAreaField.Value;
            }
            set {
                floorAreaField = value;
            }
        }

        /// <summary>
        /// Drops the cached area, so the next read takes the native value again.
        /// </summary>
        public void ClearFloorArea()
        {
            floorAreaField = null;
        }

        public string FloorName
        {
            get
            {
                // Check if the FloorName has already bene computed
                if (this.floorNameField != null)
                {
                    return this.floorNameField; // If so, return the var
                }

                // Only the first floor name returned is used; a null result is not cached, so the
                // lookup runs again on the next read.
                List<string> floorNames = this.T3DDocumentField.getFloor(this);

                // Just take the first floor name.
                if (floorNames != null)
                {
                    floorNameField = floorNames[0];
                }

                return floorNameField;

            }
        }

        /// <summary>
        /// Room use is the first tag that contains "RU_" anywhere, returned whole: tags ["L1",
        /// "RU_Office"] give "RU_Office". With no match the getter returns null and caches nothing.
        /// </summary>
        public string RoomUse
        {
            get
            {
                // Check if the RoomUse has already been computed
                if (this.roomUseField == null)
                {
                    List<string> roomUseNames = this.getTagsContaining("RU_");

                    if (roomUseNames.Count == 0)
                    {
                        return roomUseField;
                    }

                    this.roomUseField = roomUseNames[0];

                }

                return this.roomUseField;

            }
            // Removes every tag containing "RU_" from the native zone, then adds the value as a
            // new tag; the value must itself contain "RU_" for the getter to find it. Clearing
            // both caches makes the next read rebuild the tag list from the native zone.
            set {

                foreach (string roomuse in this.getTagsContaining("RU_"))
                {
                    nativeZone.RemoveTag(roomuse);
                }

                if (value != null)
                {
                    nativeZone.AddTag(value);
                }
                
                tagsField = null;
                roomUseField = null;

                
            }
        }

        /// <summary>
        /// Same scheme as RoomUse with the "BR_" pattern: the first matching tag is cached, and
        /// with no match null is returned uncached.
        /// </summary>
        public string BuildingName
        {
            get
            {
                if (this.buildingNameField == null)
                {
                    if (this.getTagsContaining("BR_").Count > 0)
                    {
                        this.buildingNameField = this.getTagsContaining("BR_")[0];
                    }


                }

                return this.buildingNameField;

            }
            // Replaces every "BR_" tag on the native zone with the value, or only removes them
            // when value is null, then drops the tag and name caches.
            set
            {

                foreach (string building in this.getTagsContaining("BR_"))
                {
                    nativeZone.RemoveTag(building);
                }

                if (value != null)
                {
                    nativeZone.AddTag(value);
                }
                

                tagsField = null;
                buildingNameField = null;
            }

        }

        /// <summary>
        /// Copies the native tags into a list once. The list returned is the cache itself, so
        /// callers who change it alter what getTagsContaining sees, but not the native zone.
        /// </summary>
        public List<String> Tags
        {
            get
            {

                if (tagsField == null)
                {
                    string[] buffer = zoneField.GetTags();

                    tagsField = new List<string>();

                    for (int i = 0; i < buffer.Length; i++)
                    {
                        tagsField.Add(buffer[i]);
                    }
                            
                    
                }

                return tagsField;
            }
        }
        

        public T3DDocument ParentDocument
        {
            get
            {
                return T3DDocumentField;
            }
        }

        /// <summary>
        /// Case-sensitive substring match against the cached tags; returns a new list in tag order,
        /// empty when nothing matches.
        /// </summary>
        public List<string> getTagsContaining(string pattern)
        {
            List<string> foundTags = new List<string>();

            foreach(string tag in Tags)
            {
                if(tag.Contains(pattern))
                {
                    foundTags.Add(tag);
                }

            }

            return foundTags;
        }

        /// <summary>
        /// Cached after the first read, so later changes to the native zone are not seen.
        /// </summary>
        public bool isExternal
        {
            get
            {
                if(!this.isExternalField.HasValue)
                {
                    this.isExternalField = zoneField.external;
                }
                return this.isExternalField.Value;
            }
        }

        /// <summary>
        /// The native value is converted with Convert.ToBoolean and cached after the first read.
        /// </summary>
        public bool IsUsed
        {
            get
            {
                if (!this.isUsedField.HasValue)
                {
                    this.isUsedField = Convert.ToBoolean(this.zoneField.isUsed);
                }
                return this.isUsedField.Value;
            }
        }

        /// <summary>
        /// One ZoneSet wrapper per zone, built from the native zone set on first read.
        /// </summary>
        public ZoneSet ZoneSet
        {
            get
            {
                if (zoneSetField == null)
                {
                    zoneSetField = new ZoneSet(this.nativeZone.zoneSet);
                }

                return zoneSetField;
            }
        }

        /// <summary>
        /// Drops the cached tag list and the room use and building name derived from it, so each is
        /// read again from the native zone.
        /// </summary>
        public void RefreshTags()
        {
            this.tagsField = null;
            this.buildingNameField = null;
            this.roomUseField = null;
        }

        /// <summary>
        /// Fills the dictionary with windows within the zone
        /// </summary>
        public Dictionary<string, Window> Windows
        {

            // On first read the dictionary is assigned before the parent document's GetWindowData
            // is called, so it is non-null while that call runs. If the call throws, a warning is
            // logged and a separate empty dictionary is returned. windowsField keeps the
            // dictionary already assigned, so later reads return it without calling GetWindowData
            // again.
            get
            {
                if (this.windowsField == null)
                {
                    try
                    {
                        windowsField = new Dictionary<string, Window>();

                        this.ParentDocument.GetWindowData();
                    }
                    catch (Exception ex)
                    {
                        MsgLog.getLog().addEntry(new Entry(Stage.Simulation, EntryType.Warning, "Could not get window data.",this.nameField));
                        return new Dictionary<string, Window>();
                    }

                }

                return this.windowsField;
            }
        }

        /// <summary>
        /// True once the window dictionary exists, even if it holds no windows; reading Windows or
        /// calling addMergeWindow creates it.
        /// </summary>
        public bool hasWindowData
        {
            get
            {
                if (windowsField == null)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
        }
        
        /// <summary>
        /// Returns the value at that position in the dictionary's enumeration order, which
        /// Dictionary does not guarantee. Reading Windows first loads window data if needed. An
        /// index at or above the count, or a negative index, gives null.
        /// </summary>
        public Window getWindow(int index)
        {
            if (this.Windows.Count > index)
            {
                uint i = 0;
                foreach (KeyValuePair<string, Window> pair in this.windowsField)
                {
                    if (index == i)
                    {
                        return pair.Value;
                    }
                    else
                    {
                        i++;

                        if (index < i)
                        {
                            return null;
                        }
                    }

                }
            }

            return null;


        }

        /// <summary>
        /// A window with a new reference is added as is. For an existing reference the stored
        /// Window object is kept. It takes the new APSH only when AnnualSunnyHoursCount is
        /// non-null, and the new VSC only when it is non-null, so merging a VSC-only window leaves
        /// an earlier APSH in place. Creating the dictionary here means a later Windows read will
        /// not call GetWindowData.
        /// </summary>
        public void addMergeWindow(Window newWindow)
        {
            
            
            if (windowsField == null)
            {
                this.windowsField = new Dictionary<string, Window>();
            }

            if (this.windowsField.ContainsKey(newWindow.WindowReference))
            {
                // Set the values only if they are not null
                if (newWindow.APSH.AnnualSunnyHoursCount != null)
                {
                    this.windowsField[newWindow.WindowReference].APSH = newWindow.APSH;
                }

                if (newWindow.VSC != null)
                {
                    this.windowsField[newWindow.WindowReference].VSC =
                        newWindow.VSC;
                }

            }
            else
            {
                this.windowsField.Add(newWindow.WindowReference, newWindow);
            }
        }

        /// <summary>
        /// Linear scan over the values; when the dictionary is filled by addMergeWindow, its keys
        /// are these same references.
        /// </summary>
        public Window getWindow(string windowRef)
        {
            foreach (Window win in Windows.Values)
            {
                if (win.WindowReference == windowRef)
                {
                    return win;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns the first window whose four corners each match the corner of the same letter
        /// within toleranceMeters. Corners given in another order do not match, and null means no
        /// window matched.
        /// </summary>
        public Window getWindowViaCoordinates(WindowLocation location, double toleranceMeters)
        {
            Point3D pA = location.pointA;
            Point3D pB = location.pointB;
            Point3D pC = location.pointC;
            Point3D pD = location.pointD;

            foreach (Window win in Windows.Values)
            {
                if (
                    win.Location.pointA.areEqual(pA,toleranceMeters) &&
                    win.Location.pointB.areEqual(pB, toleranceMeters) &&
                    win.Location.pointC.areEqual(pC, toleranceMeters) &&
                    win.Location.pointD.areEqual(pD, toleranceMeters)
                    )
                {
                    return win;
                }


            }

            return null;
        }

        /// <summary>
        /// Null when the window dictionary has not been created. Otherwise true only when every
        /// window has exactly the same Orientation, with no tolerance: 90 and 90 give true, 90 and
        /// 90.001 give false. An empty dictionary gives true.
        /// </summary>
        public bool? litFromSingleFascade
        {
            get
            {
                if (windowsField == null)
                    return null;

                double? previousOrientation=null;
                foreach (Window winRef in windowsField.Values)
                {

                    if (previousOrientation == null)
                    {
                        previousOrientation = (double)winRef.Orientation;
                    }

                    if (winRef.Orientation != previousOrientation)
                    {
                        return false;
                    }

                }

                return true;
            }
        }

        
        
    }

    /// <summary>
    /// Name is read from the native zone set on first access and cached.
    /// </summary>
    public class ZoneSet
    {
        zoneSet zoneSetField;

        string nameField;

        public ZoneSet(TAS3D.zoneSet zoneset)
        {
            this.zoneSetField = zoneset;
        }

        
        
        public string Name
        {
            get
            {
                if (this.nameField == null)
                {
                    this.nameField = this.zoneSetField.name;
                }

                return this.nameField;
            }
        }
    }
}

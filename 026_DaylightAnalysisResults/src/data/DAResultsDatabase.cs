/*
 * Holds the result objects of the daylight and sunlight calculations, each result carrying an
 * existing and a proposed value. Set classes keep one result per zone in a dictionary keyed by
 * zone name; the VSC set uses a list instead. Every per-zone or per-window result derives from
 * resSingleBase, which finds its room data by looking up its parent zone name in the shared
 * DAResultDocument.data. Lit-area results hold two wrLuxGrid objects and work out lit areas,
 * daylight factors and EFZ losses from them when read. Window results find orientation, area and
 * element name through getWindow, using the existing window reference.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using DaylightAnalysis;
using TAS3D;
using EDSL.Controls.TasDrawZones;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using DaylightAnalysisResults;
using DaylightAnalysisResults.XMLSerialization;
using DaylightAnalysisResults.data;

namespace DaylightAnalysisResults.data
{
    /// <summary>
    /// This class represents the sunlight hours results of a single window.
    /// </summary>
    public class winResAPSH : resSingleBase, IXMLSerialise
    {
        public virtual Guid Id { get; set; }

        /// <summary>
        /// Each public property below reads and writes one of these protected internal values. Both
        /// levels are virtual, so an override can replace either the storage or the wrapper.
        /// </summary>
        protected internal virtual string windowReferenceExisting { get; set; }
        protected internal virtual string windowReferenceProposed { get; set; }
        protected internal virtual int annualHoursExisting { get; set; }
        protected internal virtual int annualHoursProposed { get; set; }
        protected internal virtual int winterHoursExisting { get; set; }
        protected internal virtual int winterHoursProposed { get; set; }
        protected internal virtual bool[] annualSunnyHoursExisting { get; set; }
        protected internal virtual bool[] annualSunnyHoursProposed { get; set; }

        /// <summary>
        /// returns the reference to the existing window.
        /// </summary>
        public virtual string WindowReferenceExisting { get { return windowReferenceExisting; } set { windowReferenceExisting = value; } }
        public virtual string WindowReferenceProposed { get { return windowReferenceProposed; } set { windowReferenceProposed = value; } }
        public virtual int AnnualHoursExisting { get { return annualHoursExisting; } set { annualHoursExisting = value; } }
        public virtual int AnnualHoursProposed { get { return annualHoursProposed; } set { annualHoursProposed = value; } }
        public virtual int WinterHoursExisting { get { return winterHoursExisting; } set { winterHoursExisting = value; } }
        public virtual int WinterHoursProposed { get { return winterHoursProposed; } set { winterHoursProposed = value; } }

        /// <summary>
        /// Returns the Azmuth angle of the window.
        /// </summary>
        public virtual float WindowOrientation
        {
            get
            {
                // The window is looked up again on every read, and only by the existing reference;
                // the proposed reference is not used here. When getWindow finds nothing, the
                // result is -1.
                wrWindow window = DAResultDocument.data.getWindow(windowReferenceExisting);
                if (window != null)
                {
                    return window.Orientation;
                }

                return -1;
            }
        }

        /// <summary>
        /// Returns the Building element this window belongs to 
        /// </summary>
        public virtual string BuildingElementName
        {
            get
            {
                // An unknown reference gives an empty string, not null. resVSC.BuildingElement
                // gives "??" for the same case, so the two classes differ when a window is
                // missing.
                wrWindow window = DAResultDocument.data.getWindow(windowReferenceExisting);
                if (window != null)
                {
                    return window.BuildingElementName;
                }

                return "";
            }
        }

        /// <summary>
        /// Returns the Area size of the window.
        /// </summary>
        public virtual float WindowArea
        {
            get
            {
                // Same lookup as WindowOrientation. A missing window again gives -1, so callers
                // can tell that case apart only if real areas are not negative.
                wrWindow window = DAResultDocument.data.getWindow(windowReferenceExisting);
                if (window != null)
                {
                    return window.Area;
                }

                return -1;
            }
        }

        public virtual bool[] AnnualSunnyHoursExisting { get { return annualSunnyHoursExisting; } set { annualSunnyHoursExisting = value; } }
        public virtual bool[] AnnualSunnyHoursProposed { get { return annualSunnyHoursProposed; } set { annualSunnyHoursProposed = value; } }

        /// <summary>
        /// The four Zone* properties below read zone totals through this link. None of the code
        /// here assigns it, so each of them returns -1 until a zoneResAPSH is set.
        /// </summary>
        public virtual ReportCode.zoneResAPSH parentObject { get; set; }

        public virtual int ZoneAnnualHoursExisting
        {
            get
            {
                if(parentObject == null)
                {
                    return -1;
                }
                else
                {
                    return parentObject.ZoneAnnualHoursExisting;
                }
            }
        }
        public virtual int ZoneAnnualHoursProposed {
            get
            {
                if (parentObject == null)
                {
                    return -1;
                }
                else
                {
                    return parentObject.ZoneAnnualHoursProposed;
                }
            }
        }
        public virtual int ZoneWinterHoursExisting {
            get
            {
                if (parentObject == null)
                {
                    return -1;
                }
                else
                {
                    return parentObject.ZoneWinterHoursExisting;
                }
            }
        }
        public virtual int ZoneWinterHoursProposed {
            get
            {
                if (parentObject == null)
                {
                    return -1;
                }
                else
                {
                    return parentObject.ZoneWinterHoursProposed;
                }
            }
        }

        public override void Serialise(XmlWrapper node)
        {
        }
    }

/// <summary>
/// This results class contains the total daylight distribution results for each zone. It is implemented using NHibernate.
/// </summary>
public class resDaylightDistributionSet : IXMLSerialise
    {

    public virtual Guid Id { get; set; }

    /// <summary>
    /// Keyed by zone name. The constructor starts it empty, so it is null only if null is assigned
    /// later.
    /// </summary>
    public virtual IDictionary<string, resDaylightDistribution> Results { get; set; }

    public resDaylightDistributionSet()
    {
        Results = new Dictionary<string, resDaylightDistribution>();
    }

    void IXMLSerialise.Serialise(XmlWrapper node)
    {
    }
}

/// <summary>
/// This class represents a single daylight distribution zone result.
/// </summary>
public class resDaylightDistribution : resGenericLitAreaResult, IXMLSerialise
    {
    public virtual Guid DDResult_Id { get; set; }
    public resDaylightDistribution()
	{
    }

    /// <summary>
    /// The base constructor stores the same name as well, so both calls write the same value into
    /// resSingleBase.
    /// </summary>
    public resDaylightDistribution(string parentZoneName) : base(parentZoneName)
    {
        setParentZoneName(parentZoneName);
    }

    public override void Serialise(XmlWrapper node)
    {
        base.Serialise(node);
    }
    }

    /// <summary>
    /// This results class holds the daylight factor calculation results.
    /// </summary>
    public class resDaylightFactorSet : IXMLSerialise
    {
        public virtual Guid Id
        {
            get; set;
        }
        
        /// <summary>
        /// The dictionary key is the zone name.
        /// </summary>
        public virtual IDictionary<string, resDaylightFactor> Results { get; set; }

    public resDaylightFactorSet() {
        // Starts empty so callers can add zone results without a null check.
        Results = new Dictionary<string, resDaylightFactor>();
    }

    void IXMLSerialise.Serialise(XmlWrapper node)
    {
    }
}

    /// <summary>
    /// This class represents a single daylight factor zone result.
    /// </summary>
    public class resDaylightFactor : resGenericLitAreaResult, IXMLSerialise
    {
        public virtual Guid DFResult_Id { get; set; }

        /// <summary>
        /// Daylight-factor grids built from the lux grids on first read and then kept. Null means a
        /// grid has not been built yet. Assigning a new lux grid later does not clear these.
        /// </summary>
        private LightResult[,] existingDFResultsGrid;
        private LightResult[,] proposedDFResultsGrid;

        /// <summary>
        /// These read the DaylightFactor member of each LuxGrid directly and do not depend on the
        /// cached grids below.
        /// </summary>
        public virtual double ExistingDaylightFactor { get { return existingLuxGrid.DaylightFactor; } }
        public virtual double ProposedDaylightFactor { get { return proposedLuxGrid.DaylightFactor; } }

        public virtual LightResult[,] ExistingDFResultsGrid
        {
            get
            {
                // The grid is built once. The out argument fills existingMaxPointDF in the same
                // pass, so the grid and its maximum come from one calculation.
                if (existingDFResultsGrid == null) existingDFResultsGrid = createDFGrid(existingLuxGrid.toLightResult(), (float)existingLuxGrid.ExternalGroundLux, out existingMaxPointDF);
                return existingDFResultsGrid;
            }
        }

        private float existingMaxPointDF = -1;
        public virtual float ExistingMaxPointDF {
            get
            {
                // -1 marks an unset maximum, so reading this first also builds and caches the
                // grid. If the lux grid has no non-null cells, the maximum stays -1 and every read
                // builds the grid again.
                if (existingMaxPointDF == -1)
                {
                    existingDFResultsGrid = createDFGrid(existingLuxGrid.toLightResult(), (float)existingLuxGrid.ExternalGroundLux, out existingMaxPointDF);
                }
                return existingMaxPointDF;
            }
        }

        public virtual LightResult[,] ProposedDFResultsGrid
        {
            get
            {
                // Same lazy build as the existing grid, filling proposedMaxPointDF along the way.
                if (proposedDFResultsGrid == null) proposedDFResultsGrid = createDFGrid(proposedLuxGrid.toLightResult(), (float)proposedLuxGrid.ExternalGroundLux, out proposedMaxPointDF);
                return proposedDFResultsGrid;
            }
        }

        private float proposedMaxPointDF = -1;
        public virtual float ProposedMaxPointDF
        {
            get
            {
                // Same -1 check as ExistingMaxPointDF. The grid is rebuilt whenever the maximum is
                // still -1.
                if (proposedMaxPointDF == -1)
                {
                    proposedDFResultsGrid = createDFGrid(proposedLuxGrid.toLightResult(), (float)proposedLuxGrid.ExternalGroundLux, out proposedMaxPointDF);
                }
                return proposedMaxPointDF;
            }
        }

        public resDaylightFactor()
		{
        }

        public resDaylightFactor(string parentZoneName)
        {
            setParentZoneName(parentZoneName);
        }

        /// <summary>
        /// Turns a lux grid into a daylight-factor grid of the same shape, each value being V /
        /// groundLux × 100. For example, 200 lux under 10000 lux of ground light gives 2. The
        /// highest factor found is returned through maxDF.
        /// </summary>
        private LightResult[,] createDFGrid(LightResult[,] luxGrid, float groundLux, out float maxDF)
        {
            LightResult[,] DFGrid = new LightResult[luxGrid.GetLength(0), luxGrid.GetLength(1)];
            // Starting at -1 lets the first non-null cell with a non-negative factor become the
            // maximum.
            maxDF = -1;
            for (int i = 0; i < DFGrid.GetLength(0); i++)
            {
                for (int j = 0; j < DFGrid.GetLength(1); j++)
                {
                    // Null cells are skipped and stay null in the output, so gaps in the lux grid
                    // stay gaps in the DF grid.
                    if (luxGrid[i, j] != null)
                    {
                        // A groundLux of 0 gives infinite factors, or NaN where V is also 0, and a
                        // NaN factor never replaces the maximum.
                        if (maxDF < (luxGrid[i, j].V / groundLux) * 100)
                        {
                            maxDF = (luxGrid[i, j].V / groundLux) * 100;
                        }

                        // X, Y and GridSize are copied from the source cell, and only the value is
                        // changed into a factor.
                        DFGrid[i, j] = new LightResult(luxGrid[i, j].X, luxGrid[i, j].Y, (luxGrid[i, j].V / groundLux) * 100, luxGrid[i, j].GridSize);
                    }
                }
            }
            return DFGrid;
        }

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
            base.Serialise(node);
        }
        #endregion
}

    /// <summary>
    /// Shared base for per-zone results worked out on a lux grid. It holds the existing and
    /// proposed grids plus the calculation settings, and turns grid fractions into areas using
    /// RoomFloorArea.
    /// </summary>
    public class resGenericLitAreaResult : resSingleBase, IXMLSerialise
    {
        protected wrLuxGrid existingLuxGrid;
        protected wrLuxGrid proposedLuxGrid;

        public virtual wrDaylightSettings CalcSettings
        {
            get;
            set;
        }

        /// <summary>
        /// This is the full Lux grid of the existing design.
        /// </summary>
        public virtual wrLuxGrid ExistingLuxGrid { get { return existingLuxGrid; } set { existingLuxGrid = value; } }

        /// <summary>
        /// This is the full Lux grid of the proposed design.
        /// </summary>
        public virtual wrLuxGrid ProposedLuxGrid { get { return proposedLuxGrid; } set { proposedLuxGrid = value; } }

        /// <summary>
        /// The value of calculateFractionLuxAbove(0) is scaled by the room's floor area. For
        /// example, 0.75 in a room of 20 gives 15. This throws if the grid was never assigned.
        /// </summary>
        public virtual double LitAreaExisting { get { return existingLuxGrid.calculateFractionLuxAbove(0) * RoomFloorArea; } }
        public virtual double LitAreaProposed { 
            get 
            {
                return proposedLuxGrid.calculateFractionLuxAbove(0) * RoomFloorArea;
            } 
        }

        /// <summary>
        /// Returns the daylight calculation accuracy type as text.
        /// </summary>
        public virtual string Accuracy { get { return CalcSettings.DaylightAccuracyType.ToString(); } }
        /// <summary>
        /// All of these settings readers go through CalcSettings and fail with a
        /// NullReferenceException if it was never assigned.
        /// </summary>
        public virtual double WorkingPlaneHeight { get { return CalcSettings.WorkingPlaneHeight; } }
        public virtual double AreaMarginWalls { get { return CalcSettings.AreaMarginWalls; } }
        public virtual double GridSize { get { return CalcSettings.GridSize; } }
        /// <summary>
        /// Formatted with DateTime.ToString(), so the text follows the current culture.
        /// </summary>
        public virtual string CalculationDate { get { return CalcSettings.CalculationDateTime.ToString(); } }

        public resGenericLitAreaResult()
        {

        }

        /// <summary>
        /// The zone name is stored in resSingleBase. Subclass constructors that call this one
        /// therefore inherit the link to ZoneData.
        /// </summary>
        public resGenericLitAreaResult(string parentZoneName)
        {
            setParentZoneName(parentZoneName);
        }

        public override void Serialise(XmlWrapper node)
        {
        }
    }

    /// <summary>
    /// This results class contains the total potential of view results for each zone.
    /// </summary>
    public class resPOSet : IXMLSerialise
    {
        public virtual Guid Id
        {
            get;
            set;
        }

        /// <summary>
        /// The key is the zone name.
        /// </summary>
        public virtual IDictionary<string, resPO> Results { get; set; }
        public virtual POSettings Settings { get; set; }

        public resPOSet()
        {
            // Starts empty; entries are keyed by zone name.
            Results = new Dictionary<string, resPO>();
        }

        void IXMLSerialise.Serialise(XmlWrapper node)
        {
        }
    }

    /// <summary>
    /// This class represents a single potential of view zone result.
    /// </summary>
    public class resPO : resGenericLitAreaResult, IXMLSerialise
    {
        public virtual Guid Id
        {
            get;
            set;
        }
        public resPO()
		{
        }

        /// <summary>
        /// The base constructor also stores the name, so the repeated call writes the same value.
        /// </summary>
        public resPO(string parentZoneName) : base(parentZoneName)
        {
            setParentZoneName(parentZoneName);
        }
        /// <summary>
        /// A write-only input. Both PO lit-area getters read this threshold and throw until it has
        /// been set.
        /// </summary>
        public virtual int TwoHours { set { twoHours = value; } }
        int? twoHours = null;
        public virtual double ExistingPOLitArea 
        {
            get
            {
                if (!twoHours.HasValue) throw new Exception("The interval was not passed across to the PO results object.");

                // The stored interval is used as the lux threshold, with the same true flag that
                // the EFZ code passes, and the result is scaled by the room's floor area.
                return existingLuxGrid.calculateFractionLuxAbove(twoHours.Value, true) * RoomFloorArea;
            }
        }

        public virtual double ProposedPOLitArea
        {
            get
            {
                if (!twoHours.HasValue) throw new Exception("The interval was not passed across to the PO results object.");

                // Same calculation on the proposed grid. It also throws if the interval was never
                // set.
                return proposedLuxGrid.calculateFractionLuxAbove(twoHours.Value, true) * RoomFloorArea;
            }
        }

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
            base.Serialise(node);
        }
        #endregion
    }

    /// <summary>
    /// Base for every single result. It stores only the parent zone name and the optional report
    /// images, and looks up all room data by that name on each read.
    /// </summary>
    public class resSingleBase : IXMLSerialise
    {
        /// <summary>
        /// This field contains the Zone name that this result surrounds. It is a way of linking the Zone data gathered earlier, to these results.
        /// </summary>
        private string parentZoneName { get; set; }

        /// <summary>
        /// Each of these forwards to ZoneData, so each read repeats the lookup in ZoneData below.
        /// </summary>
        public virtual string BuildingReference { get { return ZoneData.BuildingRef; } }
        public virtual string FloorReference { get { return ZoneData.FloorRef; } }
        public virtual string RoomReference { get { return ZoneData.Name; } }
        public virtual string RoomUse { get { return ZoneData.RoomUseProp; } }

        public virtual double RoomFloorArea { get { return ZoneData.FloorArea; } }

        /// <summary>
        /// Indexes DAResultDocument.data.ZoneData by parentZoneName on every access. Objects made
        /// with a parameterless constructor have no name until setParentZoneName runs, so that call
        /// must come before any room property is read.
        /// </summary>
        public virtual ZoneData ZoneData { get { return DAResultDocument.data.ZoneData[parentZoneName]; } }

        public virtual void setParentZoneName(string name)
        {
            parentZoneName = name;
        }

        #region Serialisation
        public virtual void Serialise(XmlWrapper node)
        {
        }

        #endregion

        /// <summary>
        /// This stores the current existing image shown to the user during the creation of the report. We'll do this for possible future features. We are doing it to perhaps recreate screenshots that were shown to the user, romove subjectivity from reporgting, etc.
        /// </summary>
        public virtual byte[] CurrentReportImageExisting
        {
            get
            {
                // The bitmap is encoded as JPEG again on each read, using jpegCompression as it is
                // at that moment. A later SetJpegCompression therefore changes the bytes of an
                // image already stored. With no image set, this gives null.
                if (currentReportImageExisting != null)
                    return currentReportImageExisting.SaveJpeg(jpegCompression);
                else
                    return null;
            }
        }

        /// <summary>
        /// Holds the same Bitmap object that was passed in, so later changes to that object show up
        /// in the encoded bytes.
        /// </summary>
        Bitmap currentReportImageExisting = null;
        public virtual void setCurrentReportImageExisting(Bitmap image)
        {
            currentReportImageExisting = image;
        }

        public virtual byte[] CurrentReportImageProposed
        {
            get
            {
                // Same encoding as the existing image, using the shared jpegCompression value.
                if (currentReportImageProposed != null)
                    return currentReportImageProposed.SaveJpeg(jpegCompression);
                else
                    return null;
            }
        }

        Bitmap currentReportImageProposed = null;
        public virtual void setCurrentReportImageProposed(Bitmap image)
        {
            currentReportImageProposed = image;
        }

        /// <summary>
        /// Writes the image as PNG into a memory stream and returns a copy of its bytes. The using
        /// block releases the stream once ToArray has run.
        /// </summary>
        private static byte[] ImageToByte2(Image img)
        {
            using (MemoryStream stream = new MemoryStream())
            {
                img.Save(stream, System.Drawing.Imaging.ImageFormat.Png);
                return stream.ToArray();
            }
        }

        /// <summary>
        /// Quality level passed to SaveJpeg for both images. It is 100 until SetJpegCompression
        /// changes it.
        /// </summary>
        long jpegCompression = 100;

        public virtual void SetJpegCompression(long level)
        {
            jpegCompression = level;
        }
    }

    /// <summary>
    /// This class wraps up a collection of EFZ results. It also stores a single illuminance value as the ground illuminance.
    /// </summary>
    public class resEFZset : IXMLSerialise
    {

        public virtual Guid Id { get; set; }

        /// <summary>
        /// Key is the zone name
        /// </summary>
        public virtual IDictionary<string, resEFZ> Results { get; set; }

        /// <summary>
        /// resEFZ reads this value to turn its sky factor target into a lux threshold.
        /// </summary>
        public virtual double GroundLux { get; set; }

        public resEFZset()
        {
            // Starts empty; entries are keyed by zone name.
            Results = new Dictionary<string, resEFZ>();
        }

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
        }
        #endregion
    }

    /// <summary>
    /// This class represents a single EFZ result.
    /// </summary>
    public class resEFZ : resGenericLitAreaResult, IXMLSerialise
    {
        /// <summary>
        /// Each getter below reruns setSkyFactorTarget while this is false, recalculating all six
        /// values together.
        /// </summary>
        bool isRefreshed = false;

        public virtual Guid Id { get; set; }

        private double litAreaExisting;
        /// <summary>
        /// Hides the base lit-area properties. These values are filled in by setSkyFactorTarget,
        /// which a read runs as the loss reads do.
        /// </summary>
        public virtual double LitAreaExisting 
        {
            get
            {
                if (!isRefreshed)
                {
                    // This refresh reads groundLux, so it throws when the document holds no EFZ
                    // result set.
                    setSkyFactorTarget(targetPercentSkyFactor, groundLux);
                }
                return litAreaExisting;
            }
        }

        private double litAreaProposed;
        public virtual double LitAreaProposed 
        {
            get
            {
                if (!isRefreshed)
                {
                    setSkyFactorTarget(targetPercentSkyFactor, groundLux);
                }
                return litAreaProposed;
            }
        }

        private double frontLoss;
        public virtual double FrontLoss
        {
            get
            {
                if (!isRefreshed)
                {
                    setSkyFactorTarget(targetPercentSkyFactor, groundLux);
                }
                return frontLoss;
            }
        }

        private double firstLoss;
        public virtual double FirstLoss
        {
            get
            {
                if (!isRefreshed)
                {
                    setSkyFactorTarget(targetPercentSkyFactor, groundLux);
                }
                return firstLoss;
            }
        }

        private double secondLoss;
        public virtual double SecondLoss
        {
            get
            {
                if (!isRefreshed)
                {
                    setSkyFactorTarget(targetPercentSkyFactor, groundLux);
                }
                return secondLoss;
            }
        }

        private double makeweightLoss;
        public virtual double MakeweightLoss
        {
            get
            {
                if (!isRefreshed)
                {
                    setSkyFactorTarget(targetPercentSkyFactor, groundLux);
                }
                return makeweightLoss;
            }
        }

        public virtual double EFZResult
        {
            get
            {
                if (!isRefreshed)
                {
                    setSkyFactorTarget(targetPercentSkyFactor, groundLux);
                }

                // Uses the same weights as calcEFZ, so it matches calcEFZ's return value for the
                // losses last stored.
                return (frontLoss * 1.5) + (firstLoss * 1.0) + (secondLoss * 0.5) + (makeweightLoss * 0.25);
            }
        }

        private double groundLux
        {
            get
            {
                // Finds the EFZ result set in the shared document and takes its GroundLux. The set
                // is looked up again on each read.
                if (DAResultDocument.data.getResultSet(CalculationType.EFZ) != null)
                {
                    return ((resEFZset)DAResultDocument.data.getResultSet(CalculationType.EFZ)).GroundLux;
                }

                throw new Exception("Ground lux missing.");
            }
        }

        /// <summary>
        /// The EFZ test requires a sky factor of 0.002. We'll default to that value if a value is not passed through the constructors.
        /// </summary>
        double targetPercentSkyFactor = 0.002;

    

        public resEFZ(){}

        public resEFZ(string parentZoneName)
        {
            setParentZoneName(parentZoneName);
        }

        /// <summary>
        /// The percent argument is multiplied directly by the ground lux. The default 0.002 with
        /// 10000 lux of ground light gives a threshold of 20 lux. Lit areas on both grids are then
        /// measured against that threshold, and the losses are filled in.
        /// </summary>
        public virtual void setSkyFactorTarget(double percent, double groundLux)
        {
            targetPercentSkyFactor = percent;

            double targetSkyIlluminance = percent * groundLux;

            // Uses ZoneData.FloorArea, the same value that RoomFloorArea returns, so both lit
            // areas share the room's area.
            litAreaExisting = existingLuxGrid.calculateFractionLuxAbove(targetSkyIlluminance, true) * ZoneData.FloorArea;
            litAreaProposed = ProposedLuxGrid.calculateFractionLuxAbove(targetSkyIlluminance, true) * ZoneData.FloorArea;

            // The weighted total that calcEFZ returns is discarded here. Only the four losses are
            // kept, and EFZResult recomputes the total from them.
            calcEFZ(ZoneData.FloorArea, litAreaExisting, litAreaProposed, out frontLoss, out firstLoss, out secondLoss, out makeweightLoss);
        }

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
            // setting isRefreshed to false to recalculate (rather than store) the EFZs.
            isRefreshed = false;

            base.Serialise(node);
        }
        #endregion

        /// <summary>
        /// Splits each lit area into four bands of up to 25% of the room, subtracts proposed from
        /// existing band by band, converts the differences back to areas and weights them. Example:
        /// room 20, existing 16 (80%), proposed 8 (40%). The bands are 25/25/25/5 and 25/15/0/0,
        /// the differences 0/10/25/5, and the areas 0/2/5/1. Because 0.4 &lt; 0.5, makeweight folds
        /// into second, giving 0/2/6/0. The result is 2×1.0 + 6×0.5 = 5.
        /// </summary>
        public static double calcEFZ(double roomArea, double litExisting, double litProposed, out double frontLoss, out double firstLoss, out double secondLoss, out double makeweightLoss)
        {
            // Both lit areas become percentages of the room. A room area of 0 makes them infinite
            // or NaN.
            double existingFraction = litExisting / roomArea * 100;
            double proposedFraction = litProposed / roomArea * 100;

            double EdgeDist1 = 0, LitLedgDist1 = 0, OppDist1 = 0, DarkDist1 = 0;

            calcLitPercent(out EdgeDist1, out LitLedgDist1, out OppDist1, out DarkDist1, existingFraction);

            double EdgeDist2 = 0, LitLedgDist2 = 0, OppDist2 = 0, DarkDist2 = 0;
            calcLitPercent(out EdgeDist2, out LitLedgDist2, out OppDist2, out DarkDist2, proposedFraction);

            // A positive difference means the proposed design has less lit area in that band; a
            // negative one means it gained.
            double EdgeResult = EdgeDist1 - EdgeDist2;
            double LitLedgResult = LitLedgDist1 - LitLedgDist2;
            double OppResult = OppDist1 - OppDist2;
            double DarkResult = DarkDist1 - DarkDist2;

            double front = EdgeResult / 100 * roomArea;
            double first = LitLedgResult / 100 * roomArea;
            double second = OppResult / 100 * roomArea;
            double makeweight = DarkResult / 100 * roomArea;

            // When at least half the room stays lit in the proposed design, the third-band loss
            // counts at the makeweight weight of 0.25. Otherwise the makeweight loss is raised to
            // the third-band weight of 0.5. Either way, one of the two ends at 0.
            if ((litProposed / roomArea) >= 0.5)
            {
                makeweight += second;
                second = 0d;
            }
            else
            {
                second += makeweight;
                makeweight = 0d;
            }

            double result = ((front) * 1.5) + ((first) * 1.0) + ((second) * 0.5) + ((makeweight) * 0.25);


            frontLoss = front;
            firstLoss = first;
            secondLoss = second;
            makeweightLoss = makeweight;

            return result;
        }

        /// <summary>
        /// Fills bands of up to 25 percentage points in order. Example: 60 gives 25, 25, 10, 0.
        /// Anything above 100 is dropped, so 110 gives 25 in each band.
        /// </summary>
        public static void calcLitPercent(out double front, out double first, out double second, out double makeweight, double litPercent)
        {
            double EdgeDist = 0, LitLedgDist = 0, OppDist = 0, DarkDist = 0;

            if (litPercent >= 25)
                EdgeDist = 25;
            else
                EdgeDist = litPercent;

            // Each band takes what the earlier bands left over, so a band is non-zero only when
            // every earlier band is full.
            if ((litPercent - EdgeDist) >= 25)
                LitLedgDist = 25;
            else
                LitLedgDist = litPercent - EdgeDist;

            if ((litPercent - EdgeDist - LitLedgDist) >= 25)
                OppDist = 25;
            else
                OppDist = litPercent - EdgeDist - LitLedgDist;

            if ((litPercent - EdgeDist - LitLedgDist - OppDist) >= 25)
                DarkDist = 25;
            else
                DarkDist = litPercent - EdgeDist - LitLedgDist - OppDist;

            front = EdgeDist;
            first = LitLedgDist;
            second = OppDist;
            makeweight = DarkDist;
        }
    }

    public class resVSCSet : IXMLSerialise
    {
        public virtual Guid Id
        {
            get;
            set;
        }

        /// <summary>
        /// Created with the object, so Results starts as an empty list rather than null.
        /// </summary>
        private IList<resVSC> results = new List<resVSC>();
        public virtual IList<resVSC> Results { get { return results; } set { results = value; } }

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
        }
        #endregion
    }

    /// <summary>
    /// This class represents a single VSC result.
    /// </summary>
    public class resVSC : resSingleBase, IXMLSerialise
    {
        public virtual Guid Id { get; set; }

        private float vscExisting;
        private float vscProposed;

        private string existingWindowReference;
        private string proposedWindowReference;

        public virtual float VSCExisting { get { return vscExisting; } set { vscExisting = value; } }
        public virtual float VSCProposed { get { return vscProposed; } set { vscProposed = value; } }

        public virtual string ExistingWindowReference { get { return existingWindowReference; } set { existingWindowReference = value; } }
        public virtual string ProposedWindowReference { get { return proposedWindowReference; } set { proposedWindowReference = value; } }

        public virtual float Orientation { get {
                // Looked up by the existing window reference on each read. It gives -1 when no
                // window matches.
                wrWindow window = DAResultDocument.data.getWindow(existingWindowReference);
                if(window != null)
                {
                    return window.Orientation;
                }

                return -1;
            } }

        public virtual string BuildingElement { get {
                wrWindow window = DAResultDocument.data.getWindow(existingWindowReference);
                if (window != null)
                {
                    return window.BuildingElementName;
                }

                // "??" marks an unknown window here, where winResAPSH gives an empty string.
                return "??";
            } }

        public virtual float Area { get {
                wrWindow window = DAResultDocument.data.getWindow(existingWindowReference);
                if (window != null)
                {
                    return window.Area;
                }

                return -1;
            } }

        #region Constructors

        public resVSC() { }

        public resVSC(string parentZoneName)
        {
            setParentZoneName(parentZoneName);
        }

        #endregion

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
            // The fields are passed by ref so the node can fill them when reading. The same named
            // calls then serve both directions.
            node.Serialise("vscExisting", ref vscExisting);
            node.Serialise("vscProposed", ref vscProposed);
            node.Serialise("existingWindowReference", ref existingWindowReference);
            node.Serialise("proposedWindowReference", ref proposedWindowReference);

            
            // resSingleBase adds its own part after the four VSC fields.
            base.Serialise(node);
        }
        #endregion
    }
}

/*
 * Wraps the TAS calculation settings, the weather year and the lux grids in classes with settable
 * virtual properties, each copying values out of its source object in the constructor. wrLuxGrid
 * also turns its four coordinate arrays into a LightResult grid and writes those arrays and the
 * ground lux to XML and reads them back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TAS3D;
using System.Windows.Forms;
using DaylightAnalysis;
using DaylightAnalysisResults.ReportCode;
using DaylightAnalysisResults.XMLSerialization;
using EDSL.Controls.TasDrawZones;
using TAS3D;

namespace DaylightAnalysisResults.data
{
    /// <summary>
    /// This is the wrapper class for the TAS Daylight calculation results settings. Wrapping the results as it's not possible to create/exchange the TAS object references otherwise.
    /// </summary>
    public class wrDaylightSettings : IXMLSerialise
    {
        public virtual DaylightSkyType SkyType { get; set; }
        /// <summary>
        /// Represents the daylight calculation sky condition setting for this result.
        /// </summary>
        public virtual DaylightSkyCloudiness SkyCloudiness { get; set; }
        public virtual DateTime CalculationDateTime { get; set; }
        public virtual float WorkingPlaneHeight { get; set; }
        public virtual float AreaMarginWalls { get; set; }
        public virtual float GridSize { get; set; }
        public virtual bool UseBuildingGridAngle { get; set; }
        public virtual DaylightAccuracyType DaylightAccuracyType { get; set; }
        public virtual bool OmitExternalSurfaces { get; set; }
        public virtual DaylightSunSky SunAndSky { get; set; }
        public virtual bool IsGlassCompletelyTransparent { get; set; }

        public wrDaylightSettings() { }

        /// <summary>
        /// OmitExternalSurfaces, SunAndSky and IsGlassCompletelyTransparent are not set by this
        /// constructor and keep their default values.
        /// </summary>
        public wrDaylightSettings(DaylightSettings ds)
        {
            SkyType = ds.SkyType;
            SkyCloudiness = ds.SkyClarityField;
            CalculationDateTime = ds.CalculationDate;
            WorkingPlaneHeight = ds.WorkingPlaneHeight;
            AreaMarginWalls = ds.AreaMarginFromWalls;
            UseBuildingGridAngle = ds.BuildingGridAngle;
            // GridSize takes the display grid size of the source settings.
            GridSize = ds.DisplayGridSize;
            DaylightAccuracyType = ds.DaylightAccuracy;
        }

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
        }
        #endregion
    }

    /// <summary>
    /// This is the neatly wrapped class up for T3D's weather year.
    /// </summary>
    public class WeatherSet : IXMLSerialise
    {
        public virtual string Name { get; set; }
        public virtual int Year { get; set; }
        public virtual double Longitude { get; set; }
        public virtual double Latitutde { get; set; }

        public virtual float TimeZone { get; set; }

        public WeatherSet() { }
        public WeatherSet(WeatherYear wyear)
        {
            Name = wyear.Name;
            Year = wyear.Year;
            Longitude = wyear.Longitude;
            Latitutde = wyear.Latitude;
            TimeZone = wyear.TimeZone;
        }

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {

        }
        #endregion
    }

    /// <summary>
    /// This is the wrapper class for a lux grid so that its coordinates and values can be stored and read back.
    /// </summary>
    public class wrLuxGrid : DaylightAnalysis.LuxGrid, IXMLSerialise
    {
        public wrLuxGrid() { }

        /// <summary>
        /// Fills the LuxGrid base fields from the source grid, so toLightResult and the base class
        /// members work on these values.
        /// </summary>
        public wrLuxGrid(DaylightAnalysis.LuxGrid g)
        {
            xGridField = g.X;
            yGridField = g.Y;
            zGridField = g.Z;
            valGridField = g.V;
            externalGroundLuxField = g.ExternalGroundLux;
        }

        private double[] xGrid { get { return xGridField; } set { xGridField = value; } }
        private double[] yGrid { get { return yGridField; } set { yGridField = value; } }
        private double[] zGrid { get { return zGridField; } set { zGridField = value; } }
        private double[] valGrid { get { return valGridField; } set { valGridField = value; } }

        public LightResult[,] toLightResult()
        {
            // Stacks the X, Y, Z and value arrays as the four rows of one 2D array before passing
            // it to CoordinatesToArray.
            return DataConversions.CoordinatesToArray(DataConversions.To2DArray<double>(new double[][] { xGridField, yGridField, zGridField, valGridField }), 3);
        }

        #region Serialisation
        void IXMLSerialise.Serialise(XmlWrapper node)
        {
            List<double> x = new List<double>();
            List<double> y = new List<double>();
            List<double> z = new List<double>();
            List<double> v = new List<double>();

            // When writing, the lists are filled from the grid arrays so the calls below have data
            // to write.
            if (node is XmlWrapperWriter)
            {
                x = xGridField.ToList();
                y = yGridField.ToList();
                z = zGridField.ToList();
                v = valGridField.ToList();
            }

            // The same keys and order are used in both directions, with each list passed by ref so
            // a reader can fill it.
            node.Serialise("x", ref x);
            node.Serialise("y", ref y);
            node.Serialise("z", ref z);
            node.Serialise("v", ref v);
            node.Serialise("groundLux", ref externalGroundLuxField);

            // When reading, the filled lists replace the grid arrays. A node of any other kind
            // leaves the arrays unchanged.
            if (node is XmlWrapperReader)
            {
                xGridField = x.ToArray();
                yGridField = y.ToArray();
                zGridField = z.ToArray();
                valGridField = v.ToArray();
            }
        }
        #endregion
    }
}

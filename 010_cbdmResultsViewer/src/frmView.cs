/*
 * Builds a bar chart of how a zone's sample points split into three lux bands for every working
 * hour of the year. The constructor calls calcAverageMetrics, which loads a zone from the first
 * entry of a zip archive and a named year from a weather file, evaluates every point hour by hour,
 * and returns three equal-length percentage series that fill chart subsets 0 to 2. readLuxResults
 * and averageLuxResults repeat the same loading but return one point's lux or the mean over
 * points.
 */
using Gigasoft.ProEssentials;
using Gigasoft.ProEssentials.Enums;
using Ionic.Zip;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using TasUserPeer;
using GALDAVIA;

namespace cbdmResultsViewer
{
    public partial class frmView : Form
    {
        /// <summary>
        /// Passed unchanged to every NormalCBDMZone constructor below; 365 - 9 evaluates to 356,
        /// followed by 22 to 172 in steps of 30.
        /// </summary>
        private int[] sampleDays = new int[] { 365 - 9, 22, 52, 82, 112, 142, 172 };

        public frmView()
        {
            InitializeComponent();

            pesgo1.PeUserInterface.Scrollbar.MouseDraggingX = true;
            pesgo1.PeUserInterface.Scrollbar.MouseDraggingY = true;

            pesgo1.PePlot.Option.BarGlassEffect = true;

            pesgo1.PePlot.Option.AreaGradientStyle = PlotGradientStyle.NoGradient;
            pesgo1.PePlot.Option.AreaBevelStyle = BevelStyle.None;
            pesgo1.PePlot.Option.SplineGradientStyle = PlotGradientStyle.NoGradient;
            pesgo1.PePlot.Option.SplineBevelStyle = SplineBevelStyle.None;
            pesgo1.PePlot.ZoomWindow.Show = true;
            // Three subsets, one per band from calcAverageMetrics, labelled in the tuple order
            // Item1, Item2, Item3.
            pesgo1.PeData.Subsets = 3;

            pesgo1.PeString.SubsetLabels[0] = "Supplementary";
            pesgo1.PeString.SubsetLabels[1] = "Acceptable";
            pesgo1.PeString.SubsetLabels[2] = "Excessive";

            pesgo1.PeString.YAxisLabel = "%";


            // Points starts at 13 and is set below to the band list length, one entry per working
            // hour of all 365 days.
            pesgo1.PeData.Points = 13;
            pesgo1.PeData.UsingXDataii = true;


            // The whole annual calculation runs synchronously here, so the form exists only once
            // every day and hour is evaluated, and any archive or weather-file failure is thrown
            // from this constructor.
            var metrics = calcAverageMetrics();
            // One count serves all three subsets: the three lists gain an entry in the same loop
            // iteration, so their counts are equal.
            pesgo1.PeData.Points = metrics.Item1.Count;
            double avg = 0;
            for (int point = 0; point < metrics.Item1.Count; point++)
            {
                // ToOADate turns the DateTime into a double day count, the x form that
                // DateTimeMode, switched on after the data, reads as dates.
                pesgo1.PeData.Xii[0, point] = metrics.Item1[point].Time.ToOADate();
                pesgo1.PeData.Y[0, point] = (float)metrics.Item1[point].Value;
                avg += (float)metrics.Item1[point].Value;

            }
            avg /= (float)metrics.Item1.Count;


            for (int point = 0; point < metrics.Item2.Count; point++)
            {
                pesgo1.PeData.Xii[1, point] = metrics.Item2[point].Time.ToOADate();
                pesgo1.PeData.Y[1, point] = (float)metrics.Item2[point].Value;

            }

            for (int point = 0; point < metrics.Item3.Count; point++)
            {
                pesgo1.PeData.Xii[2, point] = metrics.Item3[point].Time.ToOADate();
                pesgo1.PeData.Y[2, point] = (float)metrics.Item3[point].Value;

            }

            pesgo1.PeData.DateTimeMode = true;


            pesgo1.PeUserInterface.Allow.Zooming = AllowZooming.Horizontal;
            pesgo1.PeUserInterface.Scrollbar.ScrollingHorzZoom = true;
            pesgo1.PeUserInterface.Cursor.Mode = CursorMode.DataSquare;
            pesgo1.PeUserInterface.Cursor.PromptTracking = true;
            pesgo1.PeUserInterface.Cursor.PromptStyle = CursorPromptStyle.XYValues;
            pesgo1.PeUserInterface.HotSpot.Data = true;
            pesgo1.PeUserInterface.Cursor.MouseCursorControl = true;
            pesgo1.PeColor.BitmapGradientMode = false;
            pesgo1.PeColor.QuickStyle = QuickStyle.LightLine;
            pesgo1.PeUserInterface.Allow.FocalRect = false;
            pesgo1.PeConfigure.PrepareImages = true;
            pesgo1.PePlot.MarkDataPoints = true;



            pesgo1.PeFont.Fixed = true;

            pesgo1.PeConfigure.CacheBmp = true;

            pesgo1.PeUserInterface.Allow.ZoomStyle = ZoomStyle.Transparent;


            pesgo1.PeGrid.Option.YearLabelType = YearLabelType.Both;

            // Only subset 0 gets an explicit colour, a green with alpha 96 of 255 so it is partly
            // see-through; the other two keep the QuickStyle colours.
            pesgo1.PeColor.SubsetColors[0] = Color.FromArgb(96, 000, 198, 000);



            pesgo1.PePlot.Option.GradientBars = 8;

            pesgo1.PeConfigure.TextShadows = TextShadows.Shadows;
            pesgo1.PeFont.MainTitle.Bold = true;
            pesgo1.PeFont.SubTitle.Bold = true;
            pesgo1.PeFont.Label.Bold = true;

            pesgo1.PePlot.Option.LineShadows = true;
            pesgo1.PeFont.FontSize = FontSize.Medium;

            pesgo1.PeUserInterface.Scrollbar.ScrollingHorzZoom = true;

            pesgo1.PePlot.Allow.StackedData = false;


            pesgo1.PePlot.Method = SGraphPlottingMethod.Bar;
            pesgo1.PeString.MainTitle = "";
            pesgo1.PeString.SubTitle = " ";
            pesgo1.PeSpecial.DpiX = 600;
            pesgo1.PeSpecial.DpiY = 600;

            pesgo1.PeConfigure.RenderEngine = RenderEngine.GDIPlus;

            pesgo1.PeConfigure.AntiAliasGraphics = true;
            pesgo1.PeConfigure.AntiAliasText = true;

        }

        /// <summary>
        /// Returns one sample point's lux for every working hour of the year, with the same zone,
        /// weather and argument setup as calcAverageMetrics; index selects the point passed to
        /// calculateResult.
        /// </summary>
        public List<GraphData.DataPoint> readLuxResults(int index)
        {

            string fPath = Directory.GetCurrentDirectory();
            // Because the second argument is rooted, Path.Combine returns it as is, so the current
            // directory read above has no effect on the path.
            string fPath1 = Path.Combine(fPath, @"C:\fast\East.tcbdm");


            string weather = "C:\\tmp\\cibseweather2005.galdavia";

            NormalCBDMZone zone = new NormalCBDMZone(sampleDays);


            using (ZipFile z = new ZipFile(fPath1))
            {
                using (MemoryStream fs = new MemoryStream())
                {
                    // First throws if the archive has no entries, and only the first entry is
                    // read. Extract leaves the stream at its end, so Position is reset before Load
                    // reads it.
                    z.First().Extract(fs);
                    fs.Position = 0;
                    zone.Load(fs);
                }
            }


            // These argument values are repeated in the other two methods, so changing them here
            // leaves those methods as they were.
            CalculateResultArgs cra = new CalculateResultArgs();
            cra.MapDirect = 145;
            cra.MapDiffuse = 155;
            // Looks up the weather year by name inside the opened document's weather root; the two
            // annual parameters read from it become zero-based arrays on the argument object.
            GALDAVIA.WeatherYear w = TasUserPeer.GALDAVIA_Helper.FindWeatherYear(GALDAVIA_Helper.OpenDocument(weather).weatherRoot, "London TRY");

            object direct = w.GetAnnualParameter(2);
            object diffuse = w.GetAnnualParameter(3);

            cra.peakDirDiffRatio = 2;
            cra.GlobalRadiation = ArrayConvert.ConvertToZeroBasedArray(direct);
            cra.DiffuseRadiation = ArrayConvert.ConvertToZeroBasedArray(diffuse);


            List<GraphData.DataPoint> dp = new List<GraphData.DataPoint>();

            for (int day = 1; day <= 365; day++)
            {
                // Both ends are inclusive, so a zone with StartHour 9 and EndHour 17 yields nine
                // entries per day and 3285 in the year.
                for (int hour = zone.StartHour; hour <= zone.EndHour; hour++)
                {

                    HourlyPointResult res = zone.calculateResult(day, hour, index, cra);
                    // Minute 30 puts each value mid-hour, and hour must lie in 0 to 23 or the
                    // DateTime constructor throws. AddDays(day - 1) counts from the first day, so
                    // day 32, hour 9 lands at 09:30 on the 32nd day; the fixed year is not a leap
                    // year, so 365 days fill it.
                    DateTime dt = new DateTime(2005, 1, 1, hour, 30, 0).AddDays(day - 1);

                    dp.Add(new GraphData.DataPoint(dt, res.Lux));
                }
            }

            return dp;
        }

        /// <summary>
        /// Returns, for each working hour of the year, the mean lux over all sample points of the
        /// zone.
        /// </summary>
        public List<GraphData.DataPoint> averageLuxResults()
        {

            string fPath = Directory.GetCurrentDirectory();
            string fPath1 = Path.Combine(fPath, @"C:\fast\East.tcbdm");


            string weather = "C:\\tmp\\cibseweather2005.galdavia";

            NormalCBDMZone zone = new NormalCBDMZone(sampleDays);


            using (ZipFile z = new ZipFile(fPath1))
            {
                using (MemoryStream fs = new MemoryStream())
                {
                    z.First().Extract(fs);
                    fs.Position = 0;
                    zone.Load(fs);
                }
            }


            CalculateResultArgs cra = new CalculateResultArgs();
            cra.MapDirect = 145;
            cra.MapDiffuse = 155;
            GALDAVIA.WeatherYear w = TasUserPeer.GALDAVIA_Helper.FindWeatherYear(GALDAVIA_Helper.OpenDocument(weather).weatherRoot, "London TRY");

            object direct = w.GetAnnualParameter(2);
            object diffuse = w.GetAnnualParameter(3);

            cra.peakDirDiffRatio = 2;
            cra.GlobalRadiation = ArrayConvert.ConvertToZeroBasedArray(direct);
            cra.DiffuseRadiation = ArrayConvert.ConvertToZeroBasedArray(diffuse);


            List<GraphData.DataPoint> dp = new List<GraphData.DataPoint>();

            for (int day = 1; day <= 365; day++)
            {
                for (int hour = zone.StartHour; hour <= zone.EndHour; hour++)
                {
                    double sum = 0;
                    // Coordinates[0].Length is taken as the number of sample points, and each
                    // index is passed to calculateResult in turn.
                    for (int p = 0; p < zone.Coordinates[0].Length; p++)
                    {

                        HourlyPointResult res = zone.calculateResult(day, hour, p, cra);
                        sum += res.Lux;
                    }

                    // With no points this is 0 divided by 0, which gives NaN for a double rather
                    // than throwing.
                    sum /= zone.Coordinates[0].Length;

                    DateTime dt = new DateTime(2005, 1, 1, hour, 30, 0).AddDays(day - 1);

                    dp.Add(new GraphData.DataPoint(dt, sum));
                }
            }

            return dp;
        }

        /// <summary>
        /// Returns three series of percentages of sample points per hour, in tuple order below 100
        /// lux, 100 up to 3000 lux, and 3000 lux or more, sharing timestamps and length.
        /// </summary>
        public Tuple<List<GraphData.DataPoint>, List<GraphData.DataPoint>, List<GraphData.DataPoint>> calcAverageMetrics()
        {

            string fPath = Directory.GetCurrentDirectory();
            string fPath1 = Path.Combine(fPath, @"C:\fast\East.tcbdm");


            string weather = "C:\\tmp\\cibseweather2005.galdavia";

            NormalCBDMZone zone = new NormalCBDMZone(sampleDays);


            using (ZipFile z = new ZipFile(fPath1))
            {
                using (MemoryStream fs = new MemoryStream())
                {
                    z.First().Extract(fs);
                    fs.Position = 0;
                    zone.Load(fs);
                }
            }


            CalculateResultArgs cra = new CalculateResultArgs();
            cra.MapDirect = 145;
            cra.MapDiffuse = 155;
            GALDAVIA.WeatherYear w = TasUserPeer.GALDAVIA_Helper.FindWeatherYear(GALDAVIA_Helper.OpenDocument(weather).weatherRoot, "London TRY");

            object direct = w.GetAnnualParameter(2);
            object diffuse = w.GetAnnualParameter(3);

            cra.peakDirDiffRatio = 2;
            cra.GlobalRadiation = ArrayConvert.ConvertToZeroBasedArray(direct);
            cra.DiffuseRadiation = ArrayConvert.ConvertToZeroBasedArray(diffuse);

            List<GraphData.DataPoint> dpSup = new List<GraphData.DataPoint>();
            List<GraphData.DataPoint> dpAcc = new List<GraphData.DataPoint>();
            List<GraphData.DataPoint> dpExc = new List<GraphData.DataPoint>();

            for (int day = 1; day <= 365; day++)
            {
                for (int hour = zone.StartHour; hour <= zone.EndHour; hour++)
                {
                    double sumSup = 0;
                    double sumAcc = 0;
                    double sumExc = 0;
                    for (int p = 0; p < zone.Coordinates[0].Length; p++)
                    {

                        HourlyPointResult res = zone.calculateResult(day, hour, p, cra);
                        // 100 counts in the middle band and 3000 in the top band, since each
                        // band's lower edge is tested with >=.
                        if (res.Lux < 100)
                        {
                            sumSup++;
                        }
                        else if (res.Lux >= 100 && res.Lux < 3000)
                        {
                            sumAcc++;
                        }
                        else if (res.Lux >= 3000)
                        {
                            sumExc++;
                        }
                    }


                    // Counts become percentages of the point total: with 20 points and 5 below 100
                    // lux, the first series gets 5 / 20 * 100 = 25 for that hour.
                    int points = zone.Coordinates[0].Length;
                    DateTime dt = new DateTime(2005, 1, 1, hour, 30, 0).AddDays(day - 1);

                    dpSup.Add(new GraphData.DataPoint(dt, sumSup / points * 100.0));
                    dpAcc.Add(new GraphData.DataPoint(dt, sumAcc / points * 100.0));
                    dpExc.Add(new GraphData.DataPoint(dt, sumExc / points * 100.0));
                }
            }

            return new Tuple<List<GraphData.DataPoint>, List<GraphData.DataPoint>, List<GraphData.DataPoint>>(dpSup, dpAcc, dpExc);
        }
    }
}

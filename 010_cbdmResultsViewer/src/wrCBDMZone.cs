/*
 * Wraps a NormalCBDMZone for a results viewer and turns its per-point, per-interval illuminance
 * results into yearly statistics. The calculateCBDMResults overloads call the zone's
 * calculateResult on a minute grid over a 2005 calendar, either for the whole year or for one
 * hour, and group the results by timestamp. calculateUDIs sorts each timestamp's points into lux
 * bands as percentages of the zone's points, and CalculateAnnualMetrics bins those percentages
 * into hourly, weekly or monthly averages stored in UDIs, UDIa, UDIe and UDIt. calcADIResult
 * counts per-point hours that reach a desired lux and zone hours whose minimum exceeds a
 * threshold, and calcAnnualHourlyZoneResults reports average, minimum and maximum lux per
 * timestamp. The heavy loops run days in parallel and report progress through ProgressUpdate.
 */
using Gigasoft.ProEssentials.Enums;
using SpreadsheetLight;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;
using TasUserPeer;

namespace cbdmResultsViewer
{
    /// <summary>
    /// A wrapper class for cbdm zone. It is meant for gui results viewer only.
    /// </summary>
    public class wrCBDMZone
    {
        /// <summary>
        /// Every calculation goes through this zone, and Coordinates[0].Length is used throughout
        /// as the number of points in the zone.
        /// </summary>
        NormalCBDMZone _cbdmZone;

        /// <summary>
        /// Binned percentages of points whose lux is below AcceptableLux, replaced by
        /// CalculateAnnualMetrics through an out argument.
        /// </summary>
        AnnualCBDMResult _UDIs;

        public AnnualCBDMResult UDIs
        {
            get { return _UDIs; }
            set { _UDIs = value; }
        }


        /// <summary>
        /// Binned percentages of points with lux from AcceptableLux up to, but not including,
        /// ExcessiveLux.
        /// </summary>
        AnnualCBDMResult _UDIa;

        public AnnualCBDMResult UDIa
        {
            get { return _UDIa; }
            set { _UDIa = value; }
        }


        /// <summary>
        /// Binned percentages of points whose lux is strictly above ExcessiveLux.
        /// </summary>
        AnnualCBDMResult _UDIe;

        public AnnualCBDMResult UDIe
        {
            get { return _UDIe; }
            set { _UDIe = value; }
        }


        /// <summary>
        /// Binned percentages of points with lux from TargetLux up to, but not including,
        /// ExcessiveLux. This band overlaps the other three.
        /// </summary>
        AnnualCBDMResult _UDIt;

        public AnnualCBDMResult UDIt
        {
            get { return _UDIt; }
            set { _UDIt = value; }
        }


        /// <summary>
        /// The argument is a day of year from 1 to 365 in most callers, but
        /// calcAnnualHourlyZoneResults passes 100 once it has finished.
        /// </summary>
        public delegate void ProgressUpdatedEventHandler(int day);

        /// <summary>
        /// Raised from inside Parallel.For bodies, so handlers can run on several thread-pool
        /// threads at once and in no particular day order.
        /// </summary>
        public event ProgressUpdatedEventHandler ProgressUpdate;

        public wrCBDMZone(NormalCBDMZone zone)
        {
            _cbdmZone = zone;
        }

        public override string ToString()
        {
            return _cbdmZone.Name;
        }

        /// <summary>
        /// Does nothing when there are no subscribers.
        /// </summary>
        private void RaiseProgressUpdateEvent(int day)
        {
            if (ProgressUpdate != null)
            {
                ProgressUpdate(day);
            }
        }

        /// <summary>
        /// Calculates the annual claims based metrics. Results are available in UDIs,UDIa,UDIe,UDIt
        /// </summary>
        /// <param name="args"></param>
        /// <param name="token"></param>
        public void CalculateAnnualMetrics(CalcAnnualMetricArgs args, CancellationToken token = default(CancellationToken))
        {
            // The year is always computed first, so when TimeSpan matches none of the cases the
            // work is discarded and the four properties keep their previous values.
            var uds = calculateUDIs(args, token);
            var udis = uds.Item1;
            var udia = uds.Item2;
            var udie = uds.Item3;
            var udit = uds.Item4;
            switch (args.TimeSpan)
            {
                // Unknown time scales leave UDIs, UDIa, UDIe and UDIt untouched.
                default:
                    return;
                case TimeScale.Daily:
                    // AnalysisPeriod is passed as the time-of-day filter. The daily and weekly
                    // binners treat a null filter as include-all.
                    resultToAnnualXYData_Daily(udis, out _UDIs, args.AnalysisPeriod);
                    resultToAnnualXYData_Daily(udia, out _UDIa, args.AnalysisPeriod);
                    resultToAnnualXYData_Daily(udie, out _UDIe, args.AnalysisPeriod);
                    resultToAnnualXYData_Daily(udit, out _UDIt, args.AnalysisPeriod);

                    break;
                case TimeScale.Weekly:
                    resultToAnnualXYData_Weekly(udis, out _UDIs, args.AnalysisPeriod);
                    resultToAnnualXYData_Weekly(udia, out _UDIa, args.AnalysisPeriod);
                    resultToAnnualXYData_Weekly(udie, out _UDIe, args.AnalysisPeriod);
                    resultToAnnualXYData_Weekly(udit, out _UDIt, args.AnalysisPeriod);
                    break;
                case TimeScale.Monthly:
                    // Unlike the daily and weekly binners, the monthly binner calls IsIncluded
                    // without a null check, so AnalysisPeriod must be non-null here.
                    resultToAnnualXYData_Monthly(udis, out _UDIs, args.AnalysisPeriod);
                    resultToAnnualXYData_Monthly(udia, out _UDIa, args.AnalysisPeriod);
                    resultToAnnualXYData_Monthly(udie, out _UDIe, args.AnalysisPeriod);
                    resultToAnnualXYData_Monthly(udit, out _UDIt, args.AnalysisPeriod);
                    break;
            }
        }

        /// <summary>
        /// based on the definition of UDIs this function calculates its value for annual periods that are hourly calculated and averaged per hour for all the lines in a plan.
        /// </summary>
        /// <param name="UDI">is a list of data points in hours, in which each hour is the averaged value of points in all lines</param>
        /// <param name="UDIx">It is used to hold the reference to the hourly results</param>
        private void resultToAnnualXYData_Daily(List<GraphData.DataPoint> UDI, out AnnualCBDMResult UDIx, AnalysisPeriod hourlyFilter)
        {
            // Averages the percentages into hour-of-year bins. The output arrays hold 8761
            // entries, but only the first 8760 are written, because output entry i-1 comes from
            // bin i.
            UDIx = new AnnualCBDMResult();

            UDIx.xdata = new double[8761];
            UDIx.ydata = new float[8761];

            double[] sumHourValues = new double[8761];
            int[] hourCount = new int[8761];

            UDI = UDI.OrderBy(x => x.Time).ToList();

            for (int i = 0; i < UDI.Count; i++)
            {
                // Filters on time of day only. A null filter includes every sample.
                if (hourlyFilter == null || hourlyFilter.IsIncluded(new TimeSpan(UDI[i].Time.Hour, UDI[i].Time.Minute, UDI[i].Time.Second)))
                {
                    // The bin index is computed as (DayOfYear-1)*24 + Hour. For example, 2 January
                    // at 05:15 gives 1*24+5 = 29. Samples from 1 January 00:xx and 1 January 2006
                    // 00:xx both land in bin 0, which the output loop skips.
                    int hourOrdinalOfYear = (UDI[i].Time.DayOfYear - 1) * 24 + UDI[i].Time.Hour;
                    System.Console.WriteLine($"Hour in year: {hourOrdinalOfYear}");
                    sumHourValues[hourOrdinalOfYear] += UDI[i].Value;
                    hourCount[hourOrdinalOfYear]++;
                }
            }

            for (int i = 1; i < 8761; i++)
            {
                // Each bin's sum is divided by its sample count. A bin with no included samples
                // gives 0/0, which becomes NaN.
                sumHourValues[i] = sumHourValues[i] / hourCount[i];
                // Each bin is labelled with the start of its hour. Bin 29 gets 2005-01-01 plus 29
                // hours, which is 2 January 05:00, stored as an OLE Automation date for the chart.
                UDIx.xdata[i - 1] = new DateTime(2005, 1, 1).AddHours(i).ToOADate();
                UDIx.ydata[i - 1] = (float)sumHourValues[i];
            }
        }

        /// <summary>
        /// based on the definition of UDIs this function calculates its value for annual periods that are hourly calculated and averaged per hour for all the lines in a plan.
        /// </summary>
        /// <param name="UDI">is a list of data points in hours, in which each hour is the averaged value of points in all lines</param>
        /// <param name="UDIx">It is used to hold the reference to the hourly results</param>
        private void resultToAnnualXYData_Monthly(List<GraphData.DataPoint> UDI, out AnnualCBDMResult UDIx, AnalysisPeriod hourlyFilter)
        {
            // Averages the percentages by calendar month into 12 points, each labelled with the
            // first day of its month in 2005.
            UDIx = new AnnualCBDMResult();

            UDIx.xdata = new double[12];
            UDIx.ydata = new float[12];

            // Index 0 is unused, so that DateTime.Month values 1 to 12 can be used directly as
            // indexes.
            double[] sumHourValues = new double[13];

            for (int i = 0; i < UDI.Count; i++)
            {
                if (hourlyFilter.IsIncluded(new TimeSpan(UDI[i].Time.Hour, UDI[i].Time.Minute, UDI[i].Time.Second)))
                    sumHourValues[UDI[i].Time.Month] += UDI[i].Value;
            }

            for (int i = 1; i < 13; i++)
            {
                // The divisor is found by rescanning the whole list with the same filter for each
                // month, so the list is scanned 12 more times. A month with no included samples
                // becomes NaN.
                sumHourValues[i] = sumHourValues[i] / (UDI.Where(x => x.Time.Month == i && hourlyFilter.IsIncluded(new TimeSpan(x.Time.Hour, x.Time.Minute, x.Time.Second))).Count());
                UDIx.xdata[i - 1] = new DateTime(2005, i, 1).ToOADate();
                UDIx.ydata[i - 1] = (float)sumHourValues[i];
            }
        }

        /// <summary>
        /// based on the definition of UDIs this function calculates its value for annual periods that are hourly calculated and averaged per hour for all the lines in a plan.
        /// </summary>
        /// <param name="UDI">is a list of data points in hours, in which each hour is the averaged value of points in all lines</param>
        /// <param name="UDIx">It is used to hold the reference to the hourly results</param>
        private void resultToAnnualXYData_Weekly(List<GraphData.DataPoint> UDI, out AnnualCBDMResult UDIx, AnalysisPeriod hourlyFilter)
        {
            // Averages the percentages by week of year into 53 points. Week numbers 1 to 53 index
            // the sum and count arrays directly, and index 0 is unused.
            UDIx = new AnnualCBDMResult();

            UDIx.xdata = new double[53];
            UDIx.ydata = new float[53];

            double[] sumHourValues = new double[54];
            int[] hourCount = new int[54];
            // Week numbers follow the current thread culture's calendar, week rule and first day
            // of week, so the same data can fall into different weeks under different regional
            // settings.
            DateTimeFormatInfo dfi = DateTimeFormatInfo.CurrentInfo;
            Calendar cal = dfi.Calendar;

            for (int i = 0; i < UDI.Count; i++)
            {
                if (hourlyFilter == null || hourlyFilter.IsIncluded(new TimeSpan(UDI[i].Time.Hour, UDI[i].Time.Minute, UDI[i].Time.Second)))
                {
                    // The week number is computed separately for the sum and for the count. Both
                    // calls use the same inputs, so they return the same index.
                    sumHourValues[cal.GetWeekOfYear(UDI[i].Time, dfi.CalendarWeekRule, dfi.FirstDayOfWeek)] += UDI[i].Value;
                    hourCount[cal.GetWeekOfYear(UDI[i].Time, dfi.CalendarWeekRule, dfi.FirstDayOfWeek)]++;
                }
            }

            for (int i = 1; i < 54; i++)
            {
                sumHourValues[i] = sumHourValues[i] / hourCount[i];
                // Labels step in fixed seven-day increments from 1 January 2005. Week 1 is
                // labelled 1 January and week 2 is labelled 8 January, whatever day the culture
                // starts its weeks on.
                UDIx.xdata[i - 1] = new DateTime(2005, 1, 1).AddDays((7 * (i - 1))).ToOADate();
                UDIx.ydata[i - 1] = (float)sumHourValues[i];
            }
        }

        /// <summary>
        /// Computes every point at every interval of a 365-day year, keyed by timestamp. Each list
        /// holds one result per point, in point-index order.
        /// </summary>
        private Dictionary<DateTime, List<HourlyPointResult>> calculateCBDMResults(CalcAnnualResultArgs args, CancellationToken token = default(CancellationToken))
        {
            // Copies the radiation maps and series from args. peakDirDiffRatio is always 2 in both
            // overloads.
            CalculateResultArgs calcResultArgs = new CalculateResultArgs
            {
                MapDirect = args.MapDirect,
                MapDiffuse = args.MapDiffuse,
                peakDirDiffRatio = 2,
                GlobalRadiation = args.GlobalRadiation,
                DiffuseRadiation = args.DiffuseRadiation
            };

            var pointResults = new ConcurrentDictionary<DateTime, List<HourlyPointResult>>();

            // 525600 is the number of minutes in 365 days. With IntervalMinutes = 15 this gives
            // 35040 slots, and slot 100 starts 1500 minutes in, at 2 January 01:00.
            Parallel.For(0, (525600 / args.AnalysisPeriod.IntervalMinutes), i =>
            {
                var minFromJan1 = i * args.AnalysisPeriod.IntervalMinutes;
                var dt = new DateTime(2005, 1, 1, 0, 0, 0).AddMinutes(minFromJan1);
                var t1 = new TimeSpan(dt.Hour, dt.Minute, dt.Second);
                // Progress is reported only for slots that start exactly at midnight.
                if (minFromJan1 % 1440 == 0)
                {
                    RaiseProgressUpdateEvent(dt.DayOfYear);
                }
                // Both bounds are inclusive. Timestamps outside the analysis window get no entry
                // at all, rather than an empty list.
                if (t1 >= args.AnalysisPeriod.StartTime && t1 <= args.AnalysisPeriod.EndTime)
                    for (int pointI = 0; pointI < _cbdmZone.Coordinates[0].Length; pointI++)
                    {
                        // Cancellation is checked per point. The thrown OperationCanceledException
                        // comes out of Parallel.For wrapped in an AggregateException.
                        if (token.IsCancellationRequested)
                            token.ThrowIfCancellationRequested();

                        var res = _cbdmZone.calculateResult(dt.DayOfYear, dt.Hour, dt.Minute, pointI, calcResultArgs);

                        // Each timestamp is produced by exactly one loop iteration, so only that
                        // thread creates and fills its list, which keeps the unsynchronised
                        // List.Add safe from races.
                        if (!pointResults.ContainsKey(dt))
                            while (!pointResults.TryAdd(dt, new List<HourlyPointResult>())) ;

                        pointResults[dt].Add(res);
                    }
            });

            // Copies the results into an ordinary Dictionary for callers. Key order is not
            // chronological.
            return new Dictionary<DateTime, List<HourlyPointResult>>(pointResults);
        }

        /// <summary>
        /// Computes the samples that start within one hour of one day, running sequentially, and is
        /// called from inside the parallel day loops. Hour 24 gives the next day's 00:00 to 00:59,
        /// so day 365, hour 24 yields 1 January 2006.
        /// </summary>
        [MethodImpl(MethodImplOptions.AggressiveInlining)]
        private Dictionary<DateTime, List<HourlyPointResult>> calculateCBDMResults(CalcAnnualResultArgs args, int day, int hour, CancellationToken token = default(CancellationToken))
        {
            CalculateResultArgs calcResultArgs = new CalculateResultArgs
            {
                MapDirect = args.MapDirect,
                MapDiffuse = args.MapDiffuse,
                peakDirDiffRatio = 2,
                GlobalRadiation = args.GlobalRadiation,
                DiffuseRadiation = args.DiffuseRadiation
            };

            var pointResults = new Dictionary<DateTime, List<HourlyPointResult>>();

            // Minutes from the start of the year. For day 2, hour 5 this is (24+5)*60 = 1740,
            // which is 2 January 05:00.
            var minFromJanFirst = (((day - 1) * 24 + hour) * 60);

            // The difference is always 60, so this is 60 divided by IntervalMinutes with integer
            // truncation. Fifteen gives samples at :00, :15, :30 and :45, while 25 gives only :00
            // and :25.
            var intervalCount = ((((day - 1) * 24 + hour + 1) * 60) - minFromJanFirst) / args.AnalysisPeriod.IntervalMinutes;

            foreach (int i in Enumerable.Range(0, intervalCount))
            {
                var minFromJan1 = minFromJanFirst + (i * args.AnalysisPeriod.IntervalMinutes);
                var dt = new DateTime(2005, 1, 1, 0, 0, 0).AddMinutes(minFromJan1);
                var t1 = new TimeSpan(dt.Hour, dt.Minute, dt.Second);
                // This only holds when the hour starts at midnight, which means hour 0 or hour 24.
                if (minFromJan1 % 1440 == 0)
                {
                    RaiseProgressUpdateEvent(dt.DayOfYear);
                }
                if (t1 >= args.AnalysisPeriod.StartTime && t1 <= args.AnalysisPeriod.EndTime)
                    for (int pointI = 0; pointI < _cbdmZone.Coordinates[0].Length; pointI++)
                    {
                        if (token.IsCancellationRequested)
                            token.ThrowIfCancellationRequested();

                        var res = _cbdmZone.calculateResult(dt.DayOfYear, dt.Hour, dt.Minute, pointI, calcResultArgs);

                        if (!pointResults.ContainsKey(dt))
                            pointResults.Add(dt, new List<HourlyPointResult>());

                        pointResults[dt].Add(res);
                    }
            }

            return pointResults;
        }

        /// <summary>
        /// Returns a tuple containing following items: UDIs,UDIa,UDIe,UDIt datapoints in hourly basis
        /// </summary>
        /// <param name="args"></param>
        /// <returns></returns>
        private Tuple<List<GraphData.DataPoint>, List<GraphData.DataPoint>, List<GraphData.DataPoint>, List<GraphData.DataPoint>> calculateUDIs(CalcAnnualMetricArgs args, CancellationToken token = default(CancellationToken))
        {
            // Concurrent bags accept adds from the parallel day loop but keep no order. The daily
            // binner sorts its input, and the others only sum.
            var udis = new ConcurrentBag<GraphData.DataPoint>();
            var udia = new ConcurrentBag<GraphData.DataPoint>();
            var udie = new ConcurrentBag<GraphData.DataPoint>();
            var udit = new ConcurrentBag<GraphData.DataPoint>();

            // Days run from 1 to 365. Hours run from 1 to 24, so each day's 00:xx samples come
            // from the previous day's hour 24, and 1 January 2005 00:xx is never computed.
            Parallel.For(1, 366, day =>
            {
                for (int hour = 1; hour <= 24; hour++)
                {
                    var pointResults = calculateCBDMResults(args, day, hour, token);

                    foreach (var d in pointResults)
                    {
                        double UDIsCount = 0;
                        double UDIaCount = 0;
                        double UDIeCount = 0;
                        double UDItCount = 0;

                        foreach (var r in d.Value)
                        {
                            // The three bands are exclusive. A lux exactly equal to ExcessiveLux
                            // satisfies none of the three branches and is counted in none of them.
                            if (r.Lux < args.AcceptableLux)
                                UDIsCount++;
                            else if (r.Lux >= args.AcceptableLux && r.Lux < args.ExcessiveLux)
                                UDIaCount++;
                            else if (r.Lux > args.ExcessiveLux)
                                UDIeCount++;

                            // This band is tested separately, so a point can count here and also
                            // as UDIa or UDIe.
                            if (r.Lux >= args.TargetLux && r.Lux < args.ExcessiveLux)
                                UDItCount++;
                        }

                        // This equals the list length, because each timestamp's list has one
                        // result per point.
                        var pointCount = _cbdmZone.Coordinates[0].Length;

                        var t = d.Key;

                        // The value is a percentage of points. With 40 points and 10 below
                        // AcceptableLux, the result is 10/40*100 = 25.
                        var udisResult = new GraphData.DataPoint(t, (UDIsCount / (double)pointCount) * 100);

                        var udiaResult = new GraphData.DataPoint(t, (UDIaCount / (double)pointCount) * 100);

                        var udieResult = new GraphData.DataPoint(t, (UDIeCount / (double)pointCount) * 100);

                        var uditResult = new GraphData.DataPoint(t, (UDItCount / (double)pointCount) * 100);

                        udis.Add(udisResult);
                        udia.Add(udiaResult);
                        udie.Add(udieResult);
                        udit.Add(uditResult);
                    }
                }
            });
            // Returns the lists in the order UDIs, UDIa, UDIe, UDIt. CalculateAnnualMetrics
            // unpacks them in that order.
            return new Tuple<List<GraphData.DataPoint>, List<GraphData.DataPoint>, List<GraphData.DataPoint>, List<GraphData.DataPoint>>(udis.ToList(), udia.ToList(), udie.ToList(), udit.ToList());
        }

        /// <summary>
        /// Returns, as ADI_Result, the percentage of points that pass adiDesiredLux in more than
        /// adiNumHours hour averages. Returns, as MDI_Hours_Result, the number of day-hours whose
        /// lowest point average exceeds mdiLux. Both totals are shared across parallel days and
        /// updated with Interlocked.
        /// </summary>
        public AdiMdiResult calcADIResult(int adiDesiredLux, int adiNumHours, int mdiLux, CalcAnnualResultArgs args, CancellationToken token = default(CancellationToken))
        {
            // One counter per point, incremented from many day threads at once.
            var hoursPassed = new int[_cbdmZone.Coordinates[0].Length];
            int minLuxMetCount = 0;

            // A start or end time that is not on the hour makes that boundary hour partial, and it
            // is then not counted on its own.
            bool skipStartHour = false;
            if (args.AnalysisPeriod.StartTime.Minutes % 60 != 0)
            {
                skipStartHour = true;
            }

            bool skipEndHour = false;
            if (args.AnalysisPeriod.EndTime.Minutes % 60 != 0)
            {
                skipEndHour = true;
            }

            // When both boundary hours are partial and their minutes add up to at least 60, they
            // are merged into one counted hour. Start 08:30 and end 17:45 gives 30+45 = 75, so
            // they merge. Start 08:15 and end 17:30 gives 45, so both are dropped.
            bool combinedStartEndHoursCount = false;
            if (skipEndHour && skipStartHour)
            {
                if ((args.AnalysisPeriod.StartTime.Minutes + args.AnalysisPeriod.EndTime.Minutes) >= 60)
                {
                    combinedStartEndHoursCount = true;
                }
            }

            // Progress is raised at the start of each day, so the reported days arrive out of
            // order.
            Parallel.For(1, 366, day =>
            {
                RaiseProgressUpdateEvent(day);
                // Holds, for each point, the lowest start-hour average seen for this day, ready to
                // be combined at EndHour. MaxValue means that no start hour has been seen yet.
                double[] startHourMinLux = Enumerable.Repeat(double.MaxValue, _cbdmZone.Coordinates[0].Length).ToArray();

                for (int hour = args.AnalysisPeriod.StartTime.Hours;
                    hour < args.AnalysisPeriod.EndTime.RoundToHour().Hours;
                    hour++)
                {
                    // Holds the lowest hourly average across all points for this hour, which feeds
                    // the minLuxMetCount test.
                    double minLux = Double.MaxValue;

                    //For simpler code, we need a collection with all points between start of hours day/hour and end of hour day/hour.
                    var pointResults = calculateCBDMResults(args, day, hour, token); //results of hour one
                    // The next hour is merged in so that its :00 sample closes the current hour's
                    // average. The keys of the two hours never overlap, so Add never meets a
                    // duplicate.
                    calculateCBDMResults(args, day, hour + 1, token).ToList().ForEach(x => //add results of next hour to results of hour one.
                    {
                        pointResults.Add(x.Key, x.Value);
                    });

                    for (int pointI = 0; pointI < _cbdmZone.Coordinates[0].Length; pointI++)
                    {
                        // For hour 9 at 15-minute intervals, this averages 09:00, 09:15, 09:30,
                        // 09:45 and 10:00, giving five samples. For hour 23 the next sample falls
                        // on another day, so only four are averaged.
                        HourlyPointResult calcHourlyAvg = calculateHourlyAverages(pointResults, pointI, day, hour);
                        double partAlteringMinLux = startHourMinLux[pointI];

                        // StartHour and EndHour come from the wrapped zone, not from
                        // args.AnalysisPeriod. The partial-hour rules apply to whichever loop
                        // hours equal those values.
                        if (hour != StartHour && hour != EndHour)
                        {
                            if (calcHourlyAvg.Lux >= adiDesiredLux)
                                Interlocked.Increment(ref hoursPassed[pointI]);

                            if (calcHourlyAvg.Lux < minLux)
                                minLux = calcHourlyAvg.Lux;
                        }
                        else if (hour == StartHour)
                        {
                            if (!combinedStartEndHoursCount && !skipStartHour)
                            {
                                if (calcHourlyAvg.Lux >= adiDesiredLux)
                                    Interlocked.Increment(ref hoursPassed[pointI]);

                                if (calcHourlyAvg.Lux < minLux)
                                    minLux = calcHourlyAvg.Lux;
                            }
                            else if (combinedStartEndHoursCount)
                            {
                                // partAlteringMinLux is kept per point for the day, so a
                                // value set at StartHour is carried over to EndHour.
                                if (calcHourlyAvg.Lux < partAlteringMinLux)
                                    partAlteringMinLux = calcHourlyAvg.Lux;
                                startHourMinLux[pointI] = partAlteringMinLux;
                            }
                        }
                        else if (hour == EndHour)
                        {
                            // Only in the merged case does the start hour count, and it counts
                            // here through the lower of its average and the end hour's average, so
                            // the pair adds at most one passed hour per point.
                            if (!combinedStartEndHoursCount && !skipEndHour)
                            {
                                if (calcHourlyAvg.Lux >= adiDesiredLux)
                                    Interlocked.Increment(ref hoursPassed[pointI]);

                                if (calcHourlyAvg.Lux < minLux)
                                    minLux = calcHourlyAvg.Lux;
                            }
                            else if (combinedStartEndHoursCount)
                            {
                                if (calcHourlyAvg.Lux < partAlteringMinLux)
                                    partAlteringMinLux = calcHourlyAvg.Lux;

                                // The merged pair passes only if both partial hours reached the
                                // desired lux.
                                if (partAlteringMinLux >= adiDesiredLux)
                                    Interlocked.Increment(ref hoursPassed[pointI]);

                                if (partAlteringMinLux < minLux)
                                    minLux = partAlteringMinLux;
                            }
                        }
                    }

                    Console.WriteLine($"day,{day},hour,{hour},minlux,{minLux}");

                    // This is a strict comparison, so an hour whose lowest average equals mdiLux
                    // does not count.
                    if (hour != StartHour && hour != EndHour)
                    {
                        if (minLux > mdiLux)
                            Interlocked.Increment(ref minLuxMetCount);
                    }
                    else if (hour == StartHour)
                    {
                        if (!combinedStartEndHoursCount && !skipStartHour)
                        {
                            if (minLux > mdiLux)
                                Interlocked.Increment(ref minLuxMetCount);
                        }
                    }
                    else if (hour == EndHour)
                    {
                        if (!combinedStartEndHoursCount && !skipEndHour)
                        {
                            if (minLux > mdiLux)
                                Interlocked.Increment(ref minLuxMetCount);
                        }
                        else if (combinedStartEndHoursCount)
                        {
                            // The merged start and end hours are counted once, here, using the
                            // lower of the two minimum values per point.
                            if (minLux > mdiLux)
                                Interlocked.Increment(ref minLuxMetCount);
                        }
                    }
                }
            });

            int ADI = 0;
            for (int i = 0; i < hoursPassed.Length; i++)
            {
                // This is a strict comparison, so a point with exactly adiNumHours passed hours is
                // not counted.
                if (hoursPassed[i] > adiNumHours)
                    ADI++;
            }

            // For example, 20 passing points out of 50 gives an ADI_Result of 40. MDI_Hours_Result
            // is a raw count of hours, not a percentage.
            AdiMdiResult result = new AdiMdiResult() { ADI_Result = (((double)ADI / (double)hoursPassed.Length)) * 100, MDI_Hours_Result = minLuxMetCount };

            return result;
        }

        /// <summary>
        /// Builds, per point, 8761 hour-of-year slots of averaged lux and daylight factor, indexed
        /// as in the daily binner. The point count comes from the first entry, so an empty
        /// dictionary throws.
        /// </summary>
        private HourlyPointResult[][] calculateHourlyAverages(Dictionary<DateTime, List<HourlyPointResult>> data)
        {
            HourlyPointResult[][] results = new HourlyPointResult[data.ElementAt(0).Value.Count][];
            double[][] luxValues = new double[data.ElementAt(0).Value.Count][];
            double[][] daylightFactorValues = new double[data.ElementAt(0).Value.Count][];
            int[][] valueCountPerHour = new int[data.ElementAt(0).Value.Count][];

            foreach (var row in data)
            {
                // For example, 2 January at 05:00 maps to slot 29.
                int hourOrdinalOfYear = (row.Key.DayOfYear - 1) * 24 + row.Key.Hour;
                for (int i = 0; i < row.Value.Count; i++)
                {
                    luxValues[i] = luxValues[i] ?? new double[8761];
                    daylightFactorValues[i] = daylightFactorValues[i] ?? new double[8761];
                    valueCountPerHour[i] = valueCountPerHour[i] ?? new int[8761];
                    luxValues[i][hourOrdinalOfYear] += row.Value[i].Lux;
                    daylightFactorValues[i][hourOrdinalOfYear] += row.Value[i].DaylightFactor;
                    valueCountPerHour[i][hourOrdinalOfYear]++;
                }
            }

            // Only slots 1 to 8760 are filled, so slot 0 of each result array stays null. Hours
            // with no samples divide by zero and become NaN.
            for (int pointNo = 0; pointNo < data.ElementAt(0).Value.Count; pointNo++)
            {
                for (int hourNumber = 1; hourNumber <= 8760; hourNumber++)
                {
                    luxValues[pointNo][hourNumber] /= valueCountPerHour[pointNo][hourNumber];
                    daylightFactorValues[pointNo][hourNumber] /= valueCountPerHour[pointNo][hourNumber];
                    HourlyPointResult hourlyRes = new HourlyPointResult();
                    hourlyRes.DaylightFactor = daylightFactorValues[pointNo][hourNumber];
                    hourlyRes.Lux = luxValues[pointNo][hourNumber];

                    // The row is allocated lazily on the first hour and then reused for the rest
                    // of that point's hours.
                    results[pointNo] = results[pointNo] ?? new HourlyPointResult[8761];
                    results[pointNo][hourNumber] = hourlyRes;
                }
            }

            return results;
        }

        /// <summary>
        /// Averages one point over the samples in the given day and hour, plus the next hour's :00
        /// sample on the same day. The result is NaN when nothing matches.
        /// </summary>
        private HourlyPointResult calculateHourlyAverages(Dictionary<DateTime, List<HourlyPointResult>> data, int pointIndex, int day, int hour)
        {
            double sumLux = 0;
            double sumDl = 0;
            int count = 0;
            // Each key is checked against DayOfYear, so a next-hour sample dated on the following
            // day is excluded.
            foreach (var row in data.Where(x => (x.Key.DayOfYear == day && x.Key.Hour == hour) || (x.Key.DayOfYear == day && x.Key.Hour == hour + 1 && x.Key.Minute == 0)))
            {
                sumDl = sumDl + row.Value[pointIndex].DaylightFactor;
                sumLux = sumLux + row.Value[pointIndex].Lux;
                count++;
            }

            // Relies on each list being ordered by point index, so pointIndex picks the same point
            // from every sample.
            return new HourlyPointResult() { DaylightFactor = sumDl / count, Lux = sumLux / count };
        }

        /// <summary>
        /// Averages every point over the entries whose Day and Hour match, which gives one result
        /// per point. The point count is read from the first entry, so an empty dictionary throws.
        /// </summary>
        private HourlyPointResult[] calculateHourlyAverages(Dictionary<DateTime, List<HourlyPointResult>> data, int day, int hour)
        {
            int numPoints = data.First().Value.Count;
            HourlyPointResult[] results = new HourlyPointResult[numPoints];
            double[] luxValues = new double[numPoints];
            double[] daylightFactorValues = new double[numPoints];
            int[] valueCount = new int[numPoints];

            // Sums are kept per point. Each matching entry adds one sample to every point's total.
            foreach (var row in data.Where(x => x.Key.Day == day && x.Key.Hour == hour))
            {
                for (int i = 0; i < numPoints; i++)
                {
                    daylightFactorValues[i] += row.Value[i].DaylightFactor;
                    luxValues[i] += row.Value[i].Lux;
                    valueCount[i]++;
                }
            }

            for (int i = 0; i < numPoints; i++)
            {
                results[i] = new HourlyPointResult() { DaylightFactor = daylightFactorValues[i] / valueCount[i], Lux = luxValues[i] / valueCount[i] };
            }

            return results;
        }

        /// <summary>
        /// Returns one record per computed timestamp, holding the zone's average daylight factor,
        /// average, minimum and maximum lux, sorted by Day, Hour and Minute. This method takes no
        /// cancellation token.
        /// </summary>
        public List<MinutelyZoneResult> calcAnnualHourlyZoneResults(CalcAnnualResultArgs args)
        {
            var results = new ConcurrentBag<MinutelyZoneResult>();

            Parallel.For(1, 366, day =>
            {

                // The upper bound is inclusive here, whereas calcADIResult stops one hour earlier.
                for (int hour = args.AnalysisPeriod.StartTime.Hours;
                    hour <= args.AnalysisPeriod.EndTime.RoundToHour().Hours;
                    hour++)
                {
                    // Each call returns only the timestamps inside the analysis window, so hours
                    // outside it add no records.
                    var pointResults = calculateCBDMResults(args, day, hour); //results of hour one

                    foreach (var pointRes in pointResults)
                    {
                        double sumLux = 0;
                        double sumDl = 0;
                        double localMax = double.MinValue;
                        double localMin = double.MaxValue;
                        foreach (var r in pointRes.Value)
                        {
                            sumLux += r.Lux;
                            sumDl += r.DaylightFactor;
                            if (r.Lux > localMax) localMax = r.Lux;
                            if (r.Lux < localMin) localMin = r.Lux;
                        }

                        MinutelyZoneResult result = new MinutelyZoneResult();
                        // Every list holds one result per point, so the first entry's count equals
                        // the number of points the sums were taken over.
                        var resultFrequency = pointResults.First().Value.Count();

                        result.AverageDaylightFactor = sumDl / resultFrequency;
                        result.AverageLux = sumLux / resultFrequency;
                        result.MaximumLux = localMax;
                        result.MinimumLux = localMin;
                        // Day and Hour come from the loop, not the timestamp. Hour 24 samples
                        // therefore carry the current day with hour 24, even though their
                        // timestamp falls on the next day.
                        result.Day = day;
                        result.Hour = hour;
                        result.Minute = pointRes.Key.Minute;
                        results.Add(result);
                    }

                }

                // Raised after all of the day's hours have finished, on whichever thread ran that
                // day.
                RaiseProgressUpdateEvent(day);
            });

            // Raised after Parallel.For returns, once every day is done.
            RaiseProgressUpdateEvent(100);

            // Sorting is needed because the bag returns its records in arbitrary order.
            return results.ToList().OrderBy(x => x.Day).ThenBy(x => x.Hour).ThenBy(x => x.Minute).ToList();
        }

        public int TotalHours { get { return _cbdmZone.totalHours; } }

        /// <summary>
        /// Compared against the loop hour in calcADIResult to find the boundary hours that get
        /// partial-hour treatment.
        /// </summary>
        public int StartHour { get { return _cbdmZone.StartHour; } }

        public int EndHour { get { return _cbdmZone.EndHour; } }

        public string Name { get { return _cbdmZone.Name; } }
    }
}

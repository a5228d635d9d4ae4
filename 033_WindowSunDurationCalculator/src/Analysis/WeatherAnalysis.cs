using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using GALDAVIA;
using System.Threading;
using EDSL.Controls;
using WindowSunDurationCalculator.Properties;
using System.Diagnostics;
using LiveCharts;
using LiveCharts.Wpf;
using LiveCharts.Defaults;
using DaylightAnalysis;
using WeatherYear = GALDAVIA.WeatherYear;

namespace WindowSunDurationCalculator.Analysis
{
    /// <summary>
    /// Weather analysis object, with reference to a GALDAVIA weather file
    /// </summary>
    public class WeatherAnalysis
    {
        /// <summary>
        /// Handler for status updates
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public delegate void StatusUpdateHandler(object sender, ProgressEventArgs e);

        /// <summary>
        /// Event handler for receiving status updates
        /// </summary>
        public event StatusUpdateHandler OnUpdateStatus;

        /// <summary>
        /// Reference to the weather file
        /// </summary>
        WeatherYear _weather { get; set; }

        /// <summary>
        /// The task which is analysing the weather file
        /// </summary>
        public Task WeatherAnalysisTask { get; private set; }

        /// <summary>
        /// Global solar radiation array
        /// </summary>
        float[] global { get; set; }

        /// <summary>
        /// Diffuse solar radiation array
        /// </summary>
        float[] diffuse { get; set; }

        /// <summary>
        /// Latitude of the weather recording station
        /// </summary>
        float latitude { get; set; }

        /// <summary>
        /// Longitude of the weather recording station
        /// </summary>
        float longitude { get; set; }

        /// <summary>
        /// Time zone of the weather recording station
        /// </summary>
        float timeZone { get; set; }

        /// <summary>
        /// Cloudiness algorithm used to improve estimation away from sad straight forward rule of radiation -> sunshine
        /// </summary>
        DaylightAnalysis.CIMO SunnyTest { get; set; }

        /// <summary>
        /// A concurrent dictionary which records the number of sunny hours for a given calendar day (format: Day of year, number of sunny hours)
        /// </summary>
        public ConcurrentDictionary<int, double> SunnyHours { get; private set; }

        /// <summary>
        /// Initialise for a given GALDAVIA weather file
        /// </summary>
        /// <param name="weather">GALDAVIA weather file</param>
        public WeatherAnalysis(WeatherYear weather)
        {
            //Assign member level variables
            _weather = weather;
            // Latitude, longitude and time zone are copied once here and are not re-read from the
            // file.
            SunnyTest = new CIMO();
            latitude = _weather.latitude;
            longitude = _weather.longitude;
            timeZone = _weather.timeZone;

            //Initiate a concurrent dictionary
            SunnyHours = new ConcurrentDictionary<int, double>();

            //Perform the analysis of the weather file
            WeatherAnalysisTask = Task.Run(() =>
            {
                // IsSunny and CountSunnyHoursOnDay read global and diffuse, which stay null until
                // this task has filled them, so callers must wait on WeatherAnalysisTask first.
                AnalyseWeather();
            });
        }

        /// <summary>
        /// Convert the *.GALDAVIA data (existing in another DLL) and put into a simple array. Then analyse this data day by day for the sunny hours
        /// </summary>
        private void AnalyseWeather()
        {
            OnUpdateStatus?.Invoke(this, new ProgressEventArgs(Strings.STR_ExtractingDataFromWeatherFile, -1));

            //Extract data from weather file (2 = global radiation, 3 = diffuse radiation)
            global = ConvertArrayToFloatArray((Array)_weather.GetAnnualParameter(2));
            diffuse = ConvertArrayToFloatArray((Array)_weather.GetAnnualParameter(3));

            Stopwatch sw = Stopwatch.StartNew();


            //Number of sunny hours each day (first day exists on day table index 1)
            TimeSpan AccuracyOfWeatherAnalysis = new TimeSpan(0, 5, 0);
            // The upper bound is exclusive, so indexes 32 to 80 are counted. In 2005 these are 1
            // February to 21 March, and SunnyHours holds keys for those days only.
            Parallel.For(32, 81, (index) =>
            {
                DateTime FirstDay = new DateTime(2005,1,1).AddDays(index - 1);

                double value = CountSunnyHoursOnDay(FirstDay, AccuracyOfWeatherAnalysis);

                while (!SunnyHours.TryAdd(index, value))
                {
                    System.Threading.Thread.Sleep(50);
                }
            });

            long time = sw.ElapsedMilliseconds;
        }

        /// <summary>
        /// Count the sunny hours on an given date
        /// </summary>
        /// <param name="day"></param>
        /// <param name="timestep"></param>
        /// <returns></returns>
        public double CountSunnyHoursOnDay(DateTime day, TimeSpan timestep)
        {
            //Check that the timeStep can fit into 60 minutes per hour
            if (60d % timestep.TotalMinutes != 0)
            {
                // For example, 7 minutes is rejected because 60 % 7 = 4; 15 minutes passes and
                // gives 96 steps.
                throw new InvalidArgumentException(Strings.STR_TimestepMustBeAFactorOf60);
            }


            double minutes = timestep.TotalMinutes;
            double stepsperDay = 24 * 60 / minutes;
            double sunnyhours = 0;

            // Year 2005 matches the 8760-hour arrays.
            var starttime = new DateTime(2005, day.Month, day.Day, 0, 0, 0);

            //Iterate each step
            for (int i = 0; i < stepsperDay; i++)
            {
                //Current step time
                DateTime currentTime = starttime.AddMinutes(i * minutes);

                //If it's sunny
                if (IsSunny(currentTime))
                {
                    //Increment
                    sunnyhours += minutes;
                }
            }
            // For example, 100 sunny steps of 5 minutes give 500 minutes, which is 8.33 hours.
            return sunnyhours / 60.0;
        }

        /// <summary>
        /// Convert the array in GALDAVIA style to a simple array of floats
        /// </summary>
        /// <param name="inputarray">Array from GALDAVIA file - arguably could be simplified</param>
        /// <returns></returns>
        private float[] ConvertArrayToFloatArray(Array inputarray)
        {
            // 8760 is 365 × 24. Source index 0 holds the total, so source hour 1 lands in
            // result[0].
            float[] result = new float[8760];
            //0 element is total, not useful here
            for (int hour = 1; hour <= 8760; hour++)
            {
                result[hour - 1] = (float)inputarray.GetValue(hour);
            }
            return result;
        }

        /// <summary>
        /// Get the value of weather parameter at a given time (weighted in order to prevent changes for every 5 minute time step)
        /// </summary>
        /// <param name="type">Weather data type to retrieve</param>
        /// <param name="time">Time for which value is required</param>
        /// <returns></returns>
        public double GetWeatherValue(WeatherDataType type, DateTime time)
        {
            float[] inputarray = type == WeatherDataType.Global ? global : diffuse;

            // For example, 1 February at 10:00 gives (32 - 1) × 24 + 10 = 754.
            double hourweekday = (time.DayOfYear - 1) * 24 + (double)time.Hour;
            double hourweekdaynext = (time.AddHours(1).DayOfYear - 1) * 24 + (double)time.AddHours(1).Hour;

            double hour = hourweekday + ((double)time.Minute + (double)time.Second / 60.0) / 60.0;

            float valueNext = inputarray[(int)hourweekdaynext];

            // Linear interpolation between this hour's value and the next hour's value. For
            // example, at 10:15 with 200 and 400 the result is 200 × 0.75 + 400 × 0.25 = 250.
            return (inputarray[(int)hourweekday] * (hourweekdaynext - hour) + valueNext * (hour - hourweekday)) / (hourweekdaynext - hourweekday);
        }


        /// <summary>
        /// Check if the sun is present
        /// </summary>
        /// <param name="time">Time to check</param>
        /// <returns></returns>
        public bool IsSunny(DateTime time)
        {
            // Both radiation values are interpolated at the same moment before the sunshine test.
            return SunnyTest.isSunny((float)GetWeatherValue(WeatherDataType.Global, time), (float)GetWeatherValue(WeatherDataType.Diffuse, time), time, latitude, longitude, timeZone);
        }
    }
}

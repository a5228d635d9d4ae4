/*
 * Wraps a GALDAVIA weather year as a tree item that takes its name from the year and keeps the raw
 * year object so callers can reach it.
 */
using System.Collections.ObjectModel;
using WindowSunDurationCalculator.Properties;

namespace WindowSunDurationCalculator.Model
{
    class rWeatherYear : ITWDTreeItem
    {
        private GALDAVIA.WeatherYear curYear;
        public GALDAVIA.WeatherYear RawWeatherYear => curYear;

        public ObservableCollection<ITWDTreeItem> Items { get; }

        public rWeatherYear(GALDAVIA.WeatherYear curYear)
        {
            this.curYear = curYear;
            Name = curYear.name;
        }

        public string Name { get; private set; }
    }
}

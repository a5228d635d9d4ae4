/*
 * Keeps one double per weather name. Callers check ContainsMap before GetMap, because the indexer
 * throws KeyNotFoundException for an unknown name.
 */
using System.Collections.Generic;

namespace cbdmResultsViewer
{
    public class WeatherMapCache
    {
        private Dictionary<string, double> _maps = new Dictionary<string, double>();

        public bool ContainsMap(string WeatherName)
        {
            return _maps.ContainsKey(WeatherName);
        }

        public double GetMap(string WeatherName)
        {
            return _maps[WeatherName];
        }

        /// <summary>
        /// The first value stored for a name stays; later adds under that name are ignored.
        /// </summary>
        public void AddMap(string WeatherName, double map)
        {
            if (_maps.ContainsKey(WeatherName))
            {
                return;
            }

            _maps.Add(WeatherName, map);
        }
    }
}

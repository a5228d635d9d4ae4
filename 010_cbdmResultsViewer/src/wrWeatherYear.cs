/*
 * Every property reads its value from the wrapped COM object on first access and then keeps it in
 * a field. A sentinel marks each field as not yet read: -1 for the numbers, float.MinValue for the
 * time zone and null for the name and arrays. DetachCom forces every read and then drops the COM
 * reference, so later calls are answered from the fields alone. Before DetachCom runs, any first
 * read needs the COM object to still be set.
 */
using System;



namespace cbdmResultsViewer
{
    /// <summary>
    /// Wraps a GALDAVIA.WeatherYear and caches each value on first read so it can outlive the COM object
    /// once DetachCom has run.
    /// </summary>
    public class wrWeatherYear
    {
        private string _name;
        private GALDAVIA.WeatherYear _weatherYear;
        private float[] _globalRadiation;
        private float[] _diffuseRadiation;
        /// <summary>
        /// A stored value equal to -1 looks unread, so such a value is fetched from the COM object
        /// again on every access.
        /// </summary>
        private float _longitude = -1;
        private float _lattitude = -1;
        private int _year = -1;
        /// <summary>
        /// float.MinValue marks the time zone as not yet read.
        /// </summary>
        private float _timeZone = float.MinValue;


        /// <summary>
        /// Only the reference is stored; nothing is read until a property is accessed.
        /// </summary>
        public wrWeatherYear(GALDAVIA.WeatherYear WeatherYear)
        {
            this._weatherYear = WeatherYear;
        }

        public float Longitude
        {
            get
            {
                if (_longitude == -1)
                {
                    _longitude = _weatherYear.longitude;
                }
                return _longitude;
            }
        }

        public float Latitude
        {
            get
            {
                if (_lattitude == -1)
                {
                    _lattitude = _weatherYear.latitude;
                }
                return _lattitude;
            }
        }

        public int Year
        {
            get
            {
                if (_year == -1)
                {
                    _year = _weatherYear.year;
                }
                return _year;
            }
        }

        public float TimeZone
        {
            get
            {
                if (_timeZone == float.MinValue)
                {
                    _timeZone = _weatherYear.timeZone;
                }
                return _timeZone;
            }
        }

        /// <summary>
        /// Goes through Name, so it reads from the COM object if the name is not yet cached.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }
        
        public string Name
        {
            get
            {
                if (_name == null)
                {
                    _name = _weatherYear.name;
                }
                return _name;
            }
        }

        /// <summary>
        /// Both coordinates must lie strictly within 0.1 of the given values. For example, a stored
        /// longitude of 10.05 passes for 10.0 because it lies inside (9.9, 10.1), while 10.1 itself
        /// fails because the bounds are open.
        /// </summary>
        public bool isNear(float longitude, float lattitude)
        {
            float precision = 0.1F;

            bool longitudeOk = false;
            bool lattitudeOk = false;

            if (Longitude > longitude - precision && Longitude < longitude + precision)
            {
                longitudeOk = true;
            }

            if (Latitude > lattitude - precision && Latitude < lattitude + precision)
            {
                lattitudeOk = true;
            }

            if (longitudeOk && lattitudeOk)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// The annual series is converted to a zero-based array once and then reused; callers share
        /// that same array instance.
        /// </summary>
        public float[] GlobalRadiation
        {
            get
            {
                if (_globalRadiation == null)
                {
                    _globalRadiation = TasUserPeer.ArrayConvert.ConvertToZeroBasedArray(_weatherYear.GetAnnualParameter(2));
                }
                return _globalRadiation;
            }
        }

        public float[] DiffuseRadiation
        {
            get
            {
                if (_diffuseRadiation == null)
                {
                    var test = _weatherYear.GetAnnualParameter(3);
                    _diffuseRadiation= TasUserPeer.ArrayConvert.ConvertToZeroBasedArray(_weatherYear.GetAnnualParameter(3));
                }
                return _diffuseRadiation;
                
            }

        }
        /// <summary>
        /// Every property is read before the reference is cleared; after this, any getter whose
        /// field was never filled would have no COM object to read from.
        /// </summary>
        public void DetachCom()
        {
            var tests = GlobalRadiation;
            var testd = DiffuseRadiation;
            var testName = Name;
            var testLong = Longitude;
            var testLat = Latitude;
            var TestZone = TimeZone;
            var testYear = Year;
            _weatherYear = null;

        }

        ~wrWeatherYear()
        {

        }
    }
}

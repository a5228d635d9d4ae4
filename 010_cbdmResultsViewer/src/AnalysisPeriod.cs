using System;
using System.Collections.Generic;
using System.Linq;

namespace cbdmResultsViewer
{
	/// <summary>
	/// A set of times over a representative day, spaced at a fixed interval between a start and an end time,
	/// each marked as included in or excluded from an hourly analysis.
	/// 
	/// The class can also determine the possible time intervals between start and end times. These are the factors
	/// of the difference in minutes between the start and end times. Use this when propagating the UI.
	/// </summary>
	public class AnalysisPeriod
	{

		int _firstDaylightSimulationHour;
		int _lastDaylightSimulationHour;
		int _intervalMinutes;
		TimeSpan _startTime;
		TimeSpan _endTime;
		Dictionary<TimeSpan, bool> _dataPoints; 

		public AnalysisPeriod(int FirstDaylightSimHour, int LastDaylightSimHour, int Interval)
		{

			_firstDaylightSimulationHour = FirstDaylightSimHour;
			_lastDaylightSimulationHour = LastDaylightSimHour;
			_intervalMinutes = Interval;
			_startTime = new TimeSpan(_firstDaylightSimulationHour, 0, 0);
			_endTime = new TimeSpan(_lastDaylightSimulationHour, 0, 0);

			createDataPointArray();

		}

		/// <summary>
		/// Rebuilt from scratch, so any inclusion flags set earlier are lost and every point goes
		/// back to included.
		/// </summary>
		private void createDataPointArray()
		{

			_dataPoints = new Dictionary<TimeSpan, bool>();
			for (int i = 0; i < TotalPoints; i++)
				_dataPoints.Add(_startTime.Add(new TimeSpan(0, i * _intervalMinutes, 0)), true);
		}

		public int TotalPoints
		{
			get
			{
				// Both ends are counted, hence the +1; the division truncates, so a span that is
				// not a multiple of the interval loses its last partial step.
				return (int)(_endTime.Subtract(_startTime).TotalMinutes / _intervalMinutes) + 1;
			}
		}

		public bool SetHour(TimeSpan time, bool value)
		{
			// Times that are not on the current grid are ignored, and false is returned.
			if (!_dataPoints.ContainsKey(time))
				return false;
			_dataPoints[time] = value;
			return true;
		}

		public bool IsIncluded(TimeSpan time)
		{
			// Throws for a time that is not a point on the current grid.
			return _dataPoints[time];
		}

		public void SetAllOn()
		{
			foreach (var key in _dataPoints.Keys.ToList())
			{
				// The keys are copied first, since assigning to an existing key changes the
				// dictionary's version and would break a live enumeration on .NET Framework.
				_dataPoints[key] = true;
			}
		}

		public bool AllTrue
		{
			get
			{
				foreach (var val in _dataPoints.Values)
				{
					if (val == false)
					{
						return false;
					}

				}
				return true;
			}
		}

		/// <summary>
		/// Find the intervals available to use.
		/// </summary>

		public List<int> AllowedIntervals
		{
			get
			{
				// Only the minute parts are compared, so 05:15 to 07:45 gives 30 and its factors
				// become the choices.
				int mins = Math.Abs(this.EndTime.Minutes - this.StartTime.Minutes);
				
				if(mins == 0)
				{
					mins = 60; //5 hours to 7 hours, for example.
				}
				var allowedIntervals = Factor(mins);
				allowedIntervals.Sort();
				return allowedIntervals;

			}
		}

		private List<int> Factor(int number)
		{
			var factors = new List<int>();

			// Each factor up to the square root yields its partner; example: 60 gives 1,60 2,30
			// 3,20 4,15 5,12 6,10.
			int max = (int)Math.Sqrt(number);  //round down
			for (int factor = 1; factor <= max; ++factor)
			{ //test from 1 to the square root, or the int below it, inclusive.
				if (number % factor == 0)
				{
					factors.Add(factor);
					if (factor != number / factor)
					{ // Don't add the square root twice!
						factors.Add(number / factor);
					}
				}
			}
			return factors;
		}

		//Getters and setters

		public TimeSpan StartTime
		{
			get
			{
				return _startTime;
			}
			set
			{
				_startTime = value;
				createDataPointArray();
			}
		}

		public TimeSpan EndTime
		{
			get
			{
				return _endTime;
			}
			set
			{
				_endTime = value;
				createDataPointArray();
			}
		}

		public int IntervalMinutes
		{
			get
			{
				return _intervalMinutes;
			}
			set
			{
				_intervalMinutes = value;
				createDataPointArray();
			}
		}

		public int FirstDaylightSimulationHour
		{
			get
			{
				return _firstDaylightSimulationHour;
			}
			set
			{
				// Only the stored bound changes; the grid is not rebuilt.
				_firstDaylightSimulationHour = value;
			}
		}

		public int LastDaylightSimulationHour
		{
			get
			{
				return _lastDaylightSimulationHour;
			}
			set
			{
				_lastDaylightSimulationHour = value;
			}
		}

	}

}

/*
 * Unit checks of the rules, on objects built directly; private or protected members are reached by
 * reflection. Zone builds a two-point zone and the annual arguments that the UDI and ADI tests
 * share.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using TasUserPeer;
using Xunit;

namespace cbdmResultsViewer.Tests
{
	/// <summary>
	/// The rules the jobs rest on: the hour filter's grid and step choices, the chart's automatic scale, the UDI
	/// bands, ADI/MDI at a part-hour start, the weather year's site match and arrays, the calibration cache.
	/// </summary>
	public class RuleTests
	{
		[Fact]
		public void HourFilter_GridCountsBothEnds_IgnoresOffGridTimes_AndOffersTheFactorsOfTheMinuteGap()
		{
			// Both ends count: 9 to 16 h hourly gives 8 times. SetHour returns false for 9:30,
			// which is off the grid, and true for noon.
			var p = new AnalysisPeriod(9, 16, 60);
			Assert.Equal(8, p.TotalPoints);
			Assert.False(p.SetHour(new TimeSpan(9, 30, 0), false));
			Assert.True(p.SetHour(new TimeSpan(12, 0, 0), false));
			Assert.False(p.IsIncluded(new TimeSpan(12, 0, 0)));
			Assert.False(p.AllTrue);
			// Both interval lists are the divisors of the gap that also divide 60: the 420-minute
			// gap gives all of 60's, and the 150-minute gap below gives those of 30.
			Assert.Equal(new[] { 1, 2, 3, 4, 5, 6, 10, 12, 15, 20, 30, 60 }, p.AllowedIntervals);

			p.StartTime = new TimeSpan(5, 15, 0);
			p.EndTime = new TimeSpan(7, 45, 0);
			p.IntervalMinutes = 20;
			Assert.Equal(new[] { 1, 2, 3, 5, 6, 10, 15, 30 }, p.AllowedIntervals);
			Assert.Equal(8, p.TotalPoints);   // 150 minutes in steps of 20: the last part step is dropped
			Assert.True(p.AllTrue);           // a new grid starts all included
		}

		[Theory]
		[InlineData(7, 20, 8)]
		[InlineData(7, 0, 7)]
		public void RoundToHour_RoundsAPartHourUp(int h, int m, int expected)
		{
			Assert.Equal(new TimeSpan(expected, 0, 0), new TimeSpan(h, m, 0).RoundToHour());
		}

		[Theory]
		[InlineData(29, TimeScale.Daily)]
		[InlineData(45, TimeScale.Weekly)]
		[InlineData(180, TimeScale.Monthly)]
		public void Chart_AutoScale_FollowsTheShownSpan(int days, TimeScale expected)
		{
			using (var form = new frmMain())
			{
				Harness.Ctl<RadioButton>(form, "rbAuto").Checked = true;
				Harness.Ctl<DateTimePicker>(form, "dpStart").Value = new DateTime(2005, 1, 1);
				Harness.Ctl<DateTimePicker>(form, "dpEnd").Value = new DateTime(2005, 1, 1).AddDays(days);
				// getTimeScale is private. Under rbAuto it chooses the scale from the days between
				// the two pickers.
				var scale = typeof(frmMain).GetMethod("getTimeScale", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null);
				Assert.Equal(expected, scale);
			}
		}

		/// <summary>A zone whose two points see 150 and 600 lux from 9 to 16 h every day.</summary>
		static wrCBDMZone Zone(out CalcAnnualResultArgs args)
		{
			var z = new NormalCBDMZone(Harness.Days) { Name = "Hall", Diffuse = new double[] { 0.02, 0.05 } };
			z.Coordinates = new[] { new double[] { 1, 2 }, new double[] { 3, 4 }, new double[] { 0.85, 0.85 } };
			foreach (var d in Harness.Days)
				for (int h = 9; h <= 16; h++)
					z.setSamplePointResults(d, h, new double[] { 0.005, 0.02 });
			// Global 300 and diffuse 100 W/m² with maps of 100 turn these factors into 150 and 600
			// lux, as in Harness.
			args = new CalcAnnualMetricArgs
			{
				MapDirect = 100,
				MapDiffuse = 100,
				GlobalRadiation = Enumerable.Repeat(300f, 8761).ToArray(),
				DiffuseRadiation = Enumerable.Repeat(100f, 8761).ToArray(),
				AnalysisPeriod = new AnalysisPeriod(9, 16, 60)
			};
			return new wrCBDMZone(z);
		}

		[Fact]
		public void UDI_EachPointFallsInOneBandOfTheLevels_TargetWithinAcceptable()
		{
			var zone = Zone(out var a);
			var args = (CalcAnnualMetricArgs)a;
			// Acceptable 149 and excessive 599 put 150 lux in the acceptable band and 600 in the
			// excessive one. With the target also at 149, UDIt counts the 150 lux point too,
			// giving 50 in June (index 5).
			args.AcceptableLux = 149;
			args.TargetLux = 149;
			args.ExcessiveLux = 599;
			args.TimeSpan = TimeScale.Monthly;
			zone.CalculateAnnualMetrics(args);
			Assert.Equal(new[] { 0f, 50f, 50f, 50f }, new[] { zone.UDIs, zone.UDIa, zone.UDIe, zone.UDIt }.Select(r => r.ydata[5]));
		}

		[Fact]
		public void ADI_APeriodStartingAtHalfPastLeavesTheStartHourOutOfADIAndMDI()
		{
			var zone = Zone(out var args);
			// The bright point passes 300 lux for 7 hours a day, so 2555 hours against the 2554
			// asked: one of two points, ADI 50. The dim point passes 100 lux every hour.
			var whole = zone.calcADIResult(300, 7 * 365 - 1, 100, args);
			Assert.Equal(50.0, whole.ADI_Result);          // the bright point: 7 hours a day, just over the hours asked
			Assert.Equal(7 * 365, whole.MDI_Hours_Result);

			// A 9:30 start leaves out the 9 h hour: 6 × 365 = 2190 hours, below 2554, so ADI drops
			// to 0.
			args.AnalysisPeriod = new AnalysisPeriod(9, 16, 30) { StartTime = new TimeSpan(9, 30, 0), IntervalMinutes = 30 };
			var part = zone.calcADIResult(300, 7 * 365 - 1, 100, args);
			Assert.Equal(0.0, part.ADI_Result);
			Assert.Equal(6 * 365, part.MDI_Hours_Result);
		}

		[Fact]
		public void WeatherYear_IsNearWithinATenthOfADegree_AndKeepsEachHourAtItsIndex()
		{
			var doc = new GALDAVIA.Document();
			doc.create(null);
			var wy = doc.weatherRoot.AddWeatherYear();
			wy.longitude = -0.1f;
			wy.latitude = 51.5f;
			wy.weatherDays(1)[1] = 42;
			wy.weatherDays(365).set_diffuseRadiation(24, 7);
			var w = new wrWeatherYear(wy);
			// An offset of 0.05 in both coordinates is near; 0.1 in either latitude or longitude
			// is not.
			Assert.True(w.isNear(-0.05f, 51.45f));
			Assert.False(w.isNear(-0.1f, 51.4f));
			Assert.False(w.isNear(0.0f, 51.5f));
			// The arrays are indexed by hour of year from 1: day 1 hour 1 is index 1, and day 365
			// hour 24 is 364 × 24 + 24 = 8760.
			w.DetachCom();
			Assert.Equal(8761, w.GlobalRadiation.Length);
			Assert.Equal(42f, w.GlobalRadiation[1]);
			Assert.Equal(7f, w.DiffuseRadiation[8760]);
		}

		[Fact]
		public void WeatherMapCache_KeepsTheFirstMapOfAName()
		{
			var cache = new WeatherMapCache();
			cache.AddMap("London TRY", 145);
			// A second map under the same name is ignored, so GetMap still returns 145.
			cache.AddMap("London TRY", 90);
			Assert.Equal(145.0, cache.GetMap("London TRY"));
			Assert.False(cache.ContainsMap("Cardiff TRY"));
		}
	}
}

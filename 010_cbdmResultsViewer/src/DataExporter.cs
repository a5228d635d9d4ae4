/*
 * Writes each zone's annual minutely results to its own worksheet of a new spreadsheet file, one
 * row per result, then saves and raises Finished. Export computes results zone by zone and hooks
 * each zone's daily progress callback to report overall percent through ProgressUpdated, with
 * doneSoFar counting finished zones. The file is first created empty and reopened, and its initial
 * Sheet1 is removed once the zone sheets exist. Setting _cancelled stops the work between zones or
 * between rows.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TasUserPeer;
using System.IO;
using SpreadsheetLight;

namespace cbdmResultsViewer
{

	public class DataExporter : IProgress
	{

		private List<wrCBDMZone> _zones;
		private ViewerData _viewerData;
		private bool _cancelled;
		private int _totProgPoints;

		private object lockObj = new object();

		// Events
		public event EventHandler<ProgressChangedEventArgs> ProgressUpdated;
		public event EventHandler Finished;

		private int doneSoFar;

		public DataExporter(ViewerData ViewerData, List<wrCBDMZone> Zones)
		{

			_zones = Zones;
			_viewerData = ViewerData;

		}

		/// <summary>
		/// The interface event forwards to the public ProgressUpdated event, with add and remove
		/// serialised on lockObj.
		/// </summary>
		event EventHandler<ProgressChangedEventArgs> IProgress.ProgressUpdated
		{
			add
			{
				lock (this.lockObj)
				{
					this.ProgressUpdated += value;
				}
			}
			remove
			{
				lock (this.lockObj)
				{
					this.ProgressUpdated -= value;
				}
			}
		}

		public void Export(string path, int decimals, AnalysisPeriod period)
		{
			_cancelled = false;
			SLDocument doc = createSLdocument(path);

			_totProgPoints = 365 * _zones.Count * period.TotalPoints;

			CalcAnnualResultArgs CalcArgs = Common.getCalcArgsFromViewerData(_viewerData);

			foreach (wrCBDMZone zone in _zones)
			{
				if (_cancelled)
					return;
				// The handler is attached only while this zone computes, so its day callbacks are
				// counted against this zone's slot in the total.
				zone.ProgressUpdate += curZonesCurrentDayEventHandler;
				var results = zone.calcAnnualHourlyZoneResults(CalcArgs);
				writeToSheet(doc, results, zone.Name, decimals);
				doneSoFar++;
				zone.ProgressUpdate -= curZonesCurrentDayEventHandler;
			}
			doc.DeleteWorksheet("Sheet1");
			doc.Save();
			RaiseFinishedEvent();
		}

		private void curZonesCurrentDayEventHandler(int day)
		{

			int totalDays = 365 * _zones.Count;
			// Example: with 2 zones, one finished and day 100 reported, (1*365+100)/730*100 gives
			// 63.70 after rounding.
			RaiseProgressEvent((double)(doneSoFar * 365 + day) / (double)(totalDays) * 100.0);

		}

		/// <summary>
		/// Create SLDocument and return.
		/// </summary>

		private SLDocument createSLdocument(string path)
		{

			// An existing file is deleted first, and any failure to delete is reported as an
			// IOException with a fixed message.
			if (File.Exists(path))
			{
				try
				{
					File.Delete(path);
				}
				catch (Exception)
				{
					throw new IOException("Could not replace file; is it in use?");
				}

			}

			// An empty workbook is saved to the path and reopened, so the later Save writes to
			// that path.
			SLDocument dummy = new SLDocument();
			dummy.SaveAs(path);
			return new SLDocument(path);

		}

		private void writeToSheet(SLDocument doc, List<MinutelyZoneResult> results, string SheetName, int decimalsToRoundTo)
		{
			doc.AddWorksheet(SheetName);
			int row = 1;
			int col = 1;
			doc.SetCellValue(row, col++, "Day");
			doc.SetCellValue(row, col++, "Hour");
			doc.SetCellValue(row, col++, "Minute");
			doc.SetCellValue(row, col++, "Average Lux");
			doc.SetCellValue(row, col++, "Average Daylight Factor (%)");
			doc.SetCellValue(row, col++, "Min Lux");
			doc.SetCellValue(row, col++, "Max Lux");
			row++;

			foreach (var result in results)
			{
				if (_cancelled)
					return;
				col = 1;
				doc.SetCellValue(row, col++, result.Day);
				doc.SetCellValue(row, col++, result.Hour);
				doc.SetCellValue(row, col++, result.Minute);
				doc.SetCellValue(row, col++, Math.Round(result.AverageLux, decimalsToRoundTo));
				// The fraction is multiplied by 100 to match the percent header.
				doc.SetCellValue(row, col++, Math.Round(result.AverageDaylightFactor * 100, decimalsToRoundTo));
				doc.SetCellValue(row, col++, Math.Round(result.MinimumLux, decimalsToRoundTo));
				doc.SetCellValue(row, col++, Math.Round(result.MaximumLux, decimalsToRoundTo));
				row++;
			}

		}

		private void RaiseProgressEvent(double value)
		{
		
			if (ProgressUpdated == null)
				return;
			value = Math.Round(value, 2);
			ProgressUpdated(this, new ProgressChangedEventArgs(value, 365 * _zones.Count, true));

		}

		private void RaiseFinishedEvent()
		{
			Finished(this, null);
		}

		private void Cancel()
		{
			_cancelled = true;
		}
	}

}

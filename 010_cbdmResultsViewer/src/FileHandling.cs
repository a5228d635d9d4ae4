/*
 * Builds a ViewerData from a zipped .tcbdm file, loading one zone from each zip entry, and
 * attaches a weather year read from a GALDAVIA file, chosen either through dialogs and a selection
 * form or by name. When weather is chosen interactively, a calibration value is computed on a
 * worker task or reused from the WeatherMapCache keyed by weather name, and written as both the
 * direct and diffuse map values. Last-used directories are kept in UserSettings.Default, and
 * DataChanged is raised on the paths that attach weather.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Threading.Tasks;
using Ionic.Zip;
using TasUserPeer;

namespace cbdmResultsViewer
{
	/// <summary>
	/// A class to handle loading data from file and disk for the calc engine.
	/// </summary>

	class FileHandling
	{

		// Events
		public delegate void DataChangedEventHandler(object sender, ViewerData data);
		public event DataChangedEventHandler DataChanged;

		public FileHandling()
		{

		}

		private string _fileExtension = ".tcbdm";

		/// <summary>
		/// Each loaded zone is constructed with these day numbers.
		/// </summary>
		int[] sampleDays = { 356, 22, 52, 82, 112, 142, 172};
		
		public ViewerData PromptUserSelectFileAndLoadData()
		{

			UserSettings args = UserSettings.Default;

			// A cancelled file dialog gives null, and an archive with no zones skips the weather
			// prompt and the event; the data is still returned.
			var data = PromptLoadCBDMFile(ref args);
			if (data?.ZoneData?.Count > 0)
			{
				data = PromptLoadWeatherData(data, ref args);
				RaiseDataChangedEvent(data);
			}

			return data;

		}

		/// <summary>
		/// No calibration runs on this path; the map values stay as loaded from the file.
		/// </summary>
		public ViewerData LoadData(string cbdmPath, string weatherPath, string weatherYearName)
		{

			UserSettings tempsettings = UserSettings.Default;
			var data = loadCBDMFile(cbdmPath);
			data.FilePath = cbdmPath;

			data = loadWeatherData(weatherPath, weatherYearName, data);
			RaiseDataChangedEvent(data);
			return data;
		}

		/// <summary>
		/// Loads zones only, with no weather and no DataChanged event.
		/// </summary>
		public ViewerData LoadData(string cbdmPath)
		{
			UserSettings tempsettings = UserSettings.Default;
			var data = loadCBDMFile(cbdmPath);
			data.FilePath = cbdmPath;
			return data;
		}


		public ViewerData PromptWeather(ViewerData data, UserSettings usettings)
		{
			data = PromptLoadWeatherData(data, ref usettings);
			RaiseDataChangedEvent(data);
			return data;
		}

		private ViewerData PromptLoadCBDMFile(ref UserSettings usettings)
		{

			// Prompt for file

			OpenFileDialog ofd = new OpenFileDialog();
			ofd.Filter = string.Format("tcbdm files (*{0})|*{0}", _fileExtension);

			ofd.InitialDirectory = usettings.lastCBDMDirectory;
			if (ofd.ShowDialog() != DialogResult.OK)
				return null;

			// The new directory is stored in the settings object but is persisted only if
			// PromptLoadWeatherData reaches its Save call.
			usettings.lastCBDMDirectory = System.IO.Path.GetDirectoryName(ofd.FileName);

			var ViewerData = loadCBDMFile(ofd.FileName);
			ViewerData.FilePath = ofd.FileName;
			return ViewerData;
		}

		public ViewerData PromptLoadWeatherData(ViewerData data, ref UserSettings usettings)
		{

			if (data == null) return data;

			// Prompt for file

			OpenFileDialog ofd = new OpenFileDialog();
			ofd.Filter = string.Format("GALDAVIA files (*{0})|*{0}", ".galdavia");

			ofd.InitialDirectory = usettings.lastGALDAVIADirectory;
			// Cancelling the file dialog returns the data unchanged and leaves the settings
			// unsaved.
			if (ofd.ShowDialog() != DialogResult.OK) return data;

			frmSelectWeather weatherGUI = new frmSelectWeather(ofd.FileName, data.WizardData.Weather.Longitude, data.WizardData.Weather.Latitude);
			weatherGUI.StartPosition = FormStartPosition.CenterScreen;

			weatherGUI.TopMost = true;

			// Process chosen weather
			if (weatherGUI.ShowDialog() == DialogResult.OK)
			{

				data.WeatherData = weatherGUI.SelectedWeather;
				// The cache is keyed by weather name, so a year calibrated once is not calibrated
				// again.
				if (!data.WeatherMapCache.ContainsMap(data.WeatherData.Name))
				{
					frmGenericProgress progressGUI = new frmGenericProgress();
					progressGUI.SetTitle("Calibrating weather...");
					progressGUI.StartPosition = FormStartPosition.CenterScreen;
					progressGUI.LockedVisible = true;
					progressGUI.Show();
					// Calibration runs on a worker task while this thread polls every 200 ms and
					// pumps messages, keeping the progress form responsive.
					var task = Task.Run(() =>
					{
						setWeatherMap(data);
					});
					while (true)
					{
						// Any status other than these ends the loop, so a faulted task also exits;
						// its exception is rethrown below before anything is cached.
						if (task.Status == TaskStatus.Running ||
							task.Status == TaskStatus.WaitingToRun ||
							task.Status == TaskStatus.WaitingForActivation ||
							task.Status == TaskStatus.WaitingForChildrenToComplete)
						{
							System.Threading.Thread.Sleep(200);
							Application.DoEvents();
						}
						else break;
					}
					// The progress form is closed before any rethrow, so it does not stay open
					// when calibration fails.
					progressGUI.ForceClose();
					task.GetAwaiter().GetResult();
					data.WeatherMapCache.AddMap(data.WeatherData.Name, data.WizardData.MapDirectEff);
				}
				else
				{
					// The cache holds one value per name, so that value is restored into both the
					// direct and diffuse map.
					data.WizardData.MapDirectEff = data.WeatherMapCache.GetMap(data.WeatherData.Name);
					data.WizardData.MapDiffuseEff = data.WeatherMapCache.GetMap(data.WeatherData.Name);
				}

				Console.WriteLine(string.Format("Weather: {0} direct map: {1} diffuse map: {2}", data.WeatherData.Name, data.WizardData.MapDirectEff, data.WizardData.MapDiffuseEff));
				
			}
			// The directory is saved even when the weather selection form is cancelled.
			usettings.lastGALDAVIADirectory = System.IO.Path.GetDirectoryName(ofd.FileName);
			usettings.Save();
			return data;

		}

		private void setWeatherMap(ViewerData data)
		{

			double mapVal = calculateWeatherCalibration(data);
			data.WizardData.MapDirectEff = mapVal;
			data.WizardData.MapDiffuseEff = mapVal;

		}

		private double calculateWeatherCalibration(ViewerData data)
		{

			WeatherData weatherData = new WeatherData();
			weatherData.Latitude = data.WeatherData.Latitude;
			weatherData.Longitude = data.WeatherData.Longitude;
			weatherData.Year = (float)data.WeatherData.Year;
			weatherData.TimeZone = data.WeatherData.TimeZone;
			weatherData.SetSkyArrays();

			// The sun-to-sky ratio range found for this year is stored on the wizard weather and
			// also bounds the calibrator.
			data.WizardData.Weather.MinSunSkyRatio = weatherData.MinSunSkyRatio;
			data.WizardData.Weather.MaxSunSkyRatio = weatherData.MaxSunSkyRatio;

			WeatherCalibrator cali = WeatherCalibrator.CreateInstance(weatherData.DirectSky.ToArray(), weatherData.DiffuseSky.ToArray(), data.WeatherData.GlobalRadiation, data.WeatherData.DiffuseRadiation);
			cali.MinDirDiffRatio = weatherData.MinSunSkyRatio;
			cali.MaxDirDiffRatio = weatherData.MaxSunSkyRatio;

			// Only the Direct part of the calibration result is used.
			return cali.CalculateCalibration().Direct;

		}

		private ViewerData loadCBDMFile(string path)
		{

			ViewerData dataToLoad = new ViewerData();

			dataToLoad.FilePath = path;
			// Each zip entry becomes one zone; WizardData is replaced on every entry, so the value
			// from the last entry remains.
			using (ZipFile zip = new ZipFile(path))
			{
				for (int i = 0; i < zip.Count; i++)
				{
					using (MemoryStream ms = new MemoryStream())
					{
						NormalCBDMZone zone = new NormalCBDMZone(sampleDays);


						zip[i].Extract(ms);
						dataToLoad.WizardData = zone.Load(ms);
						dataToLoad.ZoneData.Add(zone);
					}
				}

			}

			// The file's own weather name is cached with its stored direct map value, so choosing
			// that weather later reuses it without calibration.
			dataToLoad.WeatherMapCache.AddMap(dataToLoad.WizardData.Weather.Name, dataToLoad.WizardData.MapDirectEff);

			return dataToLoad;

		}

		private ViewerData loadWeatherData(String path, string WeatherYearName, ViewerData data)
		{
			GALDAVIA.Document doc = new GALDAVIA.Document();
			if (!doc.openReadOnly(path))
			{
				throw new Exception("Couldn't open galdavia file");
			}

			// The first year whose name matches exactly is taken.
			foreach (var wy in frmSelectWeather.getWeatherYears(doc.weatherRoot))
			{
				if (wy.Name == WeatherYearName)
				{
					data.WeatherData = wy;
					break;
				}
			}
			if (data.WeatherData == null)
			{
				throw new Exception("Couldnt find weather year: " + WeatherYearName + " in " + path);
			}
			data.WeatherData.DetachCom();


			return data;

		}

		private void RaiseDataChangedEvent(ViewerData data)
		{
			if (DataChanged != null)
				DataChanged(this, data);
		}

	}

}

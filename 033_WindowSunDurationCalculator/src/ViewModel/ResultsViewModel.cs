/*
 * Turns a finished sunny-time analysis into report rows per zone and per window, shows them in a
 * WinForms ReportViewer and exports them to Excel. The constructor subscribes to the
 * SimulateViewModel's change notifications, and each one that arrives with Analysis.IsFinished
 * rebuilds both lists from scratch. LoadReportIntoReportViewer remembers the first viewer it gets.
 * After that, a change to TargetHours writes the new target into every row and reloads that
 * viewer. The Excel command writes whatever lists the last rebuild produced.
 */
namespace WindowSunDurationCalculator.ViewModel
{
  using System.Collections.Generic;
  using System.ComponentModel;
  using System.Linq;
  using System.Runtime.CompilerServices;
  using System.Windows.Input;
  using TAS3D;
  using WindowSunDurationCalculator.Analysis;
  using WindowSunDurationCalculator.Model;
  using WindowSunDurationCalculator.Report;
  using GalaSoft.MvvmLight.Command;
  using WindowSunDurationCalculator.Export;
  using System;
  using EDSL.Controls;

  class ResultsViewModel : INotifyPropertyChanged
  {
    private WizardViewModel _parent { get; set; }
    private Microsoft.Reporting.WinForms.ReportViewer _viewer;
    public List<rptZoneResult> ReportZoneResults { get; private set; }
    public List<rptWindowResult> ReportWindowResults { get; private set; }
    /// <summary>
    /// Default pass target in hours, copied into each row when it is created and again by
    /// UpdatePassTarget whenever TargetHours is set.
    /// </summary>
    private float _targetHours = 1.5f;
    public float TargetHours 
    { 
      get
      {
        return _targetHours;
      } 
      set
      {
        _targetHours = value;
        //If the viewer is not null, refresh the report.
        UpdatePassTarget();
      } 
    }

    public event PropertyChangedEventHandler PropertyChanged;

    public ResultsViewModel(WizardViewModel parent)
    {
      _parent = parent;
      _parent.Simulate.PropertyChanged += Simulate_PropertyChanged;
      ExportExcelCommand = new RelayCommand(ExportExcel);
    }

    public ICommand ExportExcelCommand { get; private set; }
    private void ExportExcel()
    {
      System.Windows.Forms.SaveFileDialog sfd = new System.Windows.Forms.SaveFileDialog();
      // FmtStr puts the xlsx filter pattern into the localised format string; cancelling the
      // dialog returns without writing anything.
      sfd.Filter = modStrings.FmtStr(Properties.Strings.FMT_ExcelFilter, $"(*.xlsx)|*.xlsx");
      if (sfd.ShowDialog() != System.Windows.Forms.DialogResult.OK)
        return;
      ExcelExporter.WriteToSpreadsheet(sfd.FileName, ReportWindowResults, ReportZoneResults);
    }

    void UpdatePassTarget()
    {
      foreach (rptZoneResult rpt in ReportZoneResults)
      {
        rpt.TargetPassHours = TargetHours;
      }

      foreach (rptWindowResult wdr in ReportWindowResults)
      {
        wdr.TargetPassHours = TargetHours;
      }

      // Before any viewer has been loaded only the rows are updated; otherwise the whole report is
      // reloaded so it shows the new target.
      if (_viewer == null)
        return;
      LoadReportIntoReportViewer(_viewer);
    }

    private void Simulate_PropertyChanged(object sender, PropertyChangedEventArgs e)
    {
      //If the sim is complete, calculate the results.
      if(!_parent.Simulate.Analysis.IsFinished)
      {
        return;
      }

      // New lists are made on every finished notification, so repeated notifications never
      // duplicate rows.
      ReportZoneResults = new List<rptZoneResult>();
      ReportWindowResults = new List<rptWindowResult>();

      //Create a list of all zones analysed.
      List<System.Guid> zones = new List<System.Guid>();
      // The zone list is taken from the first time step alone, so every step is presumed to hold
      // the same zones.
      foreach (ZoneResult zr in _parent.Simulate.Analysis.Results.Values.First())
      {
        zones.Add(zr.TasZone.GUID);
      }

      //For each zone in the list of all zones, we produce a zone report.
      var keysList = _parent.Simulate.Analysis.Results.Keys.ToList();
      // The step length comes from the first two keys in the order Results yields them. With the
      // 5-minute step that SimulateViewModel requests, keys 12:00 and 12:05 give 00:05:00. At
      // least two time steps are needed.
      var timeinterval = keysList[1] - keysList[0];
      

      foreach (System.Guid zone in zones)
      {
        //Seperate out all of the time data so it's easier to process.
        Dictionary<System.DateTime, ZoneResult> resultsByDate = new Dictionary<System.DateTime, ZoneResult>();
        foreach (var item in _parent.Simulate.Analysis.Results)
        {
          // List.Find gives null for a step where this zone has no result; otherwise each date
          // maps to this zone's ZoneResult.
          resultsByDate[item.Key] = item.Value.Find(x => x.TasZone.GUID == zone);
        }
        rptZoneResult res = new rptZoneResult(resultsByDate, _targetHours);
        // Zones whose report counts no windows are left out of the zone report.
        if(res.WindowCount > 0)
        {
          ReportZoneResults.Add(res);
        }
      }

      //Process last iteration of analysis and create the zone data.
      //For each window in each zone, collate its sum and add its data to a subclass of 
      //report window. This is complex as we will have to reference which block the data 
      //comes under. 
      Dictionary<string, List<WindowResult>> uniqueWindows = new Dictionary<string, List<WindowResult>>();
      foreach (var block in _parent.Simulate.Analysis.Results)
      {
        //window pass hours for all blocks on the same day.
        foreach (ZoneResult zone in block.Value)
        {
          foreach(WindowResult win in zone.Windows)
          {
            // Only included windows are reported. Results are grouped by Reference alone, so each
            // list gathers one window's results over all time steps, in the order the blocks are
            // enumerated.
            if(win.window.Included)
            {
              if(!uniqueWindows.ContainsKey(win.window.Reference))
              {
                uniqueWindows.Add(win.window.Reference, new List<WindowResult>());
              }
              uniqueWindows[win.window.Reference].Add(win);
            }
          }
        }
      }

      //for each unique window, create report window.
      ReportWindowResults = new List<rptWindowResult>();
      foreach (var uniqueWindow in uniqueWindows)
      {
        // Each window row is built from its results, the step length worked out above and the
        // current target.
        ReportWindowResults.Add(new rptWindowResult(uniqueWindow.Value, timeinterval, _targetHours));
      }

      // Rows are sorted by Reference with OrderByAlphaNumeric before the bindings are told that
      // both lists changed.
      ReportWindowResults = ReportWindowResults.OrderByAlphaNumeric(x => x.Reference).ToList();
      OnPropertyChanged(nameof(ReportZoneResults));
      OnPropertyChanged(nameof(ReportWindowResults));
    }

    public void LoadReportIntoReportViewer(Microsoft.Reporting.WinForms.ReportViewer viewer)
    {
      // Only the first viewer passed in is kept for later reloads from UpdatePassTarget; each call
      // still loads the viewer it was given.
      if(_viewer == null)
      {
        _viewer = viewer;
      }

      //Queue the load on the UI thread after layout, when the host has made the viewer's handle, as it takes a few seconds to generate.
      System.Windows.Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Loaded, (Action)(() =>
      {
        var reportViewer = viewer.LocalReport;
        viewer.ProcessingMode = Microsoft.Reporting.WinForms.ProcessingMode.Local;
        // The embedded template name and the data source names ZoneReportObjects and
        // WindowReportObjects have to match what the template declares.
        reportViewer.ReportEmbeddedResource = "WindowSunDurationCalculator.Report.rptSunnyTime.rdlc";
        // Clearing first stops a reload from adding the data sources a second time.
        reportViewer.DataSources.Clear();
        reportViewer.DataSources.Add(new Microsoft.Reporting.WinForms.ReportDataSource("ZoneReportObjects", ReportZoneResults));
        reportViewer.DataSources.Add(new Microsoft.Reporting.WinForms.ReportDataSource("WindowReportObjects", ReportWindowResults));

        // Display mode and refresh go through Invoke so they run on the WinForms control's own
        // thread.
        viewer.Invoke((System.Windows.Forms.MethodInvoker)(() =>
        {
          viewer.SetDisplayMode(Microsoft.Reporting.WinForms.DisplayMode.PrintLayout);
        }));

        SetReportParameters(viewer);

        viewer.Invoke((System.Windows.Forms.MethodInvoker)(() =>
        {
          viewer.RefreshReport();
        }));
      }));
    }

    private void SetReportParameters(Microsoft.Reporting.WinForms.ReportViewer viewer)
    {
      //Set up the parameters that the report template is expecting.
      List<Microsoft.Reporting.WinForms.ReportParameter> listofFields = new List<Microsoft.Reporting.WinForms.ReportParameter>();
      listofFields.Add(new Microsoft.Reporting.WinForms.ReportParameter("ReportName", "Window Sun Duration Report"));
      // FileName is the last part of the document path, while FilePath is the full path.
      listofFields.Add(new Microsoft.Reporting.WinForms.ReportParameter("FileName", System.IO.Path.GetFileName(_parent.Document.FilePath)));
      listofFields.Add(new Microsoft.Reporting.WinForms.ReportParameter("FilePath", _parent.Document.FilePath));
      listofFields.Add(new Microsoft.Reporting.WinForms.ReportParameter("WeatherYearName", _parent.Weather.WeatherYearName));
      listofFields.Add(new Microsoft.Reporting.WinForms.ReportParameter("WeatherLongitude", _parent.Weather.Longitude));
      listofFields.Add(new Microsoft.Reporting.WinForms.ReportParameter("WeatherLatitude", _parent.Weather.Latitude));
      listofFields.Add(new Microsoft.Reporting.WinForms.ReportParameter("MaxSunnyHours", _parent.Weather.SunnyHours));
      // TargetHours is passed as a string using the current culture's float formatting, e.g. 1.5
      // gives "1.5" under en-GB.
      listofFields.Add(new Microsoft.Reporting.WinForms.ReportParameter("TargetHours", _targetHours.ToString()));
      // The "dd MMMM" format gives only the day and the full month name, e.g. 21 June becomes "21
      // June".
      listofFields.Add(new Microsoft.Reporting.WinForms.ReportParameter("AnalysisDate", _parent.Weather.SelectedDate.ToString("dd MMMM")));
      listofFields.Add(new Microsoft.Reporting.WinForms.ReportParameter("SoftwareVersion", $"CYDAFEN Tas Engineering ©{TasVersion.CopyrightYear}, v{TasVersion.TasVersionString}"));
      viewer.LocalReport.SetParameters(listofFields);
    }

    protected void OnPropertyChanged([CallerMemberName] string name = null)
    {
      PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
    }
  }
}

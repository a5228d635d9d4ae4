/*
 * Tree grid node for one zone pair or single zone, showing its calculation settings as text for
 * display and editing. Each new node is queued for a shared background thread, which reads the
 * zone's FloorRef and raises the static PropertyLoaded event after each node. The floor column
 * shows "..." until that read is done. The numeric setters parse text, write changed values into
 * the node's CalculationSettings and set settingsOverridden. That flag switches the icon and stops
 * autoDaylightSettings from replacing values.
 */
using System;
using System.Collections.Generic;
using EDSL.Controls.Tree;
using System.Text.RegularExpressions;
using DaylightAnalysis;
 
namespace DaylightAnalysisWizard {
  internal class zoneCalcNode : Node {

    /// <summary>
    /// Raised on the worker thread after every dequeued node, including ones whose floor read
    /// threw; handlers touching controls must marshal to the UI thread.
    /// </summary>
    public static event propertyLoadedEventHandler PropertyLoaded;
    public delegate void propertyLoadedEventHandler();

    /// <summary>
    /// The zone that this node is representing
    /// </summary>
    private IZoneTreeViewRepresentation zonePairOrSingleField;
    

    /// <summary>
    /// Creates a zone node for the TreeView
    /// </summary>
    /// <param name="ZoneTVRep">The zone pair or single zone this node represents</param>
    public zoneCalcNode(IZoneTreeViewRepresentation ZoneTVRep) {
      // Set before queuing, because the worker may dequeue and read this node before the
      // constructor returns.
      zonePairOrSingleField = ZoneTVRep;
      lock (queue_lock) {
        queue_load_async.Enqueue(this);
      }
      start_async_load_if_required();
    }

    /// <summary>
    /// Shared by every node; it, async_load_in_progress and async_thread are only read or written
    /// under queue_lock.
    /// </summary>
    private static Queue<zoneCalcNode> queue_load_async = new Queue<zoneCalcNode>();
    private static readonly object queue_lock = new object();

    private static bool async_load_in_progress = false;
    private static System.Threading.Thread async_thread = null;

    /// <summary>
    /// At most one worker exists at a time: a new thread starts only when async_thread is null,
    /// which the worker itself sets under the lock just before it exits.
    /// </summary>
    public static void start_async_load_if_required() {
      lock (queue_lock) {
        if (async_thread == null) {
          // A new Thread is a foreground thread by default, so it keeps the process alive until it
          // exits.
          async_thread = new System.Threading.Thread(new System.Threading.ParameterizedThreadStart(async_load_proc));
          async_load_in_progress = true;
          async_thread.Start();
        }
        // A worker that was told to stop but is still finishing a node carries on instead.
        async_load_in_progress = true;
      }
    }

    /// <summary>
    /// Takes one node under the lock and loads it outside the lock, so constructors can keep
    /// enqueuing meanwhile. Exits when the queue is empty or loading was stopped; nodes still
    /// queued wait for the next start call.
    /// </summary>
    private static void async_load_proc(object stateInfo) {
      while (true) {
        zoneCalcNode node;
        lock (queue_lock) {
          if (queue_load_async.Count == 0 || !async_load_in_progress) {
            async_load_in_progress = false;
            async_thread = null;
            return;
          }
          node = queue_load_async.Dequeue();
        }
        try {
          // A failure is only logged to the console and leaves floorRef null, so that row keeps
          // showing "...".
          node.floorRef = node.zonePairOrSingleField.FloorRef;
        } catch (Exception e) {
          Console.WriteLine("If this occured during closing form, its OK: " + e.Message);
        }
        if (PropertyLoaded!=null) PropertyLoaded();
      }
    }

    /// <summary>
    /// Only requests a stop: the worker finishes its current node and exits at its next check, and
    /// the queue is not cleared. Has no effect when no worker is alive.
    /// </summary>
    public static void killAsyncLoading() {
      lock (queue_lock) {
        if (async_thread != null && async_thread.IsAlive) {
          async_load_in_progress = false;
        }
      }
    }

    /// <summary>
    /// Captures everything after the first underscore: B01_North gives North, and text without an
    /// underscore gives an empty string.
    /// </summary>
    Regex partialCapture = new Regex(@"((?<=_).*)");

    /// <summary>
    /// The calc setttings for this node.
    /// </summary>
    public CalculationSettings Settings {
      get {
        return zonePairOrSingleField.Settings;
      }
    }

    /// <summary>
    /// The name of this node's zone.
    /// </summary>
    public String Name {
      get {
        return zonePairOrSingleField.Name;
      }
    }

    public String FloorRef { get {
      if (floorRef==null) {
        return "...";
      } 
      return floorRef;
    } }
    /// <summary>
    /// Written by the worker thread and read by the UI; null means not loaded yet.
    /// </summary>
    String floorRef = null; 

    /// <summary>
    /// Null passes through; otherwise only the part after the first underscore is shown.
    /// </summary>
    public String BuildingRef {
      get {
        if (zonePairOrSingleField.BuildingRef != null) {
          return partialCapture.Match(zonePairOrSingleField.BuildingRef).Groups[1].Value;
        }
        return null;
      }
    }

    public String RoomUse {
      get {
        if (zonePairOrSingleField.RoomUse != null) {
          return partialCapture.Match(zonePairOrSingleField.RoomUse).Groups[1].Value;
        }
        return null;
      }
    }

    /// <summary>
    /// Getter shows "-" while the daylight factor calculation is off. The setter ignores text that
    /// float.TryParse rejects under the current culture, and also a value equal to the current one.
    /// So retyping the same number does not mark the settings as overridden.
    /// </summary>
    public String DFWPH {
      get {
        if (!zonePairOrSingleField.Settings.DFON) {
          return "-";
        } 
        return zonePairOrSingleField.Settings.DaylightFactorSettings.WorkingPlaneHeight.ToString();
      }
      set {
        float newValue;
        if (float.TryParse(value, out newValue)) {
          if (newValue != zonePairOrSingleField.Settings.DaylightFactorSettings.WorkingPlaneHeight) {
            zonePairOrSingleField.Settings.DaylightFactorSettings.WorkingPlaneHeight = newValue;
            // This flag freezes all of the node's settings against autoDaylightSettings, not just
            // this value, and switches OverrideIcon to the edit icon.
            zonePairOrSingleField.Settings.settingsOverridden = true;
          }
        }
      }
    }

    public String DFGS {
      get {
        if (!zonePairOrSingleField.Settings.DFON) {
          return "-";
        } 
        return zonePairOrSingleField.Settings.DaylightFactorSettings.DisplayGridSize.ToString();
      }
      set {
        float newValue;
        if (float.TryParse(value, out newValue)) {
          if (newValue != zonePairOrSingleField.Settings.DaylightFactorSettings.DisplayGridSize) {
            zonePairOrSingleField.Settings.DaylightFactorSettings.DisplayGridSize = newValue;
            zonePairOrSingleField.Settings.settingsOverridden = true;
          }
        }
      }
    }

    public String DFAM {
      get {
        if (!zonePairOrSingleField.Settings.DFON) {
          return "-";
        } 
        return zonePairOrSingleField.Settings.DaylightFactorSettings.AreaMarginFromWalls.ToString();
      }
      set {
        float newValue;
        if (float.TryParse(value, out newValue)) {
          if (newValue != zonePairOrSingleField.Settings.DaylightFactorSettings.AreaMarginFromWalls) {
            zonePairOrSingleField.Settings.DaylightFactorSettings.AreaMarginFromWalls = newValue;
            zonePairOrSingleField.Settings.settingsOverridden = true;
          }
        }
      }
    }

    /// <summary>
    /// The DD and EFZ properties below repeat the DFWPH rules for their own group and switch.
    /// </summary>
    public String DDWPH {
      get {
        if (!zonePairOrSingleField.Settings.DDON) {
          return "-";
        } 
        return zonePairOrSingleField.Settings.DaylightDistributionSettings.WorkingPlaneHeight.ToString();
      }
      set {
        float newValue;
        if (float.TryParse(value, out newValue)) {
          if (newValue != zonePairOrSingleField.Settings.DaylightDistributionSettings.WorkingPlaneHeight) {
            zonePairOrSingleField.Settings.DaylightDistributionSettings.WorkingPlaneHeight = newValue;
            zonePairOrSingleField.Settings.settingsOverridden = true;
          }
        }
      }
    }

    public String DDGS {
      get {
        if (!zonePairOrSingleField.Settings.DDON) {
          return "-";
        } 
        return zonePairOrSingleField.Settings.DaylightDistributionSettings.DisplayGridSize.ToString();
      }
      set {
        float newValue;
        if (float.TryParse(value, out newValue)) {
          if (newValue != zonePairOrSingleField.Settings.DaylightDistributionSettings.DisplayGridSize) {
            zonePairOrSingleField.Settings.DaylightDistributionSettings.DisplayGridSize = newValue;
            zonePairOrSingleField.Settings.settingsOverridden = true;
          }
        }
      }
    }

    public String DDAM {
      get {
        if (!zonePairOrSingleField.Settings.DDON) {
          return "-";
        }
        return zonePairOrSingleField.Settings.DaylightDistributionSettings.AreaMarginFromWalls.ToString();
      }
      set {
        float newValue;
        if (float.TryParse(value, out newValue)) {
          if (newValue != zonePairOrSingleField.Settings.DaylightDistributionSettings.AreaMarginFromWalls) {
            zonePairOrSingleField.Settings.DaylightDistributionSettings.AreaMarginFromWalls = newValue;
            zonePairOrSingleField.Settings.settingsOverridden = true;
          }
        }
      }
    }

    public String EFZWPH {
      get {
        if (!zonePairOrSingleField.Settings.EFZON) {
          return "-";
        } 
        return zonePairOrSingleField.Settings.EquivalentFirstZoneSettings.WorkingPlaneHeight.ToString();
      }
      set {
        float newValue;
        if (float.TryParse(value, out newValue)) {
          if (newValue != zonePairOrSingleField.Settings.EquivalentFirstZoneSettings.WorkingPlaneHeight) {
            zonePairOrSingleField.Settings.EquivalentFirstZoneSettings.WorkingPlaneHeight = newValue;
            zonePairOrSingleField.Settings.settingsOverridden = true;
          }
        }
      }
    }

    public String EFZGS {
      get {
        if (!zonePairOrSingleField.Settings.EFZON) {
          return "-";
        } 
        return zonePairOrSingleField.Settings.EquivalentFirstZoneSettings.DisplayGridSize.ToString();
      }
      set {
        float newValue;
        if (float.TryParse(value, out newValue)) {
          if (newValue != zonePairOrSingleField.Settings.EquivalentFirstZoneSettings.DisplayGridSize) {
            zonePairOrSingleField.Settings.EquivalentFirstZoneSettings.DisplayGridSize = newValue;
            zonePairOrSingleField.Settings.settingsOverridden = true;
          }
        }
      }
    }

    public String EFZAM {
      get {
        if (!zonePairOrSingleField.Settings.EFZON) {
          return "-";
        } 
        return zonePairOrSingleField.Settings.EquivalentFirstZoneSettings.AreaMarginFromWalls.ToString();
      }
      set {
        float newValue;
        if (float.TryParse(value, out newValue)) {
          if (newValue != zonePairOrSingleField.Settings.EquivalentFirstZoneSettings.AreaMarginFromWalls) {
            zonePairOrSingleField.Settings.EquivalentFirstZoneSettings.AreaMarginFromWalls = newValue;
            zonePairOrSingleField.Settings.settingsOverridden = true;
          }
        }
      }
    }

    /// <summary>
    /// The On/Off columns are read-only; they have no setter.
    /// </summary>
    public String VSCONOFF {
      get {
        if (zonePairOrSingleField.Settings.VSCON) {
          return "On";
        } else {
          return "Off";
        }
      }
    }

    public String POONOFF {
      get {
        if (zonePairOrSingleField.Settings.POON) {
          return "On";
        } else {
          return "Off";
        }
      }
    }

    public String APSHONOFF {
      get {
        if (zonePairOrSingleField.Settings.APSHON) {
          return "On";
        } else {
          return "Off";
        }
      }
    }

    /// <summary>
    /// Zero or negative area shows a message instead of a number; otherwise it is rounded to two
    /// decimals, so 12.3456 shows 12.35.
    /// </summary>
    public String FloorArea { get {
        if (zonePairOrSingleField.FloorArea > 0) {
          return (Math.Round(zonePairOrSingleField.FloorArea, 2)).ToString();
        } else {
          return "No analysis model.";
        }
      } }

    /// <summary>
    /// Reading Settings here builds it if it does not exist yet.
    /// </summary>
    public System.Drawing.Image OverrideIcon {
      get {
        if (zonePairOrSingleField.Settings.settingsOverridden) {
          return zonePairOrSingleField.EditIcon;
        } else {
          return zonePairOrSingleField.DefaultIcon;
        }
      }
    }

    //  For auto daylight settings
    public Zone ZoneForAutoSettings {
      // Uses the same existing-first rule that chose the zone when the settings were first built.
      get {return zonePairOrSingleField.Zone;}
    }
  }
}

/*
 * Holds the program entry point, the COM-visible class through which a host opens the wizard, and
 * a few small helpers. Main registers or unregisters the COM server, or runs it when started with
 * -Embedding. Given a switch and a file path, it instead opens that document and launches the
 * wizard standalone. LaunchWiz shows MainWindow modally on a new STA thread while the calling
 * thread pumps its dispatcher every 250 ms, until the window closing clears LocalServer.KeepAlive.
 * modStrings picks the UI culture from a registry value and caches it.
 */
namespace WindowSunDurationCalculator
{
  using WindowSunDurationCalculator.Properties;
  using System.ComponentModel;
  using System.Runtime.InteropServices;
  using System.Threading;
  using System.Windows;
  using System.Windows.Threading;
  using System;
  using System.Diagnostics.CodeAnalysis;
  using System.IO;
  using System.Reflection;
  using System.Globalization;
  using WindowSunDurationCalculator.Com;
  using TAS3D;
  using WindowSunDurationCalculator.ViewModel;
  using Microsoft.Win32;
  using EDSL.Controls;

  internal static class SleepEvents
  {
    /// <summary>This sleeps the program, but will also process any messages sent specifically
    /// to this thread.</summary>
    /// <param name="SleepMillis">Length of time to sleep for, in milliseconds</param>
    public static void SleepAndDoEvents(int SleepMillis)
    {
      Thread.Sleep(SleepMillis);
      // Invoking an empty action at Background priority returns only after the dispatcher has
      // worked through queued items of higher priority, so pending messages on this thread get
      // handled.
      Dispatcher.CurrentDispatcher.Invoke(DispatcherPriority.Background, (Action) (() => { }));
    }
  }

  [Guid("0E67B386-01FC-4486-84B4-D34CDF3B25EC"), ClassInterface(ClassInterfaceType.AutoDual)]
  [ComVisible(true), ProgId("CYDAFEN_WindowSunDurationCalculator")]
  public class WinSunDurationCalculator : IWinSunDurationCalculator
  {
    public WinSunDurationCalculator()
    {
      // Each instance adds to the LocalServer count here and removes from it in the finalizer, so
      // the count drops only when the garbage collector finalizes the object.
      LocalServer.BumpComCount();
    }

    [STAThread]
    public void Launch(T3DDocument doc)
    {
      LaunchWiz(doc, false);
    }

    public void LaunchStandalone(T3DDocument doc)
    {
      LaunchWiz(doc, true);
    }

    private void LaunchWiz(T3DDocument doc, bool standalone)
    {
      System.Threading.Thread t = new System.Threading.Thread((ThreadStart)(() =>
      {
        if (Application.Current == null)
        {
          Application app = new Application();
          // OnExplicitShutdown keeps the application alive when its windows close; MainWindow ends
          // it by calling Shutdown on the view model's close request.
          app.ShutdownMode = ShutdownMode.OnExplicitShutdown;
        }

        // Application.Current.Dispatcher belongs to whichever thread created the Application, so
        // the window is created and shown on that thread.
        System.Windows.Application.Current.Dispatcher.Invoke((System.Action)(() =>
        {
          MainWindow openWindow = new MainWindow(doc, standalone);
          openWindow.ShowDialog();
        }));
      }));
      // WPF windows need an STA thread, so the apartment state has to be set before Start.
      t.SetApartmentState(System.Threading.ApartmentState.STA);
      t.Start();

      // Blocks the caller, while still pumping its messages, until MainWindow's Closing handler
      // sets KeepAlive to false.
      while (LocalServer.KeepAlive)
      {
        SleepEvents.SleepAndDoEvents(250);
      }
    }

    ~WinSunDurationCalculator()
    {
      LocalServer.ReduceComCount();
    }
  }

  public static class Extensions
  {
    public static string DescriptionAttr<T>(this T source)
    {
      // Looks up the field named after the value's ToString, which suits enum values: a member
      // with a Description attribute gives that text, and any other member gives its name.
      System.ComponentModel.DescriptionAttribute[] attrs = (DescriptionAttribute[])(source.GetType().GetField(source.ToString())).GetCustomAttributes(typeof(DescriptionAttribute), false);
      if (attrs != null && attrs.Length > 0)
      {
        return attrs[0].Description;
      }
      else
      {
        return source.ToString();
      }
    }
  }

  internal static class modStrings
  {
    static string LangString;
    public static void SetLanguage()
    {
      Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage());
    }

    public static string OurLanguage()
    {
      // The culture is computed once and cached for the process; a missing registry value reads as
      // 0 and falls through to en-GB.
      if (String.IsNullOrEmpty(LangString))
      {
        int Language = 0;
        RegistryKey User;
        User = Registry.CurrentUser.CreateSubKey(@"Software\CYDAFEN\TasManager\Language");
        if (User != null) Language = Convert.ToInt32(User.GetValue("Language", 0));
        if (User != null) User.Close();
        // Only the low byte picks the culture, e.g. 0x0407 masks to 0x07 and gives de-DE; any
        // value not listed gives en-GB.
        switch (Language & 0xFF)
        {
          case 0x04:
            LangString = "zh-CHS";
            break;
          case 0x07:
            LangString = "de-DE";
            break;
          case 0x09:
            LangString = "en-GB";
            break;
          case 0x10:
            LangString = "it-IT";
            break;
          default:
            LangString = "en-GB";
            break;
        }
      }
      return LangString;
    }

    public static string FmtStr(this string ResourceString, string InsertString)
    {
      // Only the {0} placeholder can be filled, since a single argument is passed.
      return string.Format(ResourceString, InsertString);
    }
  }

  /// <summary>
  /// Interaction logic for App.xaml
  /// </summary>
  public partial class App : System.Windows.Application
  {
    static readonly string exePath = Path.Combine(AppContext.BaseDirectory, "WindowSunDurationCalculator.exe");
    static readonly string tlbPath = Path.Combine(AppContext.BaseDirectory, "WindowSunDurationCalculator.tlb");

    enum _Process_DPI_Awareness
    {
      Process_DPI_Unaware = 0,
      Process_System_DPI_Aware = 1,
      Process_Per_Monitor_DPI_Aware = 2
    }

    [DllImport("shcore.dll")]
    private static extern int SetProcessDpiAwareness(_Process_DPI_Awareness value);

    [STAThread]
    public static void Main(string[] args)
    {
      if (args.Length == 1)
      { // We've been basically called as a server (registering or unregistering)
        string arg = args[0];

        if (arg.Equals("/regserver", StringComparison.OrdinalIgnoreCase) ||
            arg.Equals("-regserver", StringComparison.OrdinalIgnoreCase))
        {
          // Registration uses the class GUID together with the exe and type library paths in the
          // application base directory.
          LocalServer.Register(typeof(WinSunDurationCalculator).GUID, exePath, tlbPath);
        }
        else if (arg.Equals("/unregserver", StringComparison.OrdinalIgnoreCase) ||
            arg.Equals("-unregserver", StringComparison.OrdinalIgnoreCase))
        {
          LocalServer.Unregister(typeof(WinSunDurationCalculator).GUID, tlbPath);
        }
        else if (arg.Equals("-Embedding", StringComparison.OrdinalIgnoreCase))
        {
          //COM server
          var server = LocalServer.Instance;
          var sunDurationCalculatorCLSID = typeof(WinSunDurationCalculator).GUID;
          server.RegisterClass<WinSunDurationCalculator>(sunDurationCalculatorCLSID);
          server.Run();
        }
      }
      else if (args.Length == 2) //Started from command file with invocation arguments. Use /PathToOpen "filename"
      {
        string arg = args[0];
        string filePath = args[1];

        // The first argument must contain "path" in any letter case, such as /PathToOpen;
        // otherwise Main returns without a message.
        if (!arg.ToLower().Contains("path"))
        {
          return;
        }

        if (!File.Exists(filePath))
        {
          MessageBox.Show(modStrings.FmtStr(Strings.FMT_FileDoesNotExist, filePath));
          return;
        }

        //Attempt to open the file then show the dialog.
        T3DDocument document = new T3DDocument();
        if (!document.Open(filePath))
        {
          MessageBox.Show(modStrings.FmtStr(Strings.FMT_CouldntOpenFile, filePath));
          return;
        }

        // Standalone runs still go through the COM class, so its constructor bumps the LocalServer
        // count and LaunchWiz blocks Main until the window closes.
        WinSunDurationCalculator os = new WinSunDurationCalculator();
        os.LaunchStandalone(document);
      }
      else
      {
        MessageBox.Show(Strings.STR_ThisAppNotStandalone);
        return; //We'd shutdown anyway because we're not yet initialised.
      }
    }
  }

}

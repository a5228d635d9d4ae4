using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DaylightAnalysis;
using DaylightAnalysis.Tests;

namespace DaylightAnalysisWizard.Tests
{
    /// <summary>The wizard's shared state made fresh for a test, models made with the stand-in, and dialog answering.</summary>
    static class Wizard
    {
        const BindingFlags Any = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;

        /// <summary>A new WizardIO with the existing and proposed models of Model.Make open, in a folder of their own.</summary>
        public static WizardIO Open(out string dir)
        {
            typeof(WizardIO).GetField("WizardIOSingleton", Any).SetValue(null, null);
            // as in a program of its own: no progress handlers of an earlier test's save and simulate page
            typeof(WizardIO).Assembly.GetType("DaylightAnalysisWizard.ResultsExtraction").GetField("ProgressUpdate", Any).SetValue(null, null);
            typeof(CSVFactory).GetField("postProgrssUpdateEvent", Any).SetValue(null, null);
            dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(dir);
            WizardIO io = WizardIO.get();
            io.openT3D(ModelIn(dir, "existing.t3d"), T3DType.Existing);
            io.openT3D(ModelIn(dir, "proposed.t3d"), T3DType.Proposed);
            return io;
        }

        public static string ModelIn(string dir, string name)
        {
            string path = Path.Combine(dir, name);
            File.Move(Model.Make(), path);
            return path;
        }

        public static T Get<T>(object o, string field)
        {
            return (T)o.GetType().GetField(field, Any).GetValue(o);
        }

        public static object Call(object o, string method, params object[] args)
        {
            return o.GetType().GetMethod(method, Any).Invoke(o, args);
        }

        /// <summary>Runs the action while every form other than the host is closed as it opens; returns their titles.</summary>
        public static List<string> AnswerDialogs(Form host, Action action)
        {
            var titles = new List<string>();
            var timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += delegate
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (f == host) continue;
                    titles.Add(f.Text);
                    if (f.InvokeRequired) f.BeginInvoke((Action)f.Close); else f.Close();
                }
            };
            timer.Start();
            try { action(); }
            finally { timer.Stop(); }
            return titles;
        }

        /// <summary>Pumps the message loop until the condition holds.</summary>
        public static void PumpUntil(Func<bool> done, int seconds)
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            while (!done())
            {
                if (DateTime.Now > end) throw new TimeoutException();
                Application.DoEvents();
                Thread.Sleep(20);
            }
        }
    }
}

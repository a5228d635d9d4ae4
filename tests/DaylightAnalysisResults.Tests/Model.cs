using System;
using System.IO;
using System.Threading;
using DaylightAnalysis;
using DaylightAnalysis.EventArgs;

namespace DaylightAnalysisResults.Tests
{
    /// <summary>Small models made with the TAS3D stand-in's own API.</summary>
    static class Model
    {
        /// <summary>A 4 x 5 x 3 m room "Office" (zone set "Ground") with a 2 m2 window south and one north,
        /// and an empty room "Store"; site 52 N, 0 E.</summary>
        public static string Make()
        {
            var t3d = new TAS3D.T3DDocument();
            t3d.Create();
            var b = t3d.Building;
            b.latitude = 52; b.longitude = 0;
            var set = b.AddZoneSet("Ground", "", 0);
            var office = set.AddZone(); office.name = "Office";
            var store = set.AddZone(); store.name = "Store";
            var wall = b.AddElement("Wall", 0, 0.3);
            var glazing = b.AddWindow("Glazing", 0, 0, 1, 2, 1);
            var imp = t3d.CreateIDFImport();
            imp.AddSurface(office, wall, false, false, Pts(0, 0, 0, 4, 0, 0, 4, 5, 0, 0, 5, 0));
            imp.AddSurface(office, wall, false, false, Pts(0, 0, 0, 4, 0, 0, 4, 0, 3, 0, 0, 3));
            imp.AddOpening(glazing, Pts(1, 0, 1, 3, 0, 1, 3, 0, 2, 1, 0, 2));
            imp.AddSurface(office, wall, false, false, Pts(4, 5, 0, 0, 5, 0, 0, 5, 3, 4, 5, 3));
            imp.AddOpening(glazing, Pts(3, 5, 1, 1, 5, 1, 1, 5, 2, 3, 5, 2));
            imp.AddSurface(store, wall, false, false, Pts(10, 0, 0, 12, 0, 0, 12, 2, 0, 10, 2, 0));
            imp.CreateImportedModel();
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".t3d");
            t3d.Save(path);
            t3d.Close();
            return path;
        }

        static double[,] Pts(params double[] v)
        {
            var c = new double[3, v.Length / 3];
            for (int i = 0; i < v.Length / 3; i++) { c[0, i] = v[3 * i]; c[1, i] = v[3 * i + 1]; c[2, i] = v[3 * i + 2]; }
            return c;
        }

        /// <summary>Waits for the document's Complete or Error event after start runs.</summary>
        public static DaylightEventArgs Run(T3DDocument doc, Action start)
        {
            DaylightEventArgs last = null;
            var done = new ManualResetEvent(false);
            doc.DaylightEvent += (s, e) => { if (e.EventType != DaylightEventType.ProgressReport) { last = e; done.Set(); } };
            start();
            Assert(done.WaitOne(60000));
            return last;
        }

        static void Assert(bool ok) { if (!ok) throw new TimeoutException(); }
    }
}

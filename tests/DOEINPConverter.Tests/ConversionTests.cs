using System;
using System.IO;
using DOE_INP_Converter;
using DOE_INP_Converter.Classes;
using Xunit;

namespace DOEINPConverter.Tests
{
    public class ConversionTests
    {
        static string Data(string name) => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", name);

        static string NewFolder()
        {
            string dir = Path.Combine(Path.GetTempPath(), "doeinp-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        [Fact]
        public void ManualLocationWritesTbd()
        {
            string dir = NewFolder();
            var pm = new clsProjectManager(null) { DoTBD = true, DoTas3D = false, PathINP = Data("office.inp"), PathTBD = Path.Combine(dir, "office.tbd"), PathTas3D = Path.Combine(dir, "office.t3d") };
            modMain.ImportINPtoTas(pm, Data("lib"), false, new[] { "51.5", "-0.45", "0" }, 0f, true, false, true, false, false, false, "");
            var doc = new TBD.TBDDocument();
            Assert.True(doc.open(pm.PathTBD));
            foreach (var f in Directory.GetFiles(dir)) Console.WriteLine(f);
            Assert.Equal(2, Count(i => doc.Building.GetZone(i)));
        }

        static int Count(Func<int, object> get)
        {
            int n = 0;
            while (get(n) != null) n++;
            return n;
        }
    }
}

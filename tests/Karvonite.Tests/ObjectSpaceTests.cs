using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Resources;
using MP.Karvonite;
using Xunit;

namespace Karvonite.Tests
{
    // Classes shaped like the callers' persisted ones (NPOData/UKBRData Project, FileDetails, Zone, Version).
    public enum SpaceType { Office, Corridor, Storage }

    public class FileDetails
    {
        public string FilePath;
        public DateTime Created;
    }

    public class Zone
    {
        private string nameField;
        private SpaceType spaceTypeField;
        private double[] gains = new double[3];
        public Project Owner;
        public string Name { get { return nameField; } set { nameField = value; } }
        public SpaceType SpaceType { get { return spaceTypeField; } set { spaceTypeField = value; } }
        public double[] Gains { get { return gains; } }
    }

    public class Version
    {
        private int fileVersionField;
        public Version() { }
        public Version(int v) { fileVersionField = v; }
        public int FileVersion { get { return fileVersionField; } }
    }

    public class Project
    {
        private ObjectSpace osField;
        private readonly ResourceManager rm = new ResourceManager(typeof(Project));
        private readonly Collection<FileDetails> proposedFiles = new Collection<FileDetails>();
        private readonly Collection<FileDetails> reportFiles = new Collection<FileDetails>();
        private readonly List<Zone> zones = new List<Zone>();
        private readonly Dictionary<string, double> areas = new Dictionary<string, double>();
        public ObjectSpace os { get { return osField; } set { osField = value; } }
        public ResourceManager Rm { get { return rm; } }
        public string Description { get; set; }
        public Collection<FileDetails> ProposedFiles { get { return proposedFiles; } }
        public Collection<FileDetails> ReportFiles { get { return reportFiles; } }
        public List<Zone> Zones { get { return zones; } }
        public Dictionary<string, double> Areas { get { return areas; } }
    }

    public class ObjectSpaceTests : IDisposable
    {
        private const string Model = "Tests4.kvtmodel";
        private const string Asm = "Karvonite.Tests";
        private readonly string path = Path.Combine(Path.GetTempPath(), "kvt-" + Guid.NewGuid().ToString("N") + ".npo");

        public void Dispose()
        {
            if (File.Exists(path)) File.Delete(path);
        }

        private Project NewProject()
        {
            var p = new Project { Description = "Office block" };
            var shared = new FileDetails { FilePath = "/data/prop.tbd", Created = new DateTime(2020, 5, 1, 12, 0, 0, DateTimeKind.Utc) };
            p.ProposedFiles.Add(shared);
            p.ReportFiles.Add(shared);
            p.Zones.Add(new Zone { Name = "Z1", SpaceType = SpaceType.Office, Owner = p });
            p.Zones.Add(new Zone { Name = "Z2", SpaceType = SpaceType.Corridor, Owner = p });
            p.Zones[0].Gains[1] = 12.5;
            p.Areas["Z1"] = 40.0;
            // The callers' NewProject: create, open, add the project (and a version), save.
            var os = new ObjectSpace(Model, Asm);
            os.CreateObjectLibrary(path, ExistingFileAction.Overwrite);
            os.Open(path, ObjectSpaceOpenMode.ReadWrite);
            os.Add(p);
            os.Add(new Version(3));
            p.os = os;
            os.Save();
            return p;
        }

        [Fact]
        public void SavedGraphReopensWithSharedAndCyclicReferences()
        {
            Project p = NewProject();
            Assert.False(p.os.HasChanges());
            p.Zones[1].Name = "Z2b";
            Assert.True(p.os.HasChanges());
            p.os.Save();
            p.os.Close();

            var os = new ObjectSpace(Model, Asm);
            os.Open(path);
            Project q = os.OfType<Project>().First();
            Assert.NotSame(p, q);
            Assert.Equal(3, os.OfType<Version>().First().FileVersion);
            Assert.Equal("Office block", q.Description);
            Assert.Equal(new[] { "Z1", "Z2b" }, q.Zones.Select(z => z.Name));
            Assert.Equal(SpaceType.Corridor, q.Zones[1].SpaceType);
            Assert.Equal(12.5, q.Zones[0].Gains[1]);
            Assert.Equal(40.0, q.Areas["Z1"]);
            Assert.Same(q.ProposedFiles[0], q.ReportFiles[0]);
            Assert.Equal(DateTimeKind.Utc, q.ProposedFiles[0].Created.Kind);
            Assert.Same(q, q.Zones[0].Owner);
            Assert.Null(q.os);          // the object space itself is not stored
            Assert.NotNull(q.Rm);       // nor are framework services: they keep their initial values
            Assert.False(os.HasChanges());
        }

        [Fact]
        public void ChangeIsUndoneAndRedoneInPlace()
        {
            Project p = NewProject();
            ObjectSpace os = p.os;
            Zone z1 = p.Zones[0];
            Assert.False(os.CanUndo);

            // pnlZonesEdit's pattern: bracket the edits of the selected zones.
            os.BeginChange("Zone changes", p.Zones.ToArray());
            z1.SpaceType = SpaceType.Storage;
            z1.Gains[0] = 7;
            p.Zones.Add(new Zone { Name = "Z3", Owner = p });
            os.EndChange();
            os.BeginChange("Building Element changes", z1);
            z1.Name = "Renamed";
            os.EndChange();
            Assert.Equal(new[] { "Building Element changes", "Zone changes" }, os.GetUndoList());

            os.Undo();
            os.Undo();
            Assert.False(os.CanUndo);
            Assert.Same(z1, p.Zones[0]);
            Assert.Equal("Z1", z1.Name);
            Assert.Equal(SpaceType.Office, z1.SpaceType);
            Assert.Equal(0, z1.Gains[0]);
            Assert.Equal(2, p.Zones.Count);
            Assert.False(os.HasChanges());

            Assert.Equal(new[] { "Zone changes", "Building Element changes" }, os.GetRedoList());
            os.Redo();
            Assert.Equal(SpaceType.Storage, z1.SpaceType);
            Assert.Equal(7, z1.Gains[0]);
            Assert.Equal("Z3", p.Zones[2].Name);
            Assert.Equal("Z1", z1.Name);
            Assert.True(os.CanUndo && os.CanRedo);
            Assert.True(os.HasChanges());
        }
    }
}

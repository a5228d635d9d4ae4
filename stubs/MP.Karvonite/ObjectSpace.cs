// Replacement for Karvonite's ObjectSpace: an object library file holding the graph of the objects added
// to it (all kept objects reachable from them, shared and cyclic references preserved), with undo/redo
// of changes bracketed by BeginChange/EndChange. The model file name is kept as a name only; what is
// stored is found by reflection (see PersistRules).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace MP.Karvonite
{
    public class ObjectSpace
    {
        private readonly string modelName;
        private readonly string assemblyName;
        private readonly PersistRules rules;
        private readonly List<object> roots = new List<object>();
        private readonly List<ChangeRecord> undo = new List<ChangeRecord>();
        private readonly List<ChangeRecord> redo = new List<ChangeRecord>();
        private string filePath;
        private byte[] savedImage;
        private int changeDepth;
        private string changeName;
        private GraphCapture changeStart;

        public ObjectSpace(string modelName, string assemblyName)
        {
            this.modelName = modelName;
            this.assemblyName = assemblyName;
            rules = new PersistRules(assemblyName);
        }

        /// <summary>Creates an empty object library file. An existing file is replaced only with Overwrite.</summary>
        public void CreateObjectLibrary(string path, ExistingFileAction action)
        {
            if (File.Exists(path) && action != ExistingFileAction.Overwrite)
                throw new IOException("The object library already exists: " + path);
            File.WriteAllBytes(path, LibraryFile.Write(rules, modelName, assemblyName, new object[0]));
        }

        /// <summary>Opens an object library file and loads its objects.</summary>
        public void Open(string path, ObjectSpaceOpenMode mode = ObjectSpaceOpenMode.ReadWrite)
        {
            byte[] data = File.ReadAllBytes(path);
            List<object> loaded = LibraryFile.Read(data);
            roots.Clear();
            roots.AddRange(loaded);
            undo.Clear();
            redo.Clear();
            changeDepth = 0;
            filePath = path;
            savedImage = Image();
        }

        public void Add(object obj)
        {
            CheckOpen();
            if (obj == null) throw new ArgumentNullException("obj");
            if (!roots.Any(r => ReferenceEquals(r, obj))) roots.Add(obj);
        }

        public void Remove(object obj)
        {
            CheckOpen();
            roots.RemoveAll(r => ReferenceEquals(r, obj));
        }

        /// <summary>The added objects of type T, in the order they were added.</summary>
        public IEnumerable<T> OfType<T>()
        {
            CheckOpen();
            return roots.OfType<T>().ToList();
        }

        /// <summary>True when the objects differ from what the file holds.</summary>
        public bool HasChanges()
        {
            CheckOpen();
            return !Image().SequenceEqual(savedImage);
        }

        public void Save()
        {
            CheckOpen();
            byte[] data = Image();
            File.WriteAllBytes(filePath, data);
            savedImage = data;
        }

        public void Close()
        {
            roots.Clear();
            undo.Clear();
            redo.Clear();
            changeDepth = 0;
            changeStart = null;
            filePath = null;
            savedImage = null;
        }

        /// <summary>Starts one undo step over the given objects (all added objects when none are given) and
        /// everything reachable from them. Nested calls join the outer step.</summary>
        public void BeginChange(string name, params object[] objects)
        {
            CheckOpen();
            if (changeDepth++ > 0) return;
            changeName = name;
            IEnumerable<object> starts = objects != null && objects.Length > 0 ? objects : roots;
            changeStart = new GraphCapture(rules, starts.Where(o => o != null));
        }

        /// <summary>Ends the step: the objects that changed are recorded for Undo and the redo list is dropped.</summary>
        public void EndChange()
        {
            CheckOpen();
            if (changeDepth == 0) throw new InvalidOperationException("EndChange without BeginChange.");
            if (--changeDepth > 0) return;
            GraphCapture before = changeStart;
            changeStart = null;
            var after = new GraphCapture(rules, before.States.Select(s => s.Target));
            var rec = new ChangeRecord { Name = changeName };
            foreach (ObjectState b in before.States)
            {
                ObjectState a = after.States[after.Ids[b.Target]];
                if (!b.SameAs(a))
                {
                    rec.Before.Add(b);
                    rec.After.Add(a);
                }
            }
            if (rec.Before.Count == 0) return;
            undo.Add(rec);
            redo.Clear();
        }

        public bool CanUndo { get { return undo.Count > 0; } }

        public bool CanRedo { get { return redo.Count > 0; } }

        public void Undo()
        {
            CheckOpen();
            if (undo.Count == 0) throw new InvalidOperationException("Nothing to undo.");
            ChangeRecord rec = undo[undo.Count - 1];
            undo.RemoveAt(undo.Count - 1);
            foreach (ObjectState s in rec.Before) s.ApplyFields();
            foreach (ObjectState s in rec.Before) s.ApplyContent();
            redo.Add(rec);
        }

        public void Redo()
        {
            CheckOpen();
            if (redo.Count == 0) throw new InvalidOperationException("Nothing to redo.");
            ChangeRecord rec = redo[redo.Count - 1];
            redo.RemoveAt(redo.Count - 1);
            foreach (ObjectState s in rec.After) s.ApplyFields();
            foreach (ObjectState s in rec.After) s.ApplyContent();
            undo.Add(rec);
        }

        /// <summary>The names of the undo steps, the one Undo takes next first.</summary>
        public string[] GetUndoList()
        {
            return undo.Select(r => r.Name).Reverse().ToArray();
        }

        /// <summary>The names of the redo steps, the one Redo takes next first.</summary>
        public string[] GetRedoList()
        {
            return redo.Select(r => r.Name).Reverse().ToArray();
        }

        private byte[] Image()
        {
            return LibraryFile.Write(rules, modelName, assemblyName, roots);
        }

        private void CheckOpen()
        {
            if (filePath == null) throw new InvalidOperationException("The object space is not open.");
        }
    }
}

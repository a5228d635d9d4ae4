using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using Microsoft.CodeAnalysis;
using Newtonsoft.Json;
using TasGenComm.TasFiles;

namespace TasGenComm.RefImportManager
{
    /// <summary>
    /// Object for reading/saving information about how to import library for scrips
    /// </summary> 
    [JsonObject(MemberSerialization.OptIn)]
    public class ReferenceImportManager
    {
        /// <summary>
        /// Not marked JsonProperty, so it is not saved; after Load it takes the Default value from
        /// the initializer.
        /// </summary>
        private TasGenCommSettings _settings = TasGenCommSettings.Default;

        /// <summary>
        /// Opt-in serialization: only these fields go to JSON, and any of them may be null after
        /// Create, ClearAllReferences or Load.
        /// </summary>
        [JsonProperty] private Dictionary<TasExtension, string> _tasTypeLibraryOverrides;
        [JsonProperty] private List<string> _additionalTypeLibraries;
        /// <summary>
        /// Type objects are written through Json.NET's own Type handling; loading them back needs
        /// the types to be resolvable at that time.
        /// </summary>
        [JsonProperty] private List<Type> _types;
        [JsonProperty] private List<string> _libsInCurFolder;
        [JsonProperty] private List<string> _assemblyNames; 
        [JsonProperty] private List<string> _imports;

        [JsonConstructor]
        private ReferenceImportManager()
        {
        }


        /// <summary>
        /// Returns a new ReferenceImport with some default values for imports,lib's etc... 
        /// </summary> 
        public static ReferenceImportManager Create()
        {
            ReferenceImportManager t = new ReferenceImportManager();
            t.loadDefaults();
            return t;
        }


        /// <summary>
        /// Saves a referencemanager as a json file that can be loaded back later
        /// </summary> 
        public void Save(string filePath)
        {
            // FileMode.Create overwrites an existing file.
            using (FileStream fs = new FileStream(filePath, FileMode.Create))
            using (StreamWriter writer = new StreamWriter(fs))
                writer.Write(JsonConvert.SerializeObject(this));
        }

        /// <summary>
        /// loads a json file and deserializes it as a reference importer 
        /// </summary> 
        public static ReferenceImportManager Load(string filePath)
        {
            string j;
            using (FileStream fs = new FileStream(filePath, FileMode.Open))
            using (StreamReader reader = new StreamReader(fs))
                j = reader.ReadToEnd();

            // Json.NET uses the private JsonConstructor, so no defaults are loaded; fields missing
            // from the file stay null.
            return JsonConvert.DeserializeObject<ReferenceImportManager>(j);
        }

        /// <summary>
        /// adds the default libraries and imports
        /// </summary> 
        private void loadDefaults()
        {
            //load these from file
            AddReference(RefImportType.LibNamesCurFolder, "TasGenComm.dll");

            //set these as the default imports
            AddReference(RefImportType.Import, "System");
            AddReference(RefImportType.Import, "System.IO");
            AddReference(RefImportType.Import, "System.Collections.Generic");
            AddReference(RefImportType.Import, "TasGenComm");
        }

        /// <summary>
        /// takes a type and a generic object value, and add it to the list of references stored
        /// </summary> 
        public void AddReference(RefImportType t, dynamic value)
        {
            // value is dynamic, so a wrong type for a list case fails only at runtime when it is
            // added.
            switch (t)
            {
                case RefImportType.AdditionalFromFile:
                    if (_additionalTypeLibraries == null) _additionalTypeLibraries = new List<string>();
                    _additionalTypeLibraries.Add(value);
                    break;
                case RefImportType.AssemblyName:
                    if (_assemblyNames == null) _assemblyNames = new List<string>();
                    _assemblyNames.Add(value);
                    break;
                case RefImportType.Import:
                    if (_imports == null) _imports = new List<string>();
                    _imports.Add(value);
                    break;
                case RefImportType.LibNamesCurFolder:
                    if (_libsInCurFolder == null) _libsInCurFolder = new List<string>();
                    _libsInCurFolder.Add(value);
                    break;
                case RefImportType.oType:
                    if (_types == null) _types = new List<Type>();
                    _types.Add(value);
                    break;
                case RefImportType.TasTLBOverride:
                    // A duplicate TasExtension key makes Dictionary.Add throw ArgumentException.
                    if (!(value is KeyValuePair<TasExtension, string>))
                        throw new ArrayTypeMismatchException("Expects value to be of type KeyValuePair<TasExtension,string>");
                    if (_tasTypeLibraryOverrides == null)
                        _tasTypeLibraryOverrides = new Dictionary<TasExtension, string>();
                    KeyValuePair<TasExtension, string> g = value;
                    _tasTypeLibraryOverrides.Add(g.Key, g.Value);
                    break;
                default:
                    throw new ArgumentOutOfRangeException(nameof(t));
            }
        }

        /// <summary>
        /// returns the references of the type t stored in the referenceImportManager
        /// will handle null case based on input
        /// </summary> 
        public dynamic getReferences(RefImportType t, bool neverReturnNull)
        {
            dynamic returnv = getReferences(t);
            // The empty fallback is a List<dynamic> whatever the kind, so callers casting to a
            // Dictionary or to List<Type> get the wrong type; here it is only used for
            // enumeration.
            if (neverReturnNull && returnv == null)
            {
                return new List<dynamic>();
            }
            return returnv;
        }

        /// <summary>
        /// returns the references of the type t stored in the referenceImportManager
        /// </summary> 
        public dynamic getReferences(RefImportType t)
        {
            switch (t)
            {
                case RefImportType.AdditionalFromFile:
                    return _additionalTypeLibraries;
                case RefImportType.AssemblyName:
                    return _assemblyNames;
                case RefImportType.Import:
                    return _imports;
                case RefImportType.LibNamesCurFolder:
                    return _libsInCurFolder;
                case RefImportType.oType:
                    return _types;
                case RefImportType.TasTLBOverride:
                    return _tasTypeLibraryOverrides;
                default:
                    throw new ArgumentOutOfRangeException(nameof(t));
            }
        }

        /// <summary>
        /// helpful if want to clear everything and then add back specific references
        /// </summary> 
        public void ClearAllReferences()
        {
            // _additionalTypeLibraries is not cleared here.
            _imports = null;
            _assemblyNames = null;
            _libsInCurFolder = null;
            _tasTypeLibraryOverrides = null;
            _types = null;
        }

        /// <summary>
        /// returns all the references in a format that C# likes for compiling
        /// </summary> 
        public List<MetadataReference> CompileMetadataReferences()
        {
            List<MetadataReference> returnm = new List<MetadataReference>();
            // Order of references: extra files, named assemblies, type-library interops, then
            // libraries beside this assembly.
            foreach (dynamic liblocation in getReferences(RefImportType.AdditionalFromFile, true))
            {
                returnm.Add(MetadataReference.CreateFromFile((string)liblocation));
            }
            foreach (dynamic liblocation in getReferences(RefImportType.AssemblyName, true))
            {
                // Assembly.Load loads the named assembly into this process just to find its file
                // path, and throws if it can't be found.
                returnm.Add(MetadataReference.CreateFromFile(
                    Assembly.Load(new AssemblyName((string)liblocation)).Location));
            }
            Dictionary<TasExtension, string> tlbOverride = getReferences(RefImportType.TasTLBOverride);
            foreach (TasExtension e in Enum.GetValues(typeof(TasExtension)))
            {
                // An override replaces the default interop path for its own extension only:
                // extensions without an override use the default interop path.
                if (tlbOverride != null && tlbOverride.ContainsKey(e))
                {
                    returnm.Add(MetadataReference.CreateFromFile(tlbOverride[e]));
                }
                else
                {
                    string fileLocation = TasGenExecute.TasTypeLibraries.GetInteropPath(e);
                    // A missing default interop is only logged to the console, so compiling can
                    // continue without it.
                    if (File.Exists(fileLocation))
                        returnm.Add(MetadataReference.CreateFromFile(fileLocation));
                    else
                        Console.WriteLine("Error - couldnt load metadata reference " + fileLocation);
                }
            }
            foreach (dynamic liblocation in getReferences(RefImportType.LibNamesCurFolder, true))
            {
                
                returnm.Add(MetadataReference.CreateFromFile(Path.Combine(AssemblyDirectory, (string)liblocation)));
            }

            return returnm;
        }

        public static string AssemblyDirectory
        {
            get
            {
                // CodeBase is a file URI; unescaping its path turns sequences such as "%20" back
                // into spaces before the folder is taken.
                UriBuilder uri = new UriBuilder(Assembly.GetExecutingAssembly().CodeBase);
                return Path.GetDirectoryName(Uri.UnescapeDataString(uri.Path));
            }
        }

        /// <summary>
        /// Can differ from AssemblyDirectory when the host starts in another folder.
        /// </summary>
        public static string CurrentDirectory
        {
            get
            {
                return Directory.GetCurrentDirectory();
            }
        }




    }


}

/*
 * Holds the state behind the simulation tab and saves part of it as JSON. SimulateViewModel keeps
 * the algorithm list and the selected algorithm, which are the only members written to the
 * project's file. It also holds run-time collections of errors, final variable results and graph
 * options, which it announces to bindings through PropertyChanged. LoadOrCreate reads that file or
 * builds defaults, and Load checks every $type name before deserializing.
 * SubscribeToSimulationEvents links SimulationInProgress to a GenOptRunner for one run.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Runtime.Serialization.Formatters;
using System.Windows;
using TasGenOpt.GenConfigFile;
using TasGenOpt.GenOpt;

namespace TasGenOpt.TabControls.tcSimulate
{
    /// <summary>
    /// Wraps one ErrorMessageEventArgs for tree view binding. Text and SimulationNumber read
    /// through to the wrapped args, so replacing Err changes both.
    /// </summary>
    public class TreeViewErrorItem
    {
        private ErrorMessageEventArgs _err;

        public TreeViewErrorItem(ErrorMessageEventArgs args)
        {
            this._err = args;
        }

        public string Text
        {
            get
            {
                return _err.Message;
            }
        }

        public int SimulationNumber
        {
            get
            {
                return _err.SimulationNumber;
            }
        }

        public ErrorMessageEventArgs Err
        {
            get
            {
                return _err;
            }

            set
            {
                _err = value;
            }
        }
    }

    /// <summary>
    /// Per-variable graph settings. Every assignment to IsVisible raises VisibilityChanged, even
    /// when the value is unchanged.
    /// </summary>
    public class VariableDisplayOptions
    {
        List<float> _values;
        bool _isVisible;

        public string Name { get; set; }

        public VariableDisplayOptions(string name, bool isvisible)
        {
            this.Name = name;
            this.IsVisible = isvisible;
        }


        public delegate void VisibilityChangedEventHandler();

        public event VisibilityChangedEventHandler VisibilityChanged;

        public bool IsVisible
        {
            get
            {
                return _isVisible;
            }
            set
            {
                _isVisible = value;
                VisibilityChanged?.Invoke();
            }
        }

        public List<float> Values
        {
            get
            {
                // Created on first read and recreated after a null assignment, so the getter never
                // returns null.
                if (_values == null)
                {
                    _values = new List<float>();
                }
                return _values;
            }
            set
            {
                _values = value;
            }
        }

    }


    /// <summary>
    /// OptIn means only the [JsonProperty] members, Algorithms and SelectedAlgorithm, are saved.
    /// Errors, results, graph options and SimulationInProgress start empty after Load.
    /// </summary>
    [JsonObject(MemberSerialization.OptIn)]
    public class SimulateViewModel : INotifyPropertyChanged
    {
        IAlgorithm _selectedAlgorithm;


        ObservableCollection<TreeViewErrorItem> simulationErrors;
        GenOptRunner _simulator;

        public bool SimulationInProgress { get; set; }

        ObservableCollection<OptimisedVariableResult> _finalVariableResults;
        public ObservableCollection<OptimisedVariableResult> FinalVariableResults
        {
            get
            {
                if (_finalVariableResults != null)
                    foreach (var item in _finalVariableResults)
                    {
                        Console.WriteLine(item.Name);
                    }
                return _finalVariableResults; ;
            }
            set
            {

                _finalVariableResults = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(FinalVariableResults)));

            }
        }

        ObservableCollection<VariableDisplayOptions> _variablesGraphVisible;
        public ObservableCollection<VariableDisplayOptions> VariableGraphicalVisible
        {
            get
            {
                return _variablesGraphVisible;
            }

            set
            {
                _variablesGraphVisible = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(VariableGraphicalVisible)));
            }
        }

        /// <summary>
        /// The SimulationErrors setter raises nothing, so this method is how a replaced errors
        /// collection reaches bindings.
        /// </summary>
        public void NotifyProperyChangedAll()
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(VariableGraphicalVisible)));
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(SimulationErrors)));
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(FinalVariableResults)));
        }



        [JsonProperty]
        public IEnumerable<IAlgorithm> Algorithms { get; set; }





        private SimulateViewModel()
        {
        }

        /// <summary>
        /// With init true, Algorithms is still null in a new instance, so it gets one instance per
        /// AlgorithmType and the first becomes the selection. First throws if the enum has no
        /// members.
        /// </summary>
        private SimulateViewModel(bool init)
        {
            if (init)
            {
                if (Algorithms == null)
                {
                    initAlgorithms();
                }
                if (SelectedAlgorithm == null)
                {
                    SelectedAlgorithm = Algorithms.First();
                }
            }
        }

        [JsonProperty]
        public IAlgorithm SelectedAlgorithm
        {
            get
            {
                return _selectedAlgorithm;
            }

            set
            {
                _selectedAlgorithm = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(SelectedAlgorithm)));
            }
        }

        public ObservableCollection<TreeViewErrorItem> SimulationErrors
        {
            get
            {
                return simulationErrors;
            }

            set
            {
                simulationErrors = value;
            }
        }

        /// <summary>
        /// Keeps at most one error per simulation number: the first error for a run stays and later
        /// ones are dropped. For example, errors for runs 2, 2 and 5 leave items for 2 and 5.
        /// PropertyChanged fires only when an item is actually added.
        /// </summary>
        public void AddSimulationError(TreeViewErrorItem e)
        {
            if (SimulationErrors == null)
            {
                SimulationErrors = new ObservableCollection<TreeViewErrorItem>();
            }
            if (SimulationErrors.Where(errItem => errItem.Err.SimulationNumber == e.Err.SimulationNumber).Count() == 0)
            {
                SimulationErrors.Add(e);
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(SimulationErrors)));
            }
        }

        /// <summary>
        /// Enum.GetValues returns members in ascending value order, so Algorithms starts with the
        /// algorithm for the lowest AlgorithmType value.
        /// </summary>
        private void initAlgorithms()
        {
            var tempAlgs = new List<IAlgorithm>();
            foreach (var item in Enum.GetValues(typeof(AlgorithmType)))
            {
                tempAlgs.Add(((AlgorithmType)item).GetAlgorithmInstance());
            }
            Algorithms = tempAlgs;
        }

        /// <summary>
        /// FileMode.Create overwrites an existing file. TypeNameHandling.Objects writes a $type for
        /// each object so the concrete IAlgorithm classes can be rebuilt, and Simple assembly names
        /// leave out version data. PreserveReferencesHandling writes $id and $ref, so a selected
        /// algorithm that is one of the Algorithms instances is stored once and then referenced.
        /// </summary>
        public void Save(string filePath)
        {
            using (var fs = new System.IO.FileStream(filePath, System.IO.FileMode.Create))
            using (var sw = new System.IO.StreamWriter(fs))
            {
                var x = JsonConvert.SerializeObject(this, Formatting.Indented, new JsonSerializerSettings
                {
                    TypeNameHandling = TypeNameHandling.Objects,
                    TypeNameAssemblyFormat = FormatterAssemblyStyle.Simple,
                    PreserveReferencesHandling = PreserveReferencesHandling.Objects
                });
                sw.Write(x);
            }
        }

        public static SimulateViewModel Load(string filePath)
        {

            string s = "";
            using (var fs = new System.IO.FileStream(filePath, System.IO.FileMode.Open))
            using (var sr = new System.IO.StreamReader(fs))
            {
                s = sr.ReadToEnd();
            }

            // Every $type anywhere in the tree is checked before any object is created, so
            // deserialization only builds types that resolve and pass IsProjectType. One failing
            // name aborts the whole load. A bare value at the root is not a JContainer, which
            // gives null and skips the scan.
            var root = JToken.Parse(s) as JContainer;
            if (root != null)
            {
                foreach (var typeProperty in root.DescendantsAndSelf().OfType<JProperty>().Where(p => p.Name == "$type"))
                {
                    var type = ResolveLoadedType((string)typeProperty.Value);
                    if (type == null || !IsProjectType(type))
                    {
                        throw new JsonSerializationException("Type not allowed in simulation file: " + typeProperty.Value);
                    }
                }
            }

            var simulateVM = JsonConvert.DeserializeObject<SimulateViewModel>(s, new JsonSerializerSettings
            {
                TypeNameHandling = TypeNameHandling.Objects,
            });





            return simulateVM;
        }

        /// <summary>
        /// Matches the assembly part of the name against already loaded assemblies by simple name
        /// only, ignoring version. If the assembly is not loaded or the type is absent, the result
        /// is null rather than an exception.
        /// </summary>
        private static Type ResolveLoadedType(string typeName)
        {
            return Type.GetType(typeName,
                name => AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == name.Name),
                null, false);
        }

        /// <summary>
        /// Arrays are judged by their element type. Generic types from the assemblies of
        /// List&lt;&gt; and ObservableCollection&lt;&gt; are judged by all of their type arguments.
        /// Anything else must be primitive, string, or declared in this assembly or in
        /// IAlgorithm's. So List&lt;IAlgorithm&gt; passes, while Uri fails.
        /// </summary>
        private static bool IsProjectType(Type type)
        {
            if (type.IsArray)
            {
                return IsProjectType(type.GetElementType());
            }
            if (type.IsGenericType && (type.Assembly == typeof(List<>).Assembly || type.Assembly == typeof(ObservableCollection<>).Assembly))
            {
                return type.GetGenericArguments().All(IsProjectType);
            }
            return type.IsPrimitive
                || type == typeof(string)
                || type.Assembly == typeof(SimulateViewModel).Assembly
                || type.Assembly == typeof(IAlgorithm).Assembly;
        }

        /// <summary>
        /// A missing file and any failure while loading, including a rejected $type, both yield a
        /// fresh default model. The error only goes to the console, and the file on disk is left
        /// untouched.
        /// </summary>
        public static SimulateViewModel LoadOrCreate(string projectDirectory)
        {
            var settings = TasGenComm.TasGenCommSettings.Default;
            string filePath = System.IO.Path.Combine(projectDirectory, settings.SimualteViewModelFileName);
            if (!System.IO.File.Exists(filePath))
            {
                return new SimulateViewModel(true);
            }
            try
            {
                return Load(filePath);
            }
            catch (Exception e)
            {
                Console.WriteLine("Error reading simulateviewmodel " + e.Message);
                return new SimulateViewModel(true);
            }

        }

        public event PropertyChangedEventHandler PropertyChanged;


        /// <summary>
        /// Subscribe to simulation events and update SimulationInProgress accordingly
        /// </summary>
        public void SubscribeToSimulationEvents(GenOptRunner simulator)
        {
            _simulator = simulator;
            _simulator.SimulationStarted += Simulator_SimulationStartedEventHandler;
            _simulator.SimulationFinished += Simulator_SimulationFinishedEventHandler;
        }


        void Simulator_SimulationStartedEventHandler()
        {
            SimulationInProgress = true;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(SimulationInProgress)));
        }

        void Simulator_SimulationFinishedEventHandler()
        {
            SimulationInProgress = false;
            _simulator.SimulationStarted -= Simulator_SimulationStartedEventHandler;
            _simulator.SimulationFinished -= Simulator_SimulationFinishedEventHandler;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(SimulationInProgress)));
        }

        /// <summary>
        /// Collections are emptied in place, which notifies bindings to their contents.
        /// VariableGraphicalVisible is then set to null through its setter, so bindings to the
        /// property itself are notified as well.
        /// </summary>
        public void ClearAll()
        {
            SimulationErrors?.Clear();
            FinalVariableResults?.Clear();
            _variablesGraphVisible?.Clear();
            VariableGraphicalVisible = null;
        }
    }
}

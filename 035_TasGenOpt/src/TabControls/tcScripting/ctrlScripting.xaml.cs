/*
 * A WPF user control that hosts a RoslynPad code editor for the project's main script, surrounded
 * by AvalonDock panes for example scripts, TAS files, variables, TAS outputs and compilation
 * warnings. InitLoad sets the project directory and loads the script file, creating it from an
 * embedded template if it is missing, and FocusLostHandler later saves the editor text back to
 * that file. The file manager given to LinkToTasFileManager is handed to the variables and outputs
 * panes when the control loads. On first load OnLoaded builds the RoslynHost and binds the editor.
 * RestoreLayout rebuilds the dock layout from a per-user XML file, and saveLayout writes it back
 * on unload and on application close. The build command compiles the editor text through
 * ScriptBuilder and lists each diagnostic, while pane requests and double-clicks insert code
 * snippets at the caret.
 */
using System;
using System.Collections.Generic;
using System.Collections.Immutable;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Shapes;
using TasGenOpt.TabControls.tcScripting;
using TasGenComm.TasFiles;
using Microsoft.CodeAnalysis;
using TasGenComm;
using RoslynPad;
using RoslynPad.Editor;
using TasGenComm.RefImportManager;
using RoslynPad.Roslyn;
using Microsoft.CodeAnalysis.Scripting;
using System.IO;
using Xceed.Wpf.AvalonDock;
using TasGenOpt.TabControls.tcScripting.codeEditRecycle;
using Xceed.Wpf.AvalonDock.Layout;
using Xceed.Wpf.AvalonDock.Layout.Serialization;
using Xceed.Wpf.AvalonDock.Controls;
using TasGenOpt.TabControls.tcScripting.tvScripts;
using TasGenOpt.TabControls.tcScripting.tcVariables;
using TasGenOpt.TabControls.ToolTips;
using System.Threading;
using System.ComponentModel;

namespace TasGenOpt.TabControls.tcScripting
{
    /// <summary>
    /// Interaction logic for ctrlScripting.xaml
    /// </summary>
    public partial class ctrlScripting : System.Windows.Controls.UserControl
    {
        // can't be encapsulated :o(
        public delegate void LayoutContentLoadedHandler(string contentID, object content);
        /// <summary>
        /// Raised from RestoreLayout once for each deserialized layout item that has a content ID,
        /// passing that ID and the layout model object.
        /// </summary>
        public event LayoutContentLoadedHandler LayoutContentLoaded;

        #region private fields
        // settings for this script
        private TasGenComm.TasGenCommSettings _settings = TasGenComm.TasGenCommSettings.Default;

        // code editor for the compiling and intellisense
        private RoslynHost _host;

        // a manager for imported references and Nuget packages
        private ReferenceImportManager _refImpMan;

        // required to manage data to the compiled script
        private string _projDirectory;
        /// <summary>
        /// Null until LinkToTasFileManager runs. It is passed to the variables and outputs panes
        /// and to the editor's view model when the control loads.
        /// </summary>
        private TasFileManager _fileManager;

        // the main text file for the script
        private AppTextFile _scritpingFile;

        // the code editor window manager
        private RoslynCodeEditorRecycler _codeEditorRecycler = new RoslynCodeEditorRecycler();
        
        // a session cancellation token for when the build command is executed
        CancellationTokenSource _BuildCancellationTokenSource;

        #endregion
        

        /// <summary>
        /// OnLoaded detaches itself after its first full run, but restoreLayout stays attached and
        /// reruns on every Loaded, pairing with storeLayout on every Unloaded.
        /// </summary>
        public ctrlScripting()
        {
            InitializeComponent();
            Loaded += OnLoaded;
            LostFocus += FocusLostHandler;

            Loaded += restoreLayout;
            Unloaded += storeLayout;

            // Clearing the stored default makes the first RestoreLayout capture the docking
            // arrangement present at that moment as the default, through saveDefaultLayout.
            TasGenCommSettings.Default.DefaultLayout = "";
        }

        private void storeLayout(Object sender, RoutedEventArgs e)
        {
            saveLayout();
        }

        private void restoreLayout(Object sender, RoutedEventArgs e)
        {
            RestoreLayout();
        }


        /// <summary>
        /// Serializes the docking manager's current layout to an XML string and keeps it as the
        /// default layout that ResetWorkspace_Executed writes back.
        /// </summary>
        private void saveDefaultLayout()
        {
            string layout = null;
            using (var stringWriter = new StringWriter())
            {
                var xmlLayout = new XmlLayoutSerializer(dockingManager);
                xmlLayout.Serialize(stringWriter);

                layout = stringWriter.ToString();
            }
            
            TasGenCommSettings.Default.DefaultLayout = layout ;
            Properties.Settings.Default.Save();
        }

        private void RestoreLayout()
        {
            if (TasGenCommSettings.Default.DefaultLayout == "" || TasGenCommSettings.Default.DefaultLayout == null)
            {
                saveDefaultLayout();
            }
            // The recycler is reset before the layout is replaced, because editors it handed out
            // sit inside documents that belonged to the old layout.
            _codeEditorRecycler.AbandonAllEditors();

            var xmlLayout = new XmlLayoutSerializer(dockingManager);

            xmlLayout.LayoutSerializationCallback += (s, args) =>
            {
                Console.WriteLine("CONTENT ID LOADED: " + args.Model.ContentId);
                // An item with no content ID cannot be matched to any content, so its loading is
                // cancelled and it is left out of the restored layout.
                if (args.Model.ContentId == null)
                {
                    args.Cancel = true;
                    return;
                }
                // The pane holding the main script document becomes the pane to which
                // ScriptDoubleClickEventHandler adds newly opened scripts.
                if (args.Model.ContentId == "_mainScriptLayoutDocument")
                {
                    _docPane = (LayoutDocumentPane)args.Model.Parent;
                }
               LayoutContentLoaded?.Invoke( args.Model.ContentId, args.Model);
            };

            // A missing or malformed layout file is only logged, and the binding refresh below
            // still runs.
            try
            {
                xmlLayout.Deserialize(SaveScriptingLayoutPath);
            }
            catch (Exception e)
            {
                Console.WriteLine("Failed to load scripting layout: " + e.Message); 
            }

            dockingManager.UpdateLayout();

            // Deserialization creates new layout items, so the menu check-mark bindings must be
            // pointed at the new items.
            RefreshBindings();

        }


        /// <summary>
        /// Binds each view-menu item's check mark to the IsVisible property of the dock item whose
        /// content ID matches. The menu then shows which panes are currently visible.
        /// </summary>
        private void RefreshBindings()
        {
            Binding binding = new Binding("IsVisible");
            binding.Source = dockingManager.FindDockItemByContentID("dockScripts");
            _mnuExScripts.SetBinding(MenuItem.IsCheckedProperty, binding);

            binding = new Binding("IsVisible");
            binding.Source = dockingManager.FindDockItemByContentID("dockCompilationWarnings");
            _mnuCompilationWarnings.SetBinding(MenuItem.IsCheckedProperty, binding);

            binding = new Binding("IsVisible");
            binding.Source = dockingManager.FindDockItemByContentID("dockFiles");
            _mnuDockFiles.SetBinding(MenuItem.IsCheckedProperty, binding);

            binding = new Binding("IsVisible");
            binding.Source = dockingManager.FindDockItemByContentID("dockVariables");
            _mnuDockVariables.SetBinding(MenuItem.IsCheckedProperty, binding);

            binding = new Binding("IsVisible");
            binding.Source = dockingManager.FindDockItemByContentID("dockTasOutputs");
            _mnuDockTasOuts.SetBinding(MenuItem.IsCheckedProperty, binding);

        }

        /// <summary>
        /// Inserts, at the caret, a C# expression that looks up the file's full path by its type
        /// and name. Setting Text replaces the whole editor text with the spliced string. A caret
        /// at position 0 is treated as having no insertion point, and nothing is inserted. For a
        /// file named a.txt of type X, the inserted text is
        /// TasFiles.getFiles(TasGenComm.TasFiles.TasExtension.X)["a.txt"].FullPath.
        /// </summary>
        private void _Files_FileInsertRequest(TasFile file)
        {
            int insertIndex = this.Editor.SelectionStart;

            if (insertIndex == 0)
            {
                return;
            }
            Editor.Text = Editor.Text.Insert(insertIndex, "TasFiles.getFiles(TasGenComm.TasFiles.TasExtension." + file.TasFileType.ToString() + ")[\"" + file.FileName + "\"].FullPath");
        }

        /// <summary>
        /// Same pattern as the file insert: for a variable named Speed the snippet is
        /// Variables["Speed"].VariableValue, and nothing happens when the caret is at position 0.
        /// </summary>
        private void _Variables_VariableInsertRequest(TasGenComm.TasVariable v)
        {
            int insertIndex = this.Editor.SelectionStart;

            if (insertIndex == 0)
            {
                return;
            }
            Editor.Text = Editor.Text.Insert(insertIndex, "Variables[\"" + v.VariableName + "\"].VariableValue");

        }

        /// <summary>
        /// Writes the editor text back to the script file each time focus leaves the control. This
        /// relies on InitLoad having created _scritpingFile.
        /// </summary>
        private void FocusLostHandler(object sender, RoutedEventArgs e)
        {
            this._scritpingFile.Save(this.Editor.Document.Text);
        }

        public void InitLoad(string projDir, MainWindow Window )
        {
            // save the project directory so the optimsiation can be initialised; this occurs on the main window
            // so that the correct files can be linked.
            _projDirectory = projDir;

            // make sure the default script file exists (else we're in trouble!)
            TasGenCommSettings ss = TasGenCommSettings.Default;

            // When the project has no script file yet, the embedded template resource is copied
            // out to create it, so the load below has a file to read.
            var path = System.IO.Path.Combine(_projDirectory, ss.ScriptFileName);
            if (!File.Exists(path))
            {
                using (Stream s = Assembly.GetExecutingAssembly().GetManifestResourceStream("TasGenOpt.Script1Template.txt"))
                {
                    using (FileStream reader = new FileStream(path, FileMode.Create, FileAccess.Write))
                    {
                        s.CopyTo(reader);
                    }
                }
            }


            _scritpingFile = new AppTextFile(path);
            Editor.Document.Text = _scritpingFile.Load();

            // Subscribing to the main window's closing event means the dock layout is saved when
            // the application closes, as well as on Unloaded.
            Window.ApplicationClosing += ApplicationClosingEventHandler;
        }

        private void ApplicationClosingEventHandler()
        {
            saveLayout();
        }

        /// <summary>
        /// Serializes the dock layout to XML and writes it to the per-user layout file. A failed
        /// write is logged to the console and otherwise ignored.
        /// </summary>
        private void saveLayout()
        {
            string layout = null;
            using (var stringWriter = new StringWriter())
            {
                var xmlLayout = new XmlLayoutSerializer(dockingManager);
                xmlLayout.Serialize(stringWriter);

                layout = stringWriter.ToString();
            }
            try
            {
                File.WriteAllText(SaveScriptingLayoutPath, layout);
            }
            catch (Exception ex)
            {
                Console.WriteLine("Failed to save scritping layout: " + ex.Message);
            }
        }

        private String SaveScriptingLayoutPath { get { return ScriptingLayoutFilePath; } }
        /// <summary>
        /// Resolves to the ApplicationData folder plus GenOptDataDirName plus
        /// ScriptingLayoutFileName. The data directory is created on first access so that callers
        /// can write the file directly.
        /// </summary>
        public static string ScriptingLayoutFilePath
        {
            get
            {
                TasGenCommSettings s = TasGenCommSettings.Default;
                string layoutDir = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), s.GenOptDataDirName);
                if (!Directory.Exists(layoutDir))
                {
                    Directory.CreateDirectory(layoutDir);
                }
                return System.IO.Path.Combine(layoutDir, s.ScriptingLayoutFileName);
            }
        }

        private void OnLoaded(object sender, RoutedEventArgs e)
        {
            // A non-null host means setup has already run, so a later Loaded event does nothing
            // here.
            if (_host != null)
            {
                return;
            }
            Loaded -= this.OnLoaded;

            // tool tip manager will listen for hover events on anything in anyway associated to the scripting data this 
            // control
            ToolTipManager ToolTips = new ToolTipManager();
            ToolTips.RegisterListener(this);

            // the RoslynHost manages the creation of a runtime environment for the compilation to
            // take place.
            _refImpMan = ReferenceImportManager.Create();
            
            // The host loads the RoslynPad Windows assemblies for editor services. Its references
            // come from the import manager's compiled metadata references together with
            // ScriptArgs.
            _host = new RoslynHost(null,
                new[]
                {
                    Assembly.Load("RoslynPad.Roslyn.Windows"),
                    Assembly.Load("RoslynPad.Editor.Windows")
                },
                RoslynHostReferences.Default.With(_refImpMan.CompileMetadataReferences().ToArray(), null, null, null, new[] { typeof(ScriptArgs) }));

            var docViewModel = Editor.Document;
            
            // link the RoslynHost to the code editor.
            Editor.DataContext = new DocumentViewModel(_host,null);
            // OnItemLoaded casts the editor's DataContext and uses _host, so it is called only
            // after both have been assigned just above.
            this.OnItemLoaded(sender, e);

            // The example-scripts tree shares the editor's view model, which is where
            // ScriptDoubleClickEventHandler reads ScriptManager.SelectedItem.
            this._tvExampleScripts.DataContext = Editor.DataContext;

            // the variables control calls back upon the code editor so that
            // a binding can be bound to the editor.
            this._Variables.initialise((DocumentViewModel)Editor.DataContext, this._fileManager);
            // A VariableInsertRequest from the variables pane is routed to the handler that
            // inserts the variable lookup snippet.
            this._Variables.VariableInsertRequest += new ctrlVariables2.VariableInsertRequestHandler(_Variables_VariableInsertRequest);

            // load in the TasOutputs
            this._TasOuts.initialise((DocumentViewModel)Editor.DataContext, this._fileManager);
            // A SetOutputValueRequest from the outputs pane is routed to the handler that inserts
            // a SetValue call.
            this._TasOuts.SetOutputValueRequest += new ctrlTasOutputs.SetOutputValueEventHandler(_TasOuts_SetOutputValueRequest);
        }

        /// <summary>
        /// Inserts a ScriptOutput.SetValue call with 0 as the value. For an output named Total the
        /// text is ScriptOutput.SetValue("Total",0);. A caret at position 0 inserts nothing.
        /// </summary>
        private void _TasOuts_SetOutputValueRequest(string name)
        {
            int insertIndex = this.Editor.SelectionStart;

            if (insertIndex == 0)
            {
                return;
            }
            Editor.Text = Editor.Text.Insert(insertIndex, "ScriptOutput.SetValue(\"" + name + "\",0);");
        }

        /// <summary>
        /// Refreshes _settings from the shared defaults and reads the script file at the project
        /// path. A missing file is reported to the console before the read is attempted.
        /// </summary>
        public void Initialise()
        {

            // get ds settings
            this._settings = TasGenComm.TasGenCommSettings.Default;


            string fPath = System.IO.Path.Combine(_projDirectory, this._settings.ScriptFileName);
            if (System.IO.File.Exists(fPath) == false)
            {
                Console.WriteLine("Script file cannot be found at " + fPath);
            }
            System.IO.File.ReadAllText(fPath);
        }

        /// <summary>
        /// Rebuilds the Roslyn host from the reference manager's current references and gives the
        /// editor a new view model bound to that host.
        /// </summary>
        private void refreshReferencesAndImports()
        {


            _host = new RoslynHost(null,
                new[]
                {
                    Assembly.Load("RoslynPad.Roslyn.Windows"),
                    Assembly.Load("RoslynPad.Editor.Windows")
                },
                RoslynHostReferences.Default.With(_refImpMan.CompileMetadataReferences().ToArray(), null, null, null, new[] { typeof(ScriptArgs) }));

            Editor.DataContext = new DocumentViewModel(_host,null);

            Editor.BeginInit();
        }

        private void _ReferenceWindow_ItemAdded(object item, RefImportType type)
        {
            // The item is cast to dynamic, so the AddReference overload is chosen at run time from
            // the item's actual type.
            _refImpMan.AddReference(type, (dynamic)item);
        }

        private void OnItemLoaded(object sender, EventArgs e)
        {
            var editor = this.Editor;
            // Removing this handler from the editor's Loaded event keeps the initialisation from
            // repeating if the handler was also subscribed there.
            editor.Loaded -= OnItemLoaded;
            editor.Focus();

            var dataContext = (DocumentViewModel)editor.DataContext;
            string workingDir = Directory.GetCurrentDirectory();
            // The editor registers a document with the host using the process working directory,
            // and the returned ID links the view model to that document.
            var documentId = editor.Initialize(_host, new ClassificationHighlightColors(), workingDir, "");
            dataContext.Initialize(documentId, this._fileManager);
        }

        public void LinkToTasFileManager(TasFileManager m)
        {
            _fileManager = m;
            // The same manager also becomes the data context of the TAS files tree.
            this._tvTasFiles.DataContext = m;
        }

        private void ScriptDoubleClickEventHandler(object sender, MouseButtonEventArgs e)
        {
            // A click whose sender is a tree item that is not selected is ignored, so only the
            // selected script node is opened.
            if( sender is System.Windows.Controls.TreeViewItem && ((System.Windows.Controls.TreeViewItem)sender).IsSelected == false)
            {
                return;
            }

            DocumentViewModel dc = this.Editor.DataContext as DocumentViewModel;
            ScriptNode node = dc.ScriptManager.SelectedItem as ScriptNode;

            if (node == null)
                return;

            // Each opened script gets a new layout document whose content is an editor taken from
            // the recycler.
            LayoutDocument document = new LayoutDocument();

            // load up a new viewer
            document.Title = node.DisplayName;
            var window = _codeEditorRecycler.getNextEditor();
            document.Content = window.Editor;

            // create a new RoslynHost if we need to
            if (_host == null)
            {
                // OnLoaded normally builds the host; this covers a double-click that happens
                // before that.
                _host = new RoslynHost(null,
                    new[]
                    {
                        Assembly.Load("RoslynPad.Roslyn.Windows"),
                        Assembly.Load("RoslynPad.Editor.Windows")
                    },
                    RoslynHostReferences.Default.With(_refImpMan.CompileMetadataReferences().ToArray(), null, null, null, new[] { typeof(ScriptArgs) }));
            }

            // A recycled editor that was never initialised is bound to the host, with the TAS file
            // directory as its working directory and the script text as its starting text. An
            // editor already initialised is only cleared and refilled with the script text.
            if (!window.IsInitialised)
            {
                window.IsInitialised = true;
                window.Editor.DataContext = new DocumentViewModel(_host, null);
                window.Editor.Initialize(_host, new ClassificationHighlightColors(), _fileManager.DirectoryPath, File.ReadAllText(node.Path));
            }
            else
            {
                // reset
                window.Editor.Clear();
                window.Editor.Text = System.IO.File.ReadAllText(node.Path);
            }


            // _docPane is set in RestoreLayout when the main script document's pane is
            // deserialized, so opened scripts join that pane.
            _docPane.Children.Add(document);
            return;

        }

        private async void BuildCommand_Executed(object sender, ExecutedRoutedEventArgs e)
        {

            // kill the last compilation
            if (_BuildCancellationTokenSource != null)
            {
                // Cancelling the earlier build's source signals its compilation to stop, before a
                // new source is created for this run.
                _BuildCancellationTokenSource.Cancel();
            }

            // do the compilation
            ScriptBuilder bBuilder = new ScriptBuilder();
            _BuildCancellationTokenSource = new CancellationTokenSource();

            Task<CompilationResult> compResultTask = bBuilder.CompileAsync(this.Editor.Document.Text, _BuildCancellationTokenSource);
            // Awaiting keeps the UI thread free while the compile runs on the thread pool.
            // Execution then resumes on the UI thread, where the message tree can be updated.
            await compResultTask;

            // replace any compilation messages
            this.tvCompilationMessages.Items.Clear();

            if (compResultTask.Result == null)
            {
                return;
            }

            // Each diagnostic becomes one tree item, whether it is an error or a warning.
            foreach(var d in compResultTask.Result.Errors)
            {
                this.tvCompilationMessages.Items.Add(new TreeViewCompilerItem(d, this));
            }


            // Only an empty list counts as success. For example, two warnings and no errors still
            // bring up the error message box.
            if (this.tvCompilationMessages.Items.Count == 0)
            {
                MessageBox.Show("Build Successful", "TasGenOpt", MessageBoxButton.OK, MessageBoxImage.Information);
            }
            else
            {
                MessageBox.Show("There are errors with the script; please see the compilation warnings window for more information.", "TasGenOpt",MessageBoxButton.OK, MessageBoxImage.Warning);
            }

            // finally clean up the cancellation token (no longer needed)
            _BuildCancellationTokenSource = null;
        }
        /// <summary>
        /// Replaces the layout file with the default layout XML captured by saveDefaultLayout, then
        /// reloads it so the workspace returns to that arrangement. Any failure is logged and
        /// breaks into an attached debugger.
        /// </summary>
        private void ResetWorkspace_Executed(object sender, ExecutedRoutedEventArgs e)
        {
            try
            {
                if (File.Exists(SaveScriptingLayoutPath))
                {
                    File.Delete(SaveScriptingLayoutPath);
                }
                File.WriteAllText(SaveScriptingLayoutPath, TasGenCommSettings.Default.DefaultLayout);
                this.RestoreLayout();
            }
            catch (Exception ex)
            {
                Console.WriteLine("Couldn't reset layout! :: " + ex.Message);
                if (System.Diagnostics.Debugger.IsAttached)
                {
                    System.Diagnostics.Debugger.Break();
                }
            }
        }

        /// <summary>
        /// Scans every file list in the manager for a selected file, and if several are selected
        /// the last one found is used. Null lists are skipped, and when nothing is selected nothing
        /// is inserted.
        /// </summary>
        private void TasFileDoubleClickedTreeView(object sender, MouseButtonEventArgs e)
        {
            TasGenComm.TasFiles.TasFile selFile = null;
            foreach (List<TasGenComm.TasFiles.TasFile> l in this._fileManager.Files.Values)
            {
                if (l != null)
                {
                    foreach (var f in l)
                    {
                        if (f.IsSelected)
                        {
                            selFile = f;
                        }
                    }
                }
            }
            if (selFile == null)
            {
                return;
            }
            this._Files_FileInsertRequest(selFile);
        }

        private void CommandBinding_Executed(object sender, ExecutedRoutedEventArgs e)
        {

        }
    }
}

/*
 * Exposes user-scoped application settings, mostly file and folder names, through one synchronized
 * shared instance. Each property reads and writes the base class indexer under a key equal to its
 * own name. When no stored user value exists, it falls back to the DefaultSettingValue text.
 * Values set here stay in memory until Save is called on Default.
 */
namespace TasGenComm
{
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.3.0.0")]
    public sealed partial class TasGenCommSettings : global::System.Configuration.ApplicationSettingsBase
    {
        /// <summary>
        /// Synchronized wraps the instance so that concurrent reads and writes are serialized, and
        /// every caller shares this one object through Default.
        /// </summary>
        private static TasGenCommSettings defaultInstance = ((TasGenCommSettings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new TasGenCommSettings())));

        public static TasGenCommSettings Default
        {
            get
            {
                return defaultInstance;
            }
        }

        /// <summary>
        /// The indexer key must match the property name exactly; renaming one without the other
        /// makes the lookup throw SettingsPropertyNotFoundException.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Script.txt")]
        public string ScriptFileName
        {
            get
            {
                return ((string)(this["ScriptFileName"]));
            }
            set
            {
                this["ScriptFileName"] = value;
            }
        }

        /// <summary>
        /// Defaults to Variables.txt; TasVariableIO writes and reads name,value,min,max,step,type
        /// lines, but it takes the path from its callers.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Variables.txt")]
        public string VariableFileName
        {
            get
            {
                return ((string)(this["VariableFileName"]));
            }
            set
            {
                this["VariableFileName"] = value;
            }
        }

        /// <summary>
        /// Defaults to Template.txt; being user-scoped, a changed value is stored per user and
        /// overrides this default on later runs once saved.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Template.txt")]
        public string TemplateFileName
        {
            get
            {
                return ((string)(this["TemplateFileName"]));
            }
            set
            {
                this["TemplateFileName"] = value;
            }
        }

        /// <summary>
        /// Getter and setter use the same key, so a value set and read back in one run returns the
        /// new text even before Save.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Command.txt")]
        public string CommandFileName
        {
            get
            {
                return ((string)(this["CommandFileName"]));
            }
            set
            {
                this["CommandFileName"] = value;
            }
        }

        /// <summary>
        /// Defaults to Config.ini, while ConfigFileName defaults to config.txt; they are separate
        /// keys with separately stored values.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Config.ini")]
        public string IniFileName
        {
            get
            {
                return ((string)(this["IniFileName"]));
            }
            set
            {
                this["IniFileName"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("config.txt")]
        public string ConfigFileName
        {
            get
            {
                return ((string)(this["ConfigFileName"]));
            }
            set
            {
                this["ConfigFileName"] = value;
            }
        }

        /// <summary>
        /// Holds only a file name, genopt.jar by default, with no folder part.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("genopt.jar")]
        public string GenOptJarName
        {
            get
            {
                return ((string)(this["GenOptJarName"]));
            }
            set
            {
                this["GenOptJarName"] = value;
            }
        }

        /// <summary>
        /// Defaults to ReferencesAndImports.txt; the stored text is returned as is, with no check
        /// that such a file exists.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ReferencesAndImports.txt")]
        public string ReferencesImportsFileName
        {
            get
            {
                return ((string)(this["ReferencesImportsFileName"]));
            }
            set
            {
                this["ReferencesImportsFileName"] = value;
            }
        }

        /// <summary>
        /// Defaults to OutputListingAll.txt; the setter accepts any text without checking it.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("OutputListingAll.txt")]
        public string GenOptOutputFileName
        {
            get
            {
                return ((string)(this["GenOptOutputFileName"]));
            }
            set
            {
                this["GenOptOutputFileName"] = value;
            }
        }

        /// <summary>
        /// The key keeps the spelling SimualteViewModelFileName and defaults to Algorithm.txt;
        /// changing the spelling in only the property or only the key breaks the lookup.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Algorithm.txt")]
        public string SimualteViewModelFileName
        {
            get
            {
                return ((string)(this["SimualteViewModelFileName"]));
            }
            set
            {
                this["SimualteViewModelFileName"] = value;
            }
        }

        /// <summary>
        /// Names a folder rather than a file, with TasGenOptExampleScripts as its default.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("TasGenOptExampleScripts")]
        public string ExampleScriptFolderName
        {
            get
            {
                return ((string)(this["ExampleScriptFolderName"]));
            }
            set
            {
                this["ExampleScriptFolderName"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("TasOutputs.txt")]
        public string TasOutputsFileName
        {
            get
            {
                return ((string)(this["TasOutputsFileName"]));
            }
            set
            {
                this["TasOutputsFileName"] = value;
            }
        }

        /// <summary>
        /// ReadTasOutputs puts this value at the front of its list when it is absent. With the
        /// default Result, a file holding A and B reads back as Result, A, B, so changing this
        /// changes the inserted name.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Result")]
        public string CostFunctionName
        {
            get
            {
                return ((string)(this["CostFunctionName"]));
            }
            set
            {
                this["CostFunctionName"] = value;
            }
        }

        /// <summary>
        /// The default, TasGenOpt, is a bare folder name with no separator or drive.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("TasGenOpt")]
        public string GenOptDataDirName
        {
            get
            {
                return ((string)(this["GenOptDataDirName"]));
            }
            set
            {
                this["GenOptDataDirName"] = value;
            }
        }

        /// <summary>
        /// An XML file name by default; the getter only returns the string and does not open or
        /// parse any file.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ScriptingLayout.xml")]
        public string ScriptingLayoutFileName
        {
            get
            {
                return ((string)(this["ScriptingLayoutFileName"]));
            }
            set
            {
                this["ScriptingLayoutFileName"] = value;
            }
        }

        /// <summary>
        /// Declares an empty string as its default, unlike the other settings here, which default
        /// to a name.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string DefaultLayout
        {
            get
            {
                return ((string)(this["DefaultLayout"]));
            }
            set
            {
                this["DefaultLayout"] = value;
            }
        }
    }
}

/*
 * Gives the application a single shared settings object whose one setting is the web service URL,
 * read by key and falling back to the attribute default when configuration supplies none.
 */
namespace SytaZo.User.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        /// <summary>
        /// The synchronized wrapper lets callers on different threads share this one instance;
        /// Default always returns it.
        /// </summary>
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("http://localhost:57074/WebServices/user.asmx")]
        public string SytaZo_User_Zume_User_User {
            get {
                // The indexer returns an object, so it is cast here; the setting is
                // application-scoped and has no setter, so it can't be changed at runtime.
                return ((string)(this["SytaZo_User_Zume_User_User"]));
            }
        }
    }
}

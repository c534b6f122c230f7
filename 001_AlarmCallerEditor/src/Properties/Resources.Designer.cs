namespace AlarmCallerEditor.Properties {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        /// <summary>
        ///   傳回這個類別使用的快取的 ResourceManager 執行個體。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("AlarmCallerEditor.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static System.Drawing.Bitmap AlarmCallerEditor64x64 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("AlarmCallerEditor64x64", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap ExportToFile32x32 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("ExportToFile32x32", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap ImportFromFile32x32 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("ImportFromFile32x32", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap ReadFromSIM32x32 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("ReadFromSIM32x32", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap SIMCard16x16 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("SIMCard16x16", resourceCulture)));
            }
        }
        
        internal static System.Drawing.Bitmap WriteToSIM32x32 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("WriteToSIM32x32", resourceCulture)));
            }
        }
    }
}

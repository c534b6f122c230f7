namespace AlarmCallerEditor {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    // 這個類別是自動產生的，此類別是利用 StronglyTypedResourceBuilder
    // 類別透過 ResGen 或 Visual Studio 這類工具自動產生的。
    // 若要加入或移除成員，請編輯您的 .ResX 檔，然後重新執行 ResGen
    // (利用 /str 選項)，或重建您的 VS 專案。
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal class AlarmZoneResx {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal AlarmZoneResx() {
        }
        
        /// <summary>
        ///   傳回這個類別使用的快取的 ResourceManager 執行個體。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("AlarmCallerEditor.AlarmZoneResx", typeof(AlarmZoneResx).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   覆寫目前執行緒的 CurrentUICulture 屬性，對象是所有
        ///   使用此強類型資源類別的資源查閱。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;警報區 {0} 的警報簡訊超過 160 個字元。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strAlarmZoneValidateMessageAlarmMessageIsTooLong {
            get {
                return ResourceManager.GetString("strAlarmZoneValidateMessageAlarmMessageIsTooLong", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;警報區 {0} 的警報簡訊含中文字，不可超過 70 個字。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strAlarmZoneValidateMessageAlarmMessageIsTooLongInUnicode {
            get {
                return ResourceManager.GetString("strAlarmZoneValidateMessageAlarmMessageIsTooLongInUnicode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;警報區 {0} 的警報簡訊少於 6 個字元，將無法傳送。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strAlarmZoneValidateMessageAlarmMessageIsTooShort {
            get {
                return ResourceManager.GetString("strAlarmZoneValidateMessageAlarmMessageIsTooShort", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;警報區 {0} 的恢復簡訊超過 160 個字元。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strAlarmZoneValidateMessageResetMessageIsTooLong {
            get {
                return ResourceManager.GetString("strAlarmZoneValidateMessageResetMessageIsTooLong", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;警報區 {0} 的恢復簡訊含中文字，不可超過 70 個字。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strAlarmZoneValidateMessageResetMessageIsTooLongInUnicode {
            get {
                return ResourceManager.GetString("strAlarmZoneValidateMessageResetMessageIsTooLongInUnicode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;警報區 {0} 的恢復簡訊少於 6 個字元，將無法傳送。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strAlarmZoneValidateMessageResetMessageIsTooShort {
            get {
                return ResourceManager.GetString("strAlarmZoneValidateMessageResetMessageIsTooShort", resourceCulture);
            }
        }
    }
}

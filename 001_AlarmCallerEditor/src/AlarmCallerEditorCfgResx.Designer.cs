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
    internal class AlarmCallerEditorCfgResx {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal AlarmCallerEditorCfgResx() {
        }
        
        /// <summary>
        ///   傳回這個類別使用的快取的 ResourceManager 執行個體。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("AlarmCallerEditor.AlarmCallerEditorCfgResx", typeof(AlarmCallerEditorCfgResx).Assembly);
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
        ///   查閱類似 &apos;儲存通知聯絡人失敗：沒有 SIM 卡。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strSaveNotifyTargetsFailedICardIsNull {
            get {
                return ResourceManager.GetString("strSaveNotifyTargetsFailedICardIsNull", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;儲存通知聯絡人失敗：聯絡人資料不正確。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strSaveNotifyTargetsFailedInvalidContactsData {
            get {
                return ResourceManager.GetString("strSaveNotifyTargetsFailedInvalidContactsData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;儲存通知聯絡人失敗：無法選取 SIM 卡電話簿。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strSaveNotifyTargetsFailedSelectADNFileFailed {
            get {
                return ResourceManager.GetString("strSaveNotifyTargetsFailedSelectADNFileFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;儲存通知聯絡人失敗：聯絡人有 {0} 位，超過 SIM 卡電話簿的容量 {1} 筆。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strSaveNotifyTargetsFailedTheNumberOfContactsExceedsPhonebookCapacityInTheSIMCard {
            get {
                return ResourceManager.GetString("strSaveNotifyTargetsFailedTheNumberOfContactsExceedsPhonebookCapacityInTheSIMCard", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;儲存通知聯絡人失敗：寫入電話簿記錄時失敗。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strSaveNotifyTargetsFailedWriteRecordCommandFailed {
            get {
                return ResourceManager.GetString("strSaveNotifyTargetsFailedWriteRecordCommandFailed", resourceCulture);
            }
        }
    }
}

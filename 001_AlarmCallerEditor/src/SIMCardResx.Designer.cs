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
    internal class SIMCardResx {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal SIMCardResx() {
        }
        
        /// <summary>
        ///   傳回這個類別使用的快取的 ResourceManager 執行個體。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("AlarmCallerEditor.SIMCardResx", typeof(SIMCardResx).Assembly);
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
        ///   查閱類似 &apos;這張 SIM 卡啟用了 PIN 碼保護，必須先關閉保護才能編輯。
        ///剩餘嘗試次數：{0}
        ///是否要關閉 PIN 碼保護？&apos; 的當地語系化字串。
        /// </summary>
        internal static string strAskForDisablePINProtectionText {
            get {
                return ResourceManager.GetString("strAskForDisablePINProtectionText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;無法取得 PIN 碼的剩餘嘗試次數。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strCanNotGetPINRetryCount {
            get {
                return ResourceManager.GetString("strCanNotGetPINRetryCount", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;關閉 PIN 碼保護&apos; 的當地語系化字串。
        /// </summary>
        internal static string strForDIsablePINProtectionTitle {
            get {
                return ResourceManager.GetString("strForDIsablePINProtectionTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;讀卡機中沒有 SIM 卡。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strNoSIMCardInReader {
            get {
                return ResourceManager.GetString("strNoSIMCardInReader", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;找不到 SIM 卡讀卡機。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strNoSIMCardReader {
            get {
                return ResourceManager.GetString("strNoSIMCardReader", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;SIM 卡受 PIN 碼保護，無法連線。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strPINCodeProtectedSIMCard {
            get {
                return ResourceManager.GetString("strPINCodeProtectedSIMCard", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;SIM 卡已鎖住，PIN 碼的嘗試次數已用完。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strSIMBlocked {
            get {
                return ResourceManager.GetString("strSIMBlocked", resourceCulture);
            }
        }
    }
}

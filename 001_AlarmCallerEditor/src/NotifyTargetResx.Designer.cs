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
    internal class NotifyTargetResx {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal NotifyTargetResx() {
        }
        
        /// <summary>
        ///   傳回這個類別使用的快取的 ResourceManager 執行個體。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("AlarmCallerEditor.NotifyTargetResx", typeof(NotifyTargetResx).Assembly);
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
        ///   查閱類似 &apos;不撥打語音
        ///語音撥打，重複 0 次
        ///語音撥打，重複 1 次
        ///語音撥打，重複 2 次
        ///語音撥打，重複 3 次
        ///語音撥打，重複 4 次
        ///語音撥打，重複 5 次
        ///語音撥打，重複 6 次
        ///語音撥打，重複 7 次
        ///語音撥打，重複 8 次
        ///語音撥打，重複 9 次&apos; 的當地語系化字串。
        /// </summary>
        internal static string strByVoiceCodeText {
            get {
                return ResourceManager.GetString("strByVoiceCodeText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;聯絡人名稱「{0}」太長：英數字最多 16 個，中文字最多 7 個。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strNotifyTargetValidateErrorPhoneIDIsTooLong {
            get {
                return ResourceManager.GetString("strNotifyTargetValidateErrorPhoneIDIsTooLong", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;電話號碼不可空白。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strNotifyTargetValidateErrorPhoneNumberCanNotBeEmpty {
            get {
                return ResourceManager.GetString("strNotifyTargetValidateErrorPhoneNumberCanNotBeEmpty", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;電話號碼「{0}」含有無效的字元「{1}」，只可使用數字與 #。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strNotifyTargetValidateErrorPhoneNumberContainsInvalidCharacters {
            get {
                return ResourceManager.GetString("strNotifyTargetValidateErrorPhoneNumberContainsInvalidCharacters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;電話號碼「{0}」太長，最多 20 位。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strNotifyTargetValidateErrorPhoneNumberIsTooLong {
            get {
                return ResourceManager.GetString("strNotifyTargetValidateErrorPhoneNumberIsTooLong", resourceCulture);
            }
        }
    }
}

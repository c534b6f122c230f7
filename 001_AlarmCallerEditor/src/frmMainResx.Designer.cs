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
    internal class frmMainResx {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal frmMainResx() {
        }
        
        /// <summary>
        ///   傳回這個類別使用的快取的 ResourceManager 執行個體。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("AlarmCallerEditor.frmMainResx", typeof(frmMainResx).Assembly);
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
        ///   查閱類似 &apos;清除全部警報區(&amp;C)&apos; 的當地語系化字串。
        /// </summary>
        internal static string strbtnClearAllAlarmZone {
            get {
                return ResourceManager.GetString("strbtnClearAllAlarmZone", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;清除全部通知聯絡人(&amp;C)&apos; 的當地語系化字串。
        /// </summary>
        internal static string strbtnClearAllNotifyTarget {
            get {
                return ResourceManager.GetString("strbtnClearAllNotifyTarget", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;寫入電話簿前檢查失敗。！

        ///資料並未寫入SIM卡。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strCheckBeforeWriteToSIMFailed {
            get {
                return ResourceManager.GetString("strCheckBeforeWriteToSIMFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;因存取SIM卡出現下列問題，而讓資料連線失敗：

        ///{0}。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strConnectToSIMFailed {
            get {
                return ResourceManager.GetString("strConnectToSIMFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;即將刪除 &quot;{0}&quot;。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strdgvNotifyTargetUserDeletingRow {
            get {
                return ResourceManager.GetString("strdgvNotifyTargetUserDeletingRow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;請輸入第一代SIM卡的PIN的碼。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strEnterPINCode {
            get {
                return ResourceManager.GetString("strEnterPINCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;資料檔不存在。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strLoadFromFileFailedFileIsNotFound {
            get {
                return ResourceManager.GetString("strLoadFromFileFailedFileIsNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;指定的資料檔格式不正確。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strLoadFromFileInvalidDataInTheDataFile {
            get {
                return ResourceManager.GetString("strLoadFromFileInvalidDataInTheDataFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;已儲存至檔案：

        ///{0}。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strLoadFromFileOK {
            get {
                return ResourceManager.GetString("strLoadFromFileOK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;請指定一個搜報資料檔&apos; 的當地語系化字串。
        /// </summary>
        internal static string strLoadFromFileSelectAnAlarmCallerDataFile {
            get {
                return ResourceManager.GetString("strLoadFromFileSelectAnAlarmCallerDataFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;PIN碼錯誤。
        ///剩餘嘗試次數 {0}&apos; 的當地語系化字串。
        /// </summary>
        internal static string strPINCodeError {
            get {
                return ResourceManager.GetString("strPINCodeError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;完成前讀取聯絡人作業時失敗。

        ///原因如下：{0}&apos; 的當地語系化字串。
        /// </summary>
        internal static string strReadFromSIMFailedReadADNsFailed {
            get {
                return ResourceManager.GetString("strReadFromSIMFailedReadADNsFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;完成前讀取SMS時失敗。

        ///原因如下：{0}&apos; 的當地語系化字串。
        /// </summary>
        internal static string strReadFromSIMFailedReadSMSesFailed {
            get {
                return ResourceManager.GetString("strReadFromSIMFailedReadSMSesFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;尚未連線至SIM卡、讀取失敗。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strReadFromSIMFailedSIMCardIsNotConnected {
            get {
                return ResourceManager.GetString("strReadFromSIMFailedSIMCardIsNotConnected", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;讀取IMSI驗證PIN碼時失敗、原因為：

        ///ICard 參考為 Null。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strReadIMSIAndVerifyPINFailedICardIsNull {
            get {
                return ResourceManager.GetString("strReadIMSIAndVerifyPINFailedICardIsNull", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;讀取IMSI驗證PIN碼時失敗、原因為：

        ///讀取IMSI檔時失敗。預期的回應碼為144, 0或3情節, 4情節, 所收到的為{0}。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strReadIMSIAndVerifyPINFailedReadIMSIFileFailedUnexpectedResultCode {
            get {
                return ResourceManager.GetString("strReadIMSIAndVerifyPINFailedReadIMSIFileFailedUnexpectedResultCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;讀取IMSI驗證PIN碼時失敗、原因為：

        ///選取IMSI檔時失敗。預期的回應碼為145或147，所收到的為{0}。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strReadIMSIAndVerifyPINFailedSelectIMSIFileFailed {
            get {
                return ResourceManager.GetString("strReadIMSIAndVerifyPINFailedSelectIMSIFileFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;已保存至檔案：

        ///{0}。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strSaveToFileOK {
            get {
                return ResourceManager.GetString("strSaveToFileOK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;請指定一個搜報資料檔&apos; 的當地語系化字串。
        /// </summary>
        internal static string strSaveToFileSelectAnAlarmCallerDataFile {
            get {
                return ResourceManager.GetString("strSaveToFileSelectAnAlarmCallerDataFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;無法存取SIM卡、原因為讀取IMSI檔時失敗。預期的回應碼為144或145，所收到的為{0}。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strSIMCardReadIMSIErrorUnexpectedResponseCode {
            get {
                return ResourceManager.GetString("strSIMCardReadIMSIErrorUnexpectedResponseCode", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;服務中心為空白或未設定簡訊傳送優先權&apos; 的當地語系化字串。
        /// </summary>
        internal static string strTSServiceCenterAddressIsEmpty {
            get {
                return ResourceManager.GetString("strTSServiceCenterAddressIsEmpty", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;寫入聯絡人的作業中時、因寫入ADN檔時失敗而失敗。

        ///{0}&apos; 的當地語系化字串。
        /// </summary>
        internal static string strWriteADNToSIMFailedWriteADNFileToSIMCardFailed {
            get {
                return ResourceManager.GetString("strWriteADNToSIMFailedWriteADNFileToSIMCardFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;寫入簡訊文字的作業中出現失敗、因為寫入SMS檔時失敗。

        ///{0}&apos; 的當地語系化字串。
        /// </summary>
        internal static string strWriteSMSToSIMFailedWriteSMSFileToSIMCardFailed {
            get {
                return ResourceManager.GetString("strWriteSMSToSIMFailedWriteSMSFileToSIMCardFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;寫入SIM卡失敗，SIM卡無法連線。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strWriteToSIMFailedSIMCardIsNotConnected {
            get {
                return ResourceManager.GetString("strWriteToSIMFailedSIMCardIsNotConnected", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;寫入聯絡人時、以下作業寫入時出現問題而失敗：

        ///{0}。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strWriteToSIMFailedWriteNotifyTargetsToSIMCardFailed {
            get {
                return ResourceManager.GetString("strWriteToSIMFailedWriteNotifyTargetsToSIMCardFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;寫入簡訊文字時出現失敗、錯誤如下：

        ///{0}。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strWriteToSIMFailedWriteSMSToSIMCardFailed {
            get {
                return ResourceManager.GetString("strWriteToSIMFailedWriteSMSToSIMCardFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;已成功寫入SIM卡。&apos; 的當地語系化字串。
        /// </summary>
        internal static string strWriteToSIMOK {
            get {
                return ResourceManager.GetString("strWriteToSIMOK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   查閱類似 &apos;注意：寫入SIM卡時、將會覆蓋SIM卡上所有資料、是否繼續寫入資料？&apos; 的當地語系化字串。
        /// </summary>
        internal static string strWriteToSIMWillOverwriteAllTheDataOnSIMCard {
            get {
                return ResourceManager.GetString("strWriteToSIMWillOverwriteAllTheDataOnSIMCard", resourceCulture);
            }
        }
    }
}

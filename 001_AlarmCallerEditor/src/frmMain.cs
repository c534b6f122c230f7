/*
 * Runs the main editor window, which keeps alarm-zone SMS texts and notify targets in
 * mSMSAlarmCallerCfg and moves them between the grids, the SIM card and .almc text files. Reading
 * and writing the card first require mSIMCard to be connected, then reconnect through
 * ConnectToSIM. On writing, each zone is packed into "A" and "R" SMS records and each target into
 * an ADN entry whose ID may carry a "V<count>" prefix. Saving and loading use one quoted,
 * comma-separated record per line, with zones before targets. The zone grid is bound straight to
 * the zone array, while targets go through bsNotifyTarget, and the grid events at the end
 * coordinate adding, deleting and rebinding targets for both .NET Framework's and Mono's
 * DataGridView.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.IO;
using HiCommonLib;

namespace AlarmCallerEditor
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// The card connection shared by every SIM operation here; its IsConnected state decides
        /// which buttons RefreshConnnectRelatedContorl enables.
        /// </summary>
        public SIMCard mSIMCard = new SIMCard();

        /// <summary>
        /// Holds the edited data: the fixed-length array mAlarmZones, indexed by zone number minus
        /// one when loading, and the growable list mNotifyTargets behind bsNotifyTarget.
        /// </summary>
        public AlarmCallerEditorCfg mSMSAlarmCallerCfg = new AlarmCallerEditorCfg();

        /// <summary>
        /// Targets made by bsNotifyTarget_AddingNew since the last EndAddingNotifyTarget.
        /// </summary>
        private List<NotifyTarget> mNewNotifyTargets = new List<NotifyTarget>();


        #region  Construtor, Load and Layout

        /// <summary>
        /// Only builds the controls; binding the data, filling the voice-code choices and the first
        /// layout are left to LoadFormObj.
        /// </summary>
        public frmMain()
        {
            InitializeComponent();
        }


        public void LoadFormObj()
        {
            txtVersion.Text = Application.ProductVersion;

            // The zone grid is bound directly to the zone array, replacing the designer's
            // bsAlarmZone binding; the designer already disallows adding and deleting rows in this
            // grid.
            dgvAlarmZone.DataSource = mSMSAlarmCallerCfg.mAlarmZones;
            dgvAlarmZone.Refresh();

             // Targets stay behind bsNotifyTarget so that rows added in the grid are created by
             // bsNotifyTarget_AddingNew.
             bsNotifyTarget.DataSource = mSMSAlarmCallerCfg.mNotifyTargets;
             dgvNotifyTarget.Refresh();

             // Fills the combo column's choices; without them the ByVoiceCode values bound to that
             // column would have no matching item.
             MakebyVoiceCodeDataGridViewTextBoxColumn();



            // Lays out the panels for the current client size and sets the connection-dependent
            // buttons before the form is used.
            LayoutFormObj();
            RefreshConnnectRelatedContorl();

        }

        public void LayoutFormObj()
        {
            // Panels are stacked top to bottom (caption, control, client), each as wide as the
            // form, with tmpY as the running top edge. With a caption height of 60, a control
            // height of 50 and a client height of 600, the client panel goes to y 110 and gets
            // height 490.
            int tmpY = 0;

            panelCaption.Width = this.ClientSize.Width;
            tmpY += panelCaption.Height;

            panelControl.Location = new Point(0, tmpY);
            panelControl.Width = this.ClientSize.Width;
            tmpY += panelControl.Height;

            panelClient.Location = new Point(0, tmpY);
            panelClient.Width = this.ClientSize.Width;
            panelClient.Height = this.ClientSize.Height - panelCaption.Height - panelControl.Height;


            int tmpX;
            // Keeps each Clear All button 5 pixels in from the right edge of its caption bar; a
            // 300-wide bar and an 80-wide button give x 215.
            tmpX = panelAlarmZoneCaption.Width - btnClearAllAlarmZone.Width - 5;
            btnClearAllAlarmZone.Location = new Point(tmpX, btnClearAllAlarmZone.Location.Y);

            tmpX = panelNotifyTargetCaption.Width - btnClearAllNotifyTarget.Width - 5;
            btnClearAllNotifyTarget.Location = new Point(tmpX, btnClearAllNotifyTarget.Location.Y);
        }

        public void MakebyVoiceCodeDataGridViewTextBoxColumn()
        {
            // Cleared first so that calling this again does not add each text twice.
            byVoiceCodeDataGridViewTextBoxColumn.Items.Clear();
            for (int i = 0; i < NotifyTarget.mByVoiceCodeTexts.Length; i++)
            {
                byVoiceCodeDataGridViewTextBoxColumn.Items.Add(NotifyTarget.mByVoiceCodeTexts[i]);
            }

          
        }


        #endregion

        #region btnConnect_Click

        public bool ConnectToSIM()
        {
            bool tmpOK;
            string tmpContent, tmpErrorMessage, tmpMsg;

            // The cursor is saved so that each return path below can restore it after the wait
            // cursor.
            Cursor tmpCur = Cursor;
            Cursor = Cursors.WaitCursor;


            // Only the result of this call decides the method's result; the service-center check
            // that follows can only warn.
            tmpOK = mSIMCard.ConnectAndCheckPINCodeProtection(out tmpErrorMessage);
            if (tmpOK)
            {
                tmpErrorMessage = null;

                tmpContent = null;
                // An empty or missing address only raises a warning, and the method still returns
                // true whatever tmpOK says about this read.
                tmpOK = SIMUtil.ReadTSServiceCenterAddressInSMSPFile(mSIMCard.ICard, out tmpContent, out tmpErrorMessage);
                if (tmpContent == null || tmpContent.Length <= 0)
                {
                    tmpMsg = frmMainResx.strTSServiceCenterAddressIsEmpty;
                    MessageBox.Show(tmpMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }


                RefreshConnnectRelatedContorl();

                Cursor = tmpCur;
                return true;
            }

            // An empty message shows no box, so a failed connect ends silently when the card layer
            // gives no text.
            if (tmpErrorMessage != null && tmpErrorMessage.Length > 0)
            {
                tmpMsg = frmMainResx.strConnectToSIMFailed + "\n" + tmpErrorMessage;
                MessageBox.Show(tmpMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // Runs on both paths so that the Read and Write buttons and the connect icon follow
            // IsConnected after every attempt.
            RefreshConnnectRelatedContorl();

            Cursor = tmpCur;
            return false;
        }

        /// <summary>
        /// Checks that the IMSI file can be read. While the card answers that a PIN is needed, it
        /// asks for CHV1 until the PIN verifies or the user cancels.
        /// </summary>
        public static bool ReadIMSIAndVerifyPIN(ICard tmpICard, out string tmpErrorMessage)
        {
            tmpErrorMessage = "";
            if (tmpICard == null)
            {
                tmpErrorMessage = frmMainResx.strReadIMSIAndVerifyPINFailedICardIsNull;
                return false;
            }

            bool tmpOK;
            APDUResponse tmpAPDUResponse;
            string tmpMessage, tmpTip;

            bool tmpbReadLoop = true;
            // Each pass re-reads the IMSI, and a verified PIN brings control back here, so success
            // is only reported by a read that goes through.
            while (tmpbReadLoop)
            {

                string tmpIMSIText = "";
                tmpAPDUResponse = null;
                tmpMessage = "";

                tmpOK = SIMUtil.ReadIMSIFile(tmpICard, out tmpIMSIText, out tmpAPDUResponse, out tmpMessage);
                if (tmpOK)
                    return true;  

                bool bPINError = false;
                tmpTip = "";
                // Status words 98 04 are treated as a PIN being needed; any other failure ends the
                // method with SW1 and SW2 formatted in hex.
                if (tmpAPDUResponse.SW1 == 0x98 && tmpAPDUResponse.SW2 == 0x04)
                {
                    bPINError = true;
                    tmpTip = "";
                }


                if (!bPINError)
                {
                    tmpErrorMessage
                        = string.Format(frmMainResx.strSIMCardReadIMSIErrorUnexpectedResponseCode,
                            tmpAPDUResponse.SW1.ToString("x"), tmpAPDUResponse.SW2.ToString("x"));
                    return false;
                }


                bool tmpbPINLoop = true;
                // Re-prompts until VerifyCHV accepts the PIN. A cancelled dialog returns false,
                // and a wrong PIN sets the tip shown on the next prompt.
                while (tmpbPINLoop)
                {
                 
                    using (frmPINCode tmpfrmPINCode = new frmPINCode())
                    {
                        tmpfrmPINCode.LoadFormObj(frmMainResx.strEnterPINCode, tmpTip);
                        tmpfrmPINCode.ShowDialog();
                        if (!tmpfrmPINCode.mOK)
                            return false;
                    
                        tmpMessage = "";
                        tmpOK = SIMUtil.VerifyCHV(tmpICard, 1, tmpfrmPINCode.PINCode, out tmpMessage);
                        if (tmpOK)
                        {
                            tmpbPINLoop = false;
                            // With tmpbPINLoop false, this continue leaves the PIN loop and starts
                            // another IMSI read.
                            continue;  
                        }

                        tmpTip = frmMainResx.strPINCodeError;
                    }
                }   
               
            } 

            tmpAPDUResponse = null;
            tmpMessage = "";
            tmpOK = SIMUtil.SelectIMSIFile(tmpICard, out tmpMessage);
            if (!tmpOK)
            {
                tmpErrorMessage = frmMainResx.strReadIMSIAndVerifyPINFailedSelectIMSIFileFailed + "\n" + tmpMessage;
                return false;
            }


            tmpAPDUResponse = null;
            tmpMessage = "";
            tmpOK = APDUUtil.ReadBinary(tmpICard, 0, 9, out tmpAPDUResponse, out tmpMessage);
            if (!tmpOK)
            {
                if (tmpAPDUResponse.SW1 == 0x98 && tmpAPDUResponse.SW2 == 0x04)
                {
                    return true;  
                }


                tmpTip = string.Format(frmMainResx.strReadIMSIAndVerifyPINFailedReadIMSIFileFailedUnexpectedResultCode
                    , tmpAPDUResponse.SW1.ToString("x"), tmpAPDUResponse.SW2.ToString("x"));
                System.Console.WriteLine(tmpTip);
            }

            return false;
        }

        #endregion

        #region btnReadFromSIM_Click

        public void ReadFromSIM()
        {
            List<SMS> tmpSMSList;
            List<ADN> tmpADNList;

            string tmpErrorMessage = null;

            Cursor tmpCur = Cursor;
            Cursor = Cursors.WaitCursor;



            // Reading requires an existing connection, and ConnectToSIM then runs again to
            // re-check the card. ConnectToSIM shows its own errors, so the empty message set on
            // its failure suppresses a second box.
            if (!mSIMCard.IsConnected)
            {
                tmpErrorMessage = frmMainResx.strReadFromSIMFailedSIMCardIsNotConnected;
            }
            else
            {
                bool tmpOK;
                tmpOK = ConnectToSIM();
                if (!tmpOK)
                {
                    tmpErrorMessage = "";
                }
                else
                {

                    // A null error message is the success signal for these reads; any non-null
                    // message, even an empty one, takes the failure branch.
                    tmpSMSList = SIMUtil.ReadSMSes(mSIMCard.ICard, out tmpErrorMessage);
                    if (tmpErrorMessage == null)
                    {
                        // Zone texts are loaded before the ADN read, so a later ADN failure leaves
                        // the zones from the card and the targets as they were.
                        mSMSAlarmCallerCfg.LoadSMS(tmpSMSList);

                        dgvAlarmZone.Refresh();


                        tmpADNList = SIMUtil.ReadADNs(mSIMCard.ICard, out tmpErrorMessage);
                        if (tmpErrorMessage == null)
                        {
                            // The grid is unbound while LoadADN refills the list (Mono's grid
                            // throws when a bound list that allows new rows grows), and setting
                            // the source again rebinds it to the same list instance. Emptying the
                            // list while still bound first puts the grid's position back to -1,
                            // which Mono's grid needs to survive the rebind.
                            mSMSAlarmCallerCfg.ClearNotifyTargets();
                            bsNotifyTarget.DataSource = null;
                            mSMSAlarmCallerCfg.LoadADN(tmpADNList);


                            bsNotifyTarget.DataSource = mSMSAlarmCallerCfg.mNotifyTargets;
                            dgvNotifyTarget.Refresh();

                            Cursor = tmpCur;
                            // Returns early so that the success path shows no message box.
                            return; 
                        }
                        else
                        {
                            tmpErrorMessage = frmMainResx.strReadFromSIMFailedReadADNsFailed + "\n" + tmpErrorMessage;
                        }
                    }
                    else
                    {
                        tmpErrorMessage = frmMainResx.strReadFromSIMFailedReadSMSesFailed + "\n" + tmpErrorMessage;
                    }
                }

            }


            // Restored before the box so that the error is not shown under a wait cursor.
            Cursor = tmpCur;

            if (tmpErrorMessage != null && tmpErrorMessage.Length > 0)
            {
                MessageBox.Show(tmpErrorMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        #endregion

        #region btnWriteToSIM_Click

        public void WriteToSIM()
        {
            string errorMessage;
            bool tmpOK;
            DialogResult tmpDR;

            Cursor tmpCur = Cursor;
            Cursor = Cursors.WaitCursor;


            // Uses the same connection gate as ReadFromSIM; this message is a literal string
            // rather than a frmMainResx resource.
            if (!mSIMCard.IsConnected)
            {
                errorMessage = "Write to SIM failed!\nSIM card is not connected.";
            }
            else
            {
                tmpOK = ConnectToSIM();
                if (!tmpOK)
                {
                    errorMessage = "";
                }
                else
                {

                    errorMessage = "";
                    // CheckBeforeWriteToSIM shows its own box, so the empty message keeps this
                    // method quiet when validation fails.
                    tmpOK = CheckBeforeWriteToSIM();
                    if (!tmpOK)
                    {
                        errorMessage = "";
                    }
                    else
                    {
                        // Cancel leaves errorMessage empty, so nothing more is shown and nothing
                        // is written.
                        tmpDR = MessageBox.Show(frmMainResx.strWriteToSIMWillOverwriteAllTheDataOnSIMCard, Application.ProductName,
                            MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
                        if (tmpDR == DialogResult.OK)
                        {
                            // Targets are written first. The SMS write only runs when the ADN
                            // write succeeded, so an ADN failure never reaches WriteSMSFile.
                            tmpOK = WriteADNToSIM(out errorMessage);
                            if (!tmpOK)
                            {
                                errorMessage = frmMainResx.strWriteToSIMFailedWriteNotifyTargetsToSIMCardFailed + "\n" + errorMessage;
                            }
                            else
                            {

                                tmpOK = WriteSMSToSIM(out errorMessage);
                                if (!tmpOK)
                                {
                                    errorMessage = frmMainResx.strWriteToSIMFailedWriteSMSToSIMCardFailed + "\n" + errorMessage;
                                }
                                else
                                {
                                    Cursor = tmpCur;

                                    // The cursor is restored before the success box, and the
                                    // return skips the error box below.
                                    HiMsgBox tmpHiMsg = new HiMsgBox(Application.ProductName, frmMainResx.strWriteToSIMOK, "", "");
                                    tmpHiMsg.ShowInformation();
                                    return; 
                                }
                            }
                        }
                    }
                }
            }

            Cursor = tmpCur;

            if (errorMessage != null && errorMessage.Length > 0)
            {
                MessageBox.Show(errorMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }


       public bool CheckBeforeWriteToSIM()
       {
            string errorMessage;
            string tmpErrorMessage = "";

            // Any validation failure is shown here with the configuration's own message appended;
            // the caller only sees false.
            bool tmpOK = mSMSAlarmCallerCfg.Validate(false, out tmpErrorMessage);
            if (!tmpOK)
            {
                errorMessage = frmMainResx.strCheckBeforeWriteToSIMFailed + "\n" + tmpErrorMessage;

                MessageBox.Show(errorMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }


            return true;
       }

        public bool WriteADNToSIM(out string tmpErrorMessage)
        {
            tmpErrorMessage = "";

            NotifyTarget tmpnt;
            string tmpS;
            List<IDAndDialingNumber> tmpIDANDialingNumberList = new List<IDAndDialingNumber>();
            IDAndDialingNumber tmpIDANDialingNumber;

            // Builds one ADN entry per target, in list order, pairing the stored ID with the phone
            // number.
            for (int i = 0; i < mSMSAlarmCallerCfg.mNotifyTargets.Count; i++)
            {
               
                tmpnt = mSMSAlarmCallerCfg.mNotifyTargets[i];

                tmpS = tmpnt.mPhoneID;

                // Voice targets with a repeat count of zero or more get "V" and the count in front
                // of the ID; for example, ID "Office" with count 2 becomes "V2Office". Other
                // targets send their ID as stored.
                if (tmpnt.mbByVoice && tmpnt.mVoiceRepeatCount>=0)
                {
                    tmpS = "V"+tmpnt.mVoiceRepeatCount.ToString()+ tmpS;
                }

                tmpIDANDialingNumber = new IDAndDialingNumber(tmpS, tmpnt.PhoneNumber);
                tmpIDANDialingNumberList.Add(tmpIDANDialingNumber);

            }

            string tmpMessage;
            // The whole list goes to the card in one call, and on failure the card layer's message
            // is appended to the resource text.
            bool tmpOK = SIMUtil.WriteADNFile(mSIMCard.ICard, tmpIDANDialingNumberList, out tmpMessage);
            if (!tmpOK)
            {
                tmpErrorMessage = frmMainResx.strWriteADNToSIMFailedWriteADNFileToSIMCardFailed + "\n" + tmpMessage;
                return false;
            }


            return true;
        }


        public bool WriteSMSToSIM(out string tmpErrorMessage)
        {
            tmpErrorMessage = "";

            AlarmZone tmpAlarmZone;
            string tmpS;
            List<string> tmpStringList = new List<string>();


            // Each zone gives up to two records: "A", the zone number and the alarm text, and "R",
            // the zone number and the reset text. Zone 3 with alarm text "Smoke" gives "A3Smoke".
            // A record is skipped when its text is null or empty, so a zone with no texts adds
            // nothing.
            for (int i = 0; i < mSMSAlarmCallerCfg.mAlarmZones.Length; i++)
            {
              
                tmpAlarmZone = mSMSAlarmCallerCfg.mAlarmZones[i];
                {
                    tmpS = "A" + tmpAlarmZone.Zone.ToString();
                }
                if (tmpAlarmZone.AlarmSMSText != null && tmpAlarmZone.AlarmSMSText.Length > 0)
                {
                    tmpS += tmpAlarmZone.AlarmSMSText;
                    tmpStringList.Add(tmpS);

                }

                tmpS = "R" + tmpAlarmZone.Zone.ToString();  
                if (tmpAlarmZone.ResetSMSText != null && tmpAlarmZone.ResetSMSText.Length > 0)
                {
                    tmpS += tmpAlarmZone.ResetSMSText;
                    tmpStringList.Add(tmpS);

                }

            }

            string tmpMessage;

            bool tmpOK;
            // All records go to the card in one call, in zone order, with each zone's alarm record
            // before its reset record.
            tmpOK = SIMUtil.WriteSMSFile(mSIMCard.ICard, tmpStringList, out tmpMessage);
            if (!tmpOK)
            {
                tmpErrorMessage = frmMainResx.strWriteSMSToSIMFailedWriteSMSFileToSIMCardFailed + "\n" + tmpMessage;
                return false;
            }


            return true;
        }

        #endregion

        #region btnSaveToFile_Click

        public void SaveToFile(string tmpFilePath)
        {
            const string tmpQuotedChar = "\"";

            string tmpFP;
            string tmpContent;
            string tmpMs;


            tmpFP = tmpFilePath;
            tmpContent = "";

 
            // A null or empty path opens a save dialog, and cancelling it returns without writing
            // anything.
            if (tmpFP == null || tmpFilePath.Length <= 0)
            {
                    SaveFileDialog tmpFileDialog = new SaveFileDialog();
                    tmpFileDialog.Filter = "AlarmCaller data|*.almc";
                    tmpFileDialog.Title = frmMainResx.strSaveToFileSelectAnAlarmCallerDataFile;
                    tmpFileDialog.InitialDirectory = "..\\Data";
                    if (tmpFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        tmpFP = tmpFileDialog.FileName;
                    }


                    if (tmpFP == null || tmpFP.Length <= 0)
                        return;
            }

            // Zones are written first, one line each, named by position (i + 1) rather than by
            // their Zone property; the first zone gives "Zone1","alarm text","reset text". Texts
            // go between quotes unchanged, and LoadFromFile later splits each line only at commas
            // outside quotes.
            for (int i = 0; i < mSMSAlarmCallerCfg.mAlarmZones.Length; i++)
            {
                AlarmZone tmpAlarmZone = mSMSAlarmCallerCfg.mAlarmZones[i];
                tmpContent += tmpQuotedChar + "Zone" + (i + 1).ToString() + tmpQuotedChar;
                tmpContent += "," + tmpQuotedChar + tmpAlarmZone.AlarmSMSText + tmpQuotedChar + "";
                tmpContent += "," + tmpQuotedChar + tmpAlarmZone.ResetSMSText + tmpQuotedChar + "";
                tmpContent += "" + "\n";
            }


            for (int i = 0; i < mSMSAlarmCallerCfg.mNotifyTargets.Count; i++)
            {
                NotifyTarget tmpnt = mSMSAlarmCallerCfg.mNotifyTargets[i];
                tmpContent += "";

                // A voice target with a non-empty ID is written as "V", the repeat count and the
                // ID, as in "V2Office","12345"; any other target keeps its plain ID.
                if (tmpnt.PhoneID != null && tmpnt.PhoneID.Length > 0 && tmpnt.mbByVoice)
                {
                    tmpContent += tmpQuotedChar + "V" + tmpnt.mVoiceRepeatCount.ToString() + tmpnt.PhoneID+ tmpQuotedChar;
                }
                else
                tmpContent += tmpQuotedChar +tmpnt.PhoneID + tmpQuotedChar ;

                tmpContent += "," + tmpQuotedChar + tmpnt.PhoneNumber + tmpQuotedChar + "";
                tmpContent += "" + "\n";
            }

            // The whole text is built in memory and written in a single call at the end.
            StrTxtAryUtil.str2txt(tmpContent, tmpFP);

            tmpMs = string.Format(frmMainResx.strSaveToFileOK, tmpFP);

            MessageBox.Show(tmpMs, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);

        }


        #endregion

        #region btnLoadFromFile_Click

        public void LoadFromFile(string tmpFilePath)
        {
            const string tmpQuotedChar = "\"";

            StringBuilder tmpsbErrorLine = new StringBuilder("");

            string tmpFP;
            string tmpContent;
            string[] tmpStrAry;
            string tmpS, tmpErrorMessage, tmpMs;

            tmpFP = tmpFilePath;
            tmpContent = "";

 
            // As in SaveToFile, an empty path opens a dialog, and cancelling it returns with
            // nothing changed.
            if (tmpFP == null || tmpFilePath.Length <= 0)
            {

                    OpenFileDialog tmpFileDialog = new OpenFileDialog();
                    tmpFileDialog.Filter = "AlarmCaller data|*.almc";
                    tmpFileDialog.Title = frmMainResx.strLoadFromFileSelectAnAlarmCallerDataFile;
                    tmpFileDialog.InitialDirectory = "..\\Data";
                    if (tmpFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        tmpFP = tmpFileDialog.FileName;
                    }


                if (tmpFP == null || tmpFP.Length <= 0)
                        return;
            }

            // file not found
            if ((!File.Exists(tmpFP)))
            {
                // A missing file changes nothing, because the targets and zone texts are only
                // cleared in the branch below.
                tmpMs = string.Format(frmMainResx.strLoadFromFileFailedFileIsNotFound, tmpFP);
                MessageBox.Show(tmpMs, Application.ProductName + ": Load From File", MessageBoxButtons.OK, MessageBoxIcon.Error);
                
            }
            else
            {


                // Emptied while bound, then unbound while the targets are refilled, as in
                // ReadFromSIM.
                mSMSAlarmCallerCfg.ClearNotifyTargets();
                bsNotifyTarget.DataSource = null;

                // Every zone's texts are blanked, so zones absent from the file end up empty
                // instead of keeping their old texts.
                for (int i = 0; i < mSMSAlarmCallerCfg.mAlarmZones.Length; i++)
                {
                    mSMSAlarmCallerCfg.mAlarmZones[i].AlarmSMSText = "";
                    mSMSAlarmCallerCfg.mAlarmZones[i].ResetSMSText = "";
                }


                tmpContent = StrTxtAryUtil.txt2str(tmpFP);
                // Each element is trimmed and handled as one record, and blank elements are
                // skipped.
                tmpStrAry = StrTxtAryUtil.str2ary(tmpContent);
                for (int i = 0; i < tmpStrAry.Length; i++)
                {

                    tmpS = tmpStrAry[i];
                    tmpS = tmpS.Trim();
                    if (tmpS == null || tmpS.Length <= 0)
                        continue;
                    // Fields are split at the commas outside quotes before the quotes are removed.
                    string[] tmpItemAry = System.Text.RegularExpressions.Regex.Split(tmpS, ",(?=(?:[^\"]*\"[^\"]*\")*[^\"]*$)");



                    // The first field, with its quotes removed, decides the record kind: a name
                    // starting with ZONE in any letter case makes a zone line, and anything else
                    // makes a target line.
                    string tmp = StringUtil.GetQuotedString(tmpItemAry[0], tmpQuotedChar, tmpQuotedChar);
                    if (tmp != null && tmp.Length > 0 && tmp.ToUpper().StartsWith("ZONE"))
                    {
                        string tmpZone = "";
                        // The zone number follows the four letters, so "Zone2" gives "2" and fills
                        // mAlarmZones[1]. "Zone" alone, a non-number, 0, or a value above
                        // Environ.envMaxAlarmZone is recorded as an error line.
                        if (tmp.Length > 4)
                        {
                            tmpZone = tmp.Substring(4);
                        }
                        if (tmpZone.Length <= 0)
                        {
                            tmpsbErrorLine.Append(tmpS + "\n");
                            continue;
                        }

                        int tmpID;
                        if (!int.TryParse(tmpZone, out tmpID) || tmpID < 1 || tmpID > Environ.envMaxAlarmZone)
                        {
                            tmpsbErrorLine.Append(tmpS + "\n");
                            continue;
                        }

                        AlarmZone tmpAlarmZone = mSMSAlarmCallerCfg.mAlarmZones[tmpID-1];

                        // Missing fields leave the blanked text, so a line with only
                        // "Zone2","Smoke" sets just the alarm text.
                        if (tmpItemAry.Length >= 2)
                            tmpAlarmZone.AlarmSMSText = StringUtil.GetQuotedString(tmpItemAry[1], tmpQuotedChar, tmpQuotedChar);
                        if (tmpItemAry.Length >= 3)
                            tmpAlarmZone.ResetSMSText = StringUtil.GetQuotedString(tmpItemAry[2], tmpQuotedChar, tmpQuotedChar);


                    }
                    else
                    {
                        // A target line needs both an ID field and a number field; any fields
                        // after the second are ignored.
                        if (tmpItemAry.Length < 2)
                        {
                            tmpsbErrorLine.Append(tmpS + "\n");
                            continue;

                        }

                        NotifyTarget tmpnt;
                        // The ID field is passed on without further handling here, so a "V" prefix
                        // written by SaveToFile reaches NotifyTarget's constructor unchanged.
                        tmpnt = new NotifyTarget(StringUtil.GetQuotedString(tmpItemAry[0], tmpQuotedChar, tmpQuotedChar),
                            StringUtil.GetQuotedString(tmpItemAry[1], tmpQuotedChar, tmpQuotedChar));


                        string tmpValidateMessage = "";
                        // A target that fails its own Validate(true, ...) check is listed with the
                        // other bad lines and not added.
                        if (!tmpnt.Validate(true, out tmpValidateMessage))
                        {
                            tmpsbErrorLine.Append(tmpS + "\n");
                            continue;
                        }

                   
                        mSMSAlarmCallerCfg.mNotifyTargets.Add(tmpnt);
                    }



                }



                // Rebinding after the loop shows all added targets at once; dgvAlarmZone is bound
                // to the zone array itself, so a Refresh is enough there.
                bsNotifyTarget.DataSource = mSMSAlarmCallerCfg.mNotifyTargets;
                dgvAlarmZone.Refresh();
                // Puts the current cell on the first zone's alarm text, in column 1 just after the
                // read-only Zone column.
                dgvAlarmZone.CurrentCell = dgvAlarmZone[1, 0];

                // Bad lines are reported together in one box, and the success message still
                // follows because every valid line has been applied.
                if (tmpsbErrorLine.Length > 0)
                {
                    tmpErrorMessage = frmMainResx.strLoadFromFileInvalidDataInTheDataFile + "\n";
                    tmpErrorMessage += tmpsbErrorLine.ToString();

                    MessageBox.Show(tmpErrorMessage, Application.ProductName+": Load from File", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

                tmpMs = string.Format(frmMainResx.strLoadFromFileOK, tmpFP);

                MessageBox.Show(tmpMs, Application.ProductName + ": Load from File", MessageBoxButtons.OK, MessageBoxIcon.Information);

            }

        }


        #endregion


        #region Refresh window

        /// <summary>
        /// Read and Write are enabled only while the card is connected, and the connect button
        /// takes the "Connect" or "DisConnect" image from imageList32x32. The information link is
        /// enabled in both states, since its handler connects first.
        /// </summary>
        private void RefreshConnnectRelatedContorl()
        {
            if (mSIMCard.IsConnected)
            {
                btnReadFromSIM.Enabled = true;
                btnWriteToSIM.Enabled = true;
                btnConnect.ImageKey = "Connect";
                LinkLabelSIMCardInformation.Enabled = true;
            }
            else
            {
                btnReadFromSIM.Enabled = false;
                btnWriteToSIM.Enabled = false;

                btnConnect.ImageKey = "DisConnect";
                LinkLabelSIMCardInformation.Enabled = true;
            }
        }


        public void SetLastColumnWidthToMax(DataGridView tmpDataGridView)
        {
            if (tmpDataGridView.Columns.Count <= 0)
                return;

            // The last column gets the client width minus the row headers minus every other
            // column; 500 − 40 − 100 − 150 gives 210. If the remainder reaches zero or below
            // before the last column, all widths are left unchanged.
            int mywidth = tmpDataGridView.ClientSize.Width - tmpDataGridView.RowHeadersWidth;
            for (int i = 0; i < tmpDataGridView.Columns.Count - 1; i++)
            {

                mywidth -= tmpDataGridView.Columns[i].Width;
                if (mywidth <= 0)
                    return;
            }

            tmpDataGridView.Columns[tmpDataGridView.Columns.Count - 1].Width = mywidth;
        }

        #endregion

        #region click event

        private void btnConnect_Click(object sender, EventArgs e)
        {
            ConnectToSIM();
        }


        private void btnReadFromSIM_Click(object sender, EventArgs e)
        {
            ReadFromSIM();
        }


        private void btnWriteToSIM_Click(object sender, EventArgs e)
        {
            WriteToSIM();
        }


        private void btnSaveToFile_Click(object sender, EventArgs e)
        {
            // An empty path makes SaveToFile ask for a file.
            SaveToFile("");
        }


        private void btnLoadFromFile_Click(object sender, EventArgs e)
        {
            LoadFromFile("");

        }

        private void btnTest_Click(object sender, EventArgs e)
        {
            // Creates a new APDU shell form on each click and shows it modally.
            frmAPDUShell tmpfrmAPDUShell = new frmAPDUShell();
            tmpfrmAPDUShell.LoadFormObj();
            tmpfrmAPDUShell.ShowDialog();
        }

        #endregion


        #region Control size change event

        private void splitContainer1_Panel1_SizeChanged(object sender, EventArgs e)
        {
            // The caption bar and the grid follow the split panel's width; their heights are left
            // to the designer's layout.
            panelAlarmZoneCaption.Width = splitContainer1.Panel1.ClientSize.Width;
            dgvAlarmZone.Width = splitContainer1.Panel1.ClientSize.Width;
        }


        private void panelAlarmZoneCaption_SizeChanged(object sender, EventArgs e)
        {

            // Puts the button flush against the caption's right edge, without the 5-pixel margin
            // that LayoutFormObj uses.
            btnClearAllAlarmZone.Left = panelAlarmZoneCaption.Width - btnClearAllAlarmZone.Width;
      
        }


        private void splitContainer1_Panel2_SizeChanged(object sender, EventArgs e)
        {
            panelNotifyTargetCaption.Width = splitContainer1.Panel2.ClientSize.Width;
            dgvNotifyTarget.Width = splitContainer1.Panel2.ClientSize.Width;
        }


        private void dgvAlarmZone_SizeChanged(object sender, EventArgs e)
        {
            // Re-fits the last column whenever the grid's size changes.
            SetLastColumnWidthToMax(dgvAlarmZone);
        }

        private void panelNotifyTargetCaption_SizeChanged(object sender, EventArgs e)
        {
   
            btnClearAllNotifyTarget.Left = panelNotifyTargetCaption.Width - btnClearAllNotifyTarget.Width;
        }

        private void dgvNotifyTarget_SizeChanged(object sender, EventArgs e)
        {
            SetLastColumnWidthToMax(dgvNotifyTarget);
        }


        private void frmMain_Resize(object sender, EventArgs e)
        {
            // Every form resize re-stacks the three panels and re-places the Clear All buttons.
            LayoutFormObj();
        }

        #endregion

        #region BindingSource event


        private void bsNotifyTarget_AddingNew(object sender, AddingNewEventArgs e)
        {
            // The new target starts with an empty ID and number and is recorded so that
            // EndAddingNotifyTarget can remove it if it is still empty. e.NewObject hands this
            // object to the binding source.
            NotifyTarget nf = new NotifyTarget("","");
            mNewNotifyTargets.Add(nf);
            e.NewObject = nf;
        }

        #endregion


        private void btnClearAllAlarmZone_Click(object sender, EventArgs e)
        {
            string tmpMs = frmMainResx.strbtnClearAllAlarmZone;
            DialogResult tmpDR = MessageBox.Show(tmpMs, Application.ProductName,
                            MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
            if (tmpDR != DialogResult.OK)
            {
                return;
            }


            mSMSAlarmCallerCfg.ClearAlarmZones();

            dgvAlarmZone.Refresh();
            // After clearing, the current cell goes back to the first zone's alarm text.
            dgvAlarmZone.CurrentCell= dgvAlarmZone[1,0];
        }

        private void btnClearAllNotifyTarget_Click(object sender, EventArgs e)
        {
            // When there is nothing to clear, no question is asked.
            if (mSMSAlarmCallerCfg.mNotifyTargets.Count <= 0)
                return;

              string tmpMs = frmMainResx.strbtnClearAllNotifyTarget;
            DialogResult tmpDR = MessageBox.Show(tmpMs, Application.ProductName,
                            MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
            if (tmpDR != DialogResult.OK)
            {
                return;
            }


            mSMSAlarmCallerCfg.ClearNotifyTargets();

        }


        private void LinkLabelSIMCardInformation_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Connects or re-checks the card first, and the information form opens only if the
            // card is connected afterwards.
            ConnectToSIM();

            if (mSIMCard.IsConnected)
            {
                frmSIMCardInformation tmpfrmSIMCardInformation = new frmSIMCardInformation();
                tmpfrmSIMCardInformation.LoadFormObj(mSIMCard);
                tmpfrmSIMCardInformation.ShowDialog();
            }
        }


        private void dgvNotifyTarget_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            // A click on the row header (column −1) switches to keystroke-or-F2 editing and ends
            // any edit. The row can then be selected, for example for Delete in
            // dgvNotifyTarget_KeyDown, without an editor opening.
            if (e.ColumnIndex < 0)
            {
                dgvNotifyTarget.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
                dgvNotifyTarget.EndEdit();
                return;
            }

            // Mono's grid, adding a target to an empty list, puts the current cell in the first
            // column, away from the clicked one.
            if (dgvNotifyTarget.CurrentCellAddress.X != e.ColumnIndex)
                dgvNotifyTarget.CurrentCell = dgvNotifyTarget[e.ColumnIndex, dgvNotifyTarget.CurrentCellAddress.Y];

            // A cell click after a header click restores edit-on-enter and opens the editor at
            // once; BeginEdit(false) leaves the cell's text unselected.
            if (dgvNotifyTarget.EditMode != DataGridViewEditMode.EditOnEnter)
            {
                dgvNotifyTarget.EditMode = DataGridViewEditMode.EditOnEnter;
                dgvNotifyTarget.BeginEdit(false);
            }

        }

        private void dgvNotifyTarget_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
        {
            string tmpms = frmMainResx.strdgvNotifyTargetUserDeletingRow;
            string tmpS;
            // Cells 1 and 2 are the ID and number columns, after the voice-code combo in column 0.
            // With both filled, the resource text is used as it is; with only one filled, its
            // commas are removed; with neither, its brackets are removed as well, before both
            // values are formatted in.
            if (e.Row.Cells[1].Value != null && e.Row.Cells[1].Value.ToString().Length >0
                && e.Row.Cells[2].Value != null && e.Row.Cells[2].Value.ToString().Length > 0)
            {
                tmpS = string.Format(tmpms, e.Row.Cells[1].Value, e.Row.Cells[2].Value);
            }
            else if (!(e.Row.Cells[1].Value == null || e.Row.Cells[1].Value.ToString().Length <= 0) || e.Row.Cells[2].Value != null && e.Row.Cells[2].Value.ToString().Length > 0)
            {
                tmpms = tmpms.Replace(",", "");
                tmpS = string.Format(tmpms, e.Row.Cells[1].Value, e.Row.Cells[2].Value);
            }
            else
            {
                string tmps = tmpms.Replace("[", "");
                tmps = tmps.Replace(",", "");
                tmps = tmps.Replace("]", "");

                tmpS = string.Format(tmps, e.Row.Cells[1].Value, e.Row.Cells[2].Value);
            }

            DialogResult tmpDR =MessageBox.Show(tmpS, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question);
            // Only Cancel stops the deletion.
            if (tmpDR == DialogResult.Cancel)
                e.Cancel = true;
        }

        /// <summary>
        /// Delete on one selected target's row asks through dgvNotifyTarget_UserDeletingRow and,
        /// unless cancelled, removes the target. The grid's own deletion is off, since Mono's grid
        /// deletes without raising UserDeletingRow.
        /// </summary>
        private void dgvNotifyTarget_KeyDown(object sender, KeyEventArgs e)
        {
            // Handles only the Delete key on exactly one selected row that is not the new-row
            // line; every other key is left to the grid.
            if (e.KeyCode != Keys.Delete || dgvNotifyTarget.SelectedRows.Count != 1 || dgvNotifyTarget.SelectedRows[0].IsNewRow)
                return;

            e.Handled = true;
            // The confirmation handler is called directly with a fresh args object, and that
            // object's Cancel flag decides whether the row is removed.
            DataGridViewRowCancelEventArgs tmpArgs = new DataGridViewRowCancelEventArgs(dgvNotifyTarget.SelectedRows[0]);
            dgvNotifyTarget_UserDeletingRow(dgvNotifyTarget, tmpArgs);
            if (!tmpArgs.Cancel)
            {
                // With a current cell left, Mono's grid moves onto the new-row line.
                dgvNotifyTarget.CurrentCell = null;
                // The grid row's index is used as the position in bsNotifyTarget.
                bsNotifyTarget.RemoveAt(tmpArgs.Row.Index);
            }

            // Mono leaves no control focused when the question closes.
            dgvNotifyTarget.Focus();
        }


        /// <summary>
        /// Mono's grid adds the target for its new-row line as soon as the line is entered and
        /// then takes that bound row for the new-row line: ending an edit there adds and removes
        /// rows until it throws. The edited new-row line is then already in bsNotifyTarget, which
        /// never happens with .NET Framework's grid. The new-row line stays off until
        /// EndAddingNotifyTarget runs, after Mono's grid has finished ending the edit.
        /// </summary>
        private void dgvNotifyTarget_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            // The new-row line is switched off when the row just edited is at NewRowIndex but
            // bsNotifyTarget already holds an item at that index, for example NewRowIndex 2 with
            // Count 3.
            if (e.RowIndex == dgvNotifyTarget.NewRowIndex && e.RowIndex < bsNotifyTarget.Count)
                dgvNotifyTarget.AllowUserToAddRows = false;
            // BeginInvoke queues the call on the UI thread, so it runs after the grid has finished
            // ending the edit rather than during it.
            if (!dgvNotifyTarget.AllowUserToAddRows)
                BeginInvoke(new MethodInvoker(EndAddingNotifyTarget));
        }

        /// <summary>
        /// A button clicked while a target is being added acts on the list as shown.
        /// </summary>
        private void dgvNotifyTarget_Leave(object sender, EventArgs e)
        {
            // When the new-row line is still on, EndAddingNotifyTarget returns at once, so leaving
            // the grid in the ordinary case changes nothing.
            EndAddingNotifyTarget();
        }

        /// <summary>
        /// Once the added target's row is left or its edit is ended: keeps the target, drops the
        /// new targets that stayed empty (nothing typed, or Mono's second AddNew when the position
        /// was on the last target) and gives the new-row line back. Mono's grid stops taking the
        /// last target for its new-row line only when it rebinds with the current cell on that
        /// target; the current cell then goes back to the target it was on.
        /// </summary>
        private void EndAddingNotifyTarget()
        {
            Point tmpCell = dgvNotifyTarget.CurrentCellAddress;
            // Does nothing while the new-row line is still on, or while the last target's cell is
            // still being edited.
            if (dgvNotifyTarget.AllowUserToAddRows || dgvNotifyTarget.IsCurrentCellInEditMode && tmpCell.Y == bsNotifyTarget.Count - 1)
                return;

            // The current item and the edit mode are saved, and editing switches to
            // keystroke-or-F2 so that moving the current cell below does not open an editor.
            object tmpCurrent = bsNotifyTarget.Current;
            DataGridViewEditMode tmpEditMode = dgvNotifyTarget.EditMode;
            dgvNotifyTarget.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
            // Commits the pending edit before the new targets are checked for being empty.
            bsNotifyTarget.EndEdit();
            foreach (NotifyTarget tmpnt in mNewNotifyTargets)
            {
                // A new target is dropped only when both its ID and its number are null or empty;
                // a single typed field keeps it.
                if (string.IsNullOrEmpty(tmpnt.PhoneID) && string.IsNullOrEmpty(tmpnt.PhoneNumber))
                    bsNotifyTarget.Remove(tmpnt);
            }
            mNewNotifyTargets.Clear();

            // Moves to the last target, in the column that was current, before the rebind.
            if (bsNotifyTarget.Count > 0)
                dgvNotifyTarget.CurrentCell = dgvNotifyTarget[tmpCell.X, bsNotifyTarget.Count - 1];
            dgvNotifyTarget.AllowUserToAddRows = true;
            // A fresh BindingContext makes the grid rebind to bsNotifyTarget.
            dgvNotifyTarget.BindingContext = new BindingContext();
            dgvNotifyTarget.EditMode = tmpEditMode;
            // Returns to the row of the item that was current. If that item was removed as empty,
            // IndexOf gives −1 and the cell stays on the last target.
            int tmpRow = bsNotifyTarget.IndexOf(tmpCurrent);
            if (tmpRow >= 0)
                dgvNotifyTarget.CurrentCell = dgvNotifyTarget[tmpCell.X, tmpRow];
        }

    }
}

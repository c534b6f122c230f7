/*
 * Holds the editable alarm setup, a fixed array of alarm zones and a bindable list of notify
 * targets, and moves it to and from a card. LoadSMS and LoadADN fill the two parts from lists read
 * elsewhere. Validate checks every target and then every zone. SaveNotifyTargets and SaveSMS write
 * them back through ICard. Each message is stored as text made of a letter, a zone digit and the
 * message body; SaveSMS builds that text and LoadSMS splits it.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;

namespace AlarmCallerEditor {
    public class AlarmCallerEditorCfg {

        //报警区域
        public AlarmZone[] mAlarmZones;

        //报警通知手机号
        public BindingList<NotifyTarget> mNotifyTargets = new BindingList<NotifyTarget>();

        //构造
        public AlarmCallerEditorCfg() {
            // Zones are numbered from 1, so mAlarmZones[0] is zone 1 and the last entry is zone
            // Environ.envMaxAlarmZone; the array is never replaced, and later calls change only
            // its texts.
            mAlarmZones = new AlarmZone[Environ.envMaxAlarmZone];
            for(int i = 0; i < Environ.envMaxAlarmZone; i++) {
                mAlarmZones[i] = new AlarmZone();
                mAlarmZones[i].Zone = (i + 1);
            }
        }

        //清除
        public void Clear() {
            // Clear empties the texts to "" while LoadSMS resets them to null; Validate and
            // SaveSMS treat both the same way.
            ClearAlarmZones();
            ClearNotifyTargets();
        }

        //清除
        public void ClearAlarmZones() {
            for(int i = 0; i < mAlarmZones.Length; i++) {
                mAlarmZones[i].AlarmSMSText = "";
                mAlarmZones[i].ResetSMSText = "";
            }
        }

        //清除
        public void ClearNotifyTargets() {
            mNotifyTargets.Clear();
        }

        //加载报警区域
        public bool LoadSMS(List<SMS> tmpSMSes) {
            int tmpZone;
            string tmpSMSText;
            bool tmpbAlarmSMSText;
            bool tmpbResetSMSText;
            //清空预设置报警区域
            for(int i = 0; i < Environ.envMaxAlarmZone; i++) {
                // Every zone starts at null, so a zone with no message in the list ends up empty
                // instead of keeping an earlier text.
                mAlarmZones[i].AlarmSMSText = null;
                mAlarmZones[i].ResetSMSText = null;
            }
            //处理短信列表
            for(int i = 0; i < tmpSMSes.Count; i++) {
                if((tmpSMSes[i] == null) || (tmpSMSes[i].Text == null)) continue;
                tmpbAlarmSMSText = false;
                tmpbResetSMSText = false;
                // Surrounding spaces are trimmed and the letter test ignores case, so " a3Door
                // open " is read like "A3Door open".
                tmpSMSText = tmpSMSes[i].Text.Trim();
                if(tmpSMSText.ToUpper().StartsWith("A")) tmpbAlarmSMSText = true;
                if(tmpSMSText.ToUpper().StartsWith("R")) tmpbResetSMSText = true;
                // Only the one character after the letter is taken as the zone: "A3Door open"
                // stores "Door open" as zone 3's alarm text, while "A0x", a zone above the
                // maximum, or a bare "A3" with no body changes nothing. A later message of the
                // same kind for the same zone overwrites an earlier one.
                if((tmpbAlarmSMSText || tmpbResetSMSText) && (tmpSMSText.Length > 1) && (tmpSMSText[1] >= '0') && (tmpSMSText[1] <= '9')) {
                    tmpZone = Convert.ToInt32(tmpSMSText.Substring(1, 1));
                    if((tmpZone >= 1) && (tmpZone <= Environ.envMaxAlarmZone) && (tmpSMSText.Length > 2)) {
                        if(tmpbAlarmSMSText) mAlarmZones[tmpZone - 1].AlarmSMSText = tmpSMSText.Substring(2);
                        if(tmpbResetSMSText) mAlarmZones[tmpZone - 1].ResetSMSText = tmpSMSText.Substring(2);
                    }
                }
            }
            // Returns true in every case; malformed entries are skipped, not reported.
            return true;
        }

        //加载报警通知手机号
        public bool LoadADN(List<ADN> tmpADNs) {
            // Replaces the whole list; only ADN records flagged IsUsed become targets, kept in
            // their original order.
            mNotifyTargets.Clear();
            NotifyTarget tmpNotifyTarget;
            ADN tmpADN;
            for(int i = 0; i < tmpADNs.Count; i++) {
                tmpADN = tmpADNs[i];
                if(tmpADN.IsUsed) {
                    tmpNotifyTarget = new NotifyTarget(tmpADN);
                    mNotifyTargets.Add(tmpNotifyTarget);
                }
            }
            return true;
        }

        //保存固定通知手机号
        public bool SaveNotifyTargets(ICard tmpICard, out string tmpErrorMessage) {
            tmpErrorMessage = null;
            if(tmpICard == null) { tmpErrorMessage = AlarmCallerEditorCfgResx.strSaveNotifyTargetsFailedICardIsNull; return false; }
            // An empty list succeeds without selecting the file or writing, so the records already
            // on the card stay as they are.
            if((mNotifyTargets == null) || (mNotifyTargets.Count <= 0)) return true;
            byte tmpADNRecordLength = 0;
            int tmpADNFileSize = 0;
            int tmpADNMaxRecords = 0;
            string tmpUserInfo = null;
            // Selecting the ADN file gives the record length each record must be built to and the
            // number of records the phonebook holds.
            bool tmpResult = SIMUtil.SelectADNFile(tmpICard, out tmpADNRecordLength, out tmpADNFileSize, out tmpADNMaxRecords, out tmpUserInfo);
            if(!tmpResult) { tmpErrorMessage = AlarmCallerEditorCfgResx.strSaveNotifyTargetsFailedSelectADNFileFailed + "\n" + tmpUserInfo; return false; }
            // The capacity check runs before any write, so a list that is too long fails with
            // nothing written.
            if(mNotifyTargets.Count > tmpADNMaxRecords) {
                tmpErrorMessage = string.Format(AlarmCallerEditorCfgResx.strSaveNotifyTargetsFailedTheNumberOfContactsExceedsPhonebookCapacityInTheSIMCard, mNotifyTargets.Count.ToString(), tmpADNMaxRecords.ToString());
                return false;
            }
            //写入固定通知号码记录
            NotifyTarget tmpNotifyTarget;
            ADN tmpADN;
            for(byte i = 0; i < mNotifyTargets.Count; i++) {
                tmpNotifyTarget = mNotifyTargets[i];
                tmpADN = new ADN();
                // A voice target's name gets the "V" plus repeat count prefix, as on the SIM.
                string tmpPhoneID = (tmpNotifyTarget.mbByVoice ? "V" + tmpNotifyTarget.mVoiceRepeatCount : "") + tmpNotifyTarget.mPhoneID;
                tmpResult = tmpADN.Make(tmpPhoneID, tmpNotifyTarget.PhoneNumber, tmpADNRecordLength, out tmpUserInfo);
                if(!tmpResult) { tmpErrorMessage = AlarmCallerEditorCfgResx.strSaveNotifyTargetsFailedInvalidContactsData + "\n" + tmpUserInfo; return false; }
                APDUResponse tmpWriteRecordResponse = null;
                tmpUserInfo = null;
                // Target i goes to record i + 1 because records are numbered from 1; a failure
                // returns at once, and the records before it stay written.
                tmpResult = APDUUtil.WriteRecord(tmpICard, (byte)(i + 1), tmpADNRecordLength, tmpADN.RawData, out tmpWriteRecordResponse, out tmpUserInfo);
                if(!tmpResult) { tmpErrorMessage = AlarmCallerEditorCfgResx.strSaveNotifyTargetsFailedWriteRecordCommandFailed + "\n" + tmpUserInfo; return false; }
            }
            return true;
        }

        //保存报警区域
        public bool SaveSMS(ICard tmpICard) {
            // "A" or "R", the zone and the text, alarm before reset, as LoadSMS reads them back;
            // empty texts are left out.
            List<string> tmpSMSTexts = new List<string>();
            foreach(AlarmZone tmpAlarmZone in mAlarmZones) {
                if(!string.IsNullOrEmpty(tmpAlarmZone.AlarmSMSText)) tmpSMSTexts.Add("A" + tmpAlarmZone.Zone + tmpAlarmZone.AlarmSMSText);
                if(!string.IsNullOrEmpty(tmpAlarmZone.ResetSMSText)) tmpSMSTexts.Add("R" + tmpAlarmZone.Zone + tmpAlarmZone.ResetSMSText);
            }
            string tmpErrorMessage;
            // The error text from WriteSMSFile is dropped, so callers see only the boolean.
            return SIMUtil.WriteSMSFile(tmpICard, tmpSMSTexts, out tmpErrorMessage);
        }

        //校验参数
        public bool Validate(bool tmpbAllowNullPhoneNumber, out string tmpErrorMessage) {
            //mNotifyTargets
            tmpErrorMessage = "";//保存校验结果信息
            string tmpUserInfo = "";
            bool tmpIsSuccessed;
            // The first failure ends the check, so tmpErrorMessage holds the message of that one
            // item only.
            for(int i = 0; i < mNotifyTargets.Count; i++) {
                tmpUserInfo = "";
                tmpIsSuccessed = mNotifyTargets[i].Validate(tmpbAllowNullPhoneNumber, out tmpUserInfo);
                if(tmpIsSuccessed == false) {
                    tmpErrorMessage = tmpUserInfo;
                    return false;
                }
            }
            //mAlarmZones
            for(int i = 0; i < mAlarmZones.Length; i++) {
                tmpUserInfo = "";
                tmpIsSuccessed = mAlarmZones[i].Validate(out tmpUserInfo);
                if(tmpIsSuccessed == false) {
                    tmpErrorMessage = tmpUserInfo;
                    return false;
                }
            }
            return true;
        }

        private void mNotifyTargets_AddingNew(object sender, AddingNewEventArgs e) {
            e.NewObject = new NotifyTarget();
        }

    }
}

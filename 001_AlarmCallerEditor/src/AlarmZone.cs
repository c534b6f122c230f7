/*
 * Stores one zone's number with its alarm and reset texts and checks their lengths before they are
 * saved.
 */
namespace AlarmCallerEditor {
    //报警短信
    public class AlarmZone {

        private int mZone;//报警区域
        private string mAlarmSMSText; //报警信息
        private string mResetSMSText; //恢复信息

        //报警区域
        public int Zone {
            get { return mZone; }
            set { mZone = value; }
        }

        //报警信息
        public string AlarmSMSText {
            get { return mAlarmSMSText; }
            set { mAlarmSMSText = value; }
        }

        //恢复信息
        public string ResetSMSText {
            get { return mResetSMSText; }
            set { mResetSMSText = value; }
        }

        //校验DATA数据
        public bool Validate(out string tmpErrorMessage) {
            // Null or empty texts pass. A text that SIMUtil.IsAsciiText accepts must be 6 to 160
            // characters long, and any other text may have at most 70. The alarm text is checked
            // before the reset text, and the first failure returns with a message that names the
            // zone.
            tmpErrorMessage = "";
            if((AlarmSMSText != null) && (AlarmSMSText.Length > 0)) { //AlarmSMSText
                if(SIMUtil.IsAsciiText(AlarmSMSText)) {
                    if(AlarmSMSText.Length > 160) {
                        tmpErrorMessage = string.Format(AlarmZoneResx.strAlarmZoneValidateMessageAlarmMessageIsTooLong, mZone.ToString());
                        return false;
                    }
                    // For example "Fire" is ASCII and only 4 characters long, so it fails here
                    // even though it is far below 160.
                    if(AlarmSMSText.Length < 6) {    //WARNING:使用ASCII码短信内容少于6个字符，发送失败，需要从新编辑
                        tmpErrorMessage = string.Format(AlarmZoneResx.strAlarmZoneValidateMessageAlarmMessageIsTooShort, mZone.ToString());
                        return false;
                    }
                } else { //包含非ASCII编码字符，Unicode编码
                    // Non-ASCII text has no lower limit, so a single character passes while a
                    // 71-character text fails.
                    if(AlarmSMSText.Length > 70) { //短信内容最大为70个汉字
                        tmpErrorMessage = string.Format(AlarmZoneResx.strAlarmZoneValidateMessageAlarmMessageIsTooLongInUnicode, mZone);
                        return false;
                    }
                }
            }
            if((ResetSMSText != null) && (ResetSMSText.Length > 0)) { //ResetSMSText
                if(SIMUtil.IsAsciiText(ResetSMSText)) {
                    if(ResetSMSText.Length > 160) {
                        tmpErrorMessage = string.Format(AlarmZoneResx.strAlarmZoneValidateMessageResetMessageIsTooLong, mZone.ToString());
                        return false;
                    }
                    if(ResetSMSText.Length < 6) { //WARNING:使用ASCII码恢复内容少于6个字符，发送失败，需要从新编辑
                        tmpErrorMessage = string.Format(AlarmZoneResx.strAlarmZoneValidateMessageResetMessageIsTooShort, mZone.ToString());
                        return false;
                    }
                } else { //包含非ASCII编码字符，Unicode编码
                    if(ResetSMSText.Length > 70) { //短信内容最大为70个汉字
                        tmpErrorMessage = string.Format(AlarmZoneResx.strAlarmZoneValidateMessageResetMessageIsTooLongInUnicode, mZone);
                        return false;
                    }
                }
            }
            return true;
        }

    }
}

/*
 * Splits one raw notify entry read from the card, through Parse, into either a voice flag with a
 * repeat count or a plain phone text.
 */
using System;

namespace AlarmCallerEditor {
    class AlarmCallerPhone {

        public bool mIsVoice; //IsVocie，默认为false
        public int mVoiceTimes; //int VoiceTimes，次数，默认为0
        public string mPhoneText; //手机号码

        //IsVoice
        public bool IsVoice {
            get { return mIsVoice; }
            set { mIsVoice = value; }
        }

        //int VoiceTimes
        public int VoiceTimes {
            get { return mVoiceTimes; }
            set { mVoiceTimes = value; }
        }

        //手机号码
        public string PhoneText {
            get { return mPhoneText; }
            set { mPhoneText = value; }
        }

        //解析从SIM中读取出来的通知电话数据
        public void Parse(string tmpPhoneData) {
            // All three values are reset first, so text starting with "V" leaves PhoneText empty
            // and any other text sets only PhoneText; the input must not be null, as Trim is
            // called on it.
            IsVoice = false;
            VoiceTimes = 0;
            PhoneText = "";
            string text = tmpPhoneData.Trim();
            if(string.IsNullOrEmpty(text)) return;
            if(text.ToUpper().StartsWith("V")) {
                IsVoice = true;
                int timesInt = 0;
                // Only one digit after the V is read: "V3" gives 3, "V12" gives 1, and "V" or "Vx"
                // gives 0.
                if(text.Length >= 2 && Char.IsDigit(text[1])) { timesInt = (int)Char.GetNumericValue(text[1]); }
                VoiceTimes = timesInt;
            } else {
                PhoneText = text;
            }
        }

    }
}

/*
 * Represents one alarm call target: a display ID, whether the call is by voice with a repeat
 * count, and a phone number. The voice settings travel inside the ID text as a leading "V" prefix.
 * ParsePhoneID strips that prefix whenever the target is built from an ADN record or from strings.
 * ByVoiceCode converts the same settings to and from entries of a resource text list. Validate
 * checks the ID length, whether a number is present, and the number's characters and length.
 */
using System;
using System.Text;
using System.Windows.Forms;
using HiCommonLib;

namespace AlarmCallerEditor {
    public class NotifyTarget {
        public string mPhoneID;
        public bool mbByVoice;
        public int mVoiceRepeatCount;
        public string mPhoneNumber;

        public static string mByVoiceCodeText = NotifyTargetResx.strByVoiceCodeText;
        /// <summary>
        /// The resource text is split on newlines. Entry 0 means no voice, and entry n+1 means
        /// voice with repeat count n.
        /// </summary>
        public static string[] mByVoiceCodeTexts = mByVoiceCodeText.Split('\n');

        public string PhoneID {
            get {
                return mPhoneID;
            }
            set {
                mPhoneID = value;
            }
        }

        public string ByVoiceCode {
            get {
                // Example: by voice with a repeat count of 2 returns entry 3.
                return mbByVoice ? mByVoiceCodeTexts[mVoiceRepeatCount + 1] : mByVoiceCodeTexts[0];
            }
            // The last matching entry wins. Entries 1 to 10 set voice with count index-1. Anything
            // else, including text that matches no entry, turns voice off with count 0.
            set {
                int index = 0;
                for(int i = 0; i < mByVoiceCodeTexts.Length; i++) {
                    if(mByVoiceCodeTexts[i] == value) {
                        index = i;
                    }
                }

                if(index >= 1 && index <= 10) {
                    mbByVoice = true;
                    mVoiceRepeatCount = index - 1;
                } else {
                    mbByVoice = false;
                    mVoiceRepeatCount = 0;
                }
            }
        }

        public string PhoneNumber {
            get {
                return mPhoneNumber;
            }
            set {
                mPhoneNumber = value;
            }
        }

        public NotifyTarget() {

        }

        public NotifyTarget(string tmpPhoneID, string tmpPhoneNumber) {
            ParsePhoneID(tmpPhoneID);
            mPhoneNumber = tmpPhoneNumber;
        }

        public NotifyTarget(ADN tmpADN) {
            ParsePhoneID(tmpADN.ID);
            mPhoneNumber = tmpADN.DialingNumber;
        }

        /// <summary>
        /// Always returns true. "V3Home" gives voice, count 3, ID "Home", and "vHome" gives voice,
        /// count 0, ID "Home". A lone "V" is kept as the ID with voice off. Only one digit is read,
        /// so "V12" gives count 1 and ID "2".
        /// </summary>
        public bool ParsePhoneID(string tmpADNPhoneID) {
            string lADNPhoneID = tmpADNPhoneID.Trim();
            // Defaults are reset first, so text without the prefix leaves the trimmed text as the
            // ID with voice off.
            mbByVoice = false;
            mVoiceRepeatCount = 0;
            mPhoneID = lADNPhoneID;

            if (lADNPhoneID.Length > 0 && lADNPhoneID.ToUpper().StartsWith("V")) {
                if (lADNPhoneID.Length >= 2) {
                    string lCountCharacter = lADNPhoneID.Substring(1, 1);
                    if ("0123456789".IndexOf(lCountCharacter) >= 0) {
                        int lCount = Convert.ToInt32(lCountCharacter);
                        mbByVoice = true;
                        mVoiceRepeatCount = lCount;
                        if (lADNPhoneID.Length > 2) {
                            mPhoneID = lADNPhoneID.Substring(2);
                        } else {
                            mPhoneID = "";
                        }
                    } else {
                        mbByVoice = true;
                        mVoiceRepeatCount = 0;
                        if (lADNPhoneID.Length > 1) {
                            mPhoneID = lADNPhoneID.Substring(1);
                        } else {
                            mPhoneID = "";
                        }
                    }
                }
            }

            return true;
        }

        public bool Validate(bool tmpbAllowNullPhoneNumber, out string tmpErrorMessage) {
            tmpErrorMessage = "";

            // ASCII IDs may have up to 16 characters, others only 7. In ADN.Make a 7-character
            // non-ASCII ID takes 15 bytes: the 0x80 marker plus two per character.
            if (PhoneID != null && PhoneID.Length > 0) {
                if (SIMUtil.IsAsciiText(PhoneID)) {
                    if (PhoneID.Length > 16) {
                        tmpErrorMessage = string.Format(NotifyTargetResx.strNotifyTargetValidateErrorPhoneIDIsTooLong, PhoneID);
                        return false;
                    }
                } else {
                    if (PhoneID.Length > 7) {
                        tmpErrorMessage = string.Format(NotifyTargetResx.strNotifyTargetValidateErrorPhoneIDIsTooLong, PhoneID);
                        return false;
                    }
                }
            }

            if (!tmpbAllowNullPhoneNumber) {
                if (PhoneNumber == null || PhoneNumber.Length == 0) {
                    tmpErrorMessage = NotifyTargetResx.strNotifyTargetValidateErrorPhoneNumberCanNotBeEmpty;
                    return false;
                }
            }

            // With a null number allowed, nothing more is checked; an empty string passes all the
            // checks below.
            if (PhoneNumber == null) {
                return true;
            }

            string lValidPhoneChars = "0123456789" + '#';
            StringBuilder lInvalidCharBuilder = new StringBuilder();
            // Every character outside the digits and '#' is collected, so the message can list all
            // of them.
            for (int i = 0; i < PhoneNumber.Length; i++) {
                if (!lValidPhoneChars.Contains(PhoneNumber.Substring(i, 1))) {
                    lInvalidCharBuilder.Append(PhoneNumber.Substring(i, 1));
                }
            }

            if (lInvalidCharBuilder.Length > 0) {
                tmpErrorMessage = string.Format(NotifyTargetResx.strNotifyTargetValidateErrorPhoneNumberContainsInvalidCharacters, PhoneNumber, lInvalidCharBuilder);
                return false;
            }

            // Twenty digits fill the ten BCD bytes that ADN.Make writes.
            if (PhoneNumber.Length > 20) {
                tmpErrorMessage = string.Format(NotifyTargetResx.strNotifyTargetValidateErrorPhoneNumberIsTooLong, PhoneNumber);
                return false;
            }

            return true;
        }
    }
}

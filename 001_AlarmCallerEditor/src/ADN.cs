/*
 * Encodes and decodes one fixed-length phone book record: an alpha ID field followed by a 14-byte
 * tail. The tail holds a length byte, a number-type byte, ten BCD bytes of digits and two trailing
 * bytes. A record is either wrapped from existing bytes by the byte-array constructor or built by
 * Make from an ID and a number. The ID, DialingNumber and IsUsed properties read the same array
 * back. Every position in the tail is counted from the end of the array, so the ID field takes
 * whatever length remains.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using HiCommonLib;

namespace AlarmCallerEditor {
    public class ADN {
        /// <summary>
        /// The whole record; stays null after the parameterless constructor until Make fills it.
        /// </summary>
        private byte[] mRawData;

        public byte[] RawData {
            get {
                return mRawData;
            }
        }

        /// <summary>
        /// A record counts as used only when it decodes to at least one digit, so a record whose
        /// number area is all 0xFF is unused even if it carries an ID.
        /// </summary>
        public bool IsUsed {
            get {
                if (RawData != null && RawData.Length > 0 && DialingNumber != null && DialingNumber.Length > 0) {
                    return true;
                } else {
                    return false;
                }
            }
        }

        /// <summary>
        /// Offset of the length byte, 14 bytes from the end: a 30-byte record gives 16, so the ID
        /// field is bytes 0 to 15. Records of 14 bytes or fewer give -1.
        /// </summary>
        public int IndexOfLengthBCDNumber {
            get {
                return RawData.Length > 14 ? RawData.Length - 14 : -1;
            }
        }

        public string ID {
            get {
                StringBuilder lStringBuilder = new StringBuilder();
                byte lChar;
                int lIDLength;
                string lID;
                UnicodeEncoding lBigEndianUnicodeEncoding = new UnicodeEncoding(true, false);
                bool bContinueLoop;
                int i;

                if (IsUsed == false) {
                    return null;
                }

                lIDLength = 0;
                bContinueLoop = true;
                // The ID ends at the first 0xFF byte or at the length byte, whichever comes first.
                for (i = 0; bContinueLoop && i < IndexOfLengthBCDNumber; i++) {
                    lChar = mRawData[i];
                    if (lChar == 0xFF) {
                        bContinueLoop = false;
                    } else {
                        lIDLength++;
                    }
                }

                lID = "";
                if (lIDLength > 0) {
                    // A leading 0x80 marks big-endian UTF-16 text; the marker byte is skipped and
                    // left out of the decoded length.
                    if (mRawData[0x0] == 0x80) {
                        lID = lBigEndianUnicodeEncoding.GetString(mRawData, 0x01, lIDLength - 1);
                    } else {
                        lID = Encoding.ASCII.GetString(mRawData, 0x00, lIDLength);
                    }
                }

                return lID;
            }
        }

        /// <summary>
        /// Reads length-1 BCD bytes after the number-type byte, because the length byte counts that
        /// type byte too. Each byte gives its low nibble first, then its high nibble; 0xF ends the
        /// number and 0xC becomes '#'. Example: a length of 3 with bytes 0x21, 0xF3 gives "123".
        /// Returns null when no digit is found.
        /// </summary>
        public string DialingNumber {
            get {
                string lPhoneNumber;

                byte lChar, lLowBCDNibble, lHighBCDNibble;
                byte[] lPhoneUTF8Bytes = new byte[0xFF];

                lPhoneNumber = null;

                int lIndex = -1;
                for (int i = IndexOfLengthBCDNumber + 2;
                    i <= IndexOfLengthBCDNumber + 2 + (mRawData[IndexOfLengthBCDNumber] - 1);
                    i++) {

                    lChar = mRawData[i];
                    lLowBCDNibble = (byte)(lChar & 0x0F);
                    if (lLowBCDNibble == 0x0F) {
                        break;
                    }
                    lIndex += 1;
                    switch (lLowBCDNibble) {
                    case 0xC:
                        lPhoneUTF8Bytes[lIndex] = (byte)'#';
                        break;
                    default:
                        lPhoneUTF8Bytes[lIndex] = (byte)(lLowBCDNibble + 0x30);
                        break;
                    }

                    lHighBCDNibble = (byte)(lChar & 0xF0);
                    lHighBCDNibble >>= 4;
                    if (lHighBCDNibble == 0x0F) {
                        break;
                    }
                    lIndex += 1;
                    switch (lHighBCDNibble) {
                    case 0xC:
                        lPhoneUTF8Bytes[lIndex] = (byte)'#';
                        break;
                    default:
                        lPhoneUTF8Bytes[lIndex] = (byte)(lHighBCDNibble + 0x30);
                        break;
                    }
                }

                if (lIndex > -1) {
                    lPhoneNumber = Encoding.ASCII.GetString(lPhoneUTF8Bytes, 0x0, lIndex + 1);
                }

                return lPhoneNumber;
            }
        }

        public ADN() {
            // Just make a blank ADN object
        }

        /// <summary>
        /// Keeps the given array itself, so later changes to that array show through RawData and
        /// the decoding properties.
        /// </summary>
        public ADN(byte[] tmpRawData) {
            mRawData = tmpRawData;
        }

        /// <summary>
        /// Rebuilds the record at tmpRecordLength bytes and always returns true with an empty
        /// message. It does no checking of its own, so characters other than digits and '#' are not
        /// rejected here.
        /// </summary>
        public bool Make(string tmpID, string tmpPhoneNumber, int tmpRecordLength, out string tmpErrorMessage) {
            tmpErrorMessage = "";
            mRawData = new byte[tmpRecordLength];

            // No number means an empty record: every byte is 0xFF, which IsUsed reads as unused.
            if (tmpPhoneNumber == null || tmpPhoneNumber.Length <= 0) {
                for (int i = 0; i < tmpRecordLength; i++) {
                    mRawData[i] = 0xFF;
                }

                return true;
            }

            byte[] IDBytes;
            if (SIMUtil.IsAsciiText(tmpID)) {
                IDBytes = Encoding.ASCII.GetBytes(tmpID);
            } else {
                byte[] bigEndianUnicodeBytes;
                bigEndianUnicodeBytes = Encoding.BigEndianUnicode.GetBytes(tmpID);
                IDBytes = new byte[bigEndianUnicodeBytes.Length + 1];
                IDBytes[0] = 0x80;
                bigEndianUnicodeBytes.CopyTo(IDBytes, 1);
            }

            byte[] lPhoneBCDnumbers;
            lPhoneBCDnumbers = Encoding.ASCII.GetBytes(tmpPhoneNumber);
            int i1, i3;
            // The ID is copied into the bytes before the tail and padded with 0xFF; a longer ID is
            // cut off at the field size.
            for (i1 = 0; i1 < tmpRecordLength - 14; i1++) {
                mRawData[i1] = i1 < IDBytes.Length ? IDBytes[i1] : (byte)0xFF;
            }
            i1 = tmpRecordLength - 14;
            byte lPhoneNumberlength;
            // The length byte is the number of BCD bytes, rounded up, plus one for the type byte:
            // "123" gives (3+1)/2+1 = 3. It is capped at 10.
            lPhoneNumberlength = (byte)((lPhoneBCDnumbers.Length + 1) / 2 + 1);
            lPhoneNumberlength = lPhoneNumberlength > 0x0A ? (byte)0x0A : lPhoneNumberlength;
            mRawData[i1] = lPhoneNumberlength;
            i1 += 1;
            // Number-type byte, written right after the length byte.
            mRawData[i1] = 0x81;
            i3 = 0;
            byte lLowBCDNibble, lHighBCDNibble;
            // Always writes ten BCD bytes, two digits each with the first in the low nibble,
            // padding with 0xF once the digits run out. "123" becomes 0x21, 0xF3, then eight 0xFF.
            // Digits beyond the twentieth are not written.
            for (int i = 0; i < 10; i++) {
                lLowBCDNibble = 0;
                lHighBCDNibble = 0;
                if (i3 < lPhoneBCDnumbers.Length) {
                    switch (lPhoneBCDnumbers[i3]) {
                    case (byte)'#':
                        lLowBCDNibble = 0xC;
                        break;
                    default:
                        // Any character other than '#' is stored as its ASCII code minus 0x30,
                        // which gives the digit value for '0' to '9'.
                        lLowBCDNibble = (byte)(lPhoneBCDnumbers[i3] - 0x30);
                        break;
                    }

                    i3 += 1;
                } else {
                    lLowBCDNibble = 0xF;
                }

                if (i3 < lPhoneBCDnumbers.Length) {
                    switch (lPhoneBCDnumbers[i3]) {
                    case (byte)'#':
                        lHighBCDNibble = 0xC;
                        break;
                    default:
                        lHighBCDNibble = (byte)(lPhoneBCDnumbers[i3] - 0x30);
                        break;
                    }

                    i3 += 1;
                } else {
                    lHighBCDNibble = 0xF;
                }

                i1 += 1;
                mRawData[i1] = (byte)(lHighBCDNibble << 4 | lLowBCDNibble);
            }

            // The last two bytes are set to 0xFF, completing the 14-byte tail: length, type, ten
            // BCD bytes and these two.
            i1 += 1;
            mRawData[i1] = 0xFF;
            i1 += 1;
            mRawData[i1] = 0xFF;

            return true;
        }

        /// <summary>
        /// Reads tmpLength bytes as UTF-16 chars in machine byte order. With an odd tmpLength, the
        /// last byte ends up in one half of a last char.
        /// </summary>
        public string GetString(byte[] tmpBytes, int tmpLength) {
            // Rounds the char count up: 5 bytes gives 3 chars, with the rest of the last char left
            // as zero.
            char[] lChars = new char[(tmpLength + 1) / 2];
            Buffer.BlockCopy(tmpBytes, 0, lChars, 0, tmpLength);
            return new String(lChars);
        }
    }
}

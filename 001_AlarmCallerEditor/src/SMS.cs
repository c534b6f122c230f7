using System;
using System.Collections.Generic;
using System.Text;

namespace AlarmCallerEditor {
    /// <summary>
    /// Status byte of an EF_SMS record (3GPP TS 51.011, 10.5.3).
    /// </summary>
    public enum SMSStatus : byte {
        MobileToBeSend = 0x07
    }

    /// <summary>
    /// One EF_SMS record: the status byte, the service centre address and the TPDU (3GPP TS
    /// 23.040), padded with FF to the record length.
    /// </summary>
    public class SMS {
        private byte[] mRawData;

        public byte[] RawData {
            get { return mRawData; }
        }

        public SMS() {
        }

        public SMS(byte[] tmpRawData) {
            mRawData = tmpRawData;
        }

        /// <summary>
        /// The user data of an SMS-DELIVER or SMS-SUBMIT record, in the GSM 7-bit default
        /// alphabet or UCS2. Null for a free record or one that cannot be read.
        /// </summary>
        public string Text {
            get {
                try {
                    if (mRawData == null || mRawData.Length < 2 || mRawData[0] == 0x00) return null;
                    int i = 2 + (mRawData[1] == 0xFF ? 0 : mRawData[1]);   // past the service centre address
                    byte tmpFirstOctet = mRawData[i++];
                    int tmpMessageType = tmpFirstOctet & 0x03;
                    if (tmpMessageType == 0x01) i++;                      // SMS-SUBMIT: message reference
                    else if (tmpMessageType != 0x00) return null;
                    i += 2 + (mRawData[i] + 1) / 2;                       // address: digit count, type, BCD
                    i++;                                                  // protocol identifier
                    byte tmpDCS = mRawData[i++];
                    if (tmpMessageType == 0x00) {
                        i += 7;                                           // service centre time stamp
                    } else {
                        int tmpVPF = (tmpFirstOctet >> 3) & 0x03;         // validity period format
                        i += tmpVPF == 0x02 ? 1 : (tmpVPF == 0x00 ? 0 : 7);
                    }
                    int tmpUDL = mRawData[i++];

                    if ((tmpDCS & 0x0C) == 0x08) {
                        return Encoding.BigEndianUnicode.GetString(mRawData, i, tmpUDL);
                    }
                    byte[] tmpPacked = new byte[(tmpUDL * 7 + 7) / 8];
                    Array.Copy(mRawData, i, tmpPacked, 0, tmpPacked.Length);
                    byte[] tmpLatin1;
                    SIMUtil.GSMToASCIIBytes(SIMUtil.Code7BitsTo8Bits(tmpPacked, tmpUDL), out tmpLatin1);
                    return new string(Array.ConvertAll(tmpLatin1, b => (char)b));
                } catch (IndexOutOfRangeException) {
                    return null;
                } catch (ArgumentException) {
                    return null;
                }
            }
        }

        /// <summary>
        /// Builds an SMS-SUBMIT record of tmpRecordLength bytes. With automatic coding a text
        /// that SIMUtil.IsAsciiText accepts goes in the GSM 7-bit alphabet (160 characters at
        /// most), any other in UCS2 (70 characters); without it, always UCS2. An empty
        /// destination number leaves the address empty, and the service centre is left to the
        /// SIM. On failure RawData stays unset.
        /// </summary>
        public bool MakeSubmit(SMSStatus tmpStatus, string tmpText, bool tmpbAutoCoding, string tmpDestinationNumber, int tmpRecordLength, out string tmpErrorMessage) {
            tmpErrorMessage = "";
            List<byte> tmpRecord = new List<byte> { (byte)tmpStatus, 0x00, 0x01, 0x00 };

            string tmpNumber = tmpDestinationNumber ?? "";
            tmpRecord.Add((byte)tmpNumber.Length);
            tmpRecord.Add(0x81);
            for (int i = 0; i < tmpNumber.Length; i += 2) {
                int tmpHigh = i + 1 < tmpNumber.Length ? tmpNumber[i + 1] - '0' : 0x0F;
                tmpRecord.Add((byte)((tmpHigh << 4) | (tmpNumber[i] - '0')));
            }
            tmpRecord.Add(0x00);

            byte[] tmpUserData;
            int tmpUDL;
            if (tmpbAutoCoding && SIMUtil.IsAsciiText(tmpText)) {
                byte[] tmpSeptets;
                SIMUtil.ASCIIToGSMBytes(Array.ConvertAll(tmpText.ToCharArray(), c => (byte)c), out tmpSeptets);
                if (tmpSeptets.Length > 160) {
                    tmpErrorMessage = "SMS.MakeSubmit() failed: text [" + tmpText + "] is longer than 160 GSM characters.";
                    return false;
                }
                tmpRecord.Add(0x00);
                tmpUDL = tmpSeptets.Length;
                tmpUserData = SIMUtil.Code8BitsTo7Bits(tmpSeptets);
            } else {
                if (tmpText.Length > 70) {
                    tmpErrorMessage = "SMS.MakeSubmit() failed: text [" + tmpText + "] is longer than 70 UCS2 characters.";
                    return false;
                }
                tmpRecord.Add(0x08);
                tmpUserData = Encoding.BigEndianUnicode.GetBytes(tmpText);
                tmpUDL = tmpUserData.Length;
            }
            tmpRecord.Add((byte)tmpUDL);
            tmpRecord.AddRange(tmpUserData);

            if (tmpRecord.Count > tmpRecordLength) {
                tmpErrorMessage = "SMS.MakeSubmit() failed: the message needs " + tmpRecord.Count + " bytes, the record holds " + tmpRecordLength + ".";
                return false;
            }
            while (tmpRecord.Count < tmpRecordLength) tmpRecord.Add(0xFF);
            mRawData = tmpRecord.ToArray();
            return true;
        }
    }
}

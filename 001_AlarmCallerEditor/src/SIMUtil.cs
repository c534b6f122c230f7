/*
 * Reads and writes SIM card files through ICard and APDUUtil: the phone book, stored text
 * messages, the service-centre and own-number records, the identity files, and PIN checks, plus
 * GSM 7-bit text conversion. Each operation first walks a file path with SelectFile, which sends
 * one select per ID in array order. For record files, SelectFixRecordFile then fetches the header
 * the select left waiting and works out the record length, file size and record count. The read
 * and write loops use those numbers to address records 1 through the count. ReadRecord,
 * WriteRecord and ReadBinary take no file ID, so the select must come first. Failures come back as
 * false or null with an out message that outer layers prefix with their own text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Windows.Forms;

namespace AlarmCallerEditor
{
    /// <summary>
    /// Keeps no fields, so the only state shared between calls is on the card: whichever file was
    /// selected last decides what the next record or binary command touches.
    /// </summary>
    public static class SIMUtil
    {
        /// <summary>
        /// 讀取SIM卡ADN檔檔頭資訊，包含每筆ADN資料長度、ADN總檔案長度及ADN最多資料筆數
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpRecordLength"></param>
        /// <param name="tmpFileSize"></param>
        /// <param name="tmpMaxRecords"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool SelectADNFile(ICard tmpICard, out byte tmpRecordLength, out int tmpFileSize, out int tmpMaxRecords, out string tmpErrorMessage)
        {
            // SelectFile selects these IDs in array order, so the directory must come before the
            // file inside it; swapping them would send the file select while the card sits in the
            // wrong directory.
            short[] aFilePathIDs =new short[]{APDUUtil.FileIDForTELCOM,APDUUtil.FileIDForADN};
             byte ADNRecordLength = 0;
          int ADNFileSize = 0;
          int ADNMaxRecords = 0;
          bool result = false;
          tmpRecordLength = 0;
          tmpFileSize = 0;
          tmpMaxRecords = 0;
          tmpErrorMessage = null;

          if (tmpICard == null)
          {
              tmpErrorMessage = "SIMUtil.SelectADNFile() failed: ICard is null.";
              return false;
          }

          ADNRecordLength = 0;
          ADNFileSize = ADNMaxRecords = 0;
            tmpErrorMessage = "";

          // The inner call's error text is written straight into tmpErrorMessage and, on failure,
          // wrapped with this method's prefix. On success the string keeps whatever the inner call
          // last left in it.
          result = SelectFixRecordFile(tmpICard, aFilePathIDs, out ADNRecordLength, out ADNFileSize, out ADNMaxRecords, out tmpErrorMessage);
          if (!result)
          {
              tmpErrorMessage = "SIMUtil.SelectADNFile() failed: Call SelectFixRecrodFile command failed!\n" + tmpErrorMessage;
              return false;
          }
          else
          {
              // The out values are copied only on success; on any failure the caller sees zeros,
              // which the readers and writers then reject through their own length checks.
              tmpRecordLength = ADNRecordLength;
              tmpFileSize = ADNFileSize;
              tmpMaxRecords = ADNMaxRecords;
              return true;
          }
        }

        /// <summary>
        /// Returns only the occupied phone book records, in card order. A failed card command
        /// returns null rather than a partial list, and entries parsed so far are dropped.
        /// </summary>
        public static List<ADN> ReadADNs(ICard tmpICard, out string tmpErrorMessage)
        {
            byte ADNRecordLength = 0;
            int ADNFileSize =0, ADNMaxRecords =0;
            bool result;
            List<ADN> tmpADNList = new List<ADN>();
            APDUResponse aAPDUResponse=null;
            
            tmpErrorMessage = null;
            result = false;
            ADN tmpADN;
            string tmpMessage;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.ReadADNs() error: ICard is null.";
                return null;
            }

            ADNRecordLength = 0;
            ADNFileSize = ADNMaxRecords = 0;
            tmpMessage = null;
            result = SelectADNFile(tmpICard, out ADNRecordLength, out ADNFileSize, out ADNMaxRecords, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.ReadADNs() failed: Select ADN file failed!\n" + tmpMessage;
                return null;
            }

            // SelectFixRecordFile leaves the record count at 0 when the header gives a zero record
            // length, so this check turns that case into an explicit error instead of an empty
            // list.
            if (ADNRecordLength <= 0)
            {
                tmpErrorMessage = "SIMUtil.ReadADNs() failed: Invalid record length[" + ADNRecordLength.ToString() + "]!\n" + tmpMessage;
                return null;
            }

           tmpADNList.Clear();
            // Record numbers on the card start at 1. The count comes from SelectFixRecordFile, for
            // example a 280-byte file with 28-byte records gives 10 reads here.
            for (byte i = 1; i <= ADNMaxRecords; i++)
            {
                tmpADN = null;
                aAPDUResponse = null;
                tmpMessage = null;
                // ReadRecord carries no file ID, so it relies on the ADN select done just above;
                // calling this loop after another select would read a different file.
                result = APDUUtil.ReadRecord(tmpICard, i, ADNRecordLength, out aAPDUResponse, out tmpMessage);
                if (!result)
                {
                    tmpErrorMessage = "SIMUtil.ReadADNs(): ReadRecord command failed!\n" + tmpMessage;
                    return null;
                }

                // A record that comes back shorter than the record length, or whose first byte is
                // 0x00, is left out. List positions therefore do not match record numbers once any
                // slot is empty.
                if (aAPDUResponse.Data != null && aAPDUResponse.Data.Length >= ADNRecordLength && aAPDUResponse.Data[0] != 0x00)
                {
                    System.Console.WriteLine("In SIMUtil.ReadADNs(): [" + aAPDUResponse.Data.Length + "]:" + FormatBinaryUtil.FormatBinaryToHexString(aAPDUResponse.Data, " ", "   ", "\n"));
                    tmpADN = new ADN(aAPDUResponse.Data);
                    tmpADNList.Add(tmpADN);
                }
            }

            return tmpADNList;
        }

        /// <summary>
        /// Unlike ReadADNs, an empty slot keeps a blank ID/number pair, so an editor can show the
        /// phone book slot by slot. Records shorter than the record length are still left out.
        /// </summary>
        public static List<IDAndDialingNumber> ReadADNFile(ICard tmpICard, out string tmpErrorMessage)
        {
            byte ADNRecordLength = 0;
            int ADNFileSize = 0, ADNMaxRecords = 0;
            bool result;
            List<IDAndDialingNumber> tmpIDAndDialingNumbers= new List<IDAndDialingNumber>();
            APDUResponse aAPDUResponse = null;

            tmpErrorMessage = null;
            result = false;
            ADN tmpADN;
            IDAndDialingNumber tmpIDAndDialingNumber;
            string tmpMessage;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.ReadADNFile() error: ICard is null.";
                return null;
            }

            ADNRecordLength = 0;
            ADNFileSize = ADNMaxRecords = 0;
            tmpMessage = null;
            result = SelectADNFile(tmpICard, out ADNRecordLength, out ADNFileSize, out ADNMaxRecords, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.ReadADNFile() failed: Select ADN file failed!\n" + tmpMessage;
                return null;
            }

            if (ADNRecordLength <= 0)
            {
                tmpErrorMessage = "SIMUtil.ReadADNFile() failed: Invalid record length[" + ADNRecordLength.ToString() + "]!\n" + tmpMessage;
                return null;
            }

            tmpIDAndDialingNumbers.Clear();
            for (byte i = 1; i <= ADNMaxRecords; i++)
            {
                tmpADN=null;
                aAPDUResponse = null;
                tmpMessage = null;
                result = APDUUtil.ReadRecord(tmpICard, i, ADNRecordLength, out aAPDUResponse, out tmpMessage);
                if (!result)
                {
                    tmpErrorMessage = "SIMUtil.ReadADNFile(): ReadRecord command failed!\n" + tmpMessage;
                    return null;
                }

                System.Console.WriteLine("In SIMUtil.ReadADNFile(): [" + aAPDUResponse.Data.Length + "]:" + FormatBinaryUtil.FormatBinaryToHexString(aAPDUResponse.Data, " ", "   ", "\n"));
                // Only full-length replies are kept; a short reply gets no placeholder, which
                // shifts later entries one position down.
                if (aAPDUResponse.Data != null && aAPDUResponse.Data.Length >= ADNRecordLength)
                {
                    // A first byte of 0x00 is treated as an unused slot and becomes an empty pair
                    // instead of being parsed by ADN.
                    if (aAPDUResponse.Data[0] != 0x00)
                    {
                        tmpADN = new ADN(aAPDUResponse.Data);
                        tmpIDAndDialingNumber = new IDAndDialingNumber(tmpADN.ID, tmpADN.DialingNumber);
                    }
                    else
                    {
                        tmpIDAndDialingNumber = new IDAndDialingNumber("","");
                    }
                    tmpIDAndDialingNumbers.Add(tmpIDAndDialingNumber);
                }
            }

            return tmpIDAndDialingNumbers;
        }

        /// <summary>
        /// Rewrites every phone book record from 1 to the card's maximum. Entries with a dialing
        /// number fill records in list order, and the remaining records are written from blank
        /// values, so slots left out of the list are cleared on the card.
        /// </summary>
        public static bool WriteADNFile(ICard tmpICard, List<IDAndDialingNumber> tmpIDAndDialingNumbers, out string tmpErrorMessage)
        {
            tmpErrorMessage = null;
            bool result;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.WriteADNFile() error: ICard is null.";
                return false;
            }

            byte ADNRecordLength = 0;
            int ADNFileSize = 0, ADNMaxRecords = 0;
            string tmpMessage;

            result = SelectADNFile(tmpICard, out ADNRecordLength, out ADNFileSize, out ADNMaxRecords, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.WriteADNFile() failed: Select ADN file failed!\n" + tmpMessage;
                return false;
            }

            if (ADNRecordLength <= 0)
            {
                tmpErrorMessage = "SIMUtil.WriteADNFile() failed: Invalid record length[" + ADNRecordLength.ToString() + "]!\n" + tmpMessage;
                return false;
            }

            // A zero count here would let the loop below write nothing and still report success,
            // so it is rejected along with a zero record length.
            if (ADNMaxRecords <= 0)
            {
                tmpErrorMessage = "SIMUtil.WriteADNFile() failed: Invalid maximum records[" + ADNMaxRecords.ToString() + "]!\n" + tmpMessage;
                return false;
            }

            // The raw list length is compared, including entries without a number that the loop
            // will skip. A list one longer than the card fails here even if some of its entries
            // would be dropped.
            if (tmpIDAndDialingNumbers.Count > ADNMaxRecords)
            {
                tmpErrorMessage = "SIMUtil.WriteADNFile() failed: Can not write [" + tmpIDAndDialingNumbers.Count.ToString() + "] phone list to SIM card. SIM card phone list  memory is insufficient [" + ADNMaxRecords.ToString() + "]";
                return false;
            }

            // Starts at -1 so that the increment at the top of each record step lands on index 0
            // for record 1.
            int tmpIDAndDialingNumbersIndex = -1;
            byte RecordNo;
            APDUResponse aAPDUResponse;
            ADN aADN;
            string aID, aDialingNumber;

            // Each pass builds and writes exactly one record. Example with entries [Tom/123],
            // [blank/blank], [Ann/456]: record 1 gets Tom/123, record 2 gets Ann/456 because the
            // blank entry is skipped, and records 3 to the maximum get blank values.
            for (RecordNo = 1; RecordNo <= ADNMaxRecords; RecordNo++)
            {
                aID = "";
                aDialingNumber = "";

                tmpIDAndDialingNumbersIndex++;
                // Scans forward past entries whose dialing number is null or empty; the first
                // entry that has a number ends the scan and is used for this record.
                while (tmpIDAndDialingNumbersIndex < tmpIDAndDialingNumbers.Count)
                {
                    IDAndDialingNumber aTmpIDAndDialingNumber = tmpIDAndDialingNumbers[tmpIDAndDialingNumbersIndex];
                    // The ID is taken before the number is checked, so a skipped entry's ID is
                    // replaced by the next entry's ID as the scan moves on.
                    if (aTmpIDAndDialingNumber.mID != null && aTmpIDAndDialingNumber.mID.Length > 0)
                        aID = aTmpIDAndDialingNumber.mID;
                    else 
                        aID = "";
                    if (aTmpIDAndDialingNumber.mDialingNumber != null && aTmpIDAndDialingNumber.mDialingNumber.Length > 0)
                    {
                        aDialingNumber = aTmpIDAndDialingNumber.mDialingNumber;
                        break;
                    }

                    tmpIDAndDialingNumbersIndex++;
                }

                // Make shapes the ID and number into a raw record of exactly ADNRecordLength
                // bytes. If it fails, the method stops; records already written on this pass stay
                // on the card.
                aADN = new ADN();
                tmpMessage = "";
                result = aADN.Make(aID, aDialingNumber, ADNRecordLength, out tmpMessage);
                if (!result)
                {
                    tmpErrorMessage = "SIMUtil.WriteADNFile() failed: Create ADN object[" + aID + aDialingNumber + "]  error!\n" + tmpMessage;
                    return false;
                }
                aAPDUResponse = null;
                tmpMessage = null;
                // The write relies on the ADN select at the start of the method. A failure on any
                // record number stops the loop, and the record number appears in the message.
                result = APDUUtil.WriteRecord(tmpICard, RecordNo, ADNRecordLength, aADN.RawData, out aAPDUResponse, out tmpMessage);
                if (!result)
                {
                    tmpErrorMessage = "SIMUtil.WriteADNFile() WriteRecord command[ " + RecordNo.ToString() + "] failed!\n" + tmpMessage;
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// 讀取SIM卡SMS檔案檔頭資訊，包含每筆SMS資料長度、SMS總檔案長度及SMS最多資料筆數
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpRecordLength"></param>
        /// <param name="tmpFileSize"></param>
        /// <param name="tmpMaxRecords"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool SelectSMSFile(ICard tmpICard, out byte tmpRecordLength, out int tmpFileSize, out int tmpMaxRecords, out string tmpErrorMessage)
        {
            // Same path pattern as the ADN select: the directory ID first, then the SMS file
            // inside it.
            short[] aFilePathIDs = new short[] { APDUUtil.FileIDForTELCOM, APDUUtil.FileIDForSMS };
            byte SMSRecordLength = 0;
            int SMSFileSize = 0;
            int SMSMaxRecords = 0;
            bool result = false;

            tmpRecordLength = 0;
            tmpFileSize = 0;
            tmpMaxRecords = 0;
            tmpErrorMessage = null;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.SelectSMSFile() failed: ICard is null.";
                return false;
            }

            SMSRecordLength = 0;
            SMSFileSize = SMSMaxRecords = 0;

            // The wrapper adds only its own message prefix; record length, size and count come
            // unchanged from SelectFixRecordFile.
            result = SelectFixRecordFile(tmpICard, aFilePathIDs, out SMSRecordLength, out SMSFileSize, out SMSMaxRecords, out tmpErrorMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.SelectSMSFile() failed: Call SelectFixRecrodFile command failed!\n" + tmpErrorMessage;
                return false;
            }
            else
            {
                tmpRecordLength = SMSRecordLength;
                tmpFileSize = SMSFileSize;
                tmpMaxRecords = SMSMaxRecords;
                return true;
            }
        }

        /// <summary>
        /// 讀取SIM卡SMS檔，列舉檔中每筆資料
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static List<SMS> ReadSMSes(ICard tmpICard, out string tmpErrorMessage)
        {
            byte SMSRecordLength = 0;
            int SMSFileSize = 0, SMSMaxRecords = 0;
            bool result;
            // Filled one item per record number, so on success the list length equals the record
            // count and index n holds record n+1.
            List<SMS> tmpSMSList = new List<SMS>();
            APDUResponse aAPDUResponse = null;
            string tmpMessage;

            tmpErrorMessage = null;
            result = false;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.ReadSMSes() error: ICard is null.";
                return null;
            }

            SMSRecordLength = 0;
            SMSFileSize = SMSMaxRecords = 0;
            tmpMessage = null;
            result = SelectSMSFile(tmpICard, out SMSRecordLength, out SMSFileSize, out SMSMaxRecords, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.ReadSMSes() failed: Select SMS file failed!\n" + tmpMessage;
                return null;
            }

            System.Console.WriteLine("In ReadSMSes:" + SMSRecordLength.ToString() + "," + SMSFileSize.ToString() + "," + SMSMaxRecords.ToString());
            tmpSMSList.Clear();
            // No record-length check is made here, so a zero-length header gives a record count of
            // 0 and an empty list.
            for (byte RecordNo = 1; RecordNo <= SMSMaxRecords; RecordNo++)
            {
                SMS tmpSMS = null;
                aAPDUResponse = null;
                tmpMessage = null;
                result = APDUUtil.ReadRecord(tmpICard, RecordNo, SMSRecordLength, out aAPDUResponse, out tmpMessage);
                if (!result)
                {
                    tmpErrorMessage = "SIMUtil.ReadSMSes() ReadRecord command failed!\n" + tmpMessage;
                    return null;
                }

                // Short or empty records leave tmpSMS as null, and the null is still added below,
                // which keeps positions aligned with record numbers.
                if (aAPDUResponse.Data != null && aAPDUResponse.Data.Length >= SMSRecordLength && aAPDUResponse.Data[0] != 0x00)
                {
                    tmpSMS = new SMS(aAPDUResponse.Data);
                }
                tmpSMSList.Add(tmpSMS);
            }

            return tmpSMSList;
        }

        /// <summary>
        /// 寫入n個SMS到SIM卡
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpSMSTexts"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool WriteSMSFile(ICard tmpICard, List<string> tmpSMSTexts, out string tmpErrorMessage)
        {
            tmpErrorMessage = null;
            bool result;
            APDUResponse aAPDUResponse;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.WriteSMSFile() error: ICard is null.";
                return false;
            }

            byte SMSRecordLength = 0;
            int SMSFileSize = 0, SMSMaxRecords = 0;
            string tmpMessage, tmpText;
            SMS aSMS;

            // Every record up to the maximum is rewritten, so messages left out of tmpSMSTexts are
            // cleared from the card.
            result = SelectSMSFile(tmpICard, out SMSRecordLength, out SMSFileSize, out SMSMaxRecords, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.WriteSMSFile() failed: Select SMS file failed!\n" + tmpMessage;
                return false;
            }

            if (SMSRecordLength <= 0)
            {
                tmpErrorMessage = "SIMUtil.WriteSMSFile() failed: Invalid record length[" + SMSRecordLength.ToString() + "]!\n" + tmpMessage;
                return false;
            }

            if (SMSMaxRecords <= 0)
            {
                tmpErrorMessage = "SIMUtil.WriteSMSFile() failed: Invalid maximum records[" + SMSMaxRecords.ToString() + "]!\n" + tmpMessage;
                return false;
            }

            if (tmpSMSTexts.Count > SMSMaxRecords)
            {
                tmpErrorMessage = "SIMUtil.WriteSMSFile() failed: Can not write [" + tmpSMSTexts.Count.ToString() + "] messages to SIM card. SIM card SMS memory is insufficient [" + SMSMaxRecords.ToString() + "]";
                return false;
            }

            // Record n takes text n-1. For example, with 3 texts and 10 records, records 1 to 3
            // get the texts and records 4 to 10 get an empty text.
            for (byte RecordNo = 1; RecordNo <= SMSMaxRecords; RecordNo++)
            {
                tmpText = "";
                if ((RecordNo - 1) < tmpSMSTexts.Count)
                {
                    tmpText = tmpSMSTexts[RecordNo - 1];
                }
                aSMS = new SMS();
                // The record is built to SMSRecordLength bytes with status MobileToBeSend.
                // tmpMessage is reset right after, so the message from this step is not kept.
                aSMS.MakeSubmit(SMSStatus.MobileToBeSend, tmpText, true, "", SMSRecordLength, out tmpMessage);
                aAPDUResponse = null;
                tmpMessage = null;
                result = APDUUtil.WriteRecord(tmpICard, RecordNo, SMSRecordLength, aSMS.RawData, out aAPDUResponse, out tmpMessage);
                if (!result)
                {
                    tmpErrorMessage = "SIMUtil.WriteSMSFile() WriteRecord command[ " + RecordNo.ToString() + "] failed!\n" + tmpMessage;
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// 選取SIM卡IMSI(SIM Card ID)
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool SelectIMSIFile(ICard tmpICard, out string tmpErrorMessage)
        {
            // Only selects the file; unlike the record-file selects, no header is fetched, because
            // the callers read a fixed number of bytes with ReadBinary.
            short[] aSelectedFileIDArray = new short[] { APDUUtil.FileIDForGSM, APDUUtil.FileIDForIMSI };
            APDUResponse aSelAPDUResponse = null;
            string tmpMessage;
            bool result;

            tmpErrorMessage = null;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.SelectIMSIFile() failed: ICard is null.";
                return false;
            }

            aSelAPDUResponse = null;
            tmpMessage = "";

            // SelectFile's error text, which already carries the failing file ID and status words,
            // is wrapped with this method's prefix.
            result = SelectFile(tmpICard, aSelectedFileIDArray, out aSelAPDUResponse, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.SelectIMSIFile() failed: Call Select File failed!\n" + tmpMessage;
                return false;
            }

            return true;
        }

        public static bool ReadIMSIFile(ICard tmpICard, out string tmpIMSIText, out APDUResponse tmpAPDUResponse, out string tmpErrorMessage)
        {
            tmpIMSIText = "";
            tmpAPDUResponse = null;
            tmpErrorMessage = null;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.ReadIMSIFile() failed: ICard is null.";
                return false;
            }

            string tmpMessage = "";
            // ReadBinary reads whatever file is selected, so the IMSI select must come first.
            bool result = SelectIMSIFile(tmpICard, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.ReadIMSIFileFile() failed: Call Select IMSIFile failed!\n" + tmpMessage;
                return false;
            }

            tmpAPDUResponse = null;
            tmpMessage = "";
            // The IMSI file is 9 bytes: a length byte followed by BCD digits with swapped nibbles,
            // the first low nibble being the parity and type, not a digit.
            result = APDUUtil.ReadBinary(tmpICard, 0x00, 9, out tmpAPDUResponse, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.ReadIMSIFileFile() failed: Call ReadBinary failed!\n" + tmpMessage;
                return false;
            }
            // The 8 bytes after the length byte are turned into text as BCD nibbles, and the
            // parity nibble in front is dropped.
            tmpIMSIText = APDUUtil.BCDNibbleToText(tmpAPDUResponse.Data, 1, 8) ?? "";
            // Guarded because the conversion result falls back to an empty string; Substring(1) on
            // an empty string would not remove anything useful.
            if (tmpIMSIText.Length > 0) tmpIMSIText = tmpIMSIText.Substring(1);
            return true;
        }

        /// <summary>
        /// 讀取SIM卡SMSP檔檔頭資訊，包含每筆SMSP資料長度、SMSP總檔案長度及SMSP最多資料筆數
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpRecordLength"></param>
        /// <param name="tmpFileSize"></param>
        /// <param name="tmpMaxRecords"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool SelectSMSPFile(ICard tmpICard, out byte tmpRecordLength, out int tmpFileSize, out int tmpMaxRecords, out string tmpErrorMessage)
        {
            // Selects the SMS parameter file under the same directory as ADN and SMS.
            short[] aFilePathIDs = new short[] { APDUUtil.FileIDForTELCOM, APDUUtil.FileIDForSMSP };
            byte SMSPRecordLength = 0;
            int SMSPFileSize = 0;
            int SMSPMaxRecords = 0;
            bool result = false;

            tmpRecordLength = 0;
            tmpFileSize = 0;
            tmpMaxRecords = 0;
            tmpErrorMessage = null;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.Select SMSPFile() failed: ICard is null.";
                return false;
            }

            SMSPRecordLength = 0;
            SMSPFileSize = SMSPMaxRecords = 0;

            result = SelectFixRecordFile(tmpICard, aFilePathIDs, out SMSPRecordLength, out SMSPFileSize, out SMSPMaxRecords, out tmpErrorMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.Select SMSPFile() failed: Call SelectFixRecrodFile command failed!\n" + tmpErrorMessage;
                return false;
            }
            else
            {
                tmpRecordLength = SMSPRecordLength;
                tmpFileSize = SMSPFileSize;
                tmpMaxRecords = SMSPMaxRecords;
                return true;
            }
        }

        /// <summary>
        /// 讀取 SIM 卡SMSP 檔的 TS-Service Center Address
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpTSServiceCenterAddress"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool ReadTSServiceCenterAddressInSMSPFile(ICard tmpICard, out string tmpTSServiceCenterAddress, out string tmpErrorMessage)
        {
            tmpTSServiceCenterAddress = null;
            tmpErrorMessage = null;
            bool result;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.ReadTSServiceCenterAddressInSMSPFile() error: ICard is null.";
                return false;
            }

            byte SMSPRecordLength = 0;
            int SMSPFileSize = 0, SMSPMaxRecords = 0;
            string tmpMessage = null;
            APDUResponse aAPDUResponse = null;
            int tmpParamIndicatorOffset;
            byte ParamIndicator = 0;
            bool IsFound = false;   // 是否找到 TS-Service Center Address

            // The record length from this header decides where the parameter block sits inside
            // each record.
            result = SelectSMSPFile(tmpICard, out SMSPRecordLength, out SMSPFileSize, out SMSPMaxRecords, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.ReadTSServiceCenterAddressInSMSPFile() failed: Select SMSP file failed!\n" + tmpMessage;
                return false;
            }

            System.Console.WriteLine("In ReadTSServiceCenterAddressInSMSPFile:" + SMSPRecordLength.ToString() + "," + SMSPFileSize.ToString() + "," + SMSPMaxRecords.ToString());

            // 我使用 HTC 手機 , 所有 TS-Service Center Address 讀到的 record no = 1 的資料中：
            // Alpha Id = 0xff * 14
            // Parameter Indicators = 0xf0
            // Destination Address offste = 12, Length=12
            // Service Center Address offet =26, Length=12
            // TP-Protocol-Identifier = 0
            // TP-Data-Coding-Scheme = 0
            // TP-Validaty-Period=167
            for (byte RecordNo = 1; RecordNo <= SMSPMaxRecords; RecordNo++)
            {
                // A read failure on any record ends the search at once; records after it are not
                // tried.
                aAPDUResponse = null;
                tmpMessage = null;
                result = APDUUtil.ReadRecord(tmpICard, RecordNo, SMSPRecordLength, out aAPDUResponse, out tmpMessage);
                if (!result)
                {
                    tmpErrorMessage = "SIMUtil.ReadTSServiceCenterAddressInSMSPFile() ReadRecord<" + RecordNo.ToString() + "> command failed!\n" + tmpMessage;
                    return false;
                }

                // Records shorter than the record length, or starting with 0x00, are passed over
                // without inspection.
                if (aAPDUResponse.Data != null && aAPDUResponse.Data.Length >= SMSPRecordLength && aAPDUResponse.Data[0] != 0x00)
                {
                    // The fixed parameter block is taken as the last 28 bytes of the record, and
                    // anything in front of it is treated as the name part. Example: a 40-byte
                    // record gives an offset of 12, the indicator byte at index 12, and address
                    // digits read from index 27.
                    tmpParamIndicatorOffset = aAPDUResponse.Data.Length - 28;
                    ParamIndicator = aAPDUResponse.Data[tmpParamIndicatorOffset + 1 - 1];
                    // The first record whose indicator bit 0x02 is clear supplies the address;
                    // records with the bit set are skipped.
                    if ((ParamIndicator & 0x02) == 0)
                    {
                        // Service Center Address 可以讀
                        tmpTSServiceCenterAddress = APDUUtil.BCDNibbleToText(aAPDUResponse.Data, (tmpParamIndicatorOffset + 14 + 2 - 1), 12);
                        IsFound = true;
                        break;
                    }
                }
            }

            // If no record qualifies, the message appends tmpMessage from the last ReadRecord
            // call, which is null after a successful read.
            if (!IsFound)
            {
                tmpErrorMessage = "SIMUtil.ReadTSServiceCenterAddressInSMSPFile() No TS-Service Center Address parameter in SMSP file.\n" + tmpMessage;
                return false;
            }

            return true;
        }

        /// <summary>
        /// 選取SIM卡MSISDN檔檔頭資訊，包含每筆MSISDN資料長度、MSISDN總檔案長度及MSISDN最多資料筆數
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpRecordLength"></param>
        /// <param name="tmpFileSize"></param>
        /// <param name="tmpMaxRecords"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool SelectMSISDNFile(ICard tmpICard, out byte tmpRecordLength, out int tmpFileSize, out int tmpMaxRecords, out string tmpErrorMessage)
        {
            // Selects the own-number file in the same directory as the phone book.
            short[] aFilePathIDs = new short[] { APDUUtil.FileIDForTELCOM, APDUUtil.FileIDForMSISDN };
            byte MSISDNRecordLength = 0;
            int MSISDNFileSize = 0;
            int MSISDNMaxRecords = 0;
            bool result = false;

            tmpRecordLength = 0;
            tmpFileSize = 0;
            tmpMaxRecords = 0;
            tmpErrorMessage = null;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.Select MSISDNFile() failed: ICard is null.";
                return false;
            }

            MSISDNRecordLength = 0;
            MSISDNFileSize = MSISDNMaxRecords = 0;

            result = SelectFixRecordFile(tmpICard, aFilePathIDs, out MSISDNRecordLength, out MSISDNFileSize, out MSISDNMaxRecords, out tmpErrorMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.Select MSISDNFile() failed: Call SelectFixRecrodFile command failed!\n" + tmpErrorMessage;
                return false;
            }
            else
            {
                tmpRecordLength = MSISDNRecordLength;
                tmpFileSize = MSISDNFileSize;
                tmpMaxRecords = MSISDNMaxRecords;
                return true;
            }
        }

        /// <summary>
        /// 讀取 SIM 卡 MSISDN 檔裡第一個有效的 Dialing Number。
        /// 號碼只讀取最後 10 碼
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpDialingNumber"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool ReadDialingNumberInMSISDNFile(ICard tmpICard, out string tmpDialingNumber, out string tmpErrorMessage)
        {
            tmpDialingNumber = null;
            tmpErrorMessage = null;
            bool result;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.ReadDialingNumberInMSISDNFile() error: ICard is null.";
                return false;
            }

            byte MSISDNRecordLength = 0;
            int MSISDNFileSize = 0, MSISDNMaxRecords = 0;
            string tmpMessage = null;
            APDUResponse aAPDUResponse = null;
            int tmpDialingNumberLengthIndicatorOffset;
            byte DialingNumberLengthIndicator = 0;
            bool IsFound = false; // 是否找到 Dialing Number

            // The record count from this header limits the search loop below.
            result = SelectMSISDNFile(tmpICard, out MSISDNRecordLength, out MSISDNFileSize, out MSISDNMaxRecords, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.ReadDialingNumberInMSISDNFile() failed: Select MSISDN file failed!\n" + tmpMessage;
                return false;
            }

            System.Console.WriteLine("In ReadDialingNumberInMSISDNFile:" + MSISDNRecordLength.ToString() + "," + MSISDNFileSize.ToString() + "," + MSISDNMaxRecords.ToString());

            // 我使用 HTC 手機 , 所有的 MSISDN 檔 record 都是正確的
            for (byte RecordNo = 1; RecordNo <= MSISDNMaxRecords; RecordNo++)
            {
                // As with the SMSP search, a read failure on any record returns false at once.
                aAPDUResponse = null;
                tmpMessage = null;
                result = APDUUtil.ReadRecord(tmpICard, RecordNo, MSISDNRecordLength, out aAPDUResponse, out tmpMessage);
                if (!result)
                {
                    tmpErrorMessage = "SIMUtil.ReadDialingNumberInMSISDNFile() ReadRecord<" + RecordNo.ToString() + "> command failed!\n" + tmpMessage;
                    return false;
                }
                
                // Only full-length replies are inspected; the first byte is not tested here, so a
                // record starting with 0x00 can still match.
                if (aAPDUResponse.Data != null && aAPDUResponse.Data.Length >= MSISDNRecordLength)
                {
                    // The number block is taken as the last 14 bytes of the record, starting with
                    // the length byte, whatever the record's total size.
                    tmpDialingNumberLengthIndicatorOffset = aAPDUResponse.Data.Length - 14;
                    DialingNumberLengthIndicator = aAPDUResponse.Data[tmpDialingNumberLengthIndicatorOffset + 1 - 1];
                    if (DialingNumberLengthIndicator > 0 && DialingNumberLengthIndicator != 0xFF)
                    {
                        // The digits start two bytes past the length byte, after the
                        // type-of-number byte. Example: record length 28 gives a length byte at 14
                        // and digits from 16. A length byte of 0 or 0xFF marks an unused record and
                        // is skipped.
                        tmpDialingNumber = APDUUtil.BCDNibbleToText(aAPDUResponse.Data, (tmpDialingNumberLengthIndicatorOffset + 3 - 1), 10);
                        IsFound = true;
                        break;
                    }
                }
            }

            // False here means every record was read but none held a number; the message carries
            // the last ReadRecord text.
            if (!IsFound)
            {
                tmpErrorMessage = "SIMUtil.ReadDialingNumberInMSISDNFile() No dialing number in MSISDN file.\n" + tmpMessage;
                return false;
            }

            return true;
        }

        public static bool SelectICCIDFile(ICard tmpICard, out string tmpErrorMessage)
        {
            // The path starts from 0x3F00 instead of an APDUUtil constant, then selects the ICCID
            // file under it.
            short[] aSelectedFileIDArray = new short[] { 0x3F00, APDUUtil.FileIDForICCID };
            APDUResponse aAPDUResponse = null;
            string tmpMessage;
            bool result;

            tmpErrorMessage = null;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.SelectICCIDFile() failed: ICard is null.";
                return false;
            }

            aAPDUResponse = null;
            tmpMessage = "";

            // Like SelectIMSIFile, this stops at the select; the ICCID bytes are read afterwards
            // with ReadBinary.
            result = SelectFile(tmpICard, aSelectedFileIDArray, out aAPDUResponse, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.SelectICCIDFile() failed: Call Select File failed!\n" + tmpMessage;
                return false;
            }

            return true;
        }

        public static bool ReadICCIDFile(ICard tmpICard, out string tmpICCIDText, out APDUResponse tmpAPDUResponse, out string tmpErrorMessage)
        {
            tmpICCIDText = "";
            tmpAPDUResponse = null;
            tmpErrorMessage = null;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.ReadICCIDFile() failed: ICard is null.";
                return false;
            }

            string tmpMessage = "";
            // Selection must succeed first, because the ReadBinary below reads the currently
            // selected file.
            bool result = SelectICCIDFile(tmpICard, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.ReadICCIDFileFile() failed: Call Select ICCIDFile failed!\n" + tmpMessage;
                return false;
            }

            tmpAPDUResponse = null;
            tmpMessage = "";
            // Reads 10 bytes from offset 0; the raw bytes reach the caller only through
            // tmpAPDUResponse.
            result = APDUUtil.ReadBinary(tmpICard, 0x00, 10, out tmpAPDUResponse, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.ReadICCIDFileFile() failed: Call ReadBinary failed!\n" + tmpMessage;
                return false;
            }
            // MessageBox.Show is modal, so this call blocks until the user closes the dialog
            // showing the hex dump.
            MessageBox.Show("ReadICCIDFile:\n" + FormatBinaryUtil.FormatBinaryToHexString(tmpAPDUResponse.Data, " ", "  ", "\n"));
            return true;
        }

        /// <summary>
        /// 檢查密碼保護是否啟用
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <returns></returns>
        public static bool IsPINEnabled(ICard tmpICard, out string tmpErrorMessage)
        {
            // Tests PIN protection indirectly: it reads the IMSI file and looks at the status
            // words. True comes back only when the read fails with SW1 0x98 and SW2 0x04. A
            // successful read returns false with a null message, so callers can tell an error
            // apart only by checking tmpErrorMessage.
            tmpErrorMessage = null;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.IsPINEnabled() failed: ICard is null.";
                return false;
            }

            string ErrorMessage;
            bool result;
            APDUResponse aAPDUResponse = null;

            aAPDUResponse = null;
            ErrorMessage = "";
            // A failed select returns false with a message, which callers must not read as "PIN
            // not enabled".
            result = SelectIMSIFile(tmpICard, out ErrorMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.IsPINEnabled() failed: Call SelectIMSIFile() failed!\n" + ErrorMessage;
                return false;
            }

            aAPDUResponse = null;
            ErrorMessage = "";
            result = APDUUtil.ReadBinary(tmpICard, 0x00, 9, out aAPDUResponse, out ErrorMessage);
            // A successful read falls straight through to false. A failed read with no response
            // object also returns false with no message.
            if (!result && aAPDUResponse != null)
            {
                if((aAPDUResponse.SW1 == 0x98) && (aAPDUResponse.SW2==0x04) ) // 經測試密碼保護啟用時，其傳回1代碼，未啟用時為0x98 0x02。
                {
                    return true; // 保護啟用
                }
                else
                {
                    // Status words are printed in lowercase hex without padding, for example SW1
                    // 0x98 with SW2 0x02 gives [98,2].
                    ErrorMessage = string.Format("IsPinEnabled: ReadIMSIFile() unexpected result code[{0},{1}]. ", aAPDUResponse.SW1.ToString("x"), aAPDUResponse.SW2.ToString("x"));
                    System.Console.WriteLine(ErrorMessage);
                    tmpErrorMessage = ErrorMessage;
                }
            }
            return false; // 保護未啟用
        }


        public static bool GetPINRemainingTryCount(ICard tmpICard, out int tmpPINRemainingTryCount, out string tmpErrorMessage)
        {
            // Sends a Status command and reads the retry counter from the returned data. On
            // success the count is a value from 0 to 15.
            APDUResponse aAPDUResponse=null;
            
            tmpPINRemainingTryCount = 0;
            tmpErrorMessage= null;

            aAPDUResponse = null;
            string tmpMessage=null;
            // A failed Status command shows a message box and returns false with the count still
            // 0.
            if (!APDUUtil.Status(tmpICard, out aAPDUResponse, out tmpMessage))
            {
                MessageBox.Show("GetPINRemainingTryCount failed!\n" + tmpMessage);
                tmpErrorMessage = "SIMUtil.GetPINRemainingTryCount() failed: Call APDUUtil.Status command failed!\n" + tmpMessage;
                return false;
            }
            tmpErrorMessage = null;
            tmpPINRemainingTryCount = -1;
            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.GetPINRemainingTryCount() failed: ICard is null.";
                return false;
            }

            // 取得 CHV1 錯誤次數
            byte tmpP3=aAPDUResponse.Data[18];
            // Only the low four bits of byte 18 hold the count, so the upper bits are masked off;
            // for example 0x83 gives 3 tries left.
            tmpPINRemainingTryCount = tmpP3 & 0x0f; // 資料格式請參考: http://www.3gpp.org/ftp/specs/archive/11_series/11.11/  8.1節
            
            return true;
        }

        /// <summary>
        /// 檢查使用者輸入 PIN 碼是否正確
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpPinText"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool VerifyCHV(ICard tmpICard, int tmpCHVNo, string tmpPinText, out string tmpErrorMessage)
        {
            // Checks a PIN for the CHV number given, which is passed on as a byte. Success needs
            // both a successful APDU exchange and an accepted SW2 value.
            tmpErrorMessage = null;
            bool result;
            string tmpMessage;
            APDUResponse aAPDUResponse;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.VerifyCHV() failed: ICard is null.";
                return false;
            }

            // PINs longer than 8 characters are rejected before any card traffic; a null PIN
            // passes this check and is handed to APDUUtil as is.
            if (tmpPinText != null && tmpPinText.Length > 8)
            {
                tmpErrorMessage = "SIMUtil.VerifyCHV() failed: Pin code[" + tmpPinText + "] length over 8 digits.";
                return false;
            }

            // The int is narrowed with an unchecked cast, so for example 258 would be sent as 2.
            result = APDUUtil.VerifyCHV(tmpICard, (byte)tmpCHVNo, tmpPinText, out aAPDUResponse, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.VerifyCHV() failed: Call APDUUtil.VerifyCHV command failed!\n" + tmpMessage;
                return false;
            }

            // Only SW2 is tested; 0x00 and 0x08 count as accepted, and any other value is reported
            // as a wrong PIN whatever SW1 is.
            if (aAPDUResponse.SW2!=0x00 && aAPDUResponse.SW2!=0x08)
            {
                tmpErrorMessage = "Pin code error!";
                return false;
            }

            return true;
        }

        /// <summary>
        /// 更改使用者輸入 PIN 碼
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpOldPinText"></param>
        /// <param name="tmpNewPinText"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool ChangeCHV(ICard tmpICard, int tmpCHVNo, string tmpOldPinText, string tmpNewPinText, out string tmpErrorMessage)
        {
            // Both PINs get the same 8-character limit as VerifyCHV. Success depends only on
            // APDUUtil.ChangeCHV returning true, since the status words are not inspected here.
            tmpErrorMessage = null;
            bool result;
            string tmpMessage;
            APDUResponse aAPDUResponse;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.ChangeCHV() failed: ICard is null.";
                return false;
            }

            if (tmpOldPinText != null && tmpOldPinText.Length > 8)
            {
                tmpErrorMessage = "SIMUtil.ChangeCHV() failed:Old Pin code[" + tmpOldPinText + "] length over 8 digits.";
                return false;
            }

            if (tmpNewPinText != null && tmpNewPinText.Length > 8)
            {
                tmpErrorMessage = "SIMUtil.ChangeCHV() failed: New Pin code[" + tmpNewPinText + "] length over 8 digits.";
                return false;
            }

            // The old and new PIN strings go to APDUUtil unchanged; padding or encoding is left to
            // that method.
            result = APDUUtil.ChangeCHV(tmpICard, (byte)tmpCHVNo, tmpOldPinText, tmpNewPinText, out aAPDUResponse, out tmpMessage);
            if (!result)
            {
                tmpErrorMessage = "SIMUtil.ChangeCHV() failed: Call APDUUtil.VerifyCHV command failed!\n" + tmpMessage;
                return false;
            }

            return true;
        }

        #region 基礎方法

        /// <summary>
        /// 選擇檔案, a-b-c-d ...(以每個階段的ID，選擇到指定的檔案)
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpFilePathIDs"></param>
        /// <param name="tmpAPDUResponse"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool SelectFile(ICard tmpICard, short[] tmpFilePathIDs, out APDUResponse tmpAPDUResponse, out string tmpErrorMessage)
        {
            // Selects each ID in the path in turn and stops at the first failure. Only the
            // response of the last select is returned, since its SW2 is what SelectFixRecordFile
            // needs.
            short tmpFileID;
            bool tmpResult;
            APDUResponse tmpPrevAPDUResponse;
            

            tmpErrorMessage = null;
            tmpAPDUResponse = null;

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.SelectFile() failed: ICard is null.";
                tmpAPDUResponse = null;
                return false;
            }

            if (tmpFilePathIDs == null || tmpFilePathIDs.Length <= 0)
            {
                tmpAPDUResponse = null;
                tmpErrorMessage = "SIMUtil.SelectFile(): File path id is empty.";
                return false;
            }

            tmpPrevAPDUResponse = null;
            // A failed select stops the walk, so the card is left at the last directory that was
            // selected successfully.
            for (int i = 0; i < tmpFilePathIDs.Length; i++)
            {
                tmpFileID = tmpFilePathIDs[i];
                tmpPrevAPDUResponse = null;
                string tmpMessage = null;
                // Each step reuses tmpPrevAPDUResponse, which is why only the final response
                // survives the loop.
                tmpResult = APDUUtil.Select(tmpICard, tmpFileID, out tmpPrevAPDUResponse, out tmpMessage);
                if (!tmpResult)
                {
                    // On failure the caller still gets the failing response, if any, so it can
                    // inspect the status words.
                    tmpAPDUResponse = tmpPrevAPDUResponse;

                    // The short file ID is formatted in decimal, for example 0x1234 appears as
                    // 4660 in the message.
                    tmpErrorMessage = string.Format("SIMUtil.SelectFile()failed: Select file[{0}] error!", tmpFileID);
                    if (tmpPrevAPDUResponse != null)
                    {
                        tmpErrorMessage += string.Format(" APDUResponse code=[{0},{1}]", tmpPrevAPDUResponse.SW1.ToString("x"), tmpPrevAPDUResponse.SW2.ToString("x"));
                        tmpErrorMessage += (tmpPrevAPDUResponse.SW1.ToString("x") + "," + tmpPrevAPDUResponse.SW2.ToString("x") + "\n" + tmpMessage);
                    }
                    tmpErrorMessage += "\n" + tmpMessage; 
                    return false;
                }
            }
            // On success this is the response to the last ID in the path; earlier responses are
            // discarded.
            tmpAPDUResponse = tmpPrevAPDUResponse;
            return true;
        }

        /// <summary>
        /// 選擇固定資料長度的檔案後，把檔案檔頭的記錄長度、檔案總長度。及最多能存放幾筆
        /// </summary>
        /// <param name="tmpICard"></param>
        /// <param name="tmpFilePathIDs"></param>
        /// <param name="tmpRecordLength"></param>
        /// <param name="tmpFileSize"></param>
        /// <param name="tmpMaxRecords"></param>
        /// <param name="tmpErrorMessage"></param>
        /// <returns></returns>
        public static bool SelectFixRecordFile(ICard tmpICard, short[] tmpFilePathIDs, out byte tmpRecordLength, out int tmpFileSize, out int tmpMaxRecords, out string tmpErrorMessage)
        {
            // Selects a record-structured file, fetches its header with GetResponse, and derives
            // the record length, file size and record count. The result of this sequence is what
            // all the record readers and writers here depend on.
            bool tmpResult;
            APDUResponse aAPDUResponse;
            

            tmpRecordLength = 0;
            tmpFileSize=0;
            tmpMaxRecords = 0;
            tmpErrorMessage= null;

            if (tmpFilePathIDs == null ||tmpFilePathIDs.Length <= 0)
            {
                tmpErrorMessage = "SIMUtil.SelectFixRecordFile(): File path id is empty.";
                return false;
            }

            if (tmpICard == null)
            {
                tmpErrorMessage = "SIMUtil.SelectFixRecordFile() failed: ICard is null.";
                return false;
            }

            tmpResult = SelectFile(tmpICard, tmpFilePathIDs, out aAPDUResponse, out tmpErrorMessage);
            if (!tmpResult)
            {
                tmpErrorMessage = "SIMUtil.SelectFixRecordFile()failed: SelectFile[" + tmpFilePathIDs.ToString() + "] error!\n" + tmpErrorMessage;
                return false;
            }

            // ---------------------
            // 讀取FCP
            // ---------------------
            byte LenOfFCP = aAPDUResponse.SW2;
            aAPDUResponse = null;
            tmpErrorMessage = null;
            // The select's SW2 gives the number of header bytes waiting on the card, and
            // GetResponse asks for exactly that many; calling it with any other length would not
            // match the check below.
            tmpResult = APDUUtil.GetResponse(tmpICard, LenOfFCP, out aAPDUResponse, out tmpErrorMessage);
            if (!tmpResult)
            {
                tmpErrorMessage = "SIMUtil.SelectFixRecordFile() failed : GetResponse command failed!\n"+tmpErrorMessage;
                return false;
            }

            // The reply must be exactly the length announced by the select; any mismatch is
            // treated as failure.
            if (aAPDUResponse.Data.Length!=LenOfFCP)
            {
                tmpErrorMessage = "SIMUtil.SelectFixRecordFile() failed: GetResponse data length [" + aAPDUResponse.Data.Length.ToString() + "] is incorrect [" + LenOfFCP.ToString() + "].\n"+tmpErrorMessage;
                return false;
            }

            // At least 15 bytes are needed because the record length is read from index 14.
            if (aAPDUResponse.Data.Length < (15))
            {
                tmpErrorMessage = "SIMUtil.SelectFixRecordFile(): GetResponse data length["+aAPDUResponse.Data.Length+"] is too short!";
                return false;
            }

            // Record length is a single byte, so records are at most 255 bytes.
            tmpRecordLength = aAPDUResponse.Data[14];
            // File size is big-endian in bytes 2 and 3, for example 0x01 and 0x18 give 256 + 24 =
            // 280.
            tmpFileSize = (aAPDUResponse.Data[2] << 8) + aAPDUResponse.Data[3];
            // Without this guard a zero record length would divide by zero; the count then stays
            // 0.
            if (tmpRecordLength > 0)
            {
                // Integer division drops any remainder, for example 290 bytes with 28-byte records
                // gives 10 records.
                tmpMaxRecords = tmpFileSize / tmpRecordLength;
            }

            return true;
        }

        /// <summary>
        /// Turns status words into text: three SW2 values under SW1 0x98 get fixed messages, and
        /// everything else becomes a hex code.
        /// </summary>
        public static string GetAPDUResponseMessage(APDUResponse tmpAPDUResponse)
        {
            byte SW1 = tmpAPDUResponse.SW1, SW2=tmpAPDUResponse.SW2;

            if (SW1 == 0x98)
            {
                switch (SW2)
                {
                    case 0x02: // No PIN defined
                        return "No PIN defiend.";
                    case 0x04: // Authentication failed
                        return "Autnentication falied. PIN code error or blocked.";
                    case 0x40: // PIN failed
                        return "PIN verification failed.";
                }
            }
            // SW1 and SW2 are printed side by side in unpadded lowercase hex, for example 0x6A and
            // 0x82 give Error code[6a82] and 0x67 with 0x00 gives Error code[670].
            return string.Format("Error code[{0}{1}]", SW1.ToString("x"), SW2.ToString("x"));
        }

        /// <summary>
        /// 判斷字串是否存在非ASCII字元
        /// </summary>
        /// <param name="tmpText"></param>
        /// <returns></returns>
        public static bool IsAsciiText(string tmpText)
        {
            // Accepts any character up to code 255, so Latin-1 letters such as é (233) pass while
            // a CJK character fails. An empty string returns true, and a null string throws on
            // Length.
            int tmpCharValue;
            int idx = 0;
           
            while (idx < tmpText.Length)
            {
                tmpCharValue = Convert.ToInt32(Convert.ToChar(tmpText.Substring(idx, 1)));
                // Each one-character substring becomes its char code; a surrogate pair fails on
                // its first half, since both halves are above 255.
                if (tmpCharValue > 255)
                    return false;
                idx++;
            }

            return true;
        }

        /// <summary>
        /// GSM 7-Bit 編碼 轉 Ascii7Bit 編碼
        /// </summary>
        /// <param name="tmpSourceBytes"></param>
        /// <param name="tmpResultBytes"></param>
        /// <returns>轉換後資料長度</returns>
        public static int GSMToASCIIBytes(byte[] tmpSourceBytes, out byte[] tmpResultBytes)
        {
            // Converts GSM 7-bit character codes, one per byte and already unpacked, to
            // single-byte text codes. It returns the output length, which can be shorter than the
            // input because an escape pair collapses to one byte.
            List<byte> ResultBytes = new List<byte>(); ;
            tmpResultBytes = null;

            int DataIndex = 0;
            // The bytes copied unchanged are line feed, carriage return and the ranges listed.
            // 0x24, 0x40 and 0x5B to 0x60 are kept out of those ranges because they have their own
            // entries in the table below.
            while (DataIndex < tmpSourceBytes.Length)
            {
                // tmp7BitsCodeByteArray[DataIndex]A字元為字元對映在 Ascii 7Bits 編碼屬於 0-27 的 ASCII GSM 碼或 GSM 為擴充碼(GSM 0x1B 字元後面跟著的那個字元)
                if (((tmpSourceBytes[DataIndex] == 0x0a) || // 換行
                    (tmpSourceBytes[DataIndex] == 0x0d) ||  //
                    ((tmpSourceBytes[DataIndex] >= 0x20) && (tmpSourceBytes[DataIndex] <= 0x23)) || // ' ' ~ '#'
                    ((tmpSourceBytes[DataIndex] >= 0x25) && (tmpSourceBytes[DataIndex] <= 0x3f)) ||// '%' ~ '?'
                    ((tmpSourceBytes[DataIndex] >= 0x41) && (tmpSourceBytes[DataIndex] <= 0x5a)) || // 'A' ~ 'Z'
                    ((tmpSourceBytes[DataIndex] >= 0x61) && (tmpSourceBytes[DataIndex] <= 0x7a)) // 'a' ~ 'z'
                   )
                   )
                {

                    ResultBytes.Add(tmpSourceBytes[DataIndex]);
                    DataIndex++;
                    continue;
                }
                // tmp7BitsCodeByteArray[DataIndex]B字元為字元對映在 Ascii 7Bits 編碼但不屬於 ASCII GSM 碼且不為 GSM 的擴充碼(GSM 0x1B 字元後面跟著的那個字元)
                else
                {
                    // GSM 7-Bit 編碼 爲 ASCII 7-Bit 碼
                    if (tmpSourceBytes[DataIndex] == 0x1b)
                    {
                        // 表示 GSM 7-Bit 擴充碼
                        if (DataIndex + 1 < tmpSourceBytes.Length)
                        {
                            // A recognised escape pair becomes one output byte and both input
                            // bytes are consumed, for example 0x1B 0x28 gives 0x7B. An
                            // unrecognised second byte falls out of this switch, 0x1B itself is
                            // copied by the default case, and the next byte is then handled on its
                            // own.
                            switch (tmpSourceBytes[DataIndex+1])
                            {
                                case 0x0a:  //0x1B 0x0a (12 Esc–Form Feed) ‘\f’ 
                                    ResultBytes.Add(0x0c);
                                    DataIndex += 2;
                                    continue;
                                case 0x14:  //0x1B 0x­14 (20 Esc–Circumflex) ’^’ 
                                    ResultBytes.Add(0x5e);
                                    DataIndex += 2;
                                    continue;
                                case 0x28:  //0x1B 0x­28 (40 Esc–Left Curly Bracket) ’{’ 
                                    ResultBytes.Add(0x7b);
                                    DataIndex+=2;
                                    continue;
                                case 0x29:  //0x1B 0x­29 (41 Esc–Right Curly Bracket) ’}’ 
                                    ResultBytes.Add(0x7d);
                                    DataIndex+=2;
                                    continue;
                                case 0x2f:  //0x1B 0x­2F (47 Esc–Reverse Solidus) ’\’ 
                                    ResultBytes.Add(0x5c);
                                    DataIndex+=2;
                                    continue;
                                case 0x3c:  //0x1B 0x­3C (60 Esc–Left Square Bracket) ’[’ 
                                    ResultBytes.Add(0x5b);
                                    DataIndex+=2;
                                    continue;
                                case 0x3d:  //0x1B 0x­3D (61 Esc–Tilde) ’~’ 
                                    ResultBytes.Add(0x7e);
                                    DataIndex+=2;
                                    continue;
                                case 0x3e:  //0x1B 0x­3E (62 Esc–Right Square Bracket) ’]’ 
                                    ResultBytes.Add(0x5d);
                                    DataIndex+=2;
                                    continue;
                                case 0x40:  //0x1B 0x­40 (64 Esc–Vertical Line) ’|’ 
                                    ResultBytes.Add(0x7c);
                                    DataIndex+=2;
                                    continue;
                            }
                        }
                    }

                    // Single-byte mapping. A 0x1B at the very end of the input has no partner,
                    // reaches this switch, and is copied unchanged by the default case.
                    switch (tmpSourceBytes[DataIndex])
                    {
                        case 0x00: ResultBytes.Add(0x40); break; //  0 ’@’ 
                        case 0x01: ResultBytes.Add(0xa3); break; //  1 ’£’ 
                        case 0x02: ResultBytes.Add(0x24); break; //  2 ’$’ 
                        case 0x03: ResultBytes.Add(0xa5); break; //  3 ’¥’  
                        case 0x04: ResultBytes.Add(0xe8); break; //  4 ’è’  
                        case 0x05: ResultBytes.Add(0xe9); break; //  5 ’é’  
                        case 0x06: ResultBytes.Add(0xf9); break; //  6 ’ù’    
                        case 0x07: ResultBytes.Add(0xec); break; //  7 ’ì’    
                        case 0x08: ResultBytes.Add(0xf2); break; //  8 ’ò’    
                        case 0x09: ResultBytes.Add(0xc7); break; //  9 ’Ç’   
                        case 0x0b: ResultBytes.Add(0xd8); break; // 11  ’Ø’
                        case 0x0c: ResultBytes.Add(0xf8); break; // 12  ’ø’ 
                        //	+ ' ' LF	0x0a	10	Line Feed
                        //  + ' ' CR	0x0d	13	Carriage Return
                        case 0x0e: ResultBytes.Add(0xc5); break; // 14  ’Å’ 
                        case 0x0f: ResultBytes.Add(0xe5); break; // 15  ’å’ 
                        //	+ '_'	0x11	17	Low line
                        case 0x11: ResultBytes.Add(0x5f); break; // 17  ’_’ 
                        case 0x1c: ResultBytes.Add(0xc6); break; // 28  ‘Æ’ 
                        case 0x1d: ResultBytes.Add(0xe6); break; // 29  ‘æ’ 
                        case 0x1e: ResultBytes.Add(0xdf); break; // 30  ‘ß’ 
                        case 0x1f: ResultBytes.Add(0xc9); break; // 31  ‘É’   
                        //	+ '¤'	0x24	36	currency symbol
                        //	+ '¡'	0x40	64	inverted exclamation mark
                        //	+ 'ä'	0x7B	123	LATIN SMALL LETTER A WITH DIAERESIS
                        //	+ 'ö'	0x7c	124	LATIN SMALL LETTER O WITH DIAERESIS
                        //	+ 'ñ'	0x7d	125	LATIN SMALL LETTER N WITH TILDE
                        //	+ 'ü'	0x7e	126	LATIN SMALL LETTER U WITH DIAERESIS
                        //	+ 'à'	0x7F	127	LATIN SMALL LETTER A WITH GRAVE
                        case 0x24: ResultBytes.Add(0xa4); break; //  36  ‘¤’ 
                        case 0x5b: ResultBytes.Add(0xc4); break; //  91  ‘Ä’ 
                        case 0x5c: ResultBytes.Add(0xd6); break; //  92  ‘Ö’ 
                        case 0x5d: ResultBytes.Add(0xd1); break; //  93  ‘Ñ’ 
                        case 0x5e: ResultBytes.Add(0xdc); break; //  94  ‘Ü’ 
                        case 0x5f: ResultBytes.Add(0xa7); break; //  95  ‘§’ 
                        case 0x60: ResultBytes.Add(0xbf); break; //  96  ‘¿’ 
                        case 0x40: ResultBytes.Add(0xa1); break; //  64  ‘¡’ 
                        case 0x7B: ResultBytes.Add(0xe4); break; // 123  ‘ä’ 
                        case 0x7c: ResultBytes.Add(0xf6); break; // 124  ‘ö’ 
                        case 0x7d: ResultBytes.Add(0xf1); break; // 125  ‘ñ’ 
                        case 0x7e: ResultBytes.Add(0xfc); break; // 126  ‘ü’ 
                        case 0x7f: ResultBytes.Add(0xe0); break; // 127  ‘à’ 
                        // Any code not listed, including the unused control values, is passed
                        // through unchanged rather than rejected.
                        default: ResultBytes.Add(tmpSourceBytes[DataIndex]); break;
                    }
                    DataIndex++;
                }
            }

            // A ToArray copy is handed out, so callers get an array of exactly the converted
            // length.
            tmpResultBytes = ResultBytes.ToArray();
            return tmpResultBytes.Length;
        }


        /// <summary>
        /// Ascii7Bit 編碼 轉 GSM 7-Bit 編碼
        /// </summary>
        /// <param name="tmpSourceBytes"></param>
        /// <param name="tmpResultBytes"></param>
        /// <returns></returns>
        public static int ASCIIToGSMBytes(byte[] tmpSourceBytes, out byte[] tmpResultBytes)
        {
            // The reverse of GSMToASCIIBytes. Nine characters expand to a 0x1B escape pair, so the
            // output can be longer than the input; for example {a} (0x7B 0x61 0x7D) becomes 0x1B
            // 0x28 0x61 0x1B 0x29, a length of 5.
            List<byte> ResultBytes = new List<byte>();

            int DataIndex = 0;
            while (DataIndex < tmpSourceBytes.Length)
            {
                // tmp7BitsCodeByteArray[DataIndex]A字元為字元對映在 Ascii 7Bits 編碼屬於 0-27 的 ASCII GSM 碼或 GSM 為擴充碼(GSM 0x1B 字元後面跟著的那個字元)
                if (((tmpSourceBytes[DataIndex] == 0x0a) || // 換行
                    (tmpSourceBytes[DataIndex] == 0x0d) ||  //
                    ((tmpSourceBytes[DataIndex] >= 0x20) && (tmpSourceBytes[DataIndex] <= 0x23)) || // ' ' ~ '#'
                    ((tmpSourceBytes[DataIndex] >= 0x25) && (tmpSourceBytes[DataIndex] <= 0x3f)) ||// '%' ~ '?'
                    ((tmpSourceBytes[DataIndex] >= 0x41) && (tmpSourceBytes[DataIndex] <= 0x5a)) || // 'A' ~ 'Z'
                    ((tmpSourceBytes[DataIndex] >= 0x61) && (tmpSourceBytes[DataIndex] <= 0x7a)) // 'a' ~ 'z'
                   )
                   )
                {
                    ResultBytes.Add(tmpSourceBytes[DataIndex]);
                    DataIndex++;
                    continue;
                }
                // tmp7BitsCodeByteArray[DataIndex]B字元為字元對映在 Ascii 7Bits 編碼但不屬於 ASCII GSM 碼且不為 GSM 的擴充碼(GSM 0x1B 字元後面跟著的那個字元)
                else
                {
                    // ASCII 7-Bit 碼 爲 GSM 7-Bit 編碼
                    switch (tmpSourceBytes[DataIndex])
                    {
                        // Each of these cases writes two bytes, which is why the result is built
                        // in a list instead of a fixed-size array.
                        case 0x0c:
                            ResultBytes.Add(0x1b);
                            ResultBytes.Add(0x0a);
                            break;
                        case 0x5e:
                            ResultBytes.Add(0x1b);
                            ResultBytes.Add(0x14);
                            break;
                        case 0x7b:
                            ResultBytes.Add(0x1b);
                            ResultBytes.Add(0x28);
                            break;
                        case 0x7d:
                            ResultBytes.Add(0x1b);
                            ResultBytes.Add(0x29);
                            break;
                        case 0x5c:
                            ResultBytes.Add(0x1b);
                            ResultBytes.Add(0x2f);
                            break;
                        case 0x5b:
                            ResultBytes.Add(0x1b);
                            ResultBytes.Add(0x3c);
                            break;
                        case 0x7e:
                            ResultBytes.Add(0x1b);
                            ResultBytes.Add(0x3d);
                            break;
                        case 0x5d:
                            ResultBytes.Add(0x1b);
                            ResultBytes.Add(0x3e);
                            break;
                        case 0x7c:
                            ResultBytes.Add(0x1b);
                            ResultBytes.Add(0x40);
                            break;
                        case 0x40: ResultBytes.Add(0x00); break; //  0 ’@’ 
                        case 0xa3: ResultBytes.Add(0x01); break; //  1 ’£’ 
                        case 0x24: ResultBytes.Add(0x02); break; //  2 ’$’ 
                        case 0xa5: ResultBytes.Add(0x03); break; //  3 ’¥’  
                        case 0xe8: ResultBytes.Add(0x04); break; //  4 ’è’  
                        case 0xe9: ResultBytes.Add(0x05); break; //  5 ’é’  
                        case 0xf9: ResultBytes.Add(0x06); break; //  6 ’ù’    
                        case 0xec: ResultBytes.Add(0x07); break; //  7 ’ì’    
                        case 0xf2: ResultBytes.Add(0x08); break; //  8 ’ò’    
                        case 0xc7: ResultBytes.Add(0x09); break; //  9 ’Ç’   
                        case 0xd8: ResultBytes.Add(0x0b); break; // 11  ’Ø’
                        case 0xf8: ResultBytes.Add(0x0c); break; // 12  ’ø’ 
                        //	+ ' ' LF	0x0a	10	Line Feed
                        //  + ' ' CR	0x0d	13	Carriage Return
                        case 0xc5: ResultBytes.Add(0x0e); break; // 14  ’Å’ 
                        case 0xe5: ResultBytes.Add(0x0f); break; // 15  ’å’ 
                        //	+ '_'	0x11	17	Low line
                        case 0x5f: ResultBytes.Add(0x11); break; // 17  ’_’ 
                        case 0xc6: ResultBytes.Add(0x1c); break; // 28  ‘Æ’ 
                        case 0xe6: ResultBytes.Add(0x1d); break; // 29  ‘æ’ 
                        case 0xdf: ResultBytes.Add(0x1e); break; // 30  ‘ß’ 
                        case 0xc9: ResultBytes.Add(0x1f); break; // 31  ‘É’   
                        //	+ '¤'	0x24	36	currency symbol
                        //	+ '¡'	0x40	64	inverted exclamation mark
                        //	+ 'ä'	0x7B	123	LATIN SMALL LETTER A WITH DIAERESIS
                        //	+ 'ö'	0x7c	124	LATIN SMALL LETTER O WITH DIAERESIS
                        //	+ 'ñ'	0x7d	125	LATIN SMALL LETTER N WITH TILDE
                        //	+ 'ü'	0x7e	126	LATIN SMALL LETTER U WITH DIAERESIS
                        //	+ 'à'	0x7F	127	LATIN SMALL LETTER A WITH GRAVE
                        case 0xa4: ResultBytes.Add(0x24); break; //  36 ‘¤’ 
                        case 0xc4: ResultBytes.Add(0x5b); break; //  91 ‘Ä’ 
                        case 0xd6: ResultBytes.Add(0x5c); break; //  92 ‘Ö’ 
                        case 0xd1: ResultBytes.Add(0x5d); break; //  93 ‘Ñ’ 
                        case 0xdc: ResultBytes.Add(0x5e); break; //  94 ‘Ü’ 
                        case 0xa7: ResultBytes.Add(0x5f); break; //  95 ‘§’ 
                        case 0xbf: ResultBytes.Add(0x60); break; //  96 ‘¿’ 
                        case 0xa1: ResultBytes.Add(0x40); break; //  64 ‘¡’ 
                        case 0xe4: ResultBytes.Add(0x7b); break; // 123 ‘ä’ 
                        case 0xf6: ResultBytes.Add(0x7c); break; // 124 ‘ö’ 
                        case 0xf1: ResultBytes.Add(0x7d); break; // 125 ‘ñ’ 
                        case 0xfc: ResultBytes.Add(0x7e); break; // 126 ‘ü’ 
                        case 0xe0: ResultBytes.Add(0x7f); break; // 127 ‘à’ 
                        // Codes with no GSM entry are copied unchanged instead of being replaced
                        // or rejected.
                        default: ResultBytes.Add(tmpSourceBytes[DataIndex]); break;
                    }
                    DataIndex++;
                }
            }

            // The returned count is the converted length, which callers need because escapes make
            // it differ from the input length.
            tmpResultBytes = ResultBytes.ToArray();
            return tmpResultBytes.Length;
        }

        /// <summary>
        /// 把資料依 7 位元編碼轉換成 8 位元編碼
        /// </summary>
        /// <param name="tmp7BitsCodeByteArray"></param>
        /// <param name="tmp7BitsCodeLength"></param>
        /// <returns></returns>
        public static byte[] Code7BitsTo8Bits(byte[] tmp7BitsCodeByteArray, int tmp7BitsCodeLength)
        {
            // Unpacks GSM septets: every 7 packed bytes yield 8 characters. Example: packed 0xE8
            // 0x34 with length 2 gives 0x68 0x69. The loop stops when tmp7BitsCodeLength
            // characters have been produced or the input runs out.
            List<byte> Code8BitsByteList = new List<byte>();
            Code8BitsByteList.Clear();

            for (int i = 0; i < tmp7BitsCodeByteArray.Length; i++)
            {
                // bv is the position within each 7-byte group; at position 0 a whole extra
                // character starts in the current byte.
                int bv = i % 7; // 目前處理到 7 個 Bytes 中的第幾個 Byte 
                UInt16 MergeData;
                if (i == (tmp7BitsCodeByteArray.Length - 1))
                {
                    // 若是最後一位了，只能讀取一個 Byte
                    MergeData = tmp7BitsCodeByteArray[i];
                }
                else
                {
                    // BitConverter reads byte i as the low half and byte i+1 as the high half on
                    // little-endian hosts, so a character split across two bytes can be taken with
                    // one shift.
                    MergeData = System.BitConverter.ToUInt16(tmp7BitsCodeByteArray, i);
                }

                // At the start of a group the low 7 bits of the byte are a full character; its top
                // bit belongs to the next character, which the shift below picks up.
                if (bv == 0)
                {
                    // 第一個 Byte , 前面沒有資料
                    byte result = (byte)((MergeData) & 0x7F);
                    Code8BitsByteList.Add(result);
                    if (i == (tmp7BitsCodeByteArray.Length - 1) || Code8BitsByteList.Count >= tmp7BitsCodeLength)
                    {
                        break;
                    }
                }
                // The shift grows by one with each character; for example after 1 character it is
                // 1, so the next character comes from bit 7 of byte i plus the low 6 bits of byte
                // i+1.
                int shift = Code8BitsByteList.Count & 0x07;

                // Example: 0x34E8 shifted right by 7 and masked gives 0x69. At the last input byte
                // the high half is zero, so missing bits read as 0.
                byte result2 = (byte)((MergeData >> (8 - shift)) & 0x7F);

                Code8BitsByteList.Add(result2);

                // The length limit stops trailing fill bits in the last packed byte from being
                // decoded as an extra character.
                if (Code8BitsByteList.Count >= tmp7BitsCodeLength)
                {
                    break;
                }
            }
            return Code8BitsByteList.ToArray();
        }

        /// <summary>
        /// 把資料依 8 位元編碼轉 7 位元編碼
        /// </summary>
        /// <param name="tmp8BitsCodeByteArray"></param>
        /// <returns></returns>
        public static byte[] Code8BitsTo7Bits(byte[] tmp8BitsCodeByteArray)
        {
            // Packs 7-bit codes into septets: each group of 8 input bytes becomes 7 output bytes.
            // Example: 0x68 0x69 gives 0xE8 0x34, which Code7BitsTo8Bits turns back into the
            // original pair.
            List<byte> Code7BitsByteList = new List<byte>();
            Code7BitsByteList.Clear();

            int len = tmp8BitsCodeByteArray.Length;
            for (int i = 0; i < len; i++)
            {
                byte data = tmp8BitsCodeByteArray[i];
                // index is the position in a group of 8; index 0 starts a new output byte holding
                // the whole code.
                int index = i & 0x07;

                if (index == 0)
                {
                    Code7BitsByteList.Add(data);
                }
                else
                {
                    UInt16 MergeData = data;
                    // Moves the new code up so its low bits fill the free top bits of the previous
                    // output byte and its remaining bits land in the high half.
                    MergeData = (UInt16)(MergeData << (8 - index));

                    UInt32 IBit = Code7BitsByteList[Code7BitsByteList.Count - 1];
                    // The mask keeps the bits of the previous output byte that are already filled,
                    // for example 0x7F at index 1, and clears its unused top bits before the
                    // merge.
                    byte mask = (byte)(0xff >> index);
                    MergeData = (ushort)(MergeData | (IBit & mask));

                    Code7BitsByteList[Code7BitsByteList.Count - 1] = (byte)(MergeData & 0xff);
                    // At index 7 the code fits entirely into the previous byte, so no new byte is
                    // started; this is where 8 codes shrink to 7 bytes.
                    if (index < 7)
                    {
                        Code7BitsByteList.Add((byte)(MergeData >> 8));
                    }
                }
            }

            return Code7BitsByteList.ToArray();
        }

        /// <summary>
        /// 取得一個位元組的高 4 位元
        /// </summary>
        /// <param name="tmpByteData"></param>
        /// <returns></returns>
        public static byte GetHighNibble(byte tmpByteData)
        {
            // Shifts the top four bits down, for example 0xA5 gives 0x0A.
            return (byte)(tmpByteData >> 4);
        }

        /// <summary>
        /// 取得一個位元組的低 4 位元
        /// </summary>
        /// <param name="tmpByteData"></param>
        /// <returns></returns>
        public static byte GetLowNibble(byte tmpByteData)
        {
            // Masks off the top four bits, for example 0xA5 gives 0x05.
            return (byte)(tmpByteData & 0x0f);
        }

        #endregion

    }

}

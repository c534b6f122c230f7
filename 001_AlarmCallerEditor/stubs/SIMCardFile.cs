// Stand-in for the SIM card in the reader: answers the GSM 11.11 commands the program sends
// (SELECT, GET RESPONSE, STATUS, READ BINARY, READ RECORD, UPDATE RECORD, VERIFY, CHANGE,
// DISABLE and ENABLE CHV) from a plain text file that a person can read and edit. Every update
// and PIN change is written back to that file. Only CHV1 is kept.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

public class SIMCardFile {
    private const int MaxTries = 3;

    private class ElementaryFile {
        public string Path;            // "7F10/6F3A"
        public bool IsRecordFile;      // linear fixed, else transparent
        public bool NeedsCHV1;         // read and update need CHV1 while it is enabled
        public List<byte[]> Records = new List<byte[]>();
        public int Size { get { return Records.Sum(r => r.Length); } }
    }

    private readonly string mFilePath;
    private readonly List<ElementaryFile> mFiles = new List<ElementaryFile>();
    private string mPIN = "";
    private bool mbPINEnabled;
    private int mTries = MaxTries;
    private bool mbVerified;
    private string mCurrentDF = "3F00";
    private ElementaryFile mCurrentEF;
    private byte[] mLastResponse = new byte[0];

    /// <summary>
    /// The file holds "CHV1 &lt;pin&gt; enabled|disabled &lt;tries&gt;", then for each elementary file a
    /// header "[DF/EF binary|records ALW|CHV1]" followed by its contents in hex, one record a line.
    /// Blank lines and lines starting with # are skipped.
    /// </summary>
    public SIMCardFile(string tmpFilePath) {
        mFilePath = tmpFilePath;
        ElementaryFile tmpFile = null;
        foreach (string tmpRawLine in File.ReadAllLines(tmpFilePath)) {
            string tmpLine = tmpRawLine.Trim();
            if (tmpLine.Length == 0 || tmpLine.StartsWith("#")) continue;
            string[] tmpWords = tmpLine.Trim('[', ']').Split((char[])null, StringSplitOptions.RemoveEmptyEntries);
            if (tmpWords[0] == "CHV1") {
                mPIN = tmpWords[1];
                mbPINEnabled = tmpWords[2] == "enabled";
                mTries = int.Parse(tmpWords[3]);
            } else if (tmpLine.StartsWith("[")) {
                tmpFile = new ElementaryFile { Path = tmpWords[0].ToUpper(), IsRecordFile = tmpWords[1] == "records", NeedsCHV1 = tmpWords[2] == "CHV1" };
                mFiles.Add(tmpFile);
            } else {
                tmpFile.Records.Add(ParseHex(tmpLine));
            }
        }
    }

    private static byte[] ParseHex(string tmpText) {
        string tmpHex = new string(tmpText.Where(c => !char.IsWhiteSpace(c)).ToArray());
        byte[] tmpBytes = new byte[tmpHex.Length / 2];
        for (int i = 0; i < tmpBytes.Length; i++) tmpBytes[i] = byte.Parse(tmpHex.Substring(i * 2, 2), NumberStyles.HexNumber);
        return tmpBytes;
    }

    private void Save() {
        StringBuilder tmpText = new StringBuilder();
        tmpText.AppendLine("# SIM card stand-in: the PIN state, then each file as [DF/EF structure access] and its");
        tmpText.AppendLine("# contents in hex, one record a line.");
        tmpText.AppendLine(string.Format("CHV1 {0} {1} {2}", mPIN, mbPINEnabled ? "enabled" : "disabled", mTries));
        foreach (ElementaryFile tmpFile in mFiles) {
            tmpText.AppendLine(string.Format("[{0} {1} {2}]", tmpFile.Path, tmpFile.IsRecordFile ? "records" : "binary", tmpFile.NeedsCHV1 ? "CHV1" : "ALW"));
            foreach (byte[] tmpRecord in tmpFile.Records) tmpText.AppendLine(BitConverter.ToString(tmpRecord).Replace("-", " "));
        }
        File.WriteAllText(mFilePath, tmpText.ToString());
    }

    private static APDUResponse Answer(byte tmpSW1, byte tmpSW2, byte[] tmpData = null) {
        return new APDUResponse(tmpData, tmpSW1, tmpSW2);
    }

    public APDUResponse Transmit(APDUCommand tmpCommand) {
        if (tmpCommand.Class != 0xA0) return Answer(0x6E, 0x00);
        switch (tmpCommand.Ins) {
            case 0xA4: return Select(tmpCommand);
            case 0xC0: return Answer(0x90, 0x00, Take(mLastResponse, tmpCommand.P3));
            case 0xF2: return Answer(0x90, 0x00, Take(DirectoryResponse(mCurrentDF), tmpCommand.P3));
            case 0xB0: return ReadBinary(tmpCommand);
            case 0xB2:
            case 0xDC: return ReadOrUpdateRecord(tmpCommand);
            case 0x20:
            case 0x24:
            case 0x26:
            case 0x28: return CHVCommand(tmpCommand);
            default: return Answer(0x6D, 0x00);
        }
    }

    private static byte[] Take(byte[] tmpBytes, byte tmpLength) {
        return tmpBytes.Take(tmpLength == 0 ? tmpBytes.Length : tmpLength).ToArray();
    }

    /// <summary>
    /// The master file and the two directories can be selected from anywhere; an elementary file
    /// only from its own directory. The answer is 9F and the length of the header that GET
    /// RESPONSE then gives.
    /// </summary>
    private APDUResponse Select(APDUCommand tmpCommand) {
        if (tmpCommand.Data == null || tmpCommand.Data.Length != 2) return Answer(0x67, 0x02);
        string tmpID = tmpCommand.Data[0].ToString("X2") + tmpCommand.Data[1].ToString("X2");
        if (tmpID == "3F00" || tmpID == "7F10" || tmpID == "7F20") {
            mCurrentDF = tmpID;
            mCurrentEF = null;
            mLastResponse = DirectoryResponse(tmpID);
        } else {
            ElementaryFile tmpFile = mFiles.FirstOrDefault(f => f.Path == mCurrentDF + "/" + tmpID);
            if (tmpFile == null) return Answer(0x94, 0x04);
            mCurrentEF = tmpFile;
            mLastResponse = FileResponse(tmpFile);
        }
        return Answer(0x9F, (byte)mLastResponse.Length);
    }

    /// <summary>
    /// The 26-byte directory header: file ID, type, CHV1 disabled flag in byte 13 and CHV1's
    /// state in byte 18 (initialised, remaining tries in the low nibble).
    /// </summary>
    private byte[] DirectoryResponse(string tmpID) {
        byte[] tmpHeader = new byte[26];
        tmpHeader[4] = byte.Parse(tmpID.Substring(0, 2), NumberStyles.HexNumber);
        tmpHeader[5] = byte.Parse(tmpID.Substring(2, 2), NumberStyles.HexNumber);
        tmpHeader[6] = (byte)(tmpID == "3F00" ? 0x01 : 0x02);
        tmpHeader[12] = 13;
        tmpHeader[13] = (byte)(mbPINEnabled ? 0x00 : 0x80);
        tmpHeader[15] = (byte)mFiles.Count(f => f.Path.StartsWith(tmpID + "/"));
        tmpHeader[16] = 1;
        tmpHeader[18] = (byte)(0x80 | mTries);
        tmpHeader[19] = 0x8A;
        return tmpHeader;
    }

    /// <summary>
    /// The 15-byte elementary file header: size in bytes 2-3, access conditions in 8-10,
    /// structure in 13 and record length in 14.
    /// </summary>
    private static byte[] FileResponse(ElementaryFile tmpFile) {
        byte tmpAccess = (byte)(tmpFile.NeedsCHV1 ? 0x11 : 0x00);
        return new byte[] {
            0, 0, (byte)(tmpFile.Size >> 8), (byte)tmpFile.Size,
            byte.Parse(tmpFile.Path.Substring(5, 2), NumberStyles.HexNumber), byte.Parse(tmpFile.Path.Substring(7, 2), NumberStyles.HexNumber),
            0x04, 0, tmpAccess, 0x44, 0x44, 0x01, 0x02,
            (byte)(tmpFile.IsRecordFile ? 0x01 : 0x00), (byte)(tmpFile.IsRecordFile ? tmpFile.Records[0].Length : 0) };
    }

    private APDUResponse CheckAccess(bool tmpbRecordFile) {
        if (mCurrentEF == null) return Answer(0x94, 0x00);
        if (mCurrentEF.IsRecordFile != tmpbRecordFile) return Answer(0x94, 0x08);
        if (mCurrentEF.NeedsCHV1 && mbPINEnabled && !mbVerified) return Answer(0x98, 0x04);
        return null;
    }

    private APDUResponse ReadBinary(APDUCommand tmpCommand) {
        APDUResponse tmpRefusal = CheckAccess(false);
        if (tmpRefusal != null) return tmpRefusal;
        byte[] tmpData = mCurrentEF.Records[0];
        int tmpOffset = (tmpCommand.P1 << 8) | tmpCommand.P2;
        int tmpLength = tmpCommand.P3 == 0 ? 256 : tmpCommand.P3;
        if (tmpOffset + tmpLength > tmpData.Length) return Answer(0x67, (byte)(tmpData.Length - Math.Min(tmpOffset, tmpData.Length)));
        return Answer(0x90, 0x00, tmpData.Skip(tmpOffset).Take(tmpLength).ToArray());
    }

    /// <summary>
    /// Absolute mode only (P2 = 04); P1 is the record number from 1 and P3 the record length.
    /// </summary>
    private APDUResponse ReadOrUpdateRecord(APDUCommand tmpCommand) {
        APDUResponse tmpRefusal = CheckAccess(true);
        if (tmpRefusal != null) return tmpRefusal;
        if (tmpCommand.P2 != 0x04) return Answer(0x6B, 0x00);
        if (tmpCommand.P1 < 1 || tmpCommand.P1 > mCurrentEF.Records.Count) return Answer(0x94, 0x02);
        byte[] tmpRecord = mCurrentEF.Records[tmpCommand.P1 - 1];
        if (tmpCommand.P3 != tmpRecord.Length) return Answer(0x67, (byte)tmpRecord.Length);
        if (tmpCommand.Ins == 0xB2) return Answer(0x90, 0x00, (byte[])tmpRecord.Clone());

        if (tmpCommand.Data == null || tmpCommand.Data.Length != tmpRecord.Length) return Answer(0x67, (byte)tmpRecord.Length);
        mCurrentEF.Records[tmpCommand.P1 - 1] = (byte[])tmpCommand.Data.Clone();
        Save();
        return Answer(0x90, 0x00);
    }

    private bool IsPIN(byte[] tmpData, int tmpOffset) {
        for (int i = 0; i < 8; i++) {
            byte tmpExpected = i < mPIN.Length ? (byte)mPIN[i] : (byte)0xFF;
            if (tmpData[tmpOffset + i] != tmpExpected) return false;
        }
        return true;
    }

    /// <summary>
    /// VERIFY (20), CHANGE (24), DISABLE (26) and ENABLE (28) CHV1. A wrong PIN costs a try and
    /// answers 98 04, 98 40 once no try is left; a blocked CHV1 answers 98 40 to every command,
    /// and a command that contradicts the enabled state 98 08.
    /// </summary>
    private APDUResponse CHVCommand(APDUCommand tmpCommand) {
        int tmpLength = tmpCommand.Ins == 0x24 ? 16 : 8;
        if (tmpCommand.P2 != 0x01) return Answer(0x6B, 0x00);
        if (tmpCommand.P3 != tmpLength || tmpCommand.Data == null || tmpCommand.Data.Length != tmpLength) return Answer(0x67, (byte)tmpLength);
        if (mTries == 0) return Answer(0x98, 0x40);
        if (mbPINEnabled == (tmpCommand.Ins == 0x28)) return Answer(0x98, 0x08);

        if (!IsPIN(tmpCommand.Data, 0)) {
            mTries--;
            mbVerified = false;
            Save();
            return Answer(0x98, (byte)(mTries == 0 ? 0x40 : 0x04));
        }
        mTries = MaxTries;
        mbVerified = true;
        if (tmpCommand.Ins == 0x24) mPIN = Encoding.ASCII.GetString(tmpCommand.Data.Skip(8).TakeWhile(b => b != 0xFF).ToArray());
        if (tmpCommand.Ins == 0x26) mbPINEnabled = false;
        if (tmpCommand.Ins == 0x28) mbPINEnabled = true;
        Save();
        return Answer(0x90, 0x00);
    }
}

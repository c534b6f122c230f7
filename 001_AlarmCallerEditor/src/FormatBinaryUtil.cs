/*
 * Turns a byte array into uppercase two-digit hex with separators chosen by the caller, and
 * returns "" for null or empty input.
 */
using System.Text;

namespace AlarmCallerEditor {
    public class FormatBinaryUtil {

        //格式化二进制字节数组为字符串
        public static string FormatBinaryToHexString(byte[] tmpBinBytes, string tmpDelimiterForByte, string tmpDelimiterFor8Byte, string tmpDelimiterFor16Byte) {
            StringBuilder sb = new StringBuilder();
            if((tmpBinBytes == null) || (tmpBinBytes.Length <= 0)) return "";
            // With "-", "|" and "\n", bytes 00 to 08 give "00-01-02-03-04-05-06-07|08"; a group
            // delimiter is added even after a final byte at a multiple of 8.
            for(int i = 0; i < tmpBinBytes.Length; i++) {
                sb.AppendFormat("{0:X02}", tmpBinBytes[i]);
                if((i + 1) % 16 == 0) sb.Append(tmpDelimiterFor16Byte);
                else if((i + 1) % 8 == 0) sb.Append(tmpDelimiterFor8Byte);
                else if((i + 1) < tmpBinBytes.Length) sb.Append(tmpDelimiterForByte);
            }
            return sb.ToString();
        }

    }
}

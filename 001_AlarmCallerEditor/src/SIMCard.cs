using System;
using System.Linq;
using System.Text;

using System.Windows.Forms;

namespace AlarmCallerEditor
{
	public static class APDUUtil
	{
		// File IDs for gsm files.
		public const short FileIDForTELCOM = 0x7F10;
		public const short FileIDForADN = 0x6F3A;
		public const short FileIDForSMS = 0x6F3C;
		public const short FileIDForSMSP = 0x6F42;
		public const short FileIDForGSM = 0x7F20;
		public const short FileIDForIMSI = 0x6F07;
		public const short FileIDForICCID = 0x2FE2;
		public const short FileIDForMSISDN = 0x6F40;

		public static bool Select(ICard tmpICard, short tmpFileID, out APDUResponse tmpAPDUResponse, out string tmpErrorMessage)
		{
			tmpAPDUResponse = null;
			tmpErrorMessage = null;

			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.Select() error: ICard is null.";
				return false;
			}

			APDUCommand tmpAPDUCommand;

			byte[] tmpBytes, tmpSwapBytes;
			byte tmpByteTemp;

			// BitConverter yields the host's byte order (little-endian on Windows), so the two
			// bytes are swapped to put the file ID high byte first as the card expects. Example:
			// 0x6F3A becomes { 0x6F, 0x3A }.
			tmpSwapBytes = BitConverter.GetBytes(tmpFileID);
			tmpByteTemp = tmpSwapBytes[0];
			tmpSwapBytes[0] = tmpSwapBytes[1];
			tmpSwapBytes[1] = tmpByteTemp;
			tmpBytes = tmpSwapBytes;

			// Class byte 0xA0 with instruction 0xA4 is the GSM Select command; P1 and P2 stay zero
			// and the two file ID bytes are the data.
			tmpAPDUCommand = new APDUCommand(0xA0, 0xA4,
				0x00, 0x00, tmpBytes, (byte)tmpBytes.Length);
			try
			{
				tmpAPDUResponse = tmpICard.Transmit(tmpAPDUCommand);
			}
			catch (Exception)
			{
				tmpErrorMessage = "APDUUtil.Select() error: SIM Card failed.";
				return false;
			}

			// To get command result. Windows Card Reader
			// (CardMan 5121 PCMCIA Reader) goes here.
			if (0x90 == tmpAPDUResponse.SW1 && 0 == tmpAPDUResponse.SW2)
			{
				return true;
			}
			// To get command result. (CardMan 5321 USB Reader).
			else if (0x9F == tmpAPDUResponse.SW1 && 0 != tmpAPDUResponse.SW2
				&&
				0x04 != tmpAPDUResponse.SW2)
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		public static bool ReadRecord(ICard tmpICard,
			byte tmpRecordNo,
			byte tmpRecordLength,
			out APDUResponse tmpApduResponse,
			out string tmpErrorMessage)
		{
			tmpApduResponse = null;
			tmpErrorMessage = null;

			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.ReadRecord error: ICard is null.";
				return false;
			}

			APDUCommand tmpAPDUCommand;
			// P2 0x04 selects absolute record mode, so tmpRecordNo is the 1-based record number in
			// the currently selected file.
			tmpAPDUCommand = new APDUCommand(0xA0, 0xB2,
				tmpRecordNo, 0x04, null, tmpRecordLength);
			tmpApduResponse = tmpICard.Transmit(tmpAPDUCommand);

			// To get command result. Windows Card Reader
			// (CardMan 5121 PCMCIA Reader) goes here.
			if (0x90 == tmpApduResponse.SW1 && 0 == tmpApduResponse.SW2)
			{
				return true;
			}

			return false;
		}

		public static bool WriteRecord(ICard tmpICard,
			byte tmpRecordNo,
			byte tmpRecordLength,
			byte[] tmpDataBytes,
			out APDUResponse tmpApduResponse,
			out string tmpErrorMessage)
		{
			tmpApduResponse = null;
			tmpErrorMessage = null;

			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.WriteRecord error: ICard is null.";
				return false;
			}

			APDUCommand tmpAPDUCommand;
			// Same absolute mode as ReadRecord; tmpRecordLength is sent as the length and should
			// match tmpDataBytes.
			tmpAPDUCommand = new APDUCommand(0xA0, 0xDC,
				tmpRecordNo, 0x04, tmpDataBytes, tmpRecordLength);
			tmpApduResponse = tmpICard.Transmit(tmpAPDUCommand);

			// To get command result. Windows Card Reader
			// (CardMan 5121 PCMCIA Reader) goes here.
			if (0x90 == tmpApduResponse.SW1 && 0 == tmpApduResponse.SW2)
			{
				return true;
			}

			return false;
		}

		public static bool SelectAndGetResponse(ICard tmpICard,
			short tmpFileID,
			out APDUResponse tmpAPDUResponseForSelect,
			out APDUResponse tmpAPDUResponseForGetResponse,
			out string tmpErrorMessage)
		{
			tmpErrorMessage = null;
			tmpAPDUResponseForSelect = null;
			tmpAPDUResponseForGetResponse = null;

			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.Select() error: ICard is null.";
				return false;
			}

			APDUResponse tmpAPDUResponse;
			string tmpErrorMessageSub;
			bool bResult;

			tmpAPDUResponse = null;
			tmpErrorMessageSub = null;
			bResult = Select(tmpICard,
				tmpFileID, out tmpAPDUResponse, out tmpErrorMessageSub);
			if (false == bResult)
			{
				tmpErrorMessage = "Select [" + tmpFileID.ToString("X02")
					+ "] failed!\n"
					+ tmpErrorMessageSub;
				return false;
			}
			tmpAPDUResponseForSelect = tmpAPDUResponse;

			// Select returns true only for 90 00 or 9F xx with xx not 0 or 4, so the 92, 94 and 6x
			// tests below can only match if Select's rules are widened.
			if (0x92 == tmpAPDUResponse.SW1 &&
				0x40 == tmpAPDUResponse.SW2)
			{
				return false;
			}
			else if (0x94 == tmpAPDUResponse.SW1 &&
				0x04 == tmpAPDUResponse.SW2)
			{
				return false;
			}
			else if (0x67 == tmpAPDUResponse.SW1)
			{
				return false;
			}
			else if (0x6B == tmpAPDUResponse.SW1)
			{
				return false;
			}
			else if (0x6E == tmpAPDUResponse.SW1)
			{
				return false;
			}
			else if (0x6F == tmpAPDUResponse.SW1)
			{
				return false;
			}
			// A reader that fetches the response itself answers 90 00.
			else if (0x90 == tmpAPDUResponse.SW1 && 0 == tmpAPDUResponse.SW2)
			{
				return true;
			}
			else if (0x9F != tmpAPDUResponse.SW1)
			{
				return false;
			}
			else if (0x9F == tmpAPDUResponse.SW1 &&
				0 == tmpAPDUResponse.SW2)
			{
				return true;
			}
			// To get command result. (CardMan 5321 USB Reader).
			else
			{
				// Send "Get Response" command.
				byte tmpGetResponseDataLength;

				// With a 9F reply, SW2 is the count of bytes the card holds, and it is passed
				// unchanged as the Get Response length.
				tmpGetResponseDataLength = tmpAPDUResponse.SW2;

				tmpAPDUResponse = null;
				tmpErrorMessageSub = null;
				bResult = GetResponse(tmpICard,
					tmpGetResponseDataLength,
					out tmpAPDUResponse, out tmpErrorMessageSub);
				if (false == bResult)
				{
					tmpErrorMessage = "GetResponse ["
						+ tmpGetResponseDataLength.ToString("X02")
						+ "] failed!\n" + tmpErrorMessageSub;
					return false;
				}
				tmpAPDUResponseForGetResponse = tmpAPDUResponse;

				if (0x90 == tmpAPDUResponse.SW1 &&
					0 == tmpAPDUResponse.SW2)
				{
					return true;
				}
				else if (0x92 == tmpAPDUResponse.SW1 &&
					0x40 == tmpAPDUResponse.SW2)
				{
					return false;
				}
				else if (0x94 == tmpAPDUResponse.SW1 &&
					0x04 == tmpAPDUResponse.SW2)
				{
					return false;
				}
				else if (0x67 == tmpAPDUResponse.SW1)
				{
					return false;
				}
				else if (0x6B == tmpAPDUResponse.SW1)
				{
					return false;
				}
				else if (0x6E == tmpAPDUResponse.SW1)
				{
					return false;
				}
				else if (0x6F == tmpAPDUResponse.SW1)
				{
					return false;
				}
				else if (0x91 == tmpAPDUResponse.SW1)
				{
					return false;
				}
				else
				{
					return false;
				}
			}
		}

		// Special bytes of binary file is ignored.
		// Read Binary response should be parsed by caller.
		public static bool ReadBinary(ICard tmpICard,
			int tmpOffset, byte tmpLength,
			out APDUResponse tmpApduResponse,
			out string tmpErrorMessage)
		{
			tmpApduResponse = null;
			tmpErrorMessage = null;

			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.ReadRecord error: ICard is null.";
				return false;
			}

			byte tmpP1, tmpP2;
			APDUCommand tmpAPDUCommand;

			// The offset is split over P1 (high byte) and P2 (low byte), so it must lie in
			// 0..0xFFFF. Example: offset 0x0123 gives P1 0x01, P2 0x23. Higher bits are dropped.
			tmpP1 = (byte)(tmpOffset >> 8);
			tmpP2 = (byte)(tmpOffset & 0xFF);
			tmpAPDUCommand = new APDUCommand(0xA0,
				0xB0, tmpP1, tmpP2, null, tmpLength);
			tmpApduResponse = tmpICard.Transmit(tmpAPDUCommand);

			// To get command result. Windows Card Reader
			// (CardMan 5121 PCMCIA Reader) goes here.
			if (0x90 == tmpApduResponse.SW1 && 0 == tmpApduResponse.SW2)
			{
				return true;
			}

			return false;
		}

		// Special bytes of cmd "get response" is ignored.
		// Get Response response should be parsed by caller.
		public static bool GetResponse(ICard tmpICard,
			byte tmpDataLength,
			out APDUResponse tmpApduResponse,
			out string tmpErrorMessage)
		{
			tmpApduResponse = null;
			tmpErrorMessage = null;

			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.GetResponse error: ICard is null.";
				return false;
			}

			APDUCommand tmpAPDUCommand;

			tmpAPDUCommand = new APDUCommand(0xA0,
				0xC0, 0x00, 0x00, null, tmpDataLength);
			tmpApduResponse = tmpICard.Transmit(tmpAPDUCommand);

			// To get command result. Windows Card Reader
			// (CardMan 5121 PCMCIA Reader) goes here.
			if (tmpApduResponse.SW1 >= 0x90)
			{
				return true;
			}

			return false;
		}

		// Returned true indicates that verify succeeded.
		public static bool VerifyCHV(ICard tmpICard,
			byte tmpCHVNo,
			string tmpPinText,
			out APDUResponse tmpAPDUResponse,
			out string tmpErrorMessage)
		{
			byte[] tmpPinBytesFixedLength8;
			byte[] tmpPinBytes;

			tmpPinBytesFixedLength8 = new byte[8];
			tmpAPDUResponse = null;
			tmpErrorMessage = null;

			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.VerifyCHV() error: ICard is null.";
				return false;
			}

			// Convert TextPin to apdu request bytes.
			tmpPinBytes = Encoding.ASCII.GetBytes(tmpPinText);

			// Copy tmpPinBytes to tmpPinBytesFixedLength8.
			// Padding a 0xFF at the end of tmpPinBytesFixedLength8 if
			// the  length of tmpPinBytes is shorter than 8.
			for (int i = 0; i < 8; i++)
			{
				// Example: PIN "1234" becomes 31 32 33 34 FF FF FF FF.
				tmpPinBytesFixedLength8[i] = (i < tmpPinBytes.Length)
					? tmpPinBytes[i]
					: (byte)0xFF;
			}

			// Only accept "verify CHV1 command" now.
			APDUCommand tmpAPDUCommand;

			// Instruction 0x20 is Verify CHV; P2 carries tmpCHVNo and the padded PIN is the data.
			tmpAPDUCommand = new APDUCommand(0xA0,
				0x20, 0x00, tmpCHVNo, tmpPinBytesFixedLength8, 8);
			tmpAPDUResponse = tmpICard.Transmit(tmpAPDUCommand);

			// To get command result. Windows Card Reader
			// (CardMan 5121 PCMCIA Reader) goes here.
			if (tmpAPDUResponse.SW1 >= 0x90)
			{
				return true;
			}

			return false;
		}

		// Interpret the ICard.Status() resultes.
		public static bool Status(ICard tmpICard,
			out APDUResponse tmpAPDUResponse,
			out string tmpErrorMessage)
		{
			// Status asks for a fixed 26 bytes, and a shorter reply is rejected before the status
			// word is looked at.
			const byte cFIDFilesStatusLength = 26;
			APDUResponse tmpAPDUResponseTemp;
			APDUCommand tmpAPDUCommand;

			tmpErrorMessage = null;
			tmpAPDUResponse = null;
			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.Status() error: ICard is null.";
				return false;
			}

			tmpAPDUCommand = new APDUCommand(0xA0, 0xF2, 0x00, 0x00,
				null, cFIDFilesStatusLength);
			try
			{
				tmpAPDUResponseTemp = tmpICard.Transmit(tmpAPDUCommand);
			}
			catch (Exception)
			{
				tmpErrorMessage = "APDUUtil.Status() error: SIM Card failed.";
				return false;
			}

			if (null == tmpAPDUResponseTemp)
			{
				tmpErrorMessage = "APDUUtil.Status() error: No response.";
				return false;
			}

			// To get command result. Windows Card Reader
			// (CardMan 5121 PCMCIA Reader) goes here.
			if (tmpAPDUResponseTemp.Data.Length < cFIDFilesStatusLength)
			{
				tmpErrorMessage = "APDUUtil.Status() error: "
					+ "Response data["
					+ tmpAPDUResponseTemp.Data.Length.ToString()
					+ "] too short.";
				return false;
			}
			else if (tmpAPDUResponseTemp.SW1 == 0x90 &&
				tmpAPDUResponseTemp.SW2 == 0)
			{
				tmpAPDUResponse = tmpAPDUResponseTemp;
				return true;
			}
			else if (tmpAPDUResponseTemp.SW1 == 0x92 &&
				tmpAPDUResponseTemp.SW2 == 0x40)
			{
				return false;
			}
			else if (tmpAPDUResponseTemp.SW1 == 0x67)
			{
				return false;
			}
			else if (tmpAPDUResponseTemp.SW1 == 0x6B)
			{
				return false;
			}
			else if (tmpAPDUResponseTemp.SW1 == 0x6E)
			{
				return false;
			}
			else if (tmpAPDUResponseTemp.SW1 == 0x6F)
			{
				return false;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Each byte carries two digits, low nibble first, in the swapped BCD order of GSM numbers.
		/// Reading stops at the first nibble above 9, so the 0xF filler ends the text. Example: {
		/// 0x21, 0xF3 } gives "123". Returns null for an empty array, a bad start, or a length of
		/// zero or less; a null array throws.
		/// </summary>
		public static string BCDNibbleToText(byte[] tmpBCDNibbles,
			int tmpStartIndex, int tmpLength)
		{
			StringBuilder theStringBuilder = new StringBuilder("");

			if (tmpBCDNibbles.Length <= 0 ||
				tmpStartIndex < 0 ||
				tmpLength <= 0 ||
				tmpStartIndex >= tmpBCDNibbles.Length)
			{
				return null;
			}

			byte tmpByteTemp;

			for (int i = tmpStartIndex;
				i < tmpStartIndex + tmpLength && i < tmpBCDNibbles.Length;
				i++)
			{
				// Lower nibble
				tmpByteTemp = (byte)(tmpBCDNibbles[i] & 0x0F);
				// tmpByteTemp is a byte, so the >= 0 test is always true and only the <= 9 limit
				// matters.
				if (tmpByteTemp >= 0 && tmpByteTemp <= 9)
				{
					// Adding 0x30 maps digit 0..9 to the characters '0'..'9'.
					theStringBuilder.Append(Convert.ToChar(tmpByteTemp + 0x30));
				}
				else
				{
					break;
				}

				// Upper nibble
				tmpByteTemp = (byte)(tmpBCDNibbles[i] & 0xF0);
				tmpByteTemp >>= 4;
				if (tmpByteTemp >= 0 && tmpByteTemp <= 9)
				{
					theStringBuilder.Append(Convert.ToChar(tmpByteTemp + 0x30));
				}
				else
				{
					break;
				}
			}

			return theStringBuilder.ToString();
		}

		// Change CHV1.
		public static bool ChangeCHV(ICard tmpICard,
			byte tmpCHVNo,
			string tmpOldPinText,
			string tmpNewPinText,
			out APDUResponse tmpAPDUResponse,
			out string tmpErrorMessage)
		{
			byte[] tmpOldPinBytes, tmpNewPinBytes;
			byte[] tmpData = new byte[16];

			tmpAPDUResponse = null;
			tmpErrorMessage = null;

			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.ChangeCHV() error: ICard is null.";
				return false;
			}

			// Convert TextPin to apdu request bytes.
			tmpOldPinBytes = Encoding.ASCII.GetBytes(tmpOldPinText);
			tmpNewPinBytes = Encoding.ASCII.GetBytes(tmpNewPinText);

			// Copy tmpOldPinBytes to the first 8 bytes of tmpData,
			// tmpNewPinBytes to the last 8 bytes of tmpData.
			// Padding 0xFF if the length of a pin is shorter than 8.
			for (int i = 0; i < 8; i++)
			{
				// Old PIN fills bytes 0..7 and new PIN bytes 8..15, each padded with 0xFF.
				// Example: "1234" and "5678" become 31 32 33 34 FF×4 35 36 37 38 FF×4.
				tmpData[i] = (i < tmpOldPinBytes.Length) ?
					tmpOldPinBytes[i]
					: (byte)0xFF;
			}
			for (int i = 8; i < 16; i++)
			{
				tmpData[i] = (i - 8 < tmpNewPinBytes.Length) ?
					tmpNewPinBytes[i-8]
					: (byte)0xFF;
			}

			APDUCommand tmpAPDUCommand;

			// Instruction 0x24 is Change CHV; P2 carries tmpCHVNo.
			tmpAPDUCommand = new APDUCommand(0xA0,
				0x24, 0x00, tmpCHVNo, tmpData, 16);
			tmpAPDUResponse = tmpICard.Transmit(tmpAPDUCommand);

			// Operation succeeded.
			if (tmpAPDUResponse.SW1 == 0x90 && tmpAPDUResponse.SW2 == 0)
			{
				return true;
			}

			return false;
		}

		// Enable CHV. Padding 0xFF if tmpPinText.Length < 8.
		public static bool EnableCHV(ICard tmpICard,
			byte tmpCHVNo,
			string tmpPinText,
			out APDUResponse tmpAPDUResponse,
			out string tmpErrorMessage)
		{
			byte[] tmpPinTextBytesFixedLength8;
			byte[] tmpPinBytes;

			tmpAPDUResponse = null;
			tmpErrorMessage = null;

			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.EnableCHV() error: ICard is null.";
				return false;
			}

			// Convert TextPin to apdu request bytes.
			tmpPinBytes = Encoding.ASCII.GetBytes(tmpPinText);
			tmpPinTextBytesFixedLength8 = new byte[8];

			// Copy tmpPinBytes to tmpPinTextBytesFixedLength8.
			// Padding a 0xFF at the end of tmpPinBytesFixedLength8
			// if the  length of tmpPinBytes is shorter than 8.
			for (int i = 0; i < 8; i++)
			{
				tmpPinTextBytesFixedLength8[i] = (i < tmpPinBytes.Length) ?
					tmpPinBytes[i]
					: (byte)0xFF;
			}

			APDUCommand tmpAPDUCommand;

			// Instruction 0x28 is Enable CHV, with the 8-byte padded PIN as data.
			tmpAPDUCommand = new APDUCommand(0xA0,
				0x28, 0x00, tmpCHVNo, tmpPinTextBytesFixedLength8,
				8);
			tmpAPDUResponse = tmpICard.Transmit(tmpAPDUCommand);

			// If operation succeeded.
			if (tmpAPDUResponse.SW1 == 0x90 && tmpAPDUResponse.SW2 == 0)
			{
				return true;
			}

			return false;
		}

		// Disable CHV. Padding 0xFF if tmpPinText.Length < 8.
		public static bool DisableCHV(ICard tmpICard,
			byte tmpCHVNo,
			string tmpPinText,
			out APDUResponse tmpAPDUResponse,
			out string tmpErrorMessage)
		{
			byte[] tmpPinTextBytesFixedLength8;
			byte[] tmpPinBytes;

			tmpAPDUResponse = null;
			tmpErrorMessage = null;
			
			if (null == tmpICard)
			{
				tmpErrorMessage = "APDUUtil.DisableCHV() error: ICard is null.";
				return false;
			}

			// Convert TextPin to apdu request bytes.
			tmpPinBytes = Encoding.ASCII.GetBytes(tmpPinText);
			tmpPinTextBytesFixedLength8 = new byte[8];

			// Copy tmpPinBytes to tmpPinTextBytesFixedLength8.
			// Padding a 0xFF at the end of tmpPinBytesFixedLength8
			// if the  length of tmpPinBytes is shorter than 8.
			for (int i = 0; i < 8; i++)
			{
				tmpPinTextBytesFixedLength8[i] = (i < tmpPinBytes.Length) ?
					tmpPinBytes[i]
					: (byte)0xFF;
			}

			APDUCommand tmpAPDUCommand;

			// Instruction 0x26 is Disable CHV. As with Enable and Change, success here needs an
			// exact 90 00.
			tmpAPDUCommand = new APDUCommand(0xA0,
				0x26, 0x00, tmpCHVNo, tmpPinTextBytesFixedLength8,
				8);
			tmpAPDUResponse = tmpICard.Transmit(tmpAPDUCommand);

			// Operation succeeded.
			if (tmpAPDUResponse.SW1 == 0x90 && tmpAPDUResponse.SW2 == 0)
			{
				return true;
			}

			return false;
		}
	}

	/// <summary>
	/// Holds one reader connection. IsConnected is set true only after Connect succeeds and, for
	/// the PIN variant, after PIN protection is found off or has been turned off.
	/// </summary>
	public class SIMCard
	{
		public bool IsConnected
		{
			get
			{
				return this.mIsConnected;
			}
		}

		public CardNative ICard
		{
			get
			{
				return this.mICard;
			}
		}

		private bool mIsConnected = false;
		private CardNative mICard = new CardNative();

		public SIMCard()
		{
		}

		// Returned true indicates the connection was successfully established.
		public bool Connect(out string tmpErrorMessage)
		{
			tmpErrorMessage = null;

			// Get readers array to get first reader name.
			string[] tmpReadersName = mICard.ListReaders();

			if (null == tmpReadersName ||
				tmpReadersName.Length <= 0)
			{
				tmpErrorMessage = SIMCardResx.strNoSIMCardReader;
				mIsConnected = false;
				return false;
			}

			try
			{
				// Use the first reader name in the array.
				mICard.Connect(tmpReadersName[0],
					SHARE.Shared, PROTOCOL.T0orT1);
			}
			catch (Exception)
			{
				tmpErrorMessage = SIMCardResx.strNoSIMCardInReader;
				mIsConnected = false;
				return false;
			}

			tmpErrorMessage = "";
			mIsConnected = true;
			return true;
		}

		// Returned true indicates the connection was successfully established.
		public bool ConnectAndCheckPINCodeProtection(out string tmpErrorMessage)
		{
			tmpErrorMessage = null;

			// Get readers array to get first reader name.
			string[] tmpReadersName = mICard.ListReaders();

			if (null == tmpReadersName ||
				tmpReadersName.Length <= 0)
			{
				tmpErrorMessage = SIMCardResx.strNoSIMCardReader;
				mIsConnected = false;
				return false;
			}

			try
			{
				// Use the first reader name in the array.
				mICard.Connect(tmpReadersName[0],
					SHARE.Shared, PROTOCOL.T0orT1);
			}
			catch (Exception)
			{
				tmpErrorMessage = SIMCardResx.strNoSIMCardInReader;
				mIsConnected = false;
				return false;
			}

			bool bResult;

			string tmpErrorMessageSub = null;

			// When IsPINEnabled returns false, for whatever reason, the PIN steps are skipped and
			// the connection is reported as made.
			bResult = SIMUtil.IsPINEnabled(this.ICard, out tmpErrorMessageSub);
			if (bResult)
			{
				int tmpTryCountRemain = -1;

				tmpErrorMessageSub = null;
				bResult = SIMUtil.GetPINRemainingTryCount(this.ICard, out tmpTryCountRemain, out tmpErrorMessageSub);
				if (!bResult)
				{
					tmpErrorMessage = SIMCardResx.strCanNotGetPINRetryCount;
					mIsConnected = false;
					return false;
				}

				// A remaining count of zero means the PIN is blocked, so the user is not asked and
				// the card is reported blocked.
				if (tmpTryCountRemain <= 0)
				{
					tmpErrorMessage = SIMCardResx.strSIMBlocked;
					mIsConnected = false;
					return false;
				}

				string strMsg = string.Format(SIMCardResx.strAskForDisablePINProtectionText, tmpTryCountRemain);

				DialogResult theDialogResult = MessageBox.Show(strMsg,
					SIMCardResx.strForDIsablePINProtectionTitle,
					MessageBoxButtons.YesNo);

				if (theDialogResult == DialogResult.No)
				{
					mIsConnected = false;
					// tmpErrorMessage is still null at this point, so the concatenation yields the
					// resource text alone.
					tmpErrorMessage = tmpErrorMessage + SIMCardResx.strPINCodeProtectedSIMCard;

					return false;
				}

				// Ask for the PIN code to disable the protection.
				frmDisablePINCodeProtection theForm = new frmDisablePINCodeProtection();

				// The form gets this SIMCard and the remaining try count. Only its
				// mIsPINCodeProtectDisabled flag decides whether the connection counts as made,
				// and closing the form without setting it counts as a refusal.
				theForm.LoadFormObj(this, tmpTryCountRemain);
				theForm.ShowDialog();
				theForm.Dispose();

				if (!theForm.mIsPINCodeProtectDisabled)
				{
					mIsConnected = false;
					tmpErrorMessage = tmpErrorMessage + SIMCardResx.strPINCodeProtectedSIMCard;
					return false;
				}
			}

			tmpErrorMessage = "";
			mIsConnected = true;
			return true;
		}
	}
}

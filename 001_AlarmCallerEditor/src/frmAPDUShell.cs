using System;
using System.Globalization;
using System.Text;
using System.Windows.Forms;

namespace AlarmCallerEditor
{
    /// <summary>
    /// Sends one APDU typed in hex (CLA INS P1 P2 P3, then the data if any) to the main form's SIM
    /// card and shows the command, the response data and the status words. Text that is not an
    /// APDU, and a card that is not connected, are reported in the output.
    /// </summary>
    public partial class frmAPDUShell : Form
    {
        public frmAPDUShell()
        {
            InitializeComponent();
        }

        public void LoadFormObj()
        {
            txtAPDU.Text = "";
            txtOutput.Text = "";
        }

        public void SendAPDU(string tmpAPDUText)
        {
            string tmpHex = tmpAPDUText.Replace(" ", "").Replace("\t", "");
            byte[] tmpBytes = new byte[tmpHex.Length / 2];
            bool tmpIsHex = tmpHex.Length % 2 == 0 && tmpBytes.Length >= 5;
            for (int i = 0; tmpIsHex && i < tmpBytes.Length; i++)
                tmpIsHex = byte.TryParse(tmpHex.Substring(i * 2, 2), NumberStyles.HexNumber, null, out tmpBytes[i]);
            if (!tmpIsHex)
            {
                AppendOutput("不是有效的 APDU：" + tmpAPDUText + "（請以十六進位輸入 CLA INS P1 P2 P3 與資料）");
                return;
            }

            SIMCard tmpSIMCard = Globals.gfrmMain == null ? null : Globals.gfrmMain.mSIMCard;
            if (tmpSIMCard == null || !tmpSIMCard.IsConnected)
            {
                AppendOutput("SIM 卡尚未連線。");
                return;
            }

            byte[] tmpData = null;
            if (tmpBytes.Length > 5)
            {
                tmpData = new byte[tmpBytes.Length - 5];
                Array.Copy(tmpBytes, 5, tmpData, 0, tmpData.Length);
            }
            AppendOutput("> " + FormatBinaryUtil.FormatBinaryToHexString(tmpBytes, " ", " ", " "));
            try
            {
                APDUResponse tmpResponse = tmpSIMCard.ICard.Transmit(new APDUCommand(tmpBytes[0], tmpBytes[1], tmpBytes[2], tmpBytes[3], tmpData, tmpBytes[4]));
                if (tmpResponse.Data.Length > 0)
                    AppendOutput("< " + FormatBinaryUtil.FormatBinaryToHexString(tmpResponse.Data, " ", "  ", "\r\n  "));
                AppendOutput(string.Format("SW1 SW2 = {0:X2} {1:X2}  {2}", tmpResponse.SW1, tmpResponse.SW2, SIMUtil.GetAPDUResponseMessage(tmpResponse)));
            }
            catch (Exception ex)
            {
                AppendOutput("傳送失敗：" + ex.Message);
            }
        }

        private void AppendOutput(string tmpText)
        {
            txtOutput.AppendText(tmpText + "\r\n");
        }

        private void btnSend_Click(object sender, EventArgs e)
        {
            SendAPDU(txtAPDU.Text);
        }
    }
}

using System;
using System.Windows.Forms;

namespace AlarmCallerEditor
{
    /// <summary>
    /// Shows the connected card's IMSI, its own number and its SMS service centre. A read that
    /// fails shows its error text in place of the value.
    /// </summary>
    public partial class frmSIMCardInformation : Form
    {
        public frmSIMCardInformation()
        {
            InitializeComponent();
        }

        public void LoadFormObj(SIMCard tmpSIMCard)
        {
            string tmpValue, tmpErrorMessage;
            APDUResponse tmpAPDUResponse;

            // A card with CHV1 enabled asks for the PIN before the IMSI can be read.
            if (!frmMain.ReadIMSIAndVerifyPIN(tmpSIMCard.ICard, out tmpErrorMessage))
                txtIMSI.Text = tmpErrorMessage;
            else
                txtIMSI.Text = SIMUtil.ReadIMSIFile(tmpSIMCard.ICard, out tmpValue, out tmpAPDUResponse, out tmpErrorMessage) ? tmpValue : tmpErrorMessage;

            txtDialingNumber.Text = SIMUtil.ReadDialingNumberInMSISDNFile(tmpSIMCard.ICard, out tmpValue, out tmpErrorMessage) ? tmpValue : tmpErrorMessage;
            txtServiceCenter.Text = SIMUtil.ReadTSServiceCenterAddressInSMSPFile(tmpSIMCard.ICard, out tmpValue, out tmpErrorMessage) ? tmpValue : tmpErrorMessage;
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}

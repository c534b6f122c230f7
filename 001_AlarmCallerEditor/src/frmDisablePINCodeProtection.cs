using System;
using System.Windows.Forms;

namespace AlarmCallerEditor
{
    /// <summary>
    /// The PIN dialog that turns off the CHV1 protection of a connected SIM card. A wrong PIN
    /// shows the tries left and the user may try again or cancel; mIsPINCodeProtectDisabled tells
    /// the caller whether the protection is off.
    /// </summary>
    public class frmDisablePINCodeProtection : frmPINCode
    {
        public bool mIsPINCodeProtectDisabled = false;

        private SIMCard mSIMCard;

        public void LoadFormObj(SIMCard tmpSIMCard, int tmpRemainingTryCount)
        {
            mSIMCard = tmpSIMCard;
            mIsPINCodeProtectDisabled = false;
            Text = SIMCardResx.strForDIsablePINProtectionTitle;
            LoadFormObj(frmMainResx.strEnterPINCode, string.Format("剩餘嘗試次數 {0}", tmpRemainingTryCount));
        }

        protected override void btnOK_Click(object sender, EventArgs e)
        {
            APDUResponse tmpAPDUResponse;
            string tmpErrorMessage;
            if (APDUUtil.DisableCHV(mSIMCard.ICard, 1, txtPINCode.Text, out tmpAPDUResponse, out tmpErrorMessage))
            {
                mIsPINCodeProtectDisabled = true;
                base.btnOK_Click(sender, e);
                return;
            }

            int tmpRemainingTryCount;
            SIMUtil.GetPINRemainingTryCount(mSIMCard.ICard, out tmpRemainingTryCount, out tmpErrorMessage);
            lblTip.Text = string.Format(frmMainResx.strPINCodeError, tmpRemainingTryCount);
            btnOK.Enabled = tmpRemainingTryCount > 0;
            txtPINCode.Text = "";
        }
    }
}

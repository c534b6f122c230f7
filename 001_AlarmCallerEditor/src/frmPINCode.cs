using System;
using System.Windows.Forms;

namespace AlarmCallerEditor
{
    /// <summary>
    /// Asks for a PIN. mOK is true only when the dialog is left with OK; PINCode holds what was
    /// typed.
    /// </summary>
    public partial class frmPINCode : Form
    {
        public bool mOK = false;

        public string PINCode
        {
            get { return txtPINCode.Text; }
        }

        public frmPINCode()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The tip is empty on the first round and holds the wrong-PIN text after a failed try.
        /// </summary>
        public void LoadFormObj(string tmpPrompt, string tmpTip)
        {
            lblPrompt.Text = tmpPrompt;
            lblTip.Text = tmpTip;
            txtPINCode.Text = "";
            mOK = false;
        }

        protected virtual void btnOK_Click(object sender, EventArgs e)
        {
            mOK = true;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            mOK = false;
            Close();
        }
    }
}

using System.Windows.Forms;

namespace AlarmCallerEditor
{
    partial class frmSIMCardInformation
    {
        private System.ComponentModel.IContainer components = null;

        private Label lblIMSI;
        private Label lblDialingNumber;
        private Label lblServiceCenter;
        private TextBox txtIMSI;
        private TextBox txtDialingNumber;
        private TextBox txtServiceCenter;
        private Button btnClose;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.lblIMSI = new System.Windows.Forms.Label();
            this.lblDialingNumber = new System.Windows.Forms.Label();
            this.lblServiceCenter = new System.Windows.Forms.Label();
            this.txtIMSI = new System.Windows.Forms.TextBox();
            this.txtDialingNumber = new System.Windows.Forms.TextBox();
            this.txtServiceCenter = new System.Windows.Forms.TextBox();
            this.btnClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblIMSI
            // 
            this.lblIMSI.Location = new System.Drawing.Point(12, 15);
            this.lblIMSI.Name = "lblIMSI";
            this.lblIMSI.Size = new System.Drawing.Size(100, 20);
            this.lblIMSI.TabIndex = 0;
            this.lblIMSI.Text = "IMSI";
            // 
            // lblDialingNumber
            // 
            this.lblDialingNumber.Location = new System.Drawing.Point(12, 45);
            this.lblDialingNumber.Name = "lblDialingNumber";
            this.lblDialingNumber.Size = new System.Drawing.Size(100, 20);
            this.lblDialingNumber.TabIndex = 2;
            this.lblDialingNumber.Text = "本機號碼";
            // 
            // lblServiceCenter
            // 
            this.lblServiceCenter.Location = new System.Drawing.Point(12, 75);
            this.lblServiceCenter.Name = "lblServiceCenter";
            this.lblServiceCenter.Size = new System.Drawing.Size(100, 20);
            this.lblServiceCenter.TabIndex = 4;
            this.lblServiceCenter.Text = "簡訊服務中心";
            // 
            // txtIMSI
            // 
            this.txtIMSI.Location = new System.Drawing.Point(118, 12);
            this.txtIMSI.Name = "txtIMSI";
            this.txtIMSI.ReadOnly = true;
            this.txtIMSI.Size = new System.Drawing.Size(300, 22);
            this.txtIMSI.TabIndex = 1;
            // 
            // txtDialingNumber
            // 
            this.txtDialingNumber.Location = new System.Drawing.Point(118, 42);
            this.txtDialingNumber.Name = "txtDialingNumber";
            this.txtDialingNumber.ReadOnly = true;
            this.txtDialingNumber.Size = new System.Drawing.Size(300, 22);
            this.txtDialingNumber.TabIndex = 3;
            // 
            // txtServiceCenter
            // 
            this.txtServiceCenter.Location = new System.Drawing.Point(118, 72);
            this.txtServiceCenter.Name = "txtServiceCenter";
            this.txtServiceCenter.ReadOnly = true;
            this.txtServiceCenter.Size = new System.Drawing.Size(300, 22);
            this.txtServiceCenter.TabIndex = 5;
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(343, 106);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 26);
            this.btnClose.TabIndex = 6;
            this.btnClose.Text = "關閉";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // frmSIMCardInformation
            // 
            this.AcceptButton = this.btnClose;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(430, 144);
            this.Controls.Add(this.lblIMSI);
            this.Controls.Add(this.txtIMSI);
            this.Controls.Add(this.lblDialingNumber);
            this.Controls.Add(this.txtDialingNumber);
            this.Controls.Add(this.lblServiceCenter);
            this.Controls.Add(this.txtServiceCenter);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmSIMCardInformation";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "SIM 卡資訊";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}

using System.Windows.Forms;

namespace AlarmCallerEditor
{
    partial class frmAPDUShell
    {
        private System.ComponentModel.IContainer components = null;

        private Label lblAPDU;
        private TextBox txtAPDU;
        private Button btnSend;
        private TextBox txtOutput;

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
            this.lblAPDU = new System.Windows.Forms.Label();
            this.txtAPDU = new System.Windows.Forms.TextBox();
            this.btnSend = new System.Windows.Forms.Button();
            this.txtOutput = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // lblAPDU
            // 
            this.lblAPDU.Location = new System.Drawing.Point(12, 15);
            this.lblAPDU.Name = "lblAPDU";
            this.lblAPDU.Size = new System.Drawing.Size(50, 20);
            this.lblAPDU.TabIndex = 0;
            this.lblAPDU.Text = "APDU";
            // 
            // txtAPDU
            // 
            this.txtAPDU.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtAPDU.Font = new System.Drawing.Font("Courier New", 9.75F);
            this.txtAPDU.Location = new System.Drawing.Point(68, 12);
            this.txtAPDU.Name = "txtAPDU";
            this.txtAPDU.Size = new System.Drawing.Size(423, 22);
            this.txtAPDU.TabIndex = 1;
            // 
            // btnSend
            // 
            this.btnSend.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSend.Location = new System.Drawing.Point(497, 10);
            this.btnSend.Name = "btnSend";
            this.btnSend.Size = new System.Drawing.Size(75, 26);
            this.btnSend.TabIndex = 2;
            this.btnSend.Text = "傳送";
            this.btnSend.UseVisualStyleBackColor = true;
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            // 
            // txtOutput
            // 
            this.txtOutput.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.txtOutput.Font = new System.Drawing.Font("Courier New", 9.75F);
            this.txtOutput.Location = new System.Drawing.Point(12, 44);
            this.txtOutput.Multiline = true;
            this.txtOutput.Name = "txtOutput";
            this.txtOutput.ReadOnly = true;
            this.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtOutput.Size = new System.Drawing.Size(560, 306);
            this.txtOutput.TabIndex = 3;
            // 
            // frmAPDUShell
            // 
            this.AcceptButton = this.btnSend;
            this.ClientSize = new System.Drawing.Size(584, 362);
            this.Controls.Add(this.lblAPDU);
            this.Controls.Add(this.txtAPDU);
            this.Controls.Add(this.btnSend);
            this.Controls.Add(this.txtOutput);
            this.Name = "frmAPDUShell";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "APDU 測試";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}

using System.ComponentModel;
using System.Windows.Forms;

namespace AlarmCallerEditor
{
    partial class frmMain
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private Panel panelControl;
        private Button btnWriteToSIM;
        private Button btnReadFromSIM;
        private Button btnConnect;
        private Panel panelClient;
        private Panel panelCaption;
        private Label label1;
        private TabControl tabSIMContent;
        private TabPage tabPage1;
        private SplitContainer splitContainer1;
        private BindingSource bsAlarmZone;
        private BindingSource bsNotifyTarget;
        private Button btnTest;
        private Panel panelAlarmZoneCaption;
        private Label label3;
        private Panel panelNotifyTargetCaption;
        private Label label2;
        private DataGridView dgvAlarmZone;
        private Button btnClearAllAlarmZone;
        private Button btnClearAllNotifyTarget;
         private DataGridView dgvNotifyTarget;

        private Button btnSaveToFile;
        private Button btnLoadFromFile;
        private Label label5;
        private TextBox txtVersion;
        private Label label4;
         private ImageList imageList16x16;
         private PictureBox pictureBox1;
         private ImageList imageList32x32;
         private DataGridViewTextBoxColumn DataGridViewTextBoxColumnZone;
         private DataGridViewTextBoxColumn alarmSMSTextDataGridViewTextBoxColumnAlarmSMSText;
         private DataGridViewTextBoxColumn DataGridViewTextBoxColumnResetSMSText;
         private DataGridViewComboBoxColumn byVoiceCodeDataGridViewTextBoxColumn;
         private DataGridViewTextBoxColumn PhoneID;
         private DataGridViewTextBoxColumn phoneNumberDataGridViewTextBoxColumn;
        private LinkLabel LinkLabelSIMCardInformation;
        private PictureBox pictureBox2;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.dgvAlarmZone = new System.Windows.Forms.DataGridView();
            this.panelAlarmZoneCaption = new System.Windows.Forms.Panel();
            this.btnClearAllAlarmZone = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.dgvNotifyTarget = new System.Windows.Forms.DataGridView();
            this.PhoneID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panelNotifyTargetCaption = new System.Windows.Forms.Panel();
            this.btnClearAllNotifyTarget = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.panelControl = new System.Windows.Forms.Panel();
            this.pictureBox2 = new System.Windows.Forms.PictureBox();
            this.LinkLabelSIMCardInformation = new System.Windows.Forms.LinkLabel();
            this.btnLoadFromFile = new System.Windows.Forms.Button();
            this.btnSaveToFile = new System.Windows.Forms.Button();
            this.btnTest = new System.Windows.Forms.Button();
            this.btnWriteToSIM = new System.Windows.Forms.Button();
            this.btnReadFromSIM = new System.Windows.Forms.Button();
            this.btnConnect = new System.Windows.Forms.Button();
            this.imageList32x32 = new System.Windows.Forms.ImageList(this.components);
            this.panelClient = new System.Windows.Forms.Panel();
            this.tabSIMContent = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.panelCaption = new System.Windows.Forms.Panel();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.label5 = new System.Windows.Forms.Label();
            this.txtVersion = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.imageList16x16 = new System.Windows.Forms.ImageList(this.components);
            this.DataGridViewTextBoxColumnZone = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.alarmSMSTextDataGridViewTextBoxColumnAlarmSMSText = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewTextBoxColumnResetSMSText = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.bsAlarmZone = new System.Windows.Forms.BindingSource(this.components);
            this.byVoiceCodeDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.phoneNumberDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.bsNotifyTarget = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvAlarmZone)).BeginInit();
            this.panelAlarmZoneCaption.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvNotifyTarget)).BeginInit();
            this.panelNotifyTargetCaption.SuspendLayout();
            this.panelControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
            this.panelClient.SuspendLayout();
            this.tabSIMContent.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.panelCaption.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bsAlarmZone)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bsNotifyTarget)).BeginInit();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.dgvAlarmZone);
            this.splitContainer1.Panel1.Controls.Add(this.panelAlarmZoneCaption);
            this.splitContainer1.Panel1.SizeChanged += new System.EventHandler(this.splitContainer1_Panel1_SizeChanged);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.dgvNotifyTarget);
            this.splitContainer1.Panel2.Controls.Add(this.panelNotifyTargetCaption);
            this.splitContainer1.Panel2.SizeChanged += new System.EventHandler(this.splitContainer1_Panel2_SizeChanged);
            // 
            // dgvAlarmZone
            // 
            this.dgvAlarmZone.AllowUserToAddRows = false;
            this.dgvAlarmZone.AllowUserToDeleteRows = false;
            this.dgvAlarmZone.AllowUserToOrderColumns = true;
            this.dgvAlarmZone.AutoGenerateColumns = false;
            resources.ApplyResources(this.dgvAlarmZone, "dgvAlarmZone");
            this.dgvAlarmZone.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.DataGridViewTextBoxColumnZone,
            this.alarmSMSTextDataGridViewTextBoxColumnAlarmSMSText,
            this.DataGridViewTextBoxColumnResetSMSText});
            this.dgvAlarmZone.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.dgvAlarmZone.DataSource = this.bsAlarmZone;
            this.dgvAlarmZone.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvAlarmZone.MultiSelect = false;
            this.dgvAlarmZone.Name = "dgvAlarmZone";
            this.dgvAlarmZone.RowTemplate.Height = 24;
            this.dgvAlarmZone.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dgvAlarmZone.SizeChanged += new System.EventHandler(this.dgvAlarmZone_SizeChanged);
            // 
            // panelAlarmZoneCaption
            // 
            this.panelAlarmZoneCaption.BackColor = System.Drawing.Color.Gainsboro;
            this.panelAlarmZoneCaption.Controls.Add(this.btnClearAllAlarmZone);
            this.panelAlarmZoneCaption.Controls.Add(this.label3);
            resources.ApplyResources(this.panelAlarmZoneCaption, "panelAlarmZoneCaption");
            this.panelAlarmZoneCaption.Name = "panelAlarmZoneCaption";
            this.panelAlarmZoneCaption.SizeChanged += new System.EventHandler(this.panelAlarmZoneCaption_SizeChanged);
            // 
            // btnClearAllAlarmZone
            // 
            resources.ApplyResources(this.btnClearAllAlarmZone, "btnClearAllAlarmZone");
            this.btnClearAllAlarmZone.Name = "btnClearAllAlarmZone";
            this.btnClearAllAlarmZone.UseVisualStyleBackColor = true;
            this.btnClearAllAlarmZone.Click += new System.EventHandler(this.btnClearAllAlarmZone_Click);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // dgvNotifyTarget
            // 
            this.dgvNotifyTarget.AllowUserToDeleteRows = false;
            this.dgvNotifyTarget.AutoGenerateColumns = false;
            this.dgvNotifyTarget.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvNotifyTarget.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.byVoiceCodeDataGridViewTextBoxColumn,
            this.PhoneID,
            this.phoneNumberDataGridViewTextBoxColumn});
            this.dgvNotifyTarget.DataSource = this.bsNotifyTarget;
            resources.ApplyResources(this.dgvNotifyTarget, "dgvNotifyTarget");
            this.dgvNotifyTarget.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvNotifyTarget.MultiSelect = false;
            this.dgvNotifyTarget.Name = "dgvNotifyTarget";
            this.dgvNotifyTarget.RowTemplate.Height = 24;
            this.dgvNotifyTarget.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvNotifyTarget_CellClick);
            this.dgvNotifyTarget.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvNotifyTarget_CellEndEdit);
            this.dgvNotifyTarget.Leave += new System.EventHandler(this.dgvNotifyTarget_Leave);
            this.dgvNotifyTarget.UserDeletingRow += new System.Windows.Forms.DataGridViewRowCancelEventHandler(this.dgvNotifyTarget_UserDeletingRow);
            this.dgvNotifyTarget.SizeChanged += new System.EventHandler(this.dgvNotifyTarget_SizeChanged);
            this.dgvNotifyTarget.KeyDown += new System.Windows.Forms.KeyEventHandler(this.dgvNotifyTarget_KeyDown);
            // 
            // PhoneID
            // 
            this.PhoneID.DataPropertyName = "PhoneID";
            resources.ApplyResources(this.PhoneID, "PhoneID");
            this.PhoneID.Name = "PhoneID";
            // 
            // panelNotifyTargetCaption
            // 
            this.panelNotifyTargetCaption.BackColor = System.Drawing.Color.Gainsboro;
            this.panelNotifyTargetCaption.Controls.Add(this.btnClearAllNotifyTarget);
            this.panelNotifyTargetCaption.Controls.Add(this.label2);
            resources.ApplyResources(this.panelNotifyTargetCaption, "panelNotifyTargetCaption");
            this.panelNotifyTargetCaption.Name = "panelNotifyTargetCaption";
            this.panelNotifyTargetCaption.SizeChanged += new System.EventHandler(this.panelNotifyTargetCaption_SizeChanged);
            // 
            // btnClearAllNotifyTarget
            // 
            resources.ApplyResources(this.btnClearAllNotifyTarget, "btnClearAllNotifyTarget");
            this.btnClearAllNotifyTarget.Name = "btnClearAllNotifyTarget";
            this.btnClearAllNotifyTarget.UseVisualStyleBackColor = true;
            this.btnClearAllNotifyTarget.Click += new System.EventHandler(this.btnClearAllNotifyTarget_Click);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // panelControl
            // 
            this.panelControl.Controls.Add(this.pictureBox2);
            this.panelControl.Controls.Add(this.LinkLabelSIMCardInformation);
            this.panelControl.Controls.Add(this.btnLoadFromFile);
            this.panelControl.Controls.Add(this.btnSaveToFile);
            this.panelControl.Controls.Add(this.btnTest);
            this.panelControl.Controls.Add(this.btnWriteToSIM);
            this.panelControl.Controls.Add(this.btnReadFromSIM);
            this.panelControl.Controls.Add(this.btnConnect);
            resources.ApplyResources(this.panelControl, "panelControl");
            this.panelControl.Name = "panelControl";
            // 
            // pictureBox2
            // 
            this.pictureBox2.Image = global::AlarmCallerEditor.Properties.Resources.SIMCard16x16;
            resources.ApplyResources(this.pictureBox2, "pictureBox2");
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.TabStop = false;
            // 
            // LinkLabelSIMCardInformation
            // 
            resources.ApplyResources(this.LinkLabelSIMCardInformation, "LinkLabelSIMCardInformation");
            this.LinkLabelSIMCardInformation.Name = "LinkLabelSIMCardInformation";
            this.LinkLabelSIMCardInformation.TabStop = true;
            this.LinkLabelSIMCardInformation.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.LinkLabelSIMCardInformation_LinkClicked);
            // 
            // btnLoadFromFile
            // 
            this.btnLoadFromFile.Image = global::AlarmCallerEditor.Properties.Resources.ImportFromFile32x32;
            resources.ApplyResources(this.btnLoadFromFile, "btnLoadFromFile");
            this.btnLoadFromFile.Name = "btnLoadFromFile";
            this.btnLoadFromFile.UseVisualStyleBackColor = true;
            this.btnLoadFromFile.Click += new System.EventHandler(this.btnLoadFromFile_Click);
            // 
            // btnSaveToFile
            // 
            this.btnSaveToFile.Image = global::AlarmCallerEditor.Properties.Resources.ExportToFile32x32;
            resources.ApplyResources(this.btnSaveToFile, "btnSaveToFile");
            this.btnSaveToFile.Name = "btnSaveToFile";
            this.btnSaveToFile.UseVisualStyleBackColor = true;
            this.btnSaveToFile.Click += new System.EventHandler(this.btnSaveToFile_Click);
            // 
            // btnTest
            // 
            resources.ApplyResources(this.btnTest, "btnTest");
            this.btnTest.Name = "btnTest";
            this.btnTest.UseVisualStyleBackColor = true;
            this.btnTest.Click += new System.EventHandler(this.btnTest_Click);
            // 
            // btnWriteToSIM
            // 
            this.btnWriteToSIM.Image = global::AlarmCallerEditor.Properties.Resources.WriteToSIM32x32;
            resources.ApplyResources(this.btnWriteToSIM, "btnWriteToSIM");
            this.btnWriteToSIM.Name = "btnWriteToSIM";
            this.btnWriteToSIM.UseVisualStyleBackColor = true;
            this.btnWriteToSIM.Click += new System.EventHandler(this.btnWriteToSIM_Click);
            // 
            // btnReadFromSIM
            // 
            this.btnReadFromSIM.Image = global::AlarmCallerEditor.Properties.Resources.ReadFromSIM32x32;
            resources.ApplyResources(this.btnReadFromSIM, "btnReadFromSIM");
            this.btnReadFromSIM.Name = "btnReadFromSIM";
            this.btnReadFromSIM.UseVisualStyleBackColor = true;
            this.btnReadFromSIM.Click += new System.EventHandler(this.btnReadFromSIM_Click);
            // 
            // btnConnect
            // 
            this.btnConnect.ImageList = this.imageList32x32;
            resources.ApplyResources(this.btnConnect, "btnConnect");
            this.btnConnect.Name = "btnConnect";
            this.btnConnect.UseVisualStyleBackColor = true;
            this.btnConnect.Click += new System.EventHandler(this.btnConnect_Click);
            // 
            // imageList32x32
            // 
            this.imageList32x32.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList32x32.ImageStream")));
            this.imageList32x32.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList32x32.Images.SetKeyName(0, "Connect");
            this.imageList32x32.Images.SetKeyName(1, "DisConnect");
            // 
            // panelClient
            // 
            this.panelClient.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.panelClient.Controls.Add(this.tabSIMContent);
            resources.ApplyResources(this.panelClient, "panelClient");
            this.panelClient.Name = "panelClient";
            // 
            // tabSIMContent
            // 
            this.tabSIMContent.Controls.Add(this.tabPage1);
            resources.ApplyResources(this.tabSIMContent, "tabSIMContent");
            this.tabSIMContent.Name = "tabSIMContent";
            this.tabSIMContent.SelectedIndex = 0;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.splitContainer1);
            resources.ApplyResources(this.tabPage1, "tabPage1");
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // panelCaption
            // 
            this.panelCaption.Controls.Add(this.pictureBox1);
            this.panelCaption.Controls.Add(this.label5);
            this.panelCaption.Controls.Add(this.txtVersion);
            this.panelCaption.Controls.Add(this.label4);
            this.panelCaption.Controls.Add(this.label1);
            resources.ApplyResources(this.panelCaption, "panelCaption");
            this.panelCaption.Name = "panelCaption";
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = global::AlarmCallerEditor.Properties.Resources.AlarmCallerEditor64x64;
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // txtVersion
            // 
            this.txtVersion.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.txtVersion, "txtVersion");
            this.txtVersion.Name = "txtVersion";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // imageList16x16
            // 
            this.imageList16x16.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            resources.ApplyResources(this.imageList16x16, "imageList16x16");
            this.imageList16x16.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // DataGridViewTextBoxColumnZone
            // 
            this.DataGridViewTextBoxColumnZone.DataPropertyName = "Zone";
            resources.ApplyResources(this.DataGridViewTextBoxColumnZone, "DataGridViewTextBoxColumnZone");
            this.DataGridViewTextBoxColumnZone.Name = "DataGridViewTextBoxColumnZone";
            this.DataGridViewTextBoxColumnZone.ReadOnly = true;
            // 
            // alarmSMSTextDataGridViewTextBoxColumnAlarmSMSText
            // 
            this.alarmSMSTextDataGridViewTextBoxColumnAlarmSMSText.DataPropertyName = "AlarmSMSText";
            resources.ApplyResources(this.alarmSMSTextDataGridViewTextBoxColumnAlarmSMSText, "alarmSMSTextDataGridViewTextBoxColumnAlarmSMSText");
            this.alarmSMSTextDataGridViewTextBoxColumnAlarmSMSText.Name = "alarmSMSTextDataGridViewTextBoxColumnAlarmSMSText";
            // 
            // DataGridViewTextBoxColumnResetSMSText
            // 
            this.DataGridViewTextBoxColumnResetSMSText.DataPropertyName = "ResetSMSText";
            resources.ApplyResources(this.DataGridViewTextBoxColumnResetSMSText, "DataGridViewTextBoxColumnResetSMSText");
            this.DataGridViewTextBoxColumnResetSMSText.Name = "DataGridViewTextBoxColumnResetSMSText";
            // 
            // bsAlarmZone
            // 
            this.bsAlarmZone.AllowNew = false;
            this.bsAlarmZone.DataSource = typeof(AlarmZone);
            // 
            // byVoiceCodeDataGridViewTextBoxColumn
            // 
            this.byVoiceCodeDataGridViewTextBoxColumn.DataPropertyName = "ByVoiceCode";
            resources.ApplyResources(this.byVoiceCodeDataGridViewTextBoxColumn, "byVoiceCodeDataGridViewTextBoxColumn");
            this.byVoiceCodeDataGridViewTextBoxColumn.Name = "byVoiceCodeDataGridViewTextBoxColumn";
            this.byVoiceCodeDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // phoneNumberDataGridViewTextBoxColumn
            // 
            this.phoneNumberDataGridViewTextBoxColumn.DataPropertyName = "PhoneNumber";
            resources.ApplyResources(this.phoneNumberDataGridViewTextBoxColumn, "phoneNumberDataGridViewTextBoxColumn");
            this.phoneNumberDataGridViewTextBoxColumn.Name = "phoneNumberDataGridViewTextBoxColumn";
            // 
            // bsNotifyTarget
            // 
            this.bsNotifyTarget.AllowNew = true;
            this.bsNotifyTarget.DataSource = typeof(NotifyTarget);
            this.bsNotifyTarget.AddingNew += new System.ComponentModel.AddingNewEventHandler(this.bsNotifyTarget_AddingNew);
            // 
            // frmMain
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.panelCaption);
            this.Controls.Add(this.panelClient);
            this.Controls.Add(this.panelControl);
            this.Name = "frmMain";
            this.Resize += new System.EventHandler(this.frmMain_Resize);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvAlarmZone)).EndInit();
            this.panelAlarmZoneCaption.ResumeLayout(false);
            this.panelAlarmZoneCaption.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvNotifyTarget)).EndInit();
            this.panelNotifyTargetCaption.ResumeLayout(false);
            this.panelNotifyTargetCaption.PerformLayout();
            this.panelControl.ResumeLayout(false);
            this.panelControl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
            this.panelClient.ResumeLayout(false);
            this.tabSIMContent.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.panelCaption.ResumeLayout(false);
            this.panelCaption.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bsAlarmZone)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bsNotifyTarget)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
 }
}

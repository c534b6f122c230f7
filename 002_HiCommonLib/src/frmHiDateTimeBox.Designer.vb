<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHiDateTimeBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPromptLine = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblPromptLeading = New System.Windows.Forms.Label()
        Me.UcHiDateTime = New HiCommonLib.ucHiDateTimeBox()
        Me.SuspendLayout()
        '
        'lblPromptLine
        '
        Me.lblPromptLine.AutoSize = True
        Me.lblPromptLine.Location = New System.Drawing.Point(0, 0)
        Me.lblPromptLine.Name = "lblPromptLine"
        Me.lblPromptLine.Size = New System.Drawing.Size(0, 12)
        Me.lblPromptLine.TabIndex = 0
        '
        'btnOk
        '
        Me.btnOk.AutoSize = True
        Me.btnOk.Font = New System.Drawing.Font("新細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.btnOk.Location = New System.Drawing.Point(213, 73)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(81, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(300, 73)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblPromptLeading
        '
        Me.lblPromptLeading.AutoSize = True
        Me.lblPromptLeading.Location = New System.Drawing.Point(2, 26)
        Me.lblPromptLeading.Name = "lblPromptLeading"
        Me.lblPromptLeading.Size = New System.Drawing.Size(0, 12)
        Me.lblPromptLeading.TabIndex = 5
        '
        'UcHiDateTime
        '
        Me.UcHiDateTime.BackColor = System.Drawing.SystemColors.Window
        Me.UcHiDateTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcHiDateTime.DateTime = New Date(2001, 1, 1, 0, 0, 0, 0)
        Me.UcHiDateTime.DisableHiCalendarBox = False
        Me.UcHiDateTime.Location = New System.Drawing.Point(131, 26)
        Me.UcHiDateTime.Name = "UcHiDateTime"
        Me.UcHiDateTime.Size = New System.Drawing.Size(244, 26)
        Me.UcHiDateTime.TabIndex = 4
        '
        'frmHiDateTimeBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(381, 102)
        Me.Controls.Add(Me.lblPromptLeading)
        Me.Controls.Add(Me.UcHiDateTime)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblPromptLine)
        Me.Name = "frmHiDateTimeBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmHiDateTime"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPromptLine As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents UcHiDateTime As ucHiDateTimeBox
    Friend WithEvents lblPromptLeading As System.Windows.Forms.Label
End Class

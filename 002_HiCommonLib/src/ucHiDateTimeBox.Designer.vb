<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucHiDateTimeBox
    Inherits System.Windows.Forms.UserControl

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtDateTime = New System.Windows.Forms.TextBox()
        Me.UcHiCalendarControlButton = New HiCommonLib.ucHiCalendarControlButton()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.SuspendLayout()
        '
        'txtDateTime
        '
        Me.txtDateTime.Location = New System.Drawing.Point(0, 2)
        Me.txtDateTime.Name = "txtDateTime"
        Me.txtDateTime.Size = New System.Drawing.Size(218, 22)
        Me.txtDateTime.TabIndex = 0
        '
        'UcHiCalendarControlButton
        '
        Me.UcHiCalendarControlButton.Location = New System.Drawing.Point(218, 0)
        Me.UcHiCalendarControlButton.Name = "UcHiCalendarControlButton"
        Me.UcHiCalendarControlButton.Size = New System.Drawing.Size(26, 26)
        Me.UcHiCalendarControlButton.TabIndex = 1
        '
        'ucHiDateTimeBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtDateTime)
        Me.Controls.Add(Me.UcHiCalendarControlButton)
        Me.Name = "ucHiDateTimeBox"
        Me.Size = New System.Drawing.Size(244, 26)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDateTime As System.Windows.Forms.TextBox
    Friend WithEvents UcHiCalendarControlButton As HiCommonLib.ucHiCalendarControlButton
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider

End Class

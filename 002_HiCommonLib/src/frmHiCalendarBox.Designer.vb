<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHiCalendarBox
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UcHicalendarBox = New HiCommonLib.ucHiCalendarBox()
        Me.SuspendLayout()
        '
        'UcHicalendarBox
        '
        Me.UcHicalendarBox.AllowUserToSelect = True
        Me.UcHicalendarBox.CellCaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.UcHicalendarBox.CellCaptionHeight = 16
        Me.UcHicalendarBox.CellContentImageVisible = True
        Me.UcHicalendarBox.CellContentIndicatorBarHeight = 16
        Me.UcHicalendarBox.CellContentIndicatorRadius = 4
        Me.UcHicalendarBox.CellContentIndicatorVisible = True
        Me.UcHicalendarBox.CellContentTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.UcHicalendarBox.CellContentTextVisible = True
        Me.UcHicalendarBox.CellOutMonthVisible = True
        Me.UcHicalendarBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcHicalendarBox.EnableExitByDoubleClick = True
        Me.UcHicalendarBox.GridLine = True
        Me.UcHicalendarBox.Location = New System.Drawing.Point(0, 0)
        Me.UcHicalendarBox.MonthGridCaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.UcHicalendarBox.MonthGridCaptionHeight = 20
        Me.UcHicalendarBox.MonthGridColumnCaptionRowFont = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.UcHicalendarBox.MonthGridColumnCaptionRowHeight = 16
        Me.UcHicalendarBox.MultiSelect = False
        Me.UcHicalendarBox.Name = "UcHicalendarBox"
        Me.UcHicalendarBox.Size = New System.Drawing.Size(331, 256)
        Me.UcHicalendarBox.TabIndex = 0
        Me.UcHicalendarBox.ViewType = HiCommonLib.HiCalendarBoxViewType.MonthView
        Me.UcHicalendarBox.WeekDayTextStyle = HiCommonLib.WeekDayTextStyle.OneCharacter
        '
        'frmHiCalendarBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(331, 256)
        Me.ControlBox = False
        Me.Controls.Add(Me.UcHicalendarBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmHiCalendarBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcHicalendarBox As ucHiCalendarBox
End Class

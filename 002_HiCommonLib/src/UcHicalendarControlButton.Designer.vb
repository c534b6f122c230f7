<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucHiCalendarControlButton
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucHiCalendarControlButton))
        Me.ImageList_16x16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList_32x32 = New System.Windows.Forms.ImageList(Me.components)
        Me.UcFormControlSwitchButton = New HiCommonLib.ucFormControlSwitchButton
        Me.SuspendLayout()
        '
        'ImageList_16x16
        '
        Me.ImageList_16x16.ImageStream = CType(resources.GetObject("ImageList_16x16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_16x16.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_16x16.Images.SetKeyName(0, "MonthCalendarClose")
        Me.ImageList_16x16.Images.SetKeyName(1, "MonthCalendarOpen")
        '
        'ImageList_32x32
        '
        Me.ImageList_32x32.ImageStream = CType(resources.GetObject("ImageList_32x32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_32x32.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_32x32.Images.SetKeyName(0, "MonthCalendarOpen")
        Me.ImageList_32x32.Images.SetKeyName(1, "MonthCalendarClose")
        '
        'UcFormControlSwitchButton
        '
        Me.UcFormControlSwitchButton.ButtionVisibale = True
        Me.UcFormControlSwitchButton.ButtonEnabled = True
        Me.UcFormControlSwitchButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcFormControlSwitchButton.ImageForHideFormCommand = Nothing
        Me.UcFormControlSwitchButton.ImageForShowFormCommand = Nothing
        Me.UcFormControlSwitchButton.Location = New System.Drawing.Point(0, 0)
        Me.UcFormControlSwitchButton.Name = "UcFormControlSwitchButton"
        Me.UcFormControlSwitchButton.Size = New System.Drawing.Size(83, 63)
        Me.UcFormControlSwitchButton.TabIndex = 0
        '
        'ucHiCalendarControlButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UcFormControlSwitchButton)
        Me.Name = "ucHiCalendarControlButton"
        Me.Size = New System.Drawing.Size(83, 63)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList_16x16 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList_32x32 As System.Windows.Forms.ImageList
    Friend WithEvents UcFormControlSwitchButton As HiCommonLib.ucFormControlSwitchButton

End Class

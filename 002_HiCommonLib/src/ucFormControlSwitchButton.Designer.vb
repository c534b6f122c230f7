<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFormControlSwitchButton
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
      Me.components = New System.ComponentModel.Container()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFormControlSwitchButton))
      Me.ImageListForButton8x8 = New System.Windows.Forms.ImageList(Me.components)
      Me.btnFormControlSwitch = New System.Windows.Forms.Button()
      Me.ImageListForButton16x16 = New System.Windows.Forms.ImageList(Me.components)
      Me.SuspendLayout()
      '
      'ImageListForButton8x8
      '
      Me.ImageListForButton8x8.ImageStream = CType(resources.GetObject("ImageListForButton8x8.ImageStream"), System.Windows.Forms.ImageListStreamer)
      Me.ImageListForButton8x8.TransparentColor = System.Drawing.Color.Transparent
      Me.ImageListForButton8x8.Images.SetKeyName(0, "FormHide")
      Me.ImageListForButton8x8.Images.SetKeyName(1, "FormShow")
      '
      'btnFormControlSwitch
      '
      Me.btnFormControlSwitch.Dock = System.Windows.Forms.DockStyle.Fill
      Me.btnFormControlSwitch.ImageKey = "FormShow"
      Me.btnFormControlSwitch.ImageList = Me.ImageListForButton8x8
      Me.btnFormControlSwitch.Location = New System.Drawing.Point(0, 0)
      Me.btnFormControlSwitch.Name = "btnFormControlSwitch"
      Me.btnFormControlSwitch.Size = New System.Drawing.Size(12, 12)
      Me.btnFormControlSwitch.TabIndex = 0
      Me.btnFormControlSwitch.UseVisualStyleBackColor = True
      '
      'ImageListForButton16x16
      '
      Me.ImageListForButton16x16.ImageStream = CType(resources.GetObject("ImageListForButton16x16.ImageStream"), System.Windows.Forms.ImageListStreamer)
      Me.ImageListForButton16x16.TransparentColor = System.Drawing.Color.Transparent
      Me.ImageListForButton16x16.Images.SetKeyName(0, "FormHide")
      Me.ImageListForButton16x16.Images.SetKeyName(1, "FormShow")
      '
      'ucFormControlSwitchButton
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.Controls.Add(Me.btnFormControlSwitch)
      Me.Name = "ucFormControlSwitchButton"
      Me.Size = New System.Drawing.Size(12, 12)
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents ImageListForButton8x8 As System.Windows.Forms.ImageList
   Friend WithEvents btnFormControlSwitch As System.Windows.Forms.Button
   Friend WithEvents ImageListForButton16x16 As System.Windows.Forms.ImageList

End Class

''' <summary>
''' Ties one form to a toggle button that shows and hides it. LoadFormObj stores the form and hooks
''' its Deactivate event. From then on a click hides the visible form, or raises OnFormActivate and
''' shows the hidden one. If SetFormLocationAndSizeRelatedControl has set a related control,
''' ShowForm first places the form just below that control, or above it when the screen bottom would
''' cut the form off. After each show or hide through these methods, RefreshFormControlSwitchButton
''' swaps the button image to offer the opposite action.
''' </summary>
Public Class ucFormControlSwitchButton

   ''' <summary>
   ''' Nothing until LoadFormObj runs; the show, hide and refresh methods return early on Nothing,
   ''' and the LocateForm methods throw.
   ''' </summary>
   Private WithEvents mfrmForm As Form
   ''' <summary>
   ''' Divides the related control's width to give the form height. A value of zero or less keeps
   ''' the form's own height.
   ''' </summary>
   Private mFormWidthToHeightRatio As Single
   Public Event OnFormDeactivate()
   Public Event OnFormActivate()

   Private mFormLocationAndSizeRelatedControl As Control       'the form's relative location will use this control location, plus gap discance
   Private mFormLocationAndSizeRelatedControlWithEqualWidth As Boolean  'it the tmpRelatedControl with same width as form
   ''' <summary>
   ''' Pixels between the related control and the form, on whichever side the form ends up.
   ''' </summary>
   Private mFormLocationAndSizeRelatedControlGapDistance As Integer

   ''' <summary>
   ''' Optional images; when Nothing, RefreshFormControlSwitchButton uses the FormShow or FormHide
   ''' entry of the 8x8 image list.
   ''' </summary>
   Private mImageForShowFormCommand As System.Drawing.Image
   Private mImageForHideFormCommand As System.Drawing.Image

   Public Property ButtonEnabled() As Boolean
      Get
         Return btnFormControlSwitch.Enabled
      End Get
      Set(ByVal Value As Boolean)
         btnFormControlSwitch.Enabled = Value
      End Set
   End Property
   Public Property ButtionVisibale() As Boolean
      Get
         Return btnFormControlSwitch.Visible
      End Get
      Set(ByVal Value As Boolean)
         btnFormControlSwitch.Visible = Value
      End Set
   End Property

   Public ReadOnly Property FormVisible() As Boolean
      Get
         If mfrmForm Is Nothing Then Return False Else Return mfrmForm.Visible()
      End Get
   End Property

   Public Property ImageForShowFormCommand() As System.Drawing.Image
      Get
         Return mImageForShowFormCommand
      End Get
      Set(ByVal Value As System.Drawing.Image)
         mImageForShowFormCommand = Value
      End Set
   End Property
   Public Property ImageForHideFormCommand() As System.Drawing.Image
      Get
         Return mImageForHideFormCommand
      End Get
      Set(ByVal Value As System.Drawing.Image)
         mImageForHideFormCommand = Value
      End Set
   End Property

   Public Sub LoadFormObj(ByVal tmpForm As Form)
      mfrmForm = tmpForm
      ' The handler is attached here, not through a Handles clause, and each call adds one more
      ' handler to the form it is given.
      AddHandler mfrmForm.Deactivate, AddressOf Me.FormDeactivate
      RefreshFormObj()
   End Sub

   Public Sub RefreshFormObj()
      RefreshFormControlSwitchButton()
   End Sub

   Public Sub RefreshFormControlSwitchButton()
      ' With no form the button is disabled and blank, so its click can never reach a missing
      ' form.
      If mfrmForm Is Nothing Then
         btnFormControlSwitch.Enabled = False
         btnFormControlSwitch.Image = Nothing
         Return
      End If

      btnFormControlSwitch.Enabled = True
      ' A visible form gets the hide image and a hidden one gets the show image. A custom image
      ' takes precedence over the built-in list entry.
      If FormVisible = True Then
         If mImageForHideFormCommand Is Nothing Then
            btnFormControlSwitch.Image = ImageListForButton8x8.Images("FormHide")
         Else
            btnFormControlSwitch.Image = mImageForHideFormCommand
         End If
      Else
         If mImageForShowFormCommand Is Nothing Then
            btnFormControlSwitch.Image = ImageListForButton8x8.Images("FormShow")
         Else
            btnFormControlSwitch.Image = mImageForShowFormCommand
         End If
      End If
   End Sub

   Public Sub ShowForm()
      If mfrmForm Is Nothing Then Return
      ' Already visible: only the image is resynced, and the form keeps its current position.
      If FormVisible = True Then
         RefreshFormControlSwitchButton()
         Return
      End If

      ' The form is placed again on every show, so if the related control has moved since the last
      ' show, the form follows it.
      If mFormLocationAndSizeRelatedControl IsNot Nothing Then LocateFormByRelatedControl()
      mfrmForm.Show()
      RefreshFormControlSwitchButton()
   End Sub

   Public Sub HideForm()
      If mfrmForm Is Nothing Then Return
      If FormVisible = False Then Return

      mfrmForm.Hide()
      RefreshFormControlSwitchButton()
   End Sub

   ''' <summary>
   ''' 設定視窗位置與大小相關的控制項參數
   ''' </summary>
   ''' <param name="tmpRelatedControl">相關的控制項 (先以此控制項所在畫面內工作區空間進行定位)</param>
   ''' <param name="tmpRelatedControlWithEqualWidth">視窗寬度是否與來源控制項寬度相同</param>
   ''' <param name="tmpTargetFormWidthToHeightRatio">視窗寬度/高度比例 (以控制項寬度計算後除上此比例得到視窗高度)</param>
   ''' <param name="tmpRelatedControlGapDiscance">與來源控制項的間隔距離 (像素)</param>
   Public Sub SetFormLocationAndSizeRelatedControl(ByVal tmpRelatedControl As Control, _
                                                   ByVal tmpRelatedControlWithEqualWidth As Boolean, _
                                                   ByVal tmpTargetFormWidthToHeightRatio As Single, _
                                                   ByVal tmpRelatedControlGapDiscance As Integer)
      mFormLocationAndSizeRelatedControl = tmpRelatedControl
      mFormLocationAndSizeRelatedControlWithEqualWidth = tmpRelatedControlWithEqualWidth
      mFormWidthToHeightRatio = tmpTargetFormWidthToHeightRatio
      mFormLocationAndSizeRelatedControlGapDistance = tmpRelatedControlGapDiscance
   End Sub

   Public Sub LocateForm(ByVal tmpLocation As Point, ByVal tmpSize As Size)
      ' Both overloads throw on a missing form, where ShowForm and HideForm just return.
      If mfrmForm Is Nothing Then Throw New ApplicationException("ucFormControlSwitchButton.LocateForm:  Target form is nothing!")

      With mfrmForm
         .Location = tmpLocation
         .Size = tmpSize
      End With
   End Sub

   Public Sub LocateForm(ByVal tmpX As Integer, ByVal tmpY As Integer, ByVal tmpWidth As Integer, ByVal tmpHeight As Integer)
      If mfrmForm Is Nothing Then Throw New ApplicationException("ucFormControlSwitchButton.LocateForm:  Target form is nothing!")
      LocateForm(New Point(tmpX, tmpY), New Size(tmpWidth, tmpHeight))
   End Sub

   Public Sub LocateFormOnScreenCenter(ByVal tmpFormSize As Size)
      If mfrmForm Is Nothing Then Throw New ApplicationException("ucFormControlSwitchButton.LocateFormOnScreenCenter:  Target form is nothing!")
      ' Both dimensions must be positive. A size of 0x300, for example, throws before any
      ' positioning.
      If tmpFormSize.Width <= 0 Or tmpFormSize.Height <= 0 Then _
         Throw New ApplicationException("ucFormControlSwitchButton.LocateFormOnScreenCenter:  Specify an invalid form size (width=" & tmpFormSize.Width & ",height=" & tmpFormSize.Height & ")!")

      Dim formRect As Rectangle
      ' The rectangle that HiGraphicsUtil.GetRectInRect returns for MiddleCenter within the
      ' primary screen bounds is applied unchanged.
      formRect = HiGraphicsUtil.GetRectInRect(My.Computer.Screen.Bounds(), ContentAlignment.MiddleCenter, tmpFormSize, False)
      LocateForm(formRect.Location(), formRect.Size())
   End Sub

   Public Sub LocateFormByRelatedControl()
      If mFormLocationAndSizeRelatedControl Is Nothing Then _
         Throw New ApplicationException("ucFormControlSwitchButton.LocateFormByRelatedControl:  Related control is nothing!")

      ' The form's current size is the starting point, and only the equal-width option replaces
      ' it. A loaded form and a related control with a parent are assumed, because neither is
      ' checked here.
      Dim formWidth As Integer = mfrmForm.Width
      Dim formHeight As Integer = mfrmForm.Height
      If mFormLocationAndSizeRelatedControlWithEqualWidth = True Then
         formWidth = mFormLocationAndSizeRelatedControl.Width()
         ' Example: a control width of 300 and a ratio of 1.5 give a height of CInt(300 / 1.5) =
         ' 200.
         If mFormWidthToHeightRatio > 0 Then formHeight = CInt(formWidth / mFormWidthToHeightRatio)
      End If

      ' Location is relative to the parent, so it is converted to screen coordinates through the
      ' parent.
      Dim scrPos As Point = mFormLocationAndSizeRelatedControl.Parent.PointToScreen(mFormLocationAndSizeRelatedControl.Location)
      Dim formPos As Point
      ' Example: control top 500, control height 30, gap 5, form height 200, screen bottom 768.
      ' Since 735 <= 768, the form goes below at Y 535. With the control top at 600 the sum is
      ' 835, so the form goes above at 600 - 200 - 5 = 395.
      If scrPos.Y + mFormLocationAndSizeRelatedControl.Height() + mFormLocationAndSizeRelatedControlGapDistance + formHeight <= My.Computer.Screen.Bounds.Bottom Then
         'there are sufficient space for form at below the related contorl
         formPos = New Point(scrPos.X, scrPos.Y + mFormLocationAndSizeRelatedControl.Height() + mFormLocationAndSizeRelatedControlGapDistance)
      Else
         'put the form at around the related control
         formPos = New Point(scrPos.X, scrPos.Y - formHeight - mFormLocationAndSizeRelatedControlGapDistance)
      End If

      LocateForm(formPos, New Size(formWidth, formHeight))
   End Sub

   Private Sub btnFormControlSwitch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormControlSwitch.Click
      If mfrmForm Is Nothing Then Return

      ' OnFormActivate is raised before ShowForm, so its listeners run while the form is still
      ' hidden and not yet placed.
      If FormVisible = True Then
         HideForm()
      Else
         RaiseEvent OnFormActivate()
         ShowForm()
      End If
   End Sub

   ''' <summary>
   ''' OnFormDeactivate is raised even when HideForm returned early because the form was already
   ''' hidden. A press on this button deactivates the form too; the form is then left for the
   ''' button's click to hide.
   ''' </summary>
   Public Sub FormDeactivate(ByVal sender As Object, ByVal e As System.EventArgs)
      ' The check reads the live mouse state: left button held and cursor inside the button's
      ' screen rectangle. Without this check, the deactivation would hide the form and the same
      ' click would show it again.
      If Not (Control.MouseButtons = MouseButtons.Left AndAlso btnFormControlSwitch.RectangleToScreen(btnFormControlSwitch.ClientRectangle).Contains(Control.MousePosition)) Then HideForm()
      RaiseEvent OnFormDeactivate()
   End Sub

   Private Sub ucFormControlSwitchButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
      ' The 16x16 list is used only when both sides exceed 20 pixels. A 20x40 control, for
      ' example, stays on the 8x8 list.
      If Me.Width > 20 And Me.Height > 20 Then
         btnFormControlSwitch.ImageList = ImageListForButton16x16
      Else
         btnFormControlSwitch.ImageList = ImageListForButton8x8
      End If
   End Sub

End Class

' Implements an owner-drawn menu control that stacks groups of buttons vertically, together with
' the item type those groups hold. LayoutFormObj hands each group a running top position so that
' it can compute its rectangles. Draw paints from those stored rectangles, and the Click handler
' hit-tests the same rectangles to open a group or select an item. Selecting an item first asks
' the previous item's client to close, and that client can veto the change. Open and close
' animation reuses Draw, showing only a fraction of the open group's content height.
Imports System.ComponentModel

Public Class StackedButtonItem
	''' <summary>
	''' Back-reference to the owning group, through which StackedButtonMenu reaches the control; it
	''' must be set before any member that uses StackedButtonMenu runs.
	''' </summary>
	Public mStackedButtonGroup As StackedButtonGroup
	Public mText As String
	Public mImageKey As String
	Public mClient As IClientOpenClose
	Public mTag As Object

	Public Sub New(ByVal tmpText As String, ByVal tmpImageKey As String, ByVal tmpClient As IClientOpenClose, ByVal tmpTag As Object)
		mText = tmpText
		mImageKey = tmpImageKey
		mClient = tmpClient
		mTag = tmpTag
	End Sub

	''' <summary>
	''' Bounds of the whole button, its image and its text. Draw skips any rectangle that is empty,
	''' and an empty mRect means the item is not painted at all.
	''' </summary>
	Public mRect, mRectImage, mRectText As Rectangle

	Public Sub LoadFormObj()
	End Sub
	Public ReadOnly Property StackedButtonMenu As ucStackedButtonMenu
		Get
			Return Me.mStackedButtonGroup.mucStackedButtonMenu
		End Get
	End Property
	Public ReadOnly Property IsSelected As Boolean
		Get
			Return StackedButtonMenu.SelectedStackedButtonItem Is Me
		End Get
	End Property
	''' <summary>
	''' The order matters here: the previous item's client may refuse ClientClose, which leaves the
	''' selection unchanged. The control is repainted before this item's ClientOpen runs, so the new
	''' highlight shows even if opening takes a while.
	''' </summary>
	Public Sub SelectMe()
		If (Me.IsSelected = True) Then Exit Sub
		If (StackedButtonMenu.SelectedStackedButtonItem IsNot Nothing) Then
			If (StackedButtonMenu.SelectedStackedButtonItem.UnselectMe() = False) Then Exit Sub
		End If
		StackedButtonMenu.mSelectedStackedButtonItem = Me
		' Paints immediately through a temporary Graphics rather than waiting for a Paint message.
		' The Using block disposes the Graphics afterwards.
		Using tmpGraphics As Graphics = StackedButtonMenu.CreateGraphics
			StackedButtonMenu.Draw(tmpGraphics)
		End Using

		If (Me.mClient IsNot Nothing) Then
			Me.mClient.ClientOpen()
		End If
	End Sub
	''' <summary>
	''' Returns False only when the currently selected item has a client whose ClientClose returns
	''' False. An item with no client can always be left.
	''' </summary>
	Public Function UnselectMe() As Boolean
		Dim tmpSelectedStackedButtonItem = StackedButtonMenu.SelectedStackedButtonItem
		If (tmpSelectedStackedButtonItem.mClient IsNot Nothing) Then
			If (tmpSelectedStackedButtonItem.mClient.ClientClose() = False) Then Return False
		End If
		Return True
	End Function
	Public Sub Draw(ByVal tmpGraphics As Graphics)
		If (Me.mRect.IsEmpty = True) Then Exit Sub

		Dim tmpBrush As Brush
		If (Me.IsSelected = True) Then
			tmpBrush = StackedButtonMenu.mSelectedStackedButtonItemBackBrush
		Else
			tmpBrush = StackedButtonMenu.mItemBackBrush
		End If
		tmpGraphics.FillRectangle(tmpBrush, Me.mRect)

		If (Me.mRectImage.IsEmpty = False) Then
			' The image is looked up by key in the control's ImageList, so mImageKey must name an
			' image in that list.
			Dim tmpImage As Image = StackedButtonMenu.mImageList.Images(mImageKey)
			tmpGraphics.DrawImage(tmpImage, mRectImage.Location)
		End If
		If (mRectText.IsEmpty = False) Then
			HiGraphicsUtil.DrawStringInRect(tmpGraphics, Me.mRectText, ContentAlignment.MiddleLeft, Me.mText, StackedButtonMenu.Font, StackedButtonMenu.mForeBrush, True)
		End If
	End Sub
End Class
Partial Public Class ucStackedButtonMenu

    Sub New()
        ' 設計工具需要此呼叫。
        InitializeComponent()
        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
    End Sub

	''' <summary>
	''' Groups in top-to-bottom order. Layout, drawing and click hit-testing all walk this list in
	''' the same order.
	''' </summary>
	Public mStackedButtonGroups As New List(Of StackedButtonGroup)

	Public mImageList As ImageList
	Public mRowHeight As Integer = 36
	Public mRowGap As Integer = 3

	Public mForeFont As Font = New Font("微軟正黑體", 10)
	Public mForeBrush As Brush = Brushes.Black
	Public mGapBetweenImageAndText As Integer = 4
	Public mIndentForItemButton As Integer = 8

	Public mGroupCaptionBackBrush As Brush = Brushes.WhiteSmoke
	Public mGroupCaptionFrameVisible As Boolean = True
	Public mGroupCaptionFrameBrush As Brush = Brushes.LightGray

	Public mGroupContentBackBrush As Brush = Brushes.White
	Public mGroupContentFrameVisible As Boolean = True
	Public mGroupContentFrameBrush As Brush = Brushes.WhiteSmoke

	Public mItemBackBrush As Brush = Brushes.White

	Public mAnimationEnable As Boolean = False
	''' <summary>
	''' Fraction, from 0 to 1, of the open group's content height that DrawWithAnimation shows. At 1
	''' the group appears fully expanded.
	''' </summary>
	Public mAnimationProgress As Single = 1
	Public mAnimationIncrement As Single = 0.1
	Public mAnimationOpen As Boolean = True
	Public mAnimationState As AnimationState = HiCommonLib.AnimationState.None
	Public mSelectedStackedButtonItem As StackedButtonItem
	Public mSelectedStackedButtonItemBackBrush As Brush = Brushes.LightBlue

	''' <summary>
	''' The first group created becomes the open group automatically, and Clear resets it to
	''' Nothing.
	''' </summary>
	Public mCurrentOpenStackedButtonGroup As StackedButtonGroup
	Public mRectContent As Rectangle
	Public Event ItemClick(ByVal tmpStackedButtonItem As StackedButtonItem)

	Public Sub LoadFormObj()
		LayoutFormObj()
	End Sub
	''' <summary>
	''' The client area holds the groups one under another, mRowGap apart; only the open group
	''' gets a content area under its caption.
	''' </summary>
	Public Sub LayoutFormObj()
		' Layout starts from the whole client area, so LayoutFormObj must run again whenever the
		' size changes, as the Resize handler does.
		mRectContent = ClientRectangle
		Dim top As Integer = mRectContent.Y
		For Each tmpStackedButtonGroup As StackedButtonGroup In mStackedButtonGroups
			tmpStackedButtonGroup.LayoutFormObj(top)
			top += mRowGap
		Next
		' Invalidate queues a repaint, which reaches Draw through the Paint handler.
		Invalidate()
	End Sub

#Region "Property"
	Public Property ImageList As ImageList
		Get
			Return mImageList
		End Get
		Set(ByVal value As ImageList)
			mImageList = value
		End Set
	End Property
	Public Property RowHeight As Integer
		Get
			Return mRowHeight
		End Get
		Set(value As Integer)
			mRowHeight = value
		End Set
	End Property
	Public Property RowGap As Integer
		Get
			Return mRowGap
		End Get
		Set(value As Integer)
			mRowGap = value
		End Set
	End Property
	Public Property GapBetweenImageAndText As Integer
		Get
			Return mGapBetweenImageAndText
		End Get
		Set(value As Integer)
			mGapBetweenImageAndText = value
		End Set
	End Property
	Public Property IndentForItemButton As Integer
		Get
			Return mIndentForItemButton
		End Get
		Set(value As Integer)
			mIndentForItemButton = value
		End Set
	End Property

	Public Property ForeFont As Font
		Get
			Return mForeFont
		End Get
		Set(value As Font)
			mForeFont = value
		End Set
	End Property
	Public Overrides Property ForeColor As Color
		Get
			' The cast works because the defaults come from Brushes and the setter only stores
			' SolidBrush instances. The new brush is used at the next Draw.
			Return CType(mForeBrush, SolidBrush).Color
		End Get
		Set(value As Color)
			Me.mForeBrush = New SolidBrush(value)
		End Set
	End Property

	Public Property GroupCaptionBackColor As Color
		Get
			Return CType(mGroupCaptionBackBrush, SolidBrush).Color
		End Get
		Set(value As Color)
			Me.mGroupCaptionBackBrush = New SolidBrush(value)
		End Set
	End Property
	Public Property GroupCaptionFrameVisible As Boolean
		Get
			Return mGroupCaptionFrameVisible
		End Get
		Set(value As Boolean)
			mGroupCaptionFrameVisible = value
		End Set
	End Property
	Public Property GroupCaptionFrameColor As Color
		Get
			Return CType(mGroupCaptionFrameBrush, SolidBrush).Color
		End Get
		Set(value As Color)
			Me.mGroupCaptionFrameBrush = New SolidBrush(value)
		End Set
	End Property

	Public Property GroupContentBackColor As Color
		Get
			Return CType(mGroupContentBackBrush, SolidBrush).Color
		End Get
		Set(value As Color)
			Me.mGroupContentBackBrush = New SolidBrush(value)
		End Set
	End Property
	Public Property GroupContentFrameVisible As Boolean
		Get
			Return mGroupContentFrameVisible
		End Get
		Set(value As Boolean)
			mGroupContentFrameVisible = value
		End Set
	End Property
	Public Property GroupContentFrameColor As Color
		Get
			Return CType(mGroupContentFrameBrush, SolidBrush).Color
		End Get
		Set(value As Color)
			Me.mGroupContentFrameBrush = New SolidBrush(value)
		End Set
	End Property

	Public Property ItemBackColor As Color
		Get
			Return CType(mItemBackBrush, SolidBrush).Color
		End Get
		Set(value As Color)
			Me.mItemBackBrush = New SolidBrush(value)
		End Set
	End Property
	''' <summary>
	''' Read-only from outside the control; it changes only through StackedButtonItem.SelectMe,
	''' which writes mSelectedStackedButtonItem, or through Clear.
	''' </summary>
	Public ReadOnly Property SelectedStackedButtonItem As StackedButtonItem
		Get
			Return mSelectedStackedButtonItem
		End Get
	End Property
	Public Property SelectedStackedButtonItemBackColor As Color
		Get
			Return CType(mSelectedStackedButtonItemBackBrush, SolidBrush).Color
		End Get
		Set(value As Color)
			Me.mSelectedStackedButtonItemBackBrush = New SolidBrush(value)
		End Set
	End Property


#End Region

	Public Function CreateStackedButtonGroup(ByVal tmpText As String, ByVal tmpImageKey As String) As StackedButtonGroup
		Dim tmpStackedButtonGroup = New StackedButtonGroup(tmpText, tmpImageKey)
		tmpStackedButtonGroup.mucStackedButtonMenu = Me
		Me.mStackedButtonGroups.Add(tmpStackedButtonGroup)
		If (Me.mCurrentOpenStackedButtonGroup Is Nothing) Then
			mCurrentOpenStackedButtonGroup = tmpStackedButtonGroup
		End If
		Return tmpStackedButtonGroup
	End Function
	''' <summary>
	''' Drops every group together with the selection and the open group. Neither client is closed
	''' here, and nothing is repainted.
	''' </summary>
	Public Sub Clear()
		Me.mStackedButtonGroups.Clear()
		mSelectedStackedButtonItem = Nothing
		mCurrentOpenStackedButtonGroup = Nothing
	End Sub
	Public Sub Draw(ByVal tmpGraphics As Graphics)
		' Plain painting uses the rectangles from the last LayoutFormObj call. During an
		' animation, DrawWithAnimation instead lays the groups out again for each frame.
		If (Me.mAnimationState = AnimationState.None) Then
			tmpGraphics.Clear(BackColor)

			For Each tmpStackedButtonGroup As StackedButtonGroup In Me.mStackedButtonGroups
				tmpStackedButtonGroup.Draw(tmpGraphics)
			Next
		Else
			DrawWithAnimation(tmpGraphics)
		End If
	End Sub
	''' <summary>
	''' Groups above the open one are laid out normally. The open group and every group after it are
	''' placed as if only mAnimationProgress of its content were visible.
	''' </summary>
	Public Sub DrawWithAnimation(ByVal tmpGraphics As Graphics)
		tmpGraphics.Clear(BackColor)
		Dim top = mRectContent.Y
		Dim tmpOpenIndex As Integer = -1
		For i = 0 To mStackedButtonGroups.Count - 1
			Dim tmpStackedButtonGroup = mStackedButtonGroups(i)
			' Only the first open group found is treated specially; the loop stops there.
			If (tmpStackedButtonGroup.IsOpen = True) Then
				tmpOpenIndex = i
				Exit For
			End If
			tmpStackedButtonGroup.LayoutFormObj(top)
			tmpStackedButtonGroup.Draw(tmpGraphics)
			top += mRowGap
		Next
		If (tmpOpenIndex > -1) Then
			Dim tmpOpenStackedButtonGroup = mStackedButtonGroups(tmpOpenIndex)
			Dim tmpTop = top
			tmpOpenStackedButtonGroup.LayoutFormObj(top)
			tmpOpenStackedButtonGroup.Draw(tmpGraphics)
			' The running top is rebuilt from the value saved before the open group was laid out.
			' For example, with a 36-pixel caption, 200 pixels of content, progress 0.5 and a gap
			' of 3, the next group starts 36 + 100 + 3 = 139 pixels below tmpTop.
			top = tmpTop + tmpOpenStackedButtonGroup.mRectCaption.Height + CInt(tmpOpenStackedButtonGroup.mRectContent.Height * mAnimationProgress) + mRowGap

			For i2 = tmpOpenIndex + 1 To mStackedButtonGroups.Count - 1
				Dim tmpStackedButtonGroup = mStackedButtonGroups(i2)
				tmpStackedButtonGroup.LayoutFormObj(top)
				tmpStackedButtonGroup.Draw(tmpGraphics)
				top += RowGap
			Next
		End If
	End Sub
	''' <summary>
	''' Runs the whole animation synchronously on the UI thread. Application.DoEvents lets other
	''' messages be handled between frames; with the default increment of 0.1, roughly ten frames
	''' are drawn.
	''' </summary>
	Public Sub StartAnimation(ByVal tmpAnimationOpen As Boolean)
		Dim tmpGraphics = CreateGraphics()
		mAnimationOpen = tmpAnimationOpen
		If (tmpAnimationOpen = True) Then
			mAnimationState = HiCommonLib.AnimationState.Open
		Else
			mAnimationState = HiCommonLib.AnimationState.Close
		End If

		' Opening grows from 0 to 1 and closing shrinks from 1 to 0. The loop below stops at the
		' first step that overshoots either bound.
		If (mAnimationOpen = True) Then
			mAnimationProgress = 0
		Else
			mAnimationProgress = 1.0
		End If


		Do While True
			If (mAnimationProgress >= 0 And mAnimationProgress <= 1) Then
				Me.Draw(tmpGraphics)
			End If

			If (mAnimationOpen = True) Then
				mAnimationProgress += mAnimationIncrement
			Else
				mAnimationProgress -= mAnimationIncrement
			End If
			' The value is clamped before leaving the loop, so mAnimationProgress always ends at
			' exactly 1 or 0.
			If (mAnimationProgress > 1) Then
				mAnimationProgress = 1
				Exit Do
			ElseIf (mAnimationProgress < 0) Then
				mAnimationProgress = 0
				Exit Do
			End If
			Application.DoEvents()
		Loop
		tmpGraphics.Dispose()
		' Back to plain painting, with every group laid out at its full size.
		mAnimationState = HiCommonLib.AnimationState.None
		' Without this call, the groups would keep the partial rectangles set by the last
		' animation frame.
		LayoutFormObj()
	End Sub

	Private Sub ucStackedButtonMenu_Click(sender As Object, e As EventArgs) Handles Me.Click
		' The cursor position is read at click time and converted to client coordinates. The Click
		' event itself supplies no position.
		Dim tmpPoint As Point = PointToClient(MousePosition)

		For i = 0 To mStackedButtonGroups.Count - 1
			Dim tmpStackedButtonGroup = mStackedButtonGroups(i)
			' A click on a caption opens that group and ends the handler, whether or not the group
			' was already open.
			If (tmpStackedButtonGroup.mRectCaption.Contains(tmpPoint) = True) Then
				tmpStackedButtonGroup.OpenMe()
				Return
			End If
			' Items are hit-tested only inside the open group's content area. Clicks in the gaps
			' or on closed groups do nothing.
			If (tmpStackedButtonGroup.IsOpen = True AndAlso tmpStackedButtonGroup.mRectContent.Contains(tmpPoint) = True) Then
				For i2 = 0 To tmpStackedButtonGroup.mStackedButtonItems.Count - 1
					Dim tmpStackedButtonItem = tmpStackedButtonGroup.mStackedButtonItems(i2)
					If (tmpStackedButtonItem.mRect.Contains(tmpPoint) = True) Then

						' ItemClick is raised before SelectMe, so handlers still see the previous
						' item in SelectedStackedButtonItem. The event is also raised when the
						' previous client later refuses to close.
						RaiseEvent ItemClick(tmpStackedButtonItem)

						tmpStackedButtonItem.SelectMe()
						Exit For

					End If
				Next
			End If
		Next

	End Sub

	Private Sub ucStackedButtonMenu_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
		Draw(e.Graphics)
	End Sub


	Private Sub ucStackedButtonMenu_Resize(sender As Object, e As EventArgs) Handles Me.Resize
		LayoutFormObj()
	End Sub


	Private Sub TickTimer_Tick(sender As Object, e As EventArgs) Handles TickTimer.Tick
		' When animation is disabled, the timer is switched off, but the step below still runs
		' once for this tick.
		If (mAnimationEnable = False) Then TickTimer.Enabled = False

		' Each tick draws a single frame. This handler does the same work as one pass of the loop
		' in StartAnimation, and the timer drives the steps.
		If (Me.mAnimationProgress >= 0 And mAnimationProgress <= 1) Then
			Me.Draw(CreateGraphics)
		End If

		If (mAnimationOpen = True) Then
			mAnimationProgress += mAnimationIncrement
		Else
			mAnimationProgress -= mAnimationIncrement
		End If
		' The timer stops once progress passes the end for the current direction, and the progress
		' is clamped to that end.
		If (mAnimationOpen = True) Then
			If (mAnimationProgress > 1) Then
				mAnimationProgress = 1
				TickTimer.Enabled = False
			End If
		Else
			If (mAnimationProgress < 0) Then
				mAnimationProgress = 0
				TickTimer.Enabled = False
			End If
		End If
	End Sub
End Class

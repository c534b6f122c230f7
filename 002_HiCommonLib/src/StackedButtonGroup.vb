''' <summary>
''' Forms one collapsible group of a ucStackedButtonMenu: a caption row, plus StackedButtonItem rows
''' shown only while this is the menu's open group. The menu's mCurrentOpenStackedButtonGroup is the
''' shared state. IsOpen compares against it, and OpenMe takes it over after asking the previous
''' group to close. LayoutFormObj computes the caption, item and content rectangles from the menu's
''' metrics. Draw paints only from those rectangles, so layout has to run before drawing reflects a
''' change.
''' </summary>
Public Class StackedButtonGroup
    ''' <summary>
    ''' The constructor does not set this; it must be assigned before IsOpen, AddStackedButtonItem,
    ''' OpenMe, layout or drawing is used.
    ''' </summary>
    Public mucStackedButtonMenu As ucStackedButtonMenu
    Public mImageKey As String
    Public mText As String
    Public mStackedButtonItems As New List(Of StackedButtonItem)
    Public mRectCaption As Rectangle
    Public mRectCaptionImage As Rectangle
    Public mRectCaptionText As Rectangle
    Public mRectContent As Rectangle

    Public Sub New(tmpText As String, tmpImageKey As String)
        mText = tmpText
        mImageKey = tmpImageKey
    End Sub
    Public ReadOnly Property IsOpen As Boolean
        Get
            Return mucStackedButtonMenu.mCurrentOpenStackedButtonGroup Is Me
        End Get
    End Property
    Public Function AddStackedButtonItem(tmpText As String, tmpImageKey As String, tmpClient As IClientOpenClose, tmpTag As Object) As StackedButtonItem
        Dim tmpNewSBI As StackedButtonItem

        tmpNewSBI = New StackedButtonItem(tmpText, tmpImageKey, tmpClient, tmpTag)
        ' The back-link lets the item reach its group and, through it, the menu.
        tmpNewSBI.mStackedButtonGroup = Me
        mStackedButtonItems.Add(tmpNewSBI)

        ' The first item added while the menu has no selection becomes selected at once.
        If mucStackedButtonMenu.mSelectedStackedButtonItem Is Nothing Then
            tmpNewSBI.SelectMe()
        End If
        Return tmpNewSBI
    End Function

    ''' <summary>
    ''' Closes the open group first. If its selected item refuses to unselect, nothing changes and
    ''' that group stays open. A group with no item throws before anything changes.
    ''' </summary>
    Public Sub OpenMe()
        If IsOpen Then Exit Sub
        If mStackedButtonItems Is Nothing OrElse mStackedButtonItems.Count = 0 Then Throw New Exception("StackedButtonGroup.OpenMe:  No StackedBbuttonItem!")
        If mucStackedButtonMenu.mCurrentOpenStackedButtonGroup IsNot Nothing Then
            If Not mucStackedButtonMenu.mCurrentOpenStackedButtonGroup.CloseMe Then
                Exit Sub
            End If
        End If
        mucStackedButtonMenu.mCurrentOpenStackedButtonGroup = Me
        ' Opening always selects the group's first item, whatever was selected there before.
        Dim tmpStackedButtonItem As StackedButtonItem = mStackedButtonItems(0)
        tmpStackedButtonItem.SelectMe()

        ' With animation on, the menu's animation drives the reveal; otherwise the menu is laid
        ' out immediately.
        If mucStackedButtonMenu.mAnimationEnable Then
            mucStackedButtonMenu.StartAnimation(True)
        Else
            mucStackedButtonMenu.LayoutFormObj()
        End If
    End Sub
    Public Function CloseMe() As Boolean
        Dim tmpRetValue As Boolean

        ' Closing a group that is not open succeeds without doing anything.
        If Not IsOpen Then Return True

        ' The menu's selected item must belong to this group; otherwise this throws.
        If mStackedButtonItems.Contains(mucStackedButtonMenu.SelectedStackedButtonItem) Then
            Dim tmpStackedButtonItem As StackedButtonItem = mucStackedButtonMenu.SelectedStackedButtonItem
            tmpRetValue = tmpStackedButtonItem.UnselectMe
            ' A refusal leaves the group open, and the False return makes OpenMe stop.
            If Not tmpRetValue Then Return False
        Else
            Throw New ApplicationException("StackedButtonGroup.CloseMe:  No selected item!")
        End If

        ' The menu's open-group field is not cleared here; OpenMe overwrites it right after a
        ' successful close.
        mucStackedButtonMenu.LayoutFormObj()
        Return True
    End Function
    Public Sub LoadFormObj()
    End Sub
    ''' <summary>
    ''' Lays out the caption row from tmpTop and, when open, the items below it, one row each,
    ''' indented and mRowGap apart. tmpTop comes back past the group.
    ''' </summary>
    Public Sub LayoutFormObj(ByRef tmpTop As Integer)
        Dim tmpMenu As ucStackedButtonMenu = mucStackedButtonMenu
        Dim tmpArea As Rectangle = tmpMenu.mRectContent
        mRectCaption = New Rectangle(tmpArea.X, tmpTop, tmpArea.Width, tmpMenu.mRowHeight)
        LayoutImageAndText(mRectCaption, mImageKey, mRectCaptionImage, mRectCaptionText)
        tmpTop = mRectCaption.Bottom

        ' A closed group gets empty content and item rectangles, so Draw paints only its caption.
        If Not IsOpen Then
            mRectContent = Rectangle.Empty
            For Each tmpItem As StackedButtonItem In mStackedButtonItems
                tmpItem.mRect = Rectangle.Empty
            Next
            Exit Sub
        End If

        ' The gap appears above the content, above each item, and after the last item. For
        ' example, with tmpTop 30, mRowGap 4, mRowHeight 24 and two items: content starts at 34,
        ' items sit at 38 and 66, tmpItemTop ends at 94, content height is 60, and tmpTop returns
        ' 94.
        Dim tmpContentTop As Integer = tmpTop + tmpMenu.mRowGap
        Dim tmpItemTop As Integer = tmpContentTop + tmpMenu.mRowGap
        For Each tmpItem As StackedButtonItem In mStackedButtonItems
            tmpItem.mRect = New Rectangle(tmpArea.X + tmpMenu.mIndentForItemButton, tmpItemTop, tmpArea.Width - tmpMenu.mIndentForItemButton, tmpMenu.mRowHeight)
            LayoutImageAndText(tmpItem.mRect, tmpItem.mImageKey, tmpItem.mRectImage, tmpItem.mRectText)
            tmpItemTop = tmpItem.mRect.Bottom + tmpMenu.mRowGap
        Next
        mRectContent = New Rectangle(tmpArea.X, tmpContentTop, tmpArea.Width, tmpItemTop - tmpContentTop)
        tmpTop = mRectContent.Bottom
    End Sub
    ''' <summary>
    ''' The image, when the key is set, sits centred at the row's left; the text follows it.
    ''' </summary>
    Private Sub LayoutImageAndText(ByVal tmpRow As Rectangle, ByVal tmpImageKey As String, ByRef tmpRectImage As Rectangle, ByRef tmpRectText As Rectangle)
        Dim tmpMenu As ucStackedButtonMenu = mucStackedButtonMenu
        Dim tmpX As Integer = tmpRow.X + tmpMenu.mGapBetweenImageAndText
        tmpRectImage = Rectangle.Empty
        If Not String.IsNullOrEmpty(tmpImageKey) AndAlso tmpMenu.mImageList IsNot Nothing Then
            Dim tmpSize As Size = tmpMenu.mImageList.ImageSize
            ' The image is centred vertically: in a 24-pixel row a 16-pixel image is offset by
            ' (24-16)\2 = 4.
            tmpRectImage = New Rectangle(tmpX, tmpRow.Y + (tmpRow.Height - tmpSize.Height) \ 2, tmpSize.Width, tmpSize.Height)
            tmpX = tmpRectImage.Right + tmpMenu.mGapBetweenImageAndText
        End If
        ' The text takes the rest of the row up to its right edge.
        tmpRectText = New Rectangle(tmpX, tmpRow.Y, tmpRow.Right - tmpX, tmpRow.Height)
    End Sub
    Public Sub Draw(tmpGraphics As Graphics)
        ' The caption is painted only after a layout has given it a rectangle.
        If Not mRectCaption.IsEmpty Then
            tmpGraphics.FillRectangle(mucStackedButtonMenu.mGroupCaptionBackBrush, mRectCaption)
            If mucStackedButtonMenu.GroupCaptionFrameVisible Then
                Using tmpPen As New Pen(mucStackedButtonMenu.mGroupCaptionFrameBrush, 1)
                    tmpGraphics.DrawRectangle(tmpPen, mRectCaption)
                End Using
            End If

            If Not mRectCaptionImage.IsEmpty Then
                ' The image is looked up by key in the menu's image list; the rectangle is
                ' non-empty only when a key and an image list existed at layout.
                Dim tmpImage As Image = mucStackedButtonMenu.mImageList.Images.Item(mImageKey)
                tmpGraphics.DrawImage(tmpImage, mRectCaptionImage.Location)
            End If

            If Not mRectCaptionText.IsEmpty Then
                HiGraphicsUtil.DrawStringInRect(tmpGraphics, mRectCaptionText, ContentAlignment.MiddleLeft, mText, mucStackedButtonMenu.Font, mucStackedButtonMenu.mForeBrush, True)
            End If
        End If

        ' The content is painted only while the group is open and has been laid out.
        If Not (IsOpen AndAlso Not mRectContent.IsEmpty) Then Exit Sub

        Dim tmpRegion As Region
        Dim tmpOldRegion As Region
        Dim tmpHasClip As Boolean

        tmpOldRegion = Nothing
        tmpHasClip = False

        ' Mid-animation (progress strictly between 0 and 1), only the top fraction of the content
        ' is shown. For example, a height of 60 at progress 0.5 reveals 30 pixels.
        If mucStackedButtonMenu.mAnimationEnable AndAlso (mucStackedButtonMenu.mAnimationProgress > 0 AndAlso mucStackedButtonMenu.mAnimationProgress < 1) Then
            tmpHasClip = True
            tmpRegion = New Region(New Rectangle(mRectContent.X, mRectContent.Y, mRectContent.Width, CInt(mRectContent.Height * mucStackedButtonMenu.mAnimationProgress)))
            ' The previous clip is saved so that it can be restored once the items are drawn.
            tmpOldRegion = tmpGraphics.Clip
            tmpGraphics.Clip = tmpRegion
        End If

        tmpGraphics.FillRectangle(mucStackedButtonMenu.mGroupContentBackBrush, mRectContent)
        If mucStackedButtonMenu.GroupContentFrameVisible Then
            Using tmpPen As New Pen(mucStackedButtonMenu.mGroupContentFrameBrush, 1)
                tmpGraphics.DrawRectangle(tmpPen, mRectContent)
            End Using
        End If

        ' Items draw themselves inside the same clip, so they are revealed with the content.
        For Each tmpitem As StackedButtonItem In mStackedButtonItems
            tmpitem.Draw(tmpGraphics)
        Next

        If tmpHasClip Then
            tmpGraphics.Clip = tmpOldRegion
        End If
    End Sub
End Class

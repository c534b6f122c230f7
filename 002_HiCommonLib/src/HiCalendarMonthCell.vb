''' <summary>
''' One day of a month grid, with the date infos of the box's groups that fall on it.
''' </summary>
Public Class HiCalendarMonthCell
    Public mHiCalendarMonthGrid As HiCalendarMonthGrid
    Public mRect As Rectangle
    Public mDate As Date
    Public [Type] As HicalendarMonthCellType
    Public mDateInfos As New List(Of HiCalendarDateInfo)

    ''' <summary>
    ''' Back, day number, one indicator dot per date info at its group's indicator index, the info
    ''' texts, the group images and the hover frame. A hidden out-of-month cell shows only the
    ''' grid's back.
    ''' </summary>
    Public Sub Draw(ByVal tmpGraphics As Graphics)
        Dim tmpBox As ucHiCalendarBox = mHiCalendarMonthGrid.mHiCalendarBox
        Dim tmpInMonth As Boolean = (Type = HicalendarMonthCellType.InMonthCell)
        If Not tmpInMonth AndAlso Not tmpBox.mCellOutMonthVisible Then
            tmpGraphics.FillRectangle(tmpBox.mMonthGridBodyBackBrush, mRect)
            Exit Sub
        End If

        tmpGraphics.FillRectangle(IIf(tmpBox.mSelectedCells.Contains(Me), tmpBox.mSelectedCellBackBrush, tmpBox.mCellBackBrush), mRect)

        Dim tmpCaptionRect As New Rectangle(mRect.X, mRect.Y, mRect.Width, Math.Min(tmpBox.mCellCaptionHeight, mRect.Height))
        HiGraphicsUtil.DrawStringInRect(tmpGraphics, tmpCaptionRect, ContentAlignment.TopLeft, mDate.Day.ToString, tmpBox.mCellCaptionFont, IIf(tmpInMonth, tmpBox.mCellCaptionInMonthForeBrush, tmpBox.mCellCaptionOutMonthForeBrush), True)
        Dim tmpTop As Integer = tmpCaptionRect.Bottom

        If tmpBox.mCellContentIndicatorVisible Then
            Dim tmpRadius As Integer = tmpBox.mCellContentIndicatorRadius
            For Each tmpDateInfo As HiCalendarDateInfo In mDateInfos
                Dim tmpGroup As HiCalendarDateInfoGroup = tmpDateInfo.mDateInfoGroup
                If tmpGroup Is Nothing OrElse Not tmpGroup.mIndicatorVisible Then Continue For
                Dim tmpX As Integer = mRect.X + 2 + tmpGroup.mIndicatorIndex * (tmpRadius * 2 + 2)
                Dim tmpY As Integer = tmpTop + Math.Max(0, tmpBox.mCellContentIndicatorBarHeight \ 2 - tmpRadius)
                tmpGraphics.FillEllipse(If(tmpGroup.mIndicatorBrush, Brushes.Red), tmpX, tmpY, tmpRadius * 2, tmpRadius * 2)
            Next
            tmpTop += tmpBox.mCellContentIndicatorBarHeight
        End If

        For Each tmpDateInfo As HiCalendarDateInfo In mDateInfos
            Dim tmpGroup As HiCalendarDateInfoGroup = tmpDateInfo.mDateInfoGroup
            If tmpBox.mCellContentTextVisible AndAlso (tmpGroup Is Nothing OrElse tmpGroup.mTextVisible) AndAlso tmpTop < mRect.Bottom Then
                Dim tmpTextRect As New Rectangle(mRect.X + 1, tmpTop, mRect.Width - 2, tmpBox.mCellContentTextFont.Height)
                HiGraphicsUtil.DrawStringInRect(tmpGraphics, tmpTextRect, ContentAlignment.TopLeft, tmpDateInfo.mText, tmpBox.mCellContentTextFont, tmpBox.mCellContentTextForeBrush, True)
                tmpTop += tmpTextRect.Height
            End If
            If tmpBox.mCellContentImageVisible AndAlso tmpGroup IsNot Nothing AndAlso tmpGroup.mImageVisible AndAlso tmpGroup.mImage IsNot Nothing Then
                tmpGraphics.DrawImage(tmpGroup.mImage, mRect.Right - tmpGroup.mImage.Width - 1, mRect.Bottom - tmpGroup.mImage.Height - 1)
            End If
        Next

        If tmpBox.mCursorOnCell Is Me Then
            Dim tmpFrame As Rectangle = mRect
            tmpFrame.Inflate(-tmpBox.mCursorOnCellInnerFrameMargin, -tmpBox.mCursorOnCellInnerFrameMargin)
            tmpGraphics.DrawRectangle(tmpBox.mCursorOnCellInnerFramePen, tmpFrame)
        End If
    End Sub

    ''' <summary>
    ''' A click selects this day; in multi-select a click on a selected day removes it, while the
    ''' double-click call (True) leaves it selected. Single select replaces the selection.
    ''' </summary>
    Public Sub SelectMe(ByVal tmpbByDoubleClick As Boolean)
        Dim tmpBox As ucHiCalendarBox = mHiCalendarMonthGrid.mHiCalendarBox
        If Not tmpBox.mbAllowUserToSelect Then Exit Sub
        If Type <> HicalendarMonthCellType.InMonthCell AndAlso Not tmpBox.mCellOutMonthVisible Then Exit Sub

        If tmpBox.MultiSelect Then
            If tmpBox.SelectionContainsDate(mDate) Then
                If Not tmpbByDoubleClick Then tmpBox.SelectionRemovesDate(mDate)
            Else
                tmpBox.SelectionAddDate(mDate)
            End If
        Else
            ' In single selection SelectionAddDate replaces the selection itself.
            tmpBox.SelectionAddDate(mDate)
        End If
        tmpBox.mLastSelectedCell = Me
    End Sub
End Class

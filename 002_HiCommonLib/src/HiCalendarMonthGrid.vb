''' <summary>
''' One month of a ucHiCalendarBox: an optional caption with the month, a weekday caption row and
''' 6 x 7 day cells, Sunday first. The look comes from the box's settings.
''' </summary>
Public Class HiCalendarMonthGrid
    Public mHiCalendarBox As ucHiCalendarBox
    Public mViewMonth As Date
    Public mRect As Rectangle
    Public mbCaptionVisible As Boolean
    Public mCaptionRect As Rectangle
    Public mColumnCaptionRect As Rectangle
    Public mContentRect As Rectangle
    Public mCells(41) As HiCalendarMonthCell

    Public Sub New(ByVal tmpHiCalendarBox As ucHiCalendarBox)
        mHiCalendarBox = tmpHiCalendarBox
    End Sub

    ''' <summary>
    ''' Fills the 42 cells from the Sunday on or before the 1st of the month; days of the months
    ''' before and after are out-of-month cells. Each cell gets its date infos from the box.
    ''' </summary>
    Public Sub LoadFormObj(ByVal tmpMonth As Date)
        mViewMonth = New Date(tmpMonth.Year, tmpMonth.Month, 1)
        Dim tmpFirstDate As Date = mViewMonth.AddDays(-CInt(mViewMonth.DayOfWeek))
        For i As Integer = 0 To mCells.Length - 1
            Dim tmpCell As New HiCalendarMonthCell
            tmpCell.mHiCalendarMonthGrid = Me
            tmpCell.mDate = tmpFirstDate.AddDays(i)
            tmpCell.Type = IIf(tmpCell.mDate.Month = mViewMonth.Month, HicalendarMonthCellType.InMonthCell, HicalendarMonthCellType.OutMonthCell)
            tmpCell.mDateInfos = mHiCalendarBox.SearchDateInfosByDate(tmpCell.mDate)
            mCells(i) = tmpCell
        Next
    End Sub

    ''' <summary>
    ''' The weekday row is never taller than a day row, so a small grid in the year view still
    ''' shows its days.
    ''' </summary>
    Public Sub LayoutFormObj()
        Dim tmpTop As Integer = mRect.Top
        If mbCaptionVisible Then
            mCaptionRect = New Rectangle(mRect.X, tmpTop, mRect.Width, Math.Min(mHiCalendarBox.mMonthGridCaptionHeight, mRect.Height \ 4))
            tmpTop += mCaptionRect.Height
        Else
            mCaptionRect = Rectangle.Empty
        End If

        mHiCalendarBox.mMonthGridColumnCaptionHeightInUse = Math.Min(mHiCalendarBox.mMonthGridColumnCaptionRowHeight, (mRect.Bottom - tmpTop) \ 7)
        mColumnCaptionRect = New Rectangle(mRect.X, tmpTop, mRect.Width, mHiCalendarBox.mMonthGridColumnCaptionHeightInUse)
        tmpTop += mColumnCaptionRect.Height

        mContentRect = New Rectangle(mRect.X, tmpTop, mRect.Width, mRect.Bottom - tmpTop)
        Dim tmpCellWidth As Integer = mContentRect.Width \ 7
        Dim tmpCellHeight As Integer = mContentRect.Height \ 6
        For i As Integer = 0 To mCells.Length - 1
            If mCells(i) Is Nothing Then Continue For
            mCells(i).mRect = New Rectangle(mContentRect.X + (i Mod 7) * tmpCellWidth, mContentRect.Y + (i \ 7) * tmpCellHeight, tmpCellWidth, tmpCellHeight)
        Next
    End Sub

    Public Sub Draw(ByVal tmpGraphics As Graphics)
        Dim tmpBox As ucHiCalendarBox = mHiCalendarBox
        tmpGraphics.FillRectangle(tmpBox.mMonthGridBodyBackBrush, mRect)

        If mbCaptionVisible Then
            tmpGraphics.FillRectangle(tmpBox.mMonthGridCaptionBackBrush, mCaptionRect)
            HiGraphicsUtil.DrawStringInRect(tmpGraphics, mCaptionRect, ContentAlignment.MiddleCenter, Format(mViewMonth, "MM"), tmpBox.mMonthGridCaptionFont, tmpBox.mMonthGridCaptionForeBrush, True)
        End If

        tmpGraphics.FillRectangle(tmpBox.mMonthGridColumnCaptionRowBackBrush, mColumnCaptionRect)
        Dim tmpCellWidth As Integer = mContentRect.Width \ 7
        For i As Integer = 0 To 6
            Dim tmpRect As New Rectangle(mColumnCaptionRect.X + i * tmpCellWidth, mColumnCaptionRect.Y, tmpCellWidth, mColumnCaptionRect.Height)
            HiGraphicsUtil.DrawStringInRect(tmpGraphics, tmpRect, ContentAlignment.MiddleCenter, tmpBox.GetWeekDayText(i), tmpBox.mMonthGridColumnCaptionRowFont, tmpBox.mMonthGridColumnCaptionRowForeBrush, True)
        Next

        For Each tmpCell As HiCalendarMonthCell In mCells
            If tmpCell IsNot Nothing Then tmpCell.Draw(tmpGraphics)
        Next
        DrawFrame(tmpGraphics)
    End Sub

    ''' <summary>
    ''' Grid lines between and around the day cells, when the box shows them.
    ''' </summary>
    Public Sub DrawFrame(ByVal tmpGraphics As Graphics)
        If Not mHiCalendarBox.mbGridLine Then Exit Sub
        Dim tmpPen As Pen = mHiCalendarBox.mGridLinePen
        Dim tmpCellWidth As Integer = mContentRect.Width \ 7
        Dim tmpCellHeight As Integer = mContentRect.Height \ 6
        For i As Integer = 0 To 7
            tmpGraphics.DrawLine(tmpPen, mContentRect.X + i * tmpCellWidth, mContentRect.Y, mContentRect.X + i * tmpCellWidth, mContentRect.Y + 6 * tmpCellHeight)
        Next
        For i As Integer = 0 To 6
            tmpGraphics.DrawLine(tmpPen, mContentRect.X, mContentRect.Y + i * tmpCellHeight, mContentRect.X + 7 * tmpCellWidth, mContentRect.Y + i * tmpCellHeight)
        Next
    End Sub
End Class

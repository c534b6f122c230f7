''' <summary>
''' xUnit tests drive ucHiCalendarBox and ucHiCalendarControlButton directly. LoadedBox gives each
''' test a box sized 331 x 256 and loaded at a date, so the grids are laid out and their cells have
''' rectangles. The tests cover how February 2024's grid is filled, how single, every-year and range
''' date infos land on cells, how single selection replaces while multi-selection toggles, paging in
''' the month and year views, the every-year sort order, and opening and hiding the button's
''' calendar.
''' </summary>
Public Class CalendarTests
    Private Function LoadedBox(ByVal tmpDate As Date) As ucHiCalendarBox
        Dim tmpBox As New ucHiCalendarBox
        tmpBox.Size = New Size(331, 256)
        tmpBox.LoadFormObj(tmpDate)
        Return tmpBox
    End Function

    <Fact>
    Public Sub MonthGridOfFebruary2024StartsOnThursday()
        ' 1 Feb 2024 is a Thursday (DayOfWeek 4), so the grid starts on Sunday 28 Jan. Cells 0–3
        ' are 28–31 Jan and cell 4 is 1 Feb. Because 2024 is a leap year, the month has 29
        ' in-month cells.
        Dim tmpGrid As HiCalendarMonthGrid = LoadedBox(New Date(2024, 2, 15)).mMonthGrids(0)
        Dim tmpInMonth As Integer = 0
        For Each tmpCell As HiCalendarMonthCell In tmpGrid.mCells
            If tmpCell.Type = HicalendarMonthCellType.InMonthCell Then tmpInMonth += 1
        Next
        Assert.Equal(29, tmpInMonth)
        Assert.Equal(New Date(2024, 2, 1), tmpGrid.mCells(4).mDate)
        Assert.Equal(HicalendarMonthCellType.OutMonthCell, tmpGrid.mCells(3).Type)
        Assert.True(tmpGrid.mContentRect.Contains(tmpGrid.mCells(41).mRect.Location))
    End Sub

    <Fact>
    Public Sub DateInfoGroupsMarkSingleEveryYearAndRangeDays()
        Dim tmpBox As ucHiCalendarBox = LoadedBox(New Date(2024, 2, 15))
        tmpBox.CreateDateInfoGroup("Single", "", Nothing).AddDateInfo(New Date(2024, 2, 10), "Ten", "", Nothing)
        tmpBox.CreateDateInfoGroup("Yearly", "", Nothing).AddDateInfo(0, 2, 14, "Valentine", "", Nothing)
        tmpBox.CreateDateInfoGroup("Range", "", Nothing).AddDateInfo(New Date(2024, 2, 20), New Date(2024, 2, 22), "Trip", "", Nothing)
        ' RefreshFormObj is needed because the groups were added after LoadFormObj, and cells take
        ' their date infos at load time.
        tmpBox.RefreshFormObj()

        Assert.Equal("Ten", tmpBox.GetCellByDate(New Date(2024, 2, 10)).mDateInfos(0).mText)
        Assert.Equal("Valentine", tmpBox.GetCellByDate(New Date(2024, 2, 14)).mDateInfos(0).mText)
        Assert.Equal("Trip", tmpBox.GetCellByDate(New Date(2024, 2, 22)).mDateInfos(0).mText)
        ' Indicator indexes follow group creation order (0, 1, 2). The range includes its end day,
        ' 22 Feb, and excludes 23 Feb.
        Assert.Equal(2, tmpBox.GetCellByDate(New Date(2024, 2, 22)).mDateInfos(0).mDateInfoGroup.mIndicatorIndex)
        Assert.Empty(tmpBox.GetCellByDate(New Date(2024, 2, 23)).mDateInfos)
    End Sub

    <Fact>
    Public Sub SingleSelectionReplacesAndMultiSelectionToggles()
        Dim tmpBox As ucHiCalendarBox = LoadedBox(New Date(2024, 2, 15))
        tmpBox.GetCellByDate(New Date(2024, 2, 10)).SelectMe(False)
        tmpBox.GetCellByDate(New Date(2024, 2, 11)).SelectMe(False)
        Assert.Equal(New List(Of Date) From {New Date(2024, 2, 11)}, tmpBox.SelectedDates)
        Assert.Single(tmpBox.mSelectedCells)
        tmpBox.SelectionAddDate(New Date(2024, 2, 12))
        Assert.Same(tmpBox.GetCellByDate(New Date(2024, 2, 12)), tmpBox.mSelectedCells.Single)

        tmpBox.MultiSelect = True
        tmpBox.GetCellByDate(New Date(2024, 2, 10)).SelectMe(False)
        tmpBox.GetCellByDate(New Date(2024, 2, 11)).SelectMe(False)
        ' The double-click call (True) leaves the already selected 10 Feb selected, so two dates
        ' remain. The plain click that follows removes it.
        tmpBox.GetCellByDate(New Date(2024, 2, 10)).SelectMe(True)
        Assert.Equal(2, tmpBox.SelectedDates.Count)
        tmpBox.GetCellByDate(New Date(2024, 2, 10)).SelectMe(False)
        Assert.Equal(New List(Of Date) From {New Date(2024, 2, 11)}, tmpBox.SelectedDates)

        tmpBox.AllowUserToSelect = False
        ' With AllowUserToSelect False, SelectMe returns at once and the selection is unchanged.
        tmpBox.GetCellByDate(New Date(2024, 2, 12)).SelectMe(False)
        Assert.Single(tmpBox.SelectedDates)
    End Sub

    <Fact>
    Public Sub PagingMovesTheViewByAMonthOrAYear()
        Dim tmpBox As ucHiCalendarBox = LoadedBox(New Date(2024, 12, 15))
        Dim tmpForm As New Form
        tmpForm.Controls.Add(tmpBox)
        tmpForm.Show()
        CallHandler(tmpBox, "btnNext_Click")
        ' "Next" from December 2024 moves the view to 1 Jan 2025.
        Assert.Equal(New Date(2025, 1, 1), tmpBox.mViewStartMonth.Date)

        tmpBox.ViewType = HiCalendarBoxViewType.YearView
        Assert.Equal(12, tmpBox.mMonthGrids.Count)
        Assert.Equal(12, tmpBox.mMonthGrids(11).mViewMonth.Month)
        ' In the year view, "Previous" from 2025 moves back a whole year, to January 2024.
        CallHandler(tmpBox, "btnPrevious_Click")
        Assert.Equal(New Date(2024, 1, 1), tmpBox.mViewStartMonth.Date)
        tmpForm.Close()
    End Sub

    <Fact>
    Public Sub EveryYearDateInfoCompareSortsByMonthThenDay()
        Dim tmpInfos As New List(Of HiCalendarDateInfo) From {
            New HiCalendarDateInfo(0, 12, 25, "c", "", Nothing),
            New HiCalendarDateInfo(0, 2, 14, "b", "", Nothing),
            New HiCalendarDateInfo(0, 2, 1, "a", "", Nothing)}
        ' The sort orders by month and then by day: 1 Feb, 14 Feb, 25 Dec, which gives "abc".
        tmpInfos.Sort(AddressOf HiCalendarDateInfoUtil.EveryYearDateInfoCompare)
        Assert.Equal("abc", String.Concat(tmpInfos.ConvertAll(Function(i) i.mText)))
        Assert.Equal(0, HiCalendarDateInfoUtil.EveryYearDateInfoCompare(tmpInfos(0), tmpInfos(0)))
    End Sub

    <Fact>
    Public Sub CalendarButtonOpensAndHidesItsCalendar()
        Dim tmpButton As New ucHiCalendarControlButton
        tmpButton.LoadFormObj(New Date(2024, 2, 15))
        tmpButton.OpencalendarBox()
        Assert.True(tmpButton.IsCalendarBoxVisible)
        ' The calendar opens at the first of the loaded date's month.
        Assert.Equal(New Date(2024, 2, 1), tmpButton.mfrmCalendarBox.UcHicalendarBox.mViewStartMonth.Date)
        tmpButton.HidecalendarBox()
        Assert.False(tmpButton.IsCalendarBoxVisible)
        tmpButton.ClosecalendarBox()
    End Sub
End Class

' Shows a calendar of one month or one whole year as month grids drawn on PanelBody, and lets the
' user hover over and select days. LoadFormObj stores the requested date and calls RefreshFormObj,
' which works out the first month shown, sets the caption, rebuilds the list of indicator groups,
' creates one or twelve HiCalendarMonthGrid objects, loads each one with its month and then lays
' them out. Draw paints every grid in turn. Mouse events map a point to a cell through
' GetCellByPosition, then hover or select it. Selection is kept twice: as date-only values in
' mSelectedDates and as displayed cells in mSelectedCells, and each cell is redrawn when its state
' changes. Paint, resize and view-type changes only redraw once mbLoadFormObjOK is set, so
' LoadFormObj must run first.
Option Explicit On

Imports System.Drawing.Drawing2D

Public Class ucHiCalendarBox
#Region "Object as parameters (Public)"
    Public mUserRequestViewDate As Date     '用戶要求顯示的日子
    ''' <summary>
    ''' In month view this is the first day of the requested month; in year view it is January 1 of
    ''' that year. MakemViewStartMonth computes it with AddDays, so any time-of-day part of the
    ''' requested date is kept.
    ''' </summary>
    Public mViewStartMonth As Date   '顯示的開始月(t.yyyy年MM月)-- 如果用戶當天要求顯示的月不是一月的話，要返回本年初月的時間
    Public mEnableExitByDoubleClick As Boolean = False  '是否可以Double Click而退出
#Region "Bound with Grid"
    Public mbGridLine As Boolean = True    '是否顯示網線
    Public mGridLinePen As Pen = New Pen(Brushes.Black, 1) '網線筆
#End Region
#Region "WeekDay"
    Public mWeekDayTexts(7) As String
    Public mWeekDayFont As Font = New Font("Microsoft Sans Serif", 10)
    Public mWeekDayTextStyle As WeekDayTextStyle = WeekDayTextStyle.OneCharacter
    ''' <summary>
    ''' GetWeekDayText indexes these three arrays 0 to 6, Sunday first, so each one needs exactly
    ''' seven entries in that order.
    ''' </summary>
    Public mWeekDayTextsOneCharacter() As String = {"S", "M", "T", "W", "H", "F", "S"}
    Public mWeekDayTextsThreeCharacter() As String = {"SUN", "MON", "TUE", "WED", "THU", "FRI", "SAT"}
    Public mWeekDayTextsFullCharacter() As String = {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"}
#End Region
#Region "MonthGrid"
    Public mMonthGridCaptionHeight As Integer = 20
    Public mMonthGridCaptionFont As Font = New Font("Microsoft Sans Serif", 10)
    Public mMonthGridCaptionForeBrush As Brush = Brushes.White
    Public mMonthGridCaptionBackBrush As Brush = Brushes.Green
    Public mMonthGridBodyBackBrush As Brush = Brushes.LightGray
#Region "ColumnCaptionRow"
    Public mMonthGridColumnCaptionRowHeight As Integer = 16    '星期欄位標題的高度
    Public mMonthGridColumnCaptionHeightInUse As Integer     '星期欄位標題的高度(實際使用的)
    Public mMonthGridColumnCaptionRowFont As Font = New Font("Microsoft Sans Serif", 8)
    Public mMonthGridColumnCaptionRowForeBrush As Brush = Brushes.White
    Public mMonthGridColumnCaptionRowBackBrush As Brush = Brushes.Brown
#End Region
#Region "Cell"
    Public mCellOutMonthVisible As Boolean = True
    Public mCellBackBrush As Brush = Brushes.White
#Region "Cell.Caption"
    Public mCellCaptionHeight As Integer = 16  '日子欄位標題的高度
    Public mCellCaptionFont As Font = New Font("Microsoft Sans Serif", 8)  '日子欄位的字型(只設定Font)
    Public mCellCaptionInMonthForeBrush As Brush = Brushes.Black  '日子欄位的屬於本月的前端刷子 
    Public mCellCaptionOutMonthForeBrush As Brush = Brushes.Gray  '日子欄位的屬於上,下月的前端刷子 
#End Region
#Region "Cell.ContentIndicator"
    Public mCellContentIndicatorVisible As Boolean = True   '日子欄位內容的指示器是否顯示
    Public mCellContentIndicatorBarHeight As Integer = 16  '日子欄位內容的指示器的區域高度
    Public mCellContentIndicatorRadius As Integer = 4       '日子欄位內容的指示器的區域項目的半徑
#End Region
#Region "Cell.ContentText"
    Public mCellContentTextVisible As Boolean = True   '日子欄位內容的資料是否顯示
    Public mCellContentTextFont As Font = New Font("Microsoft Sans Serif", 8)       '日子欄位內容的字型(只設定Font)
    Public mCellContentTextPen As Pen = New Pen(Brushes.Black, 1)   '日子欄位內容的前端筆(前向畫)
    Public mCellContentTextForeBrush As Brush = Brushes.Black  '日子欄位內容的前端刷子(向後畫)
#End Region
#Region "Cell.ContentImage"
    Public mCellContentImageVisible As Boolean = True   '日子欄位內容的圖案是否顯示
#End Region
    ''' <summary>
    ''' Set only through SetCursorOnCell and reset by ClearCursorOnCell, so at most one cell is
    ''' treated as hovered at a time.
    ''' </summary>
    Public mCursorOnCell As HiCalendarMonthCell     '滑鼠懸在著的Cell
    Public mCursorOnCellInnerFrameMargin As Integer = 4    '滑鼠懸在著的Cell的內框的邊距
    Public mCursorOnCellInnerFramePen As Pen = New Pen(Brushes.LightBlue, 1)    '滑鼠懸在著的Cell的內框的前端色彩
#End Region
#End Region

#Region "Select Dates"
    ''' <summary>
    ''' Holds date-only values in ascending order, and SelectionAddDate keeps them that way. The
    ''' list survives RefreshFormObj, which empties only mSelectedCells because it rebuilds the
    ''' grids and their cells.
    ''' </summary>
    Public mSelectedDates As New List(Of Date)
    Public mbAllowUserToSelect As Boolean = True  '是否用戶可以選擇
    Public mbMultiSelect As Boolean        '是否多選
    Public mLastSelectedCell As HiCalendarMonthCell        '最後被選的Cell
    ''' <summary>
    ''' The cells currently drawn as selected. A selected date has no entry here while its cell is
    ''' not on screen.
    ''' </summary>
    Public mSelectedCells As New List(Of HiCalendarMonthCell)
    Public mSelectedCellBackBrush As Brush = Brushes.Yellow    '已選的Cell部份的刷子
#End Region

    Public mMinMonth As Date     '最小月
    Public mMaxMonth As Date     '最大月

    ''' <summary>
    ''' Every group made by CreateDateInfoGroup, in order of creation. SearchDateInfosByDate
    ''' searches these in this order.
    ''' </summary>
    Public mDateInfoGroups As New List(Of HiCalendarDateInfoGroup)  '時期物件組清單($$ALL)
    ''' <summary>
    ''' The subset of mDateInfoGroups whose mIndicatorVisible is set. It is rebuilt by
    ''' MakeDateInfoGroupsForIndicator, which also writes each group's position here into
    ''' mIndicatorIndex.
    ''' </summary>
    Public mDateInfoGroupsForIndicator As New List(Of HiCalendarDateInfoGroup)      '時期物件組清單(給指示器顯示的)

    Public mViewType As HiCalendarBoxViewType = HiCalendarBoxViewType.MonthView    '顯示類型(與CalendarBox的Parent共用)
    Public mMonthGrids As New List(Of HiCalendarMonthGrid)

    ''' <summary>
    ''' Becomes True after the first LoadFormObj. Paint, SizeChanged and the ViewType setter do
    ''' nothing to the display until then.
    ''' </summary>
    Public mbLoadFormObjOK As Boolean = False

#End Region

#Region "Function"
#Region "Properties"
    Public Property AllowUserToSelect As Boolean
        Get
            Return mbAllowUserToSelect
        End Get
        Set(tmpValue As Boolean)
            mbAllowUserToSelect = tmpValue
        End Set
    End Property
    Public Property MultiSelect As Boolean
        Get
            Return mbMultiSelect
        End Get
        Set(tmpValue As Boolean)
            ' Setting the same value again returns early, so the current selection is not lost.
            If mbMultiSelect = tmpValue Then
                Return
            End If

            mbMultiSelect = tmpValue

            '設定後，清空目前選取結果
            SelectionClear()

            RefreshFormObj()
            LayoutFormObj()
            Draw(PanelBody.CreateGraphics)
        End Set
    End Property
    Public ReadOnly Property SelectedDates As List(Of Date)
        Get
            Return mSelectedDates
        End Get
    End Property
#Region " Calendar General"
    Public Property ViewType As HiCalendarBoxViewType
        Get
            Return mViewType
        End Get
        Set(value As HiCalendarBoxViewType)
            ' Before LoadFormObj the new value is only stored. RefreshFormObj then uses it to
            ' decide between one grid and twelve.
            If mViewType = value Then Return
            mViewType = value
            If mbLoadFormObjOK Then
                MakemMonthGrids()    '產生月格子集合
                RefreshFormObj()
                LayoutFormObj()
                Draw(PanelBody.CreateGraphics)
            End If
        End Set
    End Property


    Public Property EnableExitByDoubleClick As Boolean
        Get
            Return mEnableExitByDoubleClick
        End Get
        Set(tmp As Boolean)
            mEnableExitByDoubleClick = tmp
        End Set
    End Property
#End Region

#Region "Bound with Grid"
    ''' <summary>
    ''' This setter and the other appearance setters below only store the value. Nothing is
    ''' repainted until the next Draw, for example from Paint, a resize or navigation.
    ''' </summary>
    Public Property GridLine As Boolean
        Get
            Return mbGridLine
        End Get
        Set(tmp As Boolean)
            mbGridLine = tmp
        End Set
    End Property
    Public Property GridLinePen As Pen
        Get
            Return mGridLinePen
        End Get
        Set(tmp As Pen)
            mGridLinePen = tmp
        End Set
    End Property
#End Region

#Region "WeekDay"
    Public Property WeekDayTextStyle As WeekDayTextStyle
        Get
            Return mWeekDayTextStyle
        End Get
        Set(value As WeekDayTextStyle)
            mWeekDayTextStyle = value
        End Set
    End Property
#End Region

#Region "MonthGrid"
    Public Property MonthGridCaptionHeight As Integer
        Get
            Return mMonthGridCaptionHeight
        End Get
        Set(tmp As Integer)
            mMonthGridCaptionHeight = tmp
        End Set
    End Property
    Public Property MonthGridCaptionFont As Font
        Get
            Return mMonthGridCaptionFont
        End Get
        Set(value As Font)
            mMonthGridCaptionFont = value
        End Set
    End Property
    Public Property MonthGridCaptionForeBrush As Brush
        Get
            Return mMonthGridCaptionForeBrush
        End Get
        Set(tmp As Brush)
            mMonthGridCaptionForeBrush = tmp
        End Set
    End Property
    Public Property MonthGridCaptionBackBrush As Brush
        Get
            Return mMonthGridCaptionBackBrush
        End Get
        Set(tmp As Brush)
            mMonthGridCaptionBackBrush = tmp
        End Set
    End Property
    Public Property MonthGridBodyBackBrush As Brush
        Get
            Return mMonthGridBodyBackBrush
        End Get
        Set(tmp As Brush)
            mMonthGridBodyBackBrush = tmp
        End Set
    End Property
#Region "ColumnCaptionRow"
    Public Property MonthGridColumnCaptionRowHeight As Integer
        Get
            Return mMonthGridColumnCaptionRowHeight
        End Get
        Set(tmp As Integer)
            mMonthGridColumnCaptionRowHeight = tmp
        End Set
    End Property
    Public Property MonthGridColumnCaptionRowFont As Font
        Get
            Return mMonthGridColumnCaptionRowFont
        End Get
        Set(value As Font)
            mMonthGridColumnCaptionRowFont = value
        End Set
    End Property
    Public Property MonthGridColumnCaptionRowForeBrush As Brush
        Get
            Return mMonthGridColumnCaptionRowForeBrush
        End Get
        Set(tmp As Brush)
            mMonthGridColumnCaptionRowForeBrush = tmp
        End Set
    End Property
    Public Property MonthGridColumnCaptionRowBackBrush As Brush
        Get
            Return mMonthGridColumnCaptionRowBackBrush
        End Get
        Set(tmp As Brush)
            mMonthGridColumnCaptionRowBackBrush = tmp
        End Set
    End Property
#End Region
#Region "Cell"
    Public Property CellOutMonthVisible As Boolean
        Get
            Return mCellOutMonthVisible
        End Get
        Set(value As Boolean)
            mCellOutMonthVisible = value
        End Set
    End Property
    Public Property CellBackBrush As Brush
        Get
            Return mCellBackBrush
        End Get
        Set(tmp As Brush)
            mCellBackBrush = tmp
        End Set
    End Property
#Region "Cell.Caption"
    Public Property CellCaptionHeight As Integer
        Get
            Return mCellCaptionHeight
        End Get
        Set(value As Integer)
            mCellCaptionHeight = value
        End Set
    End Property
    Public Property CellCaptionFont As Font
        Get
            Return mCellCaptionFont
        End Get
        Set(value As Font)
            mCellCaptionFont = value
        End Set
    End Property
    Public Property CellCaptionInMonthForeBrush As Brush
        Get
            Return mCellCaptionInMonthForeBrush
        End Get
        Set(value As Brush)
            mCellCaptionInMonthForeBrush = value
        End Set
    End Property
    Public Property CellCaptionOutMonthForeBrush As Brush
        Get
            Return mCellCaptionOutMonthForeBrush
        End Get
        Set(value As Brush)
            mCellCaptionOutMonthForeBrush = value
        End Set
    End Property

#End Region
#Region "Cell.ContentIndicator"
    ''' <summary>
    ''' MakeDateInfoGroupsForIndicator reads this flag. A change therefore affects the indicator
    ''' group list only at the next RefreshFormObj.
    ''' </summary>
    Public Property CellContentIndicatorVisible As Boolean
        Get
            Return mCellContentIndicatorVisible
        End Get
        Set(value As Boolean)
            mCellContentIndicatorVisible = value
        End Set
    End Property
    Public Property CellContentIndicatorBarHeight As Integer
        Get
            Return mCellContentIndicatorBarHeight
        End Get
        Set(value As Integer)
            mCellContentIndicatorBarHeight = value
        End Set
    End Property
    Public Property CellContentIndicatorRadius As Integer
        Get
            Return mCellContentIndicatorRadius
        End Get
        Set(value As Integer)
            mCellContentIndicatorRadius = value
        End Set
    End Property
#End Region
#Region "Cell.ContentText"
    Public Property CellContentTextVisible As Boolean
        Get
            Return mCellContentTextVisible
        End Get
        Set(value As Boolean)
            mCellContentTextVisible = value
        End Set
    End Property
    Public Property CellContentTextFont As Font
        Get
            Return mCellContentTextFont
        End Get
        Set(value As Font)
            mCellContentTextFont = value
        End Set
    End Property
    Public Property CellContentTextPen As Pen
        Get
            Return mCellContentTextPen
        End Get
        Set(value As Pen)
            mCellContentTextPen = value
        End Set
    End Property
    Public Property CellContentTextForeBrush As Brush
        Get
            Return mCellContentTextForeBrush
        End Get
        Set(value As Brush)
            mCellContentTextForeBrush = value
        End Set
    End Property
#End Region
#Region "Cell.Content.Image"
    Public Property CellContentImageVisible As Boolean
        Get
            Return mCellContentImageVisible
        End Get
        Set(value As Boolean)
            mCellContentImageVisible = value
        End Set
    End Property
#End Region
#End Region
#End Region
#End Region
#Region "Load Form Object"
    ''' <summary>
    ''' Entry point for showing a date. The flag is set only after RefreshFormObj has built and laid
    ''' out the grids, so a Paint that arrives meanwhile does not draw half-built state. Nothing is
    ''' drawn here; the Paint event or the caller does the drawing.
    ''' </summary>
    Public Sub LoadFormObj(ByVal tmpUserRequestViewDate As Date)
        mUserRequestViewDate = tmpUserRequestViewDate
        RefreshFormObj()
        mbLoadFormObjOK = True
    End Sub
    Public Sub RefreshFormObj()
        '--------------------------------
        'Change by Any View or Something
        '--------------------------------

        If mUserRequestViewDate = New Date Then Exit Sub    'Ignore if uninit by load form object

        ' The old cells belong to grids that are about to be replaced, so references to them are
        ' dropped. mSelectedDates is kept.
        mSelectedCells.Clear()
        mLastSelectedCell = Nothing

        MakeDateInfoGroupsForIndicator()  'Make DateInfoGroupsForIndicator
        ' This must run before MakeCaption and MakemMonthGrids, because both read mViewStartMonth.
        MakemViewStartMonth() '取顯示的開始月
        MakeCaption()   'Caption
        MakeDateInfoGroupsForIndicator()  'Make DateInfoGroupsForIndicator
        MakemMonthGrids()    '產生月格子集合
        For i = 0 To mMonthGrids.Count - 1
            Dim tmpMonthGrid As HiCalendarMonthGrid = mMonthGrids(i)

            ' In month view the single grid gets the start month. In year view, grid i gets the
            ' start month plus i months, so indices 0 to 11 run January to December.
            If mViewType = HiCalendarBoxViewType.MonthView Then
                tmpMonthGrid.LoadFormObj(mViewStartMonth)
            Else
                Dim tmpMonth As Date = mViewStartMonth.AddMonths(i)
                tmpMonthGrid.LoadFormObj(tmpMonth)
            End If
        Next i
        LayoutFormObj()
    End Sub
#End Region

#Region "LayoutFormObj"
    Public Sub LayoutFormObj()
        ' Layout and Draw both skip their work when Val of the view date gives zero.
        If Val(mUserRequestViewDate) = 0 Then Exit Sub

        ' The header spans the full width at the top. The two buttons sit at its left and right
        ' edges, and the caption label fills the width between them.
        With PanelHeader
            .Left = 0
            .Top = 0
            .Width = Me.ClientSize.Width
        End With
        With btnPrevious
            .Left = 0
            .Top = 0
            .Height = PanelHeader.ClientSize.Height
        End With
        With btnNext
            .Left = PanelHeader.ClientSize.Width - .Width
            .Top = 0
            .Height = PanelHeader.ClientSize.Height
        End With
        With lblCaption
            .Left = btnPrevious.Width
            .Top = 0
            .Width = PanelHeader.ClientSize.Width - btnPrevious.Width - btnNext.Width
        End With

        ' The body fills the height left after the header and the bottom panel. For example, a
        ' client height of 300 with a 30-pixel header and a 20-pixel bottom panel gives a body 250
        ' high at top 30, and the bottom panel then goes at top 280.
        With PanelBody
            .Left = 0
            .Top = PanelHeader.Top + PanelHeader.Height
            .Width = Me.ClientSize.Width
            .Height = Me.ClientSize.Height - PanelHeader.Height - PanelBottom.Height
        End With

        ' The grids are positioned from the body's client rectangle, so this call must come after
        ' the body has been sized.
        LayoutMonthGrids(PanelBody.ClientRectangle)

        With PanelBottom
            .Left = 0
            .Top = PanelBody.Top + PanelBody.Height
            .Width = Me.ClientSize.Width
        End With
    End Sub
    Public Sub MakeCaption()
        If ViewType = HiCalendarBoxViewType.MonthView Then
            ' Month view shows the year and month; year view shows only the year. Both are
            ' formatted from mViewStartMonth, so that value must already be up to date.
            lblCaption.Text = Format(mViewStartMonth, "yyyy   MM")
        Else
            lblCaption.Text = Format(mViewStartMonth, "yyyy")
        End If
    End Sub
    Public Sub MakemViewStartMonth()
        If mViewType = HiCalendarBoxViewType.MonthView Then
            ' Going back Day - 1 days lands on day 1. For example, day 15 gives AddDays(-14).
            mViewStartMonth = mUserRequestViewDate.AddDays(-(mUserRequestViewDate.Day - 1))
        Else
            ' Going back DayOfYear - 1 days lands on January 1. For example, DayOfYear 75 gives
            ' AddDays(-74).
            mViewStartMonth = mUserRequestViewDate.AddDays(-(mUserRequestViewDate.DayOfYear - 1))
        End If
    End Sub
    ''' <summary>
    ''' The returned columns and rows must multiply to the number of grids MakemMonthGrids creates.
    ''' Year view gives 4 x 3 = 12 and month view gives 1 x 1. Changing one side without the other
    ''' would index past the list or leave grids without a position.
    ''' </summary>
    Public Sub GetMonthGridMatrix(ByRef tmpNumMonthGridsPerRow As Integer, ByRef tmpNumRows As Integer)
        Select Case mViewType
            Case HiCalendarBoxViewType.YearView
                tmpNumMonthGridsPerRow = 4
                tmpNumRows = 3
            Case Else  'MonthView
                tmpNumMonthGridsPerRow = 1
                tmpNumRows = 1
        End Select
    End Sub
    Public Sub LayoutMonthGrids(tmpRect As Rectangle)
        ' Returns quietly when no grids exist yet, for example when layout runs before the first
        ' refresh.
        If mMonthGrids Is Nothing OrElse mMonthGrids.Count = 0 Then Exit Sub

        If mViewType = HiCalendarBoxViewType.MonthView Then
            With mMonthGrids(0)
                ' Month view gives its single grid the whole body and hides the grid's own
                ' caption, since lblCaption already shows the year and month.
                .mRect = PanelBody.ClientRectangle
                .mbCaptionVisible = False
                .LayoutFormObj()
            End With
        Else
            Dim tmpGridX As Integer
            Dim tmpGridY As Integer
            GetMonthGridMatrix(tmpGridX, tmpGridY)

            ' The result of / is a floating value rounded when stored in an Integer, so widths can
            ' be a pixel off. For example, 602 / 4 = 150.5 becomes 150, while 606 / 4 = 151.5
            ' becomes 152.
            Dim tmpNewGridWidth As Integer = tmpRect.Width / tmpGridX
            Dim tmpNewGridHeight As Integer = tmpRect.Height / tmpGridY

            For i2 As Integer = 0 To tmpGridY - 1
                For i1 As Integer = 0 To tmpGridX - 1
                    ' Row-major index. Row 1, column 2 gives 1 * 4 + 2 = 6, the seventh grid,
                    ' which is July in year view. Positions start at 0,0 and ignore tmpRect.Left
                    ' and tmpRect.Top.
                    Dim tmpIndex As Integer = i2 * tmpGridX + i1
                    Dim tmpGridPositionRect As Rectangle = New Rectangle(i1 * tmpNewGridWidth, i2 * tmpNewGridHeight, tmpNewGridWidth, tmpNewGridHeight)
                    With mMonthGrids(tmpIndex)    'mi
                        .mRect = tmpGridPositionRect
                        .mbCaptionVisible = True
                        .LayoutFormObj()
                    End With    'mi
                Next i1
            Next i2
        End If
    End Sub
#End Region

#Region "MakeMonthGrids"
    ''' <summary>
    ''' Replaces every grid object, so any HiCalendarMonthCell held elsewhere becomes stale.
    ''' mViewStartMonth must be set before this runs.
    ''' </summary>
    Public Sub MakemMonthGrids()
        mMonthGrids.Clear()

        If mViewType = HiCalendarBoxViewType.MonthView Then
            Dim mi As New HiCalendarMonthGrid(Me)
            With mi
                .mViewMonth = mViewStartMonth
            End With  'mi
            mMonthGrids.Add(mi)
        Else
            For i = 0 To 11
                Dim mi As New HiCalendarMonthGrid(Me)
                With mi
                    .mViewMonth = mViewStartMonth.AddMonths(i)
                End With  'mi
                mMonthGrids.Add(mi)
            Next i
        End If
    End Sub
#End Region

#Region "HiCalendarDateInfoGroup"
    ''' <summary>
    ''' The group is appended to mDateInfoGroups and returned, so the caller can fill it. It joins
    ''' the indicator list only at the next MakeDateInfoGroupsForIndicator.
    ''' </summary>
    Public Function CreateDateInfoGroup(ByVal tmpText As String, ByVal tmpDsc As String, ByVal tmpTag As Object) As HiCalendarDateInfoGroup
        '允許沒有DateInfo的DateInfoGroup(用1年試過)
        Dim tmpDateInfoGroup As HiCalendarDateInfoGroup = New HiCalendarDateInfoGroup(tmpText, tmpDsc, tmpTag)
        mDateInfoGroups.Add(tmpDateInfoGroup)
        Return tmpDateInfoGroup
    End Function
    ''' <summary>
    ''' Collects at most one info per group, in group order. Returns an empty list, not Nothing,
    ''' when no group has the date.
    ''' </summary>
    Public Function SearchDateInfosByDate(ByVal tmpDate As Date) As List(Of HiCalendarDateInfo)
        Dim tmpDateInfos As New List(Of HiCalendarDateInfo)
        For Each tmpDateInfoGroup As HiCalendarDateInfoGroup In mDateInfoGroups
            Dim tmpDateInfo As HiCalendarDateInfo = tmpDateInfoGroup.SearchDateInfo(tmpDate)
            If tmpDateInfo IsNot Nothing Then
                tmpDateInfos.Add(tmpDateInfo)
            End If
        Next
        Return tmpDateInfos
    End Function
    Public Sub MakeDateInfoGroupsForIndicator()
        ' The list is emptied first, so when indicators are hidden it stays empty rather than
        ' keeping old groups.
        If mDateInfoGroupsForIndicator IsNot Nothing Then
            mDateInfoGroupsForIndicator.Clear()
        End If

        If mCellContentIndicatorVisible = False Then Exit Sub

        For Each tmpDateInfoGroup As HiCalendarDateInfoGroup In mDateInfoGroups
            If tmpDateInfoGroup.mIndicatorVisible Then
                mDateInfoGroupsForIndicator.Add(tmpDateInfoGroup)
                ' The index is the group's position in the indicator list. For example, if only
                ' the second and fifth groups are visible, they get 0 and 1.
                tmpDateInfoGroup.mIndicatorIndex = mDateInfoGroupsForIndicator.Count - 1
            End If
        Next
    End Sub
#End Region

#Region "GetCellByPosition, GetCellByDate"
    ''' <summary>
    ''' tmpPoint is in PanelBody client coordinates. Each grid's content rectangle is tested before
    ''' its cells, so only one grid's cells are searched. Returns Nothing outside the body or
    ''' outside every cell, and skips empty cell slots.
    ''' </summary>
    Public Function GetCellByPosition(tmpPoint As Point) As HiCalendarMonthCell
        If PanelBody.ClientRectangle.Contains(tmpPoint) = False Then Return Nothing

        For Each mi As HiCalendarMonthGrid In mMonthGrids
            If mi.mContentRect.Contains(tmpPoint) Then
                For Each mCell As HiCalendarMonthCell In mi.mCells
                    If mCell Is Nothing Then Continue For
                    If mCell.mRect.Contains(tmpPoint) Then
                        Return mCell
                    End If
                Next mCell
            End If
        Next mi
        Return Nothing
    End Function
    ''' <summary>
    ''' tmpDate is late-bound, so any value with year, month and day members is accepted, and its
    ''' time part is dropped. Only in-month cells match, so a day shown greyed in a neighbouring
    ''' month's grid is never returned. Returns Nothing when the date is not on screen.
    ''' </summary>
    Public Function GetCellByDate(tmpDate As Object) As HiCalendarMonthCell
        Dim tmpDateValue As Date = New Date(tmpDate.year, tmpDate.month, tmpDate.day)
        Dim tmpFound As Boolean = False
        Dim tmpFoundCell As HiCalendarMonthCell = Nothing
        For Each mi As HiCalendarMonthGrid In mMonthGrids
            For Each mCell As HiCalendarMonthCell In mi.mCells
                If mCell.Type = HicalendarMonthCellType.InMonthCell Then
                    If mCell.mDate = tmpDateValue Then
                        tmpFound = True
                        tmpFoundCell = mCell
                        Exit For
                    End If
                End If
            Next mCell
            If tmpFound Then Exit For
        Next mi
        Return tmpFoundCell
    End Function
#End Region

#Region "Cursor on cell"
    Public Sub SetCursorOnCell(tmpCell As HiCalendarMonthCell)
        ' MouseMove fires repeatedly inside one cell, and this early return stops the same cell
        ' from being redrawn each time.
        If tmpCell Is mCursorOnCell Then Exit Sub
        Dim tmpGraphics As Graphics = PanelBody.CreateGraphics
        ' The previous cell is redrawn before the new one is set, so only one cell ever shows the
        ' hover frame.
        ClearCursorOnCell() '清除上一個CursorOnCell的外框

        'Set CursorOnCell
        mCursorOnCell = tmpCell
        If Not mCursorOnCell Is Nothing Then
            With mCursorOnCell
                .Draw(tmpGraphics)

                '畫滑鼠懸在日子的時期物件組集合的外框
                .mHiCalendarMonthGrid.DrawFrame(tmpGraphics)

                ' Replaces the empty text that ClearCursorOnCell just set with the hovered date.
                lblMessage.Text = .mDate
            End With
        End If
        tmpGraphics.Dispose()
    End Sub
    Public Sub ClearCursorOnCell()
        Dim tmpGraphics As Graphics = PanelBody.CreateGraphics

        '清除上一個CursorOnCell的外框
        Dim tmpCell As HiCalendarMonthCell = mCursorOnCell
        mCursorOnCell = Nothing '清除中的Cell起來自，再畫一此日子，以消除滑鼠在上的效果
        If Not tmpCell Is Nothing Then
            With tmpCell
                .Draw(tmpGraphics)

                '重畫滑鼠懸在日子的時期物件組集合的外框
                .mHiCalendarMonthGrid.DrawFrame(tmpGraphics)
            End With
        End If
        tmpGraphics.Dispose()

        ' Space(0) is an empty string, so the message line is blanked whenever the hover is
        ' cleared, including on MouseLeave.
        lblMessage.Text = Space(0)
    End Sub
#End Region

#Region "Draw"
    Public Sub Draw(tmpGraphics As Graphics)
        If Val(mUserRequestViewDate) = 0 Then Exit Sub

        ' The whole surface is cleared to the panel colour first, and then every grid is painted
        ' over it in list order.
        tmpGraphics.Clear(PanelBody.BackColor)

        '畫月
        For Each i As HiCalendarMonthGrid In mMonthGrids
            i.Draw(tmpGraphics)
        Next i
    End Sub
    ''' <summary>
    ''' tmpWeekDay must be 0 to 6 with Sunday as 0. Any other value throws when it indexes the
    ''' array. Styles other than one or three characters fall through to the full names.
    ''' </summary>
    Public Function GetWeekDayText(ByVal tmpWeekDay As Integer) As String
        Select Case Me.WeekDayTextStyle
            Case HiCommonLib.WeekDayTextStyle.OneCharacter
                Return mWeekDayTextsOneCharacter(tmpWeekDay)
            Case HiCommonLib.WeekDayTextStyle.ThreeCharacter
                Return mWeekDayTextsThreeCharacter(tmpWeekDay)
            Case Else 'FullCharacter
                Return mWeekDayTextsFullCharacter(tmpWeekDay)
        End Select
    End Function
#End Region

#Region "Edit"
#Region "Selection"
#Region "Selection Clear"
    Public Sub SelectionClear()
        mSelectedDates.Clear()

        If mSelectedCells.Count > 0 Then
            ' The cells are copied out and the list is emptied before they are redrawn. Each cell
            ' is therefore drawn after it has left mSelectedCells.
            Dim CellsToBeRedraw(mSelectedCells.Count - 1) As HiCalendarMonthCell
            mSelectedCells.CopyTo(CellsToBeRedraw)
            mSelectedCells.Clear()
            Using tmpGraphics As Graphics = PanelBody.CreateGraphics
                For Each mCell As HiCalendarMonthCell In CellsToBeRedraw
                    mCell.Draw(tmpGraphics)
                Next
            End Using
        End If
        mLastSelectedCell = Nothing
    End Sub
#End Region
#Region "Selection.Add"
    Public Sub SelectionAddDate(tmpDate As Date)
        ' The time of day is dropped, so stored dates compare equal by day.
        Dim tmpDateValue As Date = New Date(tmpDate.Year, tmpDate.Month, tmpDate.Day)

        ' In multi-select mode a date already present is not added again. In single mode
        ' SelectionClear first removes and redraws the previous selection, so exactly one date
        ' remains.
        If MultiSelect Then
            If Not (SelectionContainsDate(tmpDateValue)) Then
                mSelectedDates.Add(tmpDateValue)
            End If
        Else
            SelectionClear()
            mSelectedDates.Add(tmpDateValue)
        End If
        mSelectedDates.Sort()

        ' When the date is not on screen it is still recorded in mSelectedDates, and only the cell
        ' list is left unchanged.
        Dim tmpCell As HiCalendarMonthCell = GetCellByDate(tmpDateValue)
        If Not (tmpCell Is Nothing) Then
            mSelectedCells.Add(tmpCell)
            tmpCell.Draw(PanelBody.CreateGraphics)
        End If
    End Sub
#End Region
#Region "Selection.Contains"
    ''' <summary>
    ''' Compares year, month and day only, so a date with a time part still matches a stored
    ''' date-only value.
    ''' </summary>
    Public Function SelectionContainsDate(tmpDate As Date) As Boolean
        For Each mDate In mSelectedDates
            If mDate.Year = tmpDate.Year AndAlso _
                mDate.Month = tmpDate.Month AndAlso _
                mDate.Day = tmpDate.Day Then
                Return True
            End If
        Next
        Return False
    End Function
#End Region
#Region "Selection.Remove"
    Public Sub SelectionRemovesDate(tmpDate As Date)
        ' Contains and Remove compare the full Date, time included. Because SelectionAddDate
        ' stores date-only values, tmpDate must have no time part to match.
        If mSelectedDates.Contains(tmpDate) Then mSelectedDates.Remove(tmpDate)

        Dim tmpMonthCell As HiCalendarMonthCell = Nothing
        For Each mCell In mSelectedCells
            If mCell.mDate = tmpDate Then
                tmpMonthCell = mCell
                Exit For
            End If
        Next
        ' The cell leaves the list before it is redrawn, and it is redrawn only when it is on
        ' screen.
        If tmpMonthCell IsNot Nothing Then
            mSelectedCells.Remove(tmpMonthCell)
            tmpMonthCell.Draw(PanelBody.CreateGraphics)
        End If
    End Sub
#End Region
#End Region
#End Region

#Region "Event"
    Private Sub PanelBody_Click(sender As Object, e As EventArgs) Handles PanelBody.Click
        ' Click carries no coordinates, so the current screen mouse position is converted into
        ' panel coordinates.
        Dim tmpPoint As Point = PanelBody.PointToClient(Control.MousePosition)
        Dim tmpMonthCell As HiCalendarMonthCell = GetCellByPosition(tmpPoint)
        If tmpMonthCell Is Nothing Then
            lblMessage.Text = "MyPoint=" & tmpPoint.ToString & ",Nothing"
            Exit Sub
        End If
        ' The False argument is passed on a single click, while the double-click handler passes
        ' True.
        tmpMonthCell.SelectMe(False)
    End Sub
    Private Sub PanelBody_DoubleClick(sender As Object, e As EventArgs) Handles PanelBody.DoubleClick
        Dim tmpPoint As Point = PanelBody.PointToClient(Control.MousePosition)
        Dim tmpMonthCell As HiCalendarMonthCell = GetCellByPosition(tmpPoint)
        If tmpMonthCell Is Nothing Then Exit Sub

        ' With exit-by-double-click off, a double-click does nothing more here. The preceding
        ' Click has already run its own handling.
        If mEnableExitByDoubleClick Then
            tmpMonthCell.SelectMe(True)
            Dim tmpParentForm As Form = Me.ParentForm
            ' Hiding the parent form lets the host read the selection afterwards.
            tmpParentForm.Hide()
        End If
    End Sub
    Private Sub PanelBody_MouseLeave(sender As Object, e As EventArgs) Handles PanelBody.MouseLeave
        ClearCursorOnCell()
    End Sub
    Private Sub PanelBody_MouseMove(sender As Object, e As MouseEventArgs) Handles PanelBody.MouseMove
        Dim tmpMonthCell As HiCalendarMonthCell = GetCellByPosition(e.Location)
        ' A point outside every cell leaves the current hover in place. Only MouseLeave clears it.
        If tmpMonthCell Is Nothing Then Exit Sub    '再一個部可以選擇的Cell上畫日期資料

        SetCursorOnCell(tmpMonthCell)

        Dim tmpPoint As Point = e.Location
        If tmpMonthCell Is Nothing Then
            lblMessage.Text = "MyPoint=" & tmpPoint.ToString & ",Nothing"
            Exit Sub
        End If
        ' The message reads "MyPoint=(x,y),date", then a colon and each info's text joined by
        ' commas. An info's description is appended after a dash only when it is not empty.
        Dim tmpText As String = "MyPoint=" & tmpPoint.ToString & "," & tmpMonthCell.mDate
        If tmpMonthCell.mDateInfos.Count > 0 Then
            tmpText &= ":"
            For i = 0 To tmpMonthCell.mDateInfos.Count - 1
                Dim tmpDateInfo As HiCalendarDateInfo = tmpMonthCell.mDateInfos(i)
                If i > 0 Then tmpText &= ","
                tmpText &= tmpDateInfo.mText
                If tmpDateInfo.mDsc.Length > 0 Then tmpText &= "-" & tmpDateInfo.mDsc
            Next i
        End If
        lblMessage.Text = tmpText
    End Sub

    Private Sub PanelBody_Paint(sender As Object, e As PaintEventArgs) Handles PanelBody.Paint
        ' Nothing is painted before LoadFormObj, because the grids do not exist yet.
        If Me.mbLoadFormObjOK Then
            Draw(e.Graphics)
        End If
    End Sub
#End Region

#Region "Helper"
    ''' <summary>
    ''' Matches on year and month only, so any date in the same month as a listed date returns True.
    ''' An empty list or Nothing returns False.
    ''' </summary>
    Public Function IsDateInList(ByVal tmpDate As Date, ByVal tmpDatesList As List(Of Date)) As Boolean
        If tmpDatesList Is Nothing OrElse tmpDatesList.Count = 0 Then Return False

        For Each i In tmpDatesList
            If tmpDate.Year = i.Year And tmpDate.Month = i.Month Then Return True
        Next i
        Return False
    End Function
#End Region

#Region "Calendar General Events"
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        If ViewType = HiCalendarBoxViewType.MonthView Then
            ' Month view steps one month and year view one year. AddMonths keeps the day where
            ' possible and clamps it otherwise, so day 31 stepped into a 30-day month becomes day
            ' 30.
            mUserRequestViewDate = mUserRequestViewDate.AddMonths(-1)
        Else
            mUserRequestViewDate = mUserRequestViewDate.AddYears(-1)
        End If
        ' The grids are rebuilt for the new date, laid out and then drawn at once, without waiting
        ' for a Paint event.
        RefreshFormObj()
        LayoutFormObj()
        Dim gr As Graphics = PanelBody.CreateGraphics
        Draw(gr)
        gr.Dispose()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If ViewType = HiCalendarBoxViewType.MonthView Then
            ' Same steps as the previous button, one month or one year forward.
            mUserRequestViewDate = mUserRequestViewDate.AddMonths(1)
        Else
            mUserRequestViewDate = mUserRequestViewDate.AddYears(1)
        End If
        RefreshFormObj()
        LayoutFormObj()
        Dim gr As Graphics = PanelBody.CreateGraphics
        Draw(gr)
        gr.Dispose()
    End Sub
    Private Sub ucHiCalendarBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load shows today unless LoadFormObj has already set the view date.
        If Not mbLoadFormObjOK Then mUserRequestViewDate = Now()
    End Sub
    Private Sub ucHicalendarBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Before LoadFormObj there are no grids to place, so a resize is ignored.
        If Me.mbLoadFormObjOK Then
            LayoutFormObj()
            Draw(PanelBody.CreateGraphics)
        End If
    End Sub

#End Region
#End Region

End Class

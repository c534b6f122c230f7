''' <summary>
''' Hosts a calendar user control in a form and exposes it to callers. LoadFormObj hands the start
''' date to the control, the properties and selection methods pass straight through to it, and Draw
''' paints it on demand. SetFormLocationByBoundControl works like a drop-down: it gives the form the
''' width of another control and 0.6 of that width as height, then places it below that control, or
''' above it when the primary screen has no room below. The control is laid out again on every
''' resize, but only after LoadFormObj has run, so resizes before that leave the control untouched.
''' </summary>
Public Class frmHiCalendarBox
    ''' <summary>
    ''' Date last given to LoadFormObj, kept here after it is passed on to the calendar control.
    ''' </summary>
    Public mInitialDateTime As Date
    ''' <summary>
    ''' Set once LoadFormObj has loaded the control. The SizeChanged handler lays out the control
    ''' only while this is True, so resizes during form construction are ignored.
    ''' </summary>
    Private mbLoadFormObjOK As Boolean
#Region "FormObj"
    ''' <summary>
    ''' Order matters here: the flag goes up only after the control has loaded. Because of that, no
    ''' SizeChanged layout reaches the control before it is loaded.
    ''' </summary>
    Public Sub LoadFormObj(ByVal tmpInitalDateTime As Date)
        mInitialDateTime = tmpInitalDateTime
        UcHicalendarBox.LoadFormObj(mInitialDateTime)
        mbLoadFormObjOK = True
    End Sub
    Public Sub RefreshFormObj()
    End Sub
    Public Sub LayoutFormObj()
        UcHicalendarBox.LayoutFormObj()
    End Sub
    Public Sub CheckFormObj()
    End Sub
    Public Sub SaveFormObj()
    End Sub
    ''' <summary>
    ''' Coordinates are screen pixels, since Left and Top of a top-level form are measured on the
    ''' screen. The form size is left as it is.
    ''' </summary>
    Public Sub LocateForm(ByVal LeftOnScreen As Integer, ByVal TopOnScreen As Integer)
        Me.Left = LeftOnScreen
        Me.Top = TopOnScreen
    End Sub
    Public Sub PrintWindowLocation()
    End Sub
#End Region

#Region "Access Property"
    Property MultiSelect As Boolean
        Get
            Return UcHicalendarBox.MultiSelect
        End Get
        Set(value As Boolean)
            UcHicalendarBox.MultiSelect = value
        End Set
    End Property
    ReadOnly Property SelectedDates() As List(Of Date)
        Get
            Return UcHicalendarBox.SelectedDates
        End Get
    End Property
    Property ViewType As HiCalendarBoxViewType
        Get
            Return UcHicalendarBox.ViewType
        End Get
        Set(value As HiCalendarBoxViewType)
            UcHicalendarBox.ViewType = value
        End Set
    End Property
    Property GridLine As Boolean
        Get
            Return UcHicalendarBox.GridLine
        End Get
        Set(value As Boolean)
            UcHicalendarBox.GridLine = value
        End Set

    End Property
    Property GridLinePen As Pen
        Get
            Return UcHicalendarBox.GridLinePen
        End Get
        Set(value As Pen)
            UcHicalendarBox.GridLinePen = value
        End Set
    End Property
    Property WeekDayTextStyle As WeekDayTextStyle
        Get
            Return UcHicalendarBox.WeekDayTextStyle
        End Get
        Set(value As WeekDayTextStyle)
            UcHicalendarBox.WeekDayTextStyle = value
        End Set
    End Property
    Property MonthGridCaptionHeight As Integer
        Get
            Return UcHicalendarBox.MonthGridCaptionHeight
        End Get
        Set(value As Integer)
            UcHicalendarBox.MonthGridCaptionHeight = value
        End Set
    End Property
    Property MonthgridCaptionFont As Font
        Get
            Return UcHicalendarBox.MonthGridCaptionFont
        End Get
        Set(value As Font)
            UcHicalendarBox.MonthGridCaptionFont = value
        End Set
    End Property
    Property MonthGridCaptionForeBrush As Brush
        Get
            Return UcHicalendarBox.mMonthGridCaptionForeBrush
        End Get
        Set(value As Brush)
            UcHicalendarBox.mMonthGridCaptionForeBrush = value
        End Set
    End Property
    Property MonthGridCaptionBackBrush As Brush
        Get
            Return UcHicalendarBox.mMonthGridCaptionBackBrush
        End Get
        Set(value As Brush)
            UcHicalendarBox.mMonthGridCaptionBackBrush = value
        End Set
    End Property
    Property MonthGridColumnCaptionRowHeight As Integer
        Get
            Return UcHicalendarBox.MonthGridColumnCaptionRowHeight
        End Get
        Set(value As Integer)
            UcHicalendarBox.MonthGridColumnCaptionRowHeight = value
        End Set
    End Property

    Property MonthGridColumnCaptionRowFont As Font
        Get
            Return UcHicalendarBox.MonthGridColumnCaptionRowFont
        End Get
        Set(value As Font)
            UcHicalendarBox.MonthGridColumnCaptionRowFont = value
        End Set
    End Property
    Property MonthGridColumnCaptionRowForeBrush As Brush
        Get
            Return UcHicalendarBox.MonthGridColumnCaptionRowForeBrush
        End Get
        Set(value As Brush)
            UcHicalendarBox.MonthGridColumnCaptionRowForeBrush = value
        End Set
    End Property
    Property MonthGridColumnCaptionRowBackBrush As Brush
        Get
            Return UcHicalendarBox.MonthGridColumnCaptionRowBackBrush
        End Get
        Set(value As Brush)
            UcHicalendarBox.MonthGridColumnCaptionRowBackBrush = value
        End Set
    End Property
    Property CellOutMonthVisible As Boolean
        Get
            Return UcHicalendarBox.CellOutMonthVisible
        End Get
        Set(value As Boolean)
            UcHicalendarBox.CellOutMonthVisible = value
        End Set
    End Property
    Property CellBackBrush As Brush
        Get
            Return UcHicalendarBox.CellBackBrush
        End Get
        Set(value As Brush)
            UcHicalendarBox.CellBackBrush = value
        End Set
    End Property
    Property CellCaptionHeight As Integer
        Get
            Return UcHicalendarBox.CellCaptionHeight
        End Get
        Set(value As Integer)
            UcHicalendarBox.CellCaptionHeight = value
        End Set
    End Property
    Property CellCaptionFont As Font
        Get
            Return UcHicalendarBox.CellCaptionFont
        End Get
        Set(value As Font)
            UcHicalendarBox.CellCaptionFont = value
        End Set
    End Property
    Property CellCaptionInMonthForeBrush As Brush
        Get
            Return UcHicalendarBox.CellCaptionInMonthForeBrush
        End Get
        Set(value As Brush)
            UcHicalendarBox.CellCaptionInMonthForeBrush = value
        End Set
    End Property
    Property CellCaptionOutMonthForeBrush As Brush
        Get
            Return UcHicalendarBox.CellCaptionOutMonthForeBrush
        End Get
        Set(value As Brush)
            UcHicalendarBox.CellCaptionOutMonthForeBrush = value
        End Set
    End Property
    Property CellContentIndicatorVisible As Boolean
        Get
            Return UcHicalendarBox.CellContentIndicatorVisible
        End Get
        Set(value As Boolean)
            UcHicalendarBox.CellContentIndicatorVisible = value
        End Set
    End Property
    Property CellContentIndicatorBarHeight As Integer
        Get
            Return UcHicalendarBox.CellContentIndicatorBarHeight
        End Get
        Set(value As Integer)
            UcHicalendarBox.CellContentIndicatorBarHeight = value
        End Set
    End Property
    Property CellContentIndicatorRadius As Integer
        Get
            Return UcHicalendarBox.CellContentIndicatorRadius
        End Get
        Set(value As Integer)
            UcHicalendarBox.CellContentIndicatorRadius = value
        End Set
    End Property
    Property CellContentTextVisible As Boolean
        Get
            Return UcHicalendarBox.CellContentTextVisible
        End Get
        Set(value As Boolean)
            UcHicalendarBox.CellContentTextVisible = value
        End Set
    End Property
    Property CellContentTextFont As Font
        Get
            Return UcHicalendarBox.CellContentTextFont
        End Get
        Set(value As Font)
            UcHicalendarBox.CellContentTextFont = value
        End Set
    End Property
    Property CellContentTextPen As Pen
        Get
            Return UcHicalendarBox.CellContentTextPen
        End Get
        Set(value As Pen)
            UcHicalendarBox.CellContentTextPen = value
        End Set
    End Property
    Property CellContentTextForeBrush As Brush
        Get
            Return UcHicalendarBox.CellContentTextForeBrush
        End Get
        Set(value As Brush)
            UcHicalendarBox.CellContentTextForeBrush = value
        End Set
    End Property
    Property CellContentImageVisible As Boolean
        Get
            Return UcHicalendarBox.CellContentImageVisible
        End Get
        Set(value As Boolean)
            UcHicalendarBox.mCellContentImageVisible = value
        End Set
    End Property
#End Region

    Public Function CreateDateInfoGroup(ByVal tmpText As String, ByVal tmpDsc As String, ByVal tmpTag As Object) As HiCalendarDateInfoGroup
        Return UcHicalendarBox.CreateDateInfoGroup(tmpText, tmpDsc, tmpTag)
    End Function
    ''' <summary>
    ''' Height is 60% of the given width, so callers get a fixed 5:3 width-to-height shape. The
    ''' form's own size is not read.
    ''' </summary>
    Public Function GetOptimizedHeight(ByVal FormWidth As Integer) As Integer
        ' The Double product is converted back to Integer by rounding to the nearest value, not by
        ' truncating. Width 203 gives 121.8, stored as 122, and width 300 gives 180.
        Dim tmpOptimizedHeight As Integer = FormWidth * 0.6
        Return tmpOptimizedHeight
    End Function
    Public Sub SelectionClear()
        UcHicalendarBox.SelectionClear()
    End Sub
    Public Sub SelectionAddDate(ByVal tmpDate As Date)
        UcHicalendarBox.SelectionAddDate(tmpDate)
    End Sub
    Public Function SelectionContainsDate(ByVal tmpDate As Date) As Boolean
        Return UcHicalendarBox.SelectionContainsDate(tmpDate)
    End Function
    Public Sub SelectionRemovesDate(ByVal tmpDate As Date)
        UcHicalendarBox.SelectionRemovesDate(tmpDate)
    End Sub
    ''' <summary>
    ''' Paints right away through a Graphics created on the control, instead of waiting for a Paint
    ''' message. The Using block disposes that Graphics as soon as the control's Draw returns.
    ''' </summary>
    Public Sub Draw()
        Using tmpGraphics As Graphics = UcHicalendarBox.CreateGraphics()
            UcHicalendarBox.Draw(tmpGraphics)
        End Using
    End Sub
    ''' <summary>
    ''' Gives the form the bound control's left edge and width, and a height from
    ''' GetOptimizedHeight. The form goes right under the control, or, if it would reach the screen
    ''' bottom, it ends at the control's top edge. The bound control must have a parent, because its
    ''' position is converted through that parent.
    ''' </summary>
    Public Sub SetFormLocationByBoundControl(ByVal tmpBoundControl As Control)
        Dim tmpFormTopLeft As Point

        ' Location is relative to the parent's client area, so the parent converts it to screen
        ' coordinates to match the form's Location.
        Dim tmpBoundControlTopLeft As Point = tmpBoundControl.Parent.PointToScreen(tmpBoundControl.Location)
        Dim tmpOptimizedHeight As Integer = GetOptimizedHeight(tmpBoundControl.Width)
        ' The check is against the primary screen's bottom. Example: a control at screen Y 700
        ' with height 24 and width 300 gives a form height of 180, and 700+24+180 = 904. That fits
        ' a 1080-pixel screen, so the form goes at Y 724. It does not fit a 768-pixel screen, so
        ' there the form goes at 700-180 = 520.
        If tmpBoundControlTopLeft.Y + tmpBoundControl.Height + tmpOptimizedHeight < My.Computer.Screen.Bounds.Bottom Then
            tmpFormTopLeft = New Point(tmpBoundControlTopLeft.X, tmpBoundControlTopLeft.Y + tmpBoundControl.Height)
        Else
            tmpFormTopLeft = New Point(tmpBoundControlTopLeft.X, tmpBoundControlTopLeft.Y - tmpOptimizedHeight)
        End If
        Me.Location = tmpFormTopLeft
        Me.Height = tmpOptimizedHeight
        Me.Width = tmpBoundControl.Width
        ' Setting Height and Width raises SizeChanged, which lays out again once the form is
        ' loaded. This explicit call still lays out when the size did not change and no event
        ' fired.
        LayoutFormObj()
    End Sub

    Private Sub frmHiCalendarBox_Click(sender As Object, e As EventArgs) Handles Me.Click
        PrintWindowLocation()
    End Sub

    Private Sub frmHicalendarBox_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If mbLoadFormObjOK = True Then
            LayoutFormObj()
        End If
    End Sub
End Class

''' <summary>
''' Pairs a popup calendar window with a show/hide switch button and presents both to the host as
''' one control. The window is created together with this control, and LoadFormObj hands that same
''' instance to the switch button. Most properties forward straight to the window, while the
''' selection methods go one level deeper, to the calendar control inside the window. Showing and
''' hiding go through IsCalendarBoxVisible, which refreshes the button images after each change, and
''' the switch button's activate and deactivate events are raised again as this control's own
''' events. Call LoadFormObj before relying on the switch button, and use the forwarding members
''' only before ClosecalendarBox, because they reach the window without a null check.
''' </summary>
Public Class ucHiCalendarControlButton


    ''' <summary>
    ''' Holds the date last passed to LoadFormObj; nothing else in this class writes it.
    ''' </summary>
    Public mInitialDateTime As DateTime
    ''' <summary>
    ''' Created by the field initializer, so the window already exists before LoadFormObj runs; only
    ''' ClosecalendarBox sets it to Nothing.
    ''' </summary>
    Public WithEvents mfrmCalendarBox As New frmHiCalendarBox

    ''' <summary>
    ''' Both events are raised only by the handlers near the end of the class, which pass on the
    ''' switch button's events of the same names.
    ''' </summary>
    Public Event OnFormDeactivate()
    Public Event OnFormActivate()

    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。

    End Sub

    Public Property IsCalendarBoxVisible As Boolean
        Get
            ' A window that no longer exists counts as hidden, so hosts can still query visibility
            ' after ClosecalendarBox without checking for Nothing.
            If mfrmCalendarBox Is Nothing OrElse (mfrmCalendarBox.Visible = False) Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(value As Boolean)
            ' After ClosecalendarBox there is no window left to show or hide.
            If mfrmCalendarBox Is Nothing Then Return
            If value = True Then
                mfrmCalendarBox.Show()
            Else
                mfrmCalendarBox.Hide()
            End If

            ' The images are reapplied after every assignment, even when the window was already in
            ' the requested state.
            SetPictureToButton()
        End Set
    End Property


    ''' <summary>
    ''' The order matters: the window gets its starting date first, then the switch button receives
    ''' that window, and only then are the button images chosen.
    ''' </summary>
    Public Sub LoadFormObj(ByVal tmpInitalDateTime As DateTime)
        mInitialDateTime = tmpInitalDateTime

        With mfrmCalendarBox
            .LoadFormObj(tmpInitalDateTime)
        End With

        ' The switch button and this control share the same window instance, which is why
        ' ClosecalendarBox has to disable the button when it disposes the window.
        With UcFormControlSwitchButton
            .LoadFormObj(mfrmCalendarBox)
        End With

        LayoutFormObj()
    End Sub

    ''' <summary>
    ''' Layout currently means only choosing the button images; it runs from LoadFormObj and on
    ''' every resize.
    ''' </summary>
    Public Sub LayoutFormObj()

        SetPictureToButton()
    End Sub

    Public Sub SetPictureToButton()

        ' The 32x32 images are used only when both client dimensions exceed 32. For example, a
        ' 40x30 control gets the 16x16 set because its height fails the test, and so does a 32x32
        ' control, because the test is strictly greater than.
        If Me.ClientRectangle.Height > 32 And Me.ClientRectangle.Width > 32 Then

            ' The image shown for the hide command is keyed "MonthCalendarClose" and the image for
            ' the show command is keyed "MonthCalendarOpen"; both image lists must contain these
            ' keys.
            UcFormControlSwitchButton.ImageForHideFormCommand = Me.ImageList_32x32.Images("MonthCalendarClose")
            UcFormControlSwitchButton.ImageForShowFormCommand = Me.ImageList_32x32.Images("MonthCalendarOpen")

        Else
            UcFormControlSwitchButton.ImageForHideFormCommand = Me.ImageList_16x16.Images("MonthCalendarClose")
            UcFormControlSwitchButton.ImageForShowFormCommand = Me.ImageList_16x16.Images("MonthCalendarOpen")

        End If
    End Sub

    ''' <summary>
    ''' This and the following properties store nothing here; each get and set reads or writes the
    ''' window directly, so values set before LoadFormObj are already on the window when it loads.
    ''' </summary>
    Public Property MultiSelect As Boolean
        Get
            Return mfrmCalendarBox.MultiSelect
        End Get
        Set(value As Boolean)
            mfrmCalendarBox.MultiSelect = value
        End Set
    End Property


    Public ReadOnly Property SelectedDates As List(Of Date)
        Get
            ' Returns whatever list the window exposes; this control keeps no selection of its
            ' own.
            Return mfrmCalendarBox.SelectedDates
        End Get
    End Property


    Public Property ViewType As HiCalendarBoxViewType
        Get
            Return mfrmCalendarBox.ViewType
        End Get
        Set(value As HiCalendarBoxViewType)
            mfrmCalendarBox.ViewType = value
        End Set
    End Property

    Public Property GridLine As Boolean
        Get
            Return mfrmCalendarBox.GridLine
        End Get
        Set(value As Boolean)
            mfrmCalendarBox.GridLine = value
        End Set
    End Property

    Public Property GridLinePen As System.Drawing.Pen
        Get
            Return mfrmCalendarBox.GridLinePen
        End Get
        Set(value As System.Drawing.Pen)
            mfrmCalendarBox.GridLinePen = value
        End Set
    End Property


    Public Property WeekDayTextStyle As WeekDayTextStyle
        Get
            Return mfrmCalendarBox.WeekDayTextStyle
        End Get
        Set(value As WeekDayTextStyle)
            mfrmCalendarBox.WeekDayTextStyle = value
        End Set
    End Property

    Public Property MonthGridCaptionHeight As Integer
        Get
            Return mfrmCalendarBox.MonthGridCaptionHeight
        End Get
        Set(value As Integer)
            mfrmCalendarBox.MonthGridCaptionHeight = value
        End Set

    End Property

    Public Property MonthgridCaptionFont As System.Drawing.Font
        Get
            Return mfrmCalendarBox.MonthgridCaptionFont
        End Get
        Set(value As System.Drawing.Font)
            mfrmCalendarBox.MonthgridCaptionFont = value
        End Set
    End Property

    Public Property MonthGridCaptionForeBrush As System.Drawing.Brush
        Get
            Return mfrmCalendarBox.MonthGridCaptionForeBrush
        End Get
        Set(value As System.Drawing.Brush)
            mfrmCalendarBox.MonthGridCaptionForeBrush = value
        End Set
    End Property
    Public Property MonthGridCaptionBackBrush As System.Drawing.Brush
        Get
            Return mfrmCalendarBox.MonthGridCaptionBackBrush
        End Get
        Set(value As System.Drawing.Brush)
            mfrmCalendarBox.MonthGridCaptionBackBrush = value
        End Set
    End Property

    Public Property MonthGridColumnCaptionRowHeight As Integer
        Get
            Return mfrmCalendarBox.MonthGridColumnCaptionRowHeight
        End Get
        Set(value As Integer)
            mfrmCalendarBox.MonthGridColumnCaptionRowHeight = value
        End Set
    End Property

    Public Property MonthGridColumnCaptionRowFont As System.Drawing.Font
        Get
            Return mfrmCalendarBox.MonthGridColumnCaptionRowFont
        End Get
        Set(value As System.Drawing.Font)
            mfrmCalendarBox.MonthGridColumnCaptionRowFont = value
        End Set
    End Property

    Public Property MonthGridColumnCaptionRowForeBrush As System.Drawing.Brush
        Get
            Return mfrmCalendarBox.MonthGridColumnCaptionRowForeBrush
        End Get
        Set(value As System.Drawing.Brush)
            mfrmCalendarBox.MonthGridColumnCaptionRowForeBrush = value
        End Set
    End Property

    Public Property MonthGridColumnCaptionRowBackBrush As System.Drawing.Brush
        Get
            Return mfrmCalendarBox.MonthGridColumnCaptionRowBackBrush
        End Get
        Set(value As System.Drawing.Brush)
            mfrmCalendarBox.MonthGridColumnCaptionRowBackBrush = value
        End Set
    End Property


    Public Property CellOutMonthVisible As Boolean
        Get
            Return mfrmCalendarBox.CellOutMonthVisible
        End Get
        Set(value As Boolean)
            mfrmCalendarBox.CellOutMonthVisible = value
        End Set
    End Property
    Public Property CellBackBrush As System.Drawing.Brush
        Get
            Return mfrmCalendarBox.CellBackBrush
        End Get
        Set(value As System.Drawing.Brush)
            mfrmCalendarBox.CellBackBrush = value
        End Set
    End Property

    Public Property CellCaptionHeight As Integer
        Get
            Return mfrmCalendarBox.CellCaptionHeight
        End Get
        Set(value As Integer)
            mfrmCalendarBox.CellCaptionHeight = value
        End Set
    End Property

    Public Property CellCaptionFont As System.Drawing.Font
        Get
            Return mfrmCalendarBox.CellCaptionFont
        End Get
        Set(value As System.Drawing.Font)
            mfrmCalendarBox.CellCaptionFont = value
        End Set
    End Property
    Public Property CellCaptionInMonthForeBrush As System.Drawing.Brush
        Get
            Return mfrmCalendarBox.CellCaptionInMonthForeBrush
        End Get
        Set(value As System.Drawing.Brush)
            mfrmCalendarBox.CellCaptionInMonthForeBrush = value
        End Set
    End Property

    Public Property CellCaptionOutMonthForeBrush As System.Drawing.Brush
        Get
            Return mfrmCalendarBox.CellCaptionOutMonthForeBrush
        End Get
        Set(value As System.Drawing.Brush)
            mfrmCalendarBox.CellCaptionOutMonthForeBrush = value
        End Set
    End Property


    Public Property CellContentIndicatorVisible As Boolean
        Get
            Return mfrmCalendarBox.CellContentIndicatorVisible
        End Get
        Set(value As Boolean)
            mfrmCalendarBox.CellContentIndicatorVisible = value
        End Set
    End Property

    Public Property CellContentIndicatorBarHeight As Integer
        Get
            Return mfrmCalendarBox.CellContentIndicatorBarHeight
        End Get
        Set(value As Integer)
            mfrmCalendarBox.CellContentIndicatorBarHeight = value
        End Set
    End Property

    Public Property CellContentIndicatorRadius As Integer
        Get
            Return mfrmCalendarBox.CellContentIndicatorRadius
        End Get
        Set(value As Integer)
            mfrmCalendarBox.CellContentIndicatorRadius = value
        End Set
    End Property


    Public Property CellContentTextVisible As Boolean
        Get
            Return mfrmCalendarBox.CellContentTextVisible
        End Get
        Set(value As Boolean)
            mfrmCalendarBox.CellContentTextVisible = value
        End Set
    End Property
    Public Property CellContentTextFont As System.Drawing.Font
        Get
            Return mfrmCalendarBox.CellContentTextFont
        End Get
        Set(value As System.Drawing.Font)
            mfrmCalendarBox.CellContentTextFont = value
        End Set
    End Property

    Public Property CellContentTextPen As System.Drawing.Pen
        Get
            Return mfrmCalendarBox.CellContentTextPen
        End Get
        Set(value As System.Drawing.Pen)
            mfrmCalendarBox.CellContentTextPen = value
        End Set
    End Property
    Public Property CellContentTextForeBrush As System.Drawing.Brush
        Get
            Return mfrmCalendarBox.CellContentTextForeBrush
        End Get
        Set(value As System.Drawing.Brush)
            mfrmCalendarBox.CellContentTextForeBrush = value
        End Set
    End Property

    Public Property CellContentImageVisible As Boolean
        Get
            Return mfrmCalendarBox.CellContentImageVisible
        End Get
        Set(value As Boolean)
            mfrmCalendarBox.CellContentImageVisible = value
        End Set
    End Property

    Public Function CreateDateInfoGroup(ByVal tmpText As String, ByVal tmpDsc As String, ByVal tmpTag As Object) As HiCalendarDateInfoGroup
        ' Forwards all three arguments to the window unchanged and returns the group the window
        ' creates.
        CreateDateInfoGroup = mfrmCalendarBox.CreateDateInfoGroup(tmpText, tmpDsc, tmpTag)
    End Function


    Function GetOptimizedHeight(ByVal FormWidth As Integer) As Integer

        ' Height is 60% of the width, rounded by CInt. For example, a width of 250 gives 150, and
        ' a width of 101 gives 60.6, which rounds to 61.
        GetOptimizedHeight = CInt(FormWidth * 0.6)
    End Function

    Sub OpencalendarBox()
        ' Because of the early return, opening an already visible window does not run the property
        ' setter, so the images are not refreshed again.
        If IsCalendarBoxVisible = True Then
            Return
        End If

        IsCalendarBoxVisible = True
    End Sub

    Sub HidecalendarBox()
        ' Likewise, hiding an already hidden or closed window returns before the setter runs.
        If IsCalendarBoxVisible = False Then
            Return
        End If

        IsCalendarBoxVisible = False
    End Sub

    Sub ClosecalendarBox()

        ' The window is hidden and disposed before the reference is dropped, and the switch button,
        ' which still holds the window, is turned off.
        IsCalendarBoxVisible = False
        ' The window is hidden through the property before it is disposed, so the button images
        ' are updated while the window still exists.
        If mfrmCalendarBox IsNot Nothing Then mfrmCalendarBox.Dispose()
        UcFormControlSwitchButton.ButtonEnabled = False
        ' From here on, OpencalendarBox sees the window as not visible, assigns True, and the
        ' setter returns at once, so opening does nothing instead of showing a disposed form.
        mfrmCalendarBox = Nothing
    End Sub

    ''' <summary>
    ''' The selection methods call the inner UcHicalendarBox of the window, not the window itself,
    ''' and like the properties they need the window to exist.
    ''' </summary>
    Sub SelectionClear()
        With mfrmCalendarBox
            .UcHicalendarBox.SelectionClear()
        End With
    End Sub

    Sub SelectionAddDate(ByVal tmpDate As Date)
        With mfrmCalendarBox
            .UcHicalendarBox.SelectionAddDate(tmpDate)
        End With
    End Sub

    Public Function SelectionContainsDate(ByVal tmpDate As Date) As Boolean
        With mfrmCalendarBox
            ' The answer comes entirely from the inner calendar control's current selection.
            SelectionContainsDate = .UcHicalendarBox.SelectionContainsDate(tmpDate)
        End With
    End Function

    Sub SelectionRemovesDate(ByVal tmpDate As Date)
        With mfrmCalendarBox
            .UcHicalendarBox.SelectionRemovesDate(tmpDate)
        End With
    End Sub

    ''' <summary>
    ''' Positioning and sizing are left to the switch button, which holds the window; all four
    ''' arguments pass through unchanged.
    ''' </summary>
    Sub SetFormLocationAndSizeRelatedControl(ByVal tmpRelatedControl As Control, ByVal tmpRelatedControlWithEqualwidth As Boolean, ByVal tmpTargetFormWidthToHeightRatio As Single, ByVal tmpRelatedControlGapDistance As Integer)
        With UcFormControlSwitchButton
            .SetFormLocationAndSizeRelatedControl(tmpRelatedControl, tmpRelatedControlWithEqualwidth, tmpTargetFormWidthToHeightRatio, tmpRelatedControlGapDistance)
        End With
    End Sub

    ''' <summary>
    ''' The given size is passed through to the switch button, which places the window in the centre
    ''' of the screen.
    ''' </summary>
    Sub LocateCalendarFormOnScreenCenter(ByVal tmpCalendarFormSize As Size)
        With UcFormControlSwitchButton
            .LocateFormOnScreenCenter(tmpCalendarFormSize)
        End With
    End Sub

    ''' <summary>
    ''' Re-raising the event lets hosts subscribe to this control without reaching into its switch
    ''' button.
    ''' </summary>
    Private Sub ucHiCalendarControlButton_OnFormActivate() Handles UcFormControlSwitchButton.OnFormActivate
        RaiseEvent OnFormActivate()
    End Sub

    Private Sub UcFormControlSwitchButton_OnFormDeactivate() Handles UcFormControlSwitchButton.OnFormDeactivate

        RaiseEvent OnFormDeactivate()
    End Sub

    ''' <summary>
    ''' Resizing can move the control across the 32-pixel threshold, so the image size is chosen
    ''' again on every size change.
    ''' </summary>
    Private Sub ucHicalendarControlButton_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        LayoutFormObj()
    End Sub

    Public Sub CalendarBoxDeactivate()
        ' This only hides the window, unlike ClosecalendarBox, so the same window and its
        ' selection are still there the next time it is opened.
        HidecalendarBox()
    End Sub

End Class

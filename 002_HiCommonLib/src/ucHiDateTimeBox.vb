Imports System.Globalization

''' <summary>
''' A date-time shown as text in a format code, which the user edits; the calendar button beside
''' it picks a day that replaces the date part of the text.
''' </summary>
Public Class ucHiDateTimeBox
    Private mDateTime As Date
    Private mDateTimeFormatCode As String = "yyyy-MM-dd HH:mm:ss"
    Private mbDisableHiCalendarBox As Boolean

    Public Property DateTime As Date
        Get
            Return mDateTime
        End Get
        Set(ByVal value As Date)
            mDateTime = value
        End Set
    End Property

    Public Property DisableHiCalendarBox As Boolean
        Get
            Return mbDisableHiCalendarBox
        End Get
        Set(ByVal value As Boolean)
            mbDisableHiCalendarBox = value
            UcHiCalendarControlButton.Visible = Not value
            LayoutFormObj()
        End Set
    End Property

    Public Sub LoadFormObj(ByVal tmpDateTime As Date, ByVal tmpDateTimeFormatCode As String)
        mDateTime = tmpDateTime
        If Not String.IsNullOrEmpty(tmpDateTimeFormatCode) Then mDateTimeFormatCode = tmpDateTimeFormatCode
        txtDateTime.Text = Format(tmpDateTime, mDateTimeFormatCode)
        ErrorProvider.SetError(txtDateTime, "")
        If Not mbDisableHiCalendarBox Then
            UcHiCalendarControlButton.LoadFormObj(tmpDateTime)
            UcHiCalendarControlButton.SetFormLocationAndSizeRelatedControl(Me, True, 1.3, 2)
            RemoveHandler UcHiCalendarControlButton.mfrmCalendarBox.VisibleChanged, AddressOf CalendarBox_VisibleChanged
            AddHandler UcHiCalendarControlButton.mfrmCalendarBox.VisibleChanged, AddressOf CalendarBox_VisibleChanged
        End If
        LayoutFormObj()
    End Sub

    Public Sub LayoutFormObj()
        Dim tmpButtonWidth As Integer = IIf(mbDisableHiCalendarBox, 0, ClientSize.Height)
        UcHiCalendarControlButton.SetBounds(ClientSize.Width - tmpButtonWidth, 0, tmpButtonWidth, ClientSize.Height)
        txtDateTime.SetBounds(0, (ClientSize.Height - txtDateTime.Height) \ 2, ClientSize.Width - tmpButtonWidth, txtDateTime.Height)
    End Sub

    ''' <summary>
    ''' False, with the expected format shown beside the box, when the text is not a date-time in
    ''' the format code.
    ''' </summary>
    Public Function CheckFormObj() As Boolean
        Dim tmpDateTime As Date
        If Not TryParseText(tmpDateTime) Then
            ErrorProvider.SetError(txtDateTime, "Enter the date and time as " & mDateTimeFormatCode & ".")
            Return False
        End If
        ErrorProvider.SetError(txtDateTime, "")
        Return True
    End Function

    Public Sub SaveFormObj()
        TryParseText(mDateTime)
    End Sub

    Private Function TryParseText(ByRef tmpDateTime As Date) As Boolean
        Return Date.TryParseExact(txtDateTime.Text.Trim, mDateTimeFormatCode, CultureInfo.CurrentCulture, DateTimeStyles.None, tmpDateTime)
    End Function

    ''' <summary>
    ''' When the calendar closes with a day selected, that day replaces the date part of the text.
    ''' </summary>
    Private Sub CalendarBox_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        If UcHiCalendarControlButton.IsCalendarBoxVisible OrElse UcHiCalendarControlButton.SelectedDates.Count = 0 Then Exit Sub
        Dim tmpDateTime As Date
        If Not TryParseText(tmpDateTime) Then tmpDateTime = mDateTime
        txtDateTime.Text = Format(UcHiCalendarControlButton.SelectedDates(0).Date + tmpDateTime.TimeOfDay, mDateTimeFormatCode)
    End Sub

    Private Sub ucHiDateTimeBox_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        LayoutFormObj()
    End Sub
End Class

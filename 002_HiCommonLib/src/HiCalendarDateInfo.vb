''' <summary>
''' Describes one calendar entry with a text, a description and a tag, matched either by an
''' inclusive date range or by a year/month/day pattern where a zero part matches any value. The
''' owning group fills in mDateInfoGroup, and the group's SearchDateInfo calls IsOnDate to find the
''' entry for a date.
''' </summary>
Public Class HiCalendarDateInfo

    Public mDateInfoGroup As HiCalendarDateInfoGroup

    Public mYear As Integer

    Public mMonth As Integer

    Public mDay As Integer

    ''' <summary>
    ''' When True, only mFromDate and mToDate decide a match; when False, only mYear, mMonth and
    ''' mDay do.
    ''' </summary>
    Public mIsFromToDate As Boolean
    Public mFromDate As Date
    Public mToDate As Date

    Public mText As String
    Public mDsc As String
    Public mTag As Object

    Public Sub New(ByVal tmpDate As Date, ByVal tmpText As String, ByVal tmpDsc As String, ByVal tmpTag As Object)
        mIsFromToDate = False
        mYear = tmpDate.Year
        mMonth = tmpDate.Month
        mDay = tmpDate.Day
        mText = tmpText
        mDsc = tmpDsc
        mTag = tmpTag
    End Sub
    ''' <summary>
    ''' The year, month and day fields stay 0 here, so IsEveryYear and IsEveryMonth also return True
    ''' for range entries.
    ''' </summary>
    Public Sub New(ByVal tmpFromDate As Date, ByVal tmpToDate As Date, ByVal tmpText As String, ByVal tmpDsc As String, ByVal tmpTag As Object)
        mIsFromToDate = True
        mFromDate = tmpFromDate
        mToDate = tmpToDate
        mText = tmpText
        mDsc = tmpDsc
        mTag = tmpTag
    End Sub
    ''' <summary>
    ''' Pass 0 for a part to match any value. For example, (0, 12, 25) matches December 25 of every
    ''' year.
    ''' </summary>
    Public Sub New(ByVal tmpYear As Integer, ByVal tmpMonth As Integer, ByVal tmpDay As Integer, ByVal tmpText As String, ByVal tmpDsc As String, ByVal tmpTag As Object)
        mIsFromToDate = False
        mYear = tmpYear
        mMonth = tmpMonth
        mDay = tmpDay
        mText = tmpText
        mDsc = tmpDsc
        mTag = tmpTag
    End Sub

    Public ReadOnly Property IsEveryYear As Boolean
        Get
            Return (mYear = 0)
        End Get
    End Property
    Public ReadOnly Property IsEveryMonth As Boolean
        Get
            Return (mMonth = 0)
        End Get
    End Property
    ''' <summary>
    ''' Range entries compare full Date values, time of day included, with both ends inclusive.
    ''' Pattern entries reject a date as soon as one non-zero part differs. For example, the pattern
    ''' (0, 0, 1) matches the first day of every month.
    ''' </summary>
    Public Function IsOnDate(ByVal tmpDate As Date) As Boolean

        If mIsFromToDate Then
            Return (tmpDate >= mFromDate And tmpDate <= mToDate)
        Else
            If (mYear > 0 AndAlso mYear <> tmpDate.Year) Then Return False
            If (mMonth > 0 AndAlso mMonth <> tmpDate.Month) Then Return False
            If (mDay > 0 AndAlso mDay <> tmpDate.Day) Then Return False
            Return True
        End If

    End Function

End Class

' Groups calendar entries that share display settings: an indicator brush, an image and text
' visibility. Callers create a group and add entries through the AddDateInfo overloads, which link
' each entry back to this group. A date lookup scans the entries in the order they were added. The
' first entry that matches is returned, so the caller can reach both the entry's own text and the
' group's display settings.
Imports System.Drawing
Public Class HiCalendarDateInfoGroup

    Public mText As String
    Public mDsc As String
    Public mTag As Object

    ''' <summary>
    ''' These visibility flags default to True, so a new group shows its indicator, image and text
    ''' until a caller turns them off.
    ''' </summary>
    Public mIndicatorVisible As Boolean = True
    Public mIndicatorBrush As Brush
    Public mIndicatorIndex As Integer

    Public mImageVisible As Boolean = True
    Public mImage As Image

    Public mTextVisible As Boolean = True

    ''' <summary>
    ''' The list is created with the object, so entries can be added straight after construction.
    ''' The order of entries here decides which entry SearchDateInfo returns when several match.
    ''' </summary>
    Public mDateInfos As List(Of HiCalendarDateInfo) = New List(Of HiCalendarDateInfo)

    Public Sub New(ByVal tmpText As String, ByVal tmpDsc As String, ByVal tmpTag As Object)

        mText = tmpText
        mDsc = tmpDsc
        mTag = tmpTag

    End Sub

    Public Property Text As String
        Set(value As String)
            mText = value
        End Set
        Get
            Return mText
        End Get
    End Property

    Public Property Dsc As String
        Set(value As String)
            mDsc = value
        End Set
        Get
            Return mDsc
        End Get
    End Property

    Public Property Tag As Object
        Set(value As Object)
            mTag = value
        End Set
        Get
            Return mTag
        End Get
    End Property

    Public Property IndicatorVisible As Boolean
        Set(value As Boolean)
            mIndicatorVisible = value
        End Set
        Get
            Return mIndicatorVisible
        End Get
    End Property

    Public Property IndicatorBrush As Brush
        Set(value As Brush)
            mIndicatorBrush = value
        End Set
        Get
            Return mIndicatorBrush
        End Get
    End Property

    Public Property ImageVisible As Boolean
        Set(value As Boolean)
            mImageVisible = value
        End Set
        Get
            Return mImageVisible
        End Get
    End Property

    Public Property Image As Image
        Set(value As Image)
            mImage = value
        End Set
        Get
            Return mImage
        End Get
    End Property

    Public Property TextVisible As Boolean
        Set(value As Boolean)
            mTextVisible = value
        End Set
        Get
            Return mTextVisible
        End Get
    End Property

    ''' <summary>
    ''' Each overload builds the entry with the matching HiCalendarDateInfo constructor and sets its
    ''' back-reference before storing it. An entry found by a search can then reach this group's
    ''' brush, image and flags.
    ''' </summary>
    Public Sub AddDateInfo(ByVal tmpDate As Date, ByVal tmpText As String, ByVal tmpDsc As String, ByVal tmpTag As Object)
        Dim tmpDateInfo As HiCalendarDateInfo

        tmpDateInfo = New HiCalendarDateInfo(tmpDate, tmpText, tmpDsc, tmpTag)
        tmpDateInfo.mDateInfoGroup = Me

        mDateInfos.Add(tmpDateInfo)

    End Sub
    Public Sub AddDateInfo(ByVal tmpFromDate As Date, ByVal tmpToDate As Date, ByVal tmpText As String, ByVal tmpDsc As String, ByVal tmpTag As Object)
        Dim tmpDateInfo As HiCalendarDateInfo

        tmpDateInfo = New HiCalendarDateInfo(tmpFromDate, tmpToDate, tmpText, tmpDsc, tmpTag)
        tmpDateInfo.mDateInfoGroup = Me

        mDateInfos.Add(tmpDateInfo)

    End Sub
    ''' <summary>
    ''' A zero year, month or day acts as a wildcard, as in HiCalendarDateInfo.IsOnDate.
    ''' </summary>
    Public Sub AddDateInfo(ByVal tmpYear As Integer, ByVal tmpMonth As Integer, ByVal tmpDay As Integer, ByVal tmpText As String, ByVal tmpDsc As String, ByVal tmpTag As Object)
        Dim tmpDateInfo As HiCalendarDateInfo

        tmpDateInfo = New HiCalendarDateInfo(tmpYear, tmpMonth, tmpDay, tmpText, tmpDsc, tmpTag)
        tmpDateInfo.mDateInfoGroup = Me

        mDateInfos.Add(tmpDateInfo)

    End Sub
    ''' <summary>
    ''' This is a linear scan in the order entries were added, and the first match wins. For
    ''' example, if an every-year December 25 entry is added before a December 20 to 31 range, a
    ''' search for December 25 returns the yearly entry.
    ''' </summary>
    Public Function SearchDateInfo(ByVal tmpDate As Date) As HiCalendarDateInfo

        For Each tmpDateInfo As HiCalendarDateInfo In mDateInfos
            If tmpDateInfo.IsOnDate(tmpDate) Then Return tmpDateInfo
        Next

        ' The result is Nothing for an empty list or when no entry matches. IsOnDate relies on
        ' this.
        Return Nothing

    End Function
    Public Function IsOnDate(ByVal tmpDate As Date) As Boolean

        Return (Not SearchDateInfo(tmpDate) Is Nothing)

    End Function
End Class

Public Class HiCalendarDateInfoUtil
    Public Shared Function EveryYearDateInfoCompare(ByVal tmpDateInfo1 As HiCalendarDateInfo, ByVal tmpDateInfo2 As HiCalendarDateInfo) As Integer

    End Function
End Class

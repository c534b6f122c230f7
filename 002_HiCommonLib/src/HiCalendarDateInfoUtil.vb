Public Class HiCalendarDateInfoUtil
    Public Shared Function EveryYearDateInfoCompare(ByVal tmpDateInfo1 As HiCalendarDateInfo, ByVal tmpDateInfo2 As HiCalendarDateInfo) As Integer
        ' Orders every-year date infos by month, then day, for List.Sort.
        If tmpDateInfo1.mMonth <> tmpDateInfo2.mMonth Then Return tmpDateInfo1.mMonth.CompareTo(tmpDateInfo2.mMonth)
        Return tmpDateInfo1.mDay.CompareTo(tmpDateInfo2.mDay)
    End Function
End Class

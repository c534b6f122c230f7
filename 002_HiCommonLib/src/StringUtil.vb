Public Class StringUtil
    ''' <summary>
    ''' Returns the text between the first open mark and the next close mark: ("&lt;12&gt; rows", "&lt;",
    ''' "&gt;") gives "12". Without an open mark the text comes back as it is; without a close mark
    ''' after it, the rest of the text after the open mark.
    ''' </summary>
    Public Shared Function GetQuotedString(ByVal tmpText As String, ByVal tmpOpenMark As String, ByVal tmpCloseMark As String) As String
        If tmpText Is Nothing Then Return Nothing
        Dim tmpStart As Integer = tmpText.IndexOf(tmpOpenMark)
        If tmpStart < 0 Then Return tmpText
        tmpStart += tmpOpenMark.Length
        Dim tmpEnd As Integer = tmpText.IndexOf(tmpCloseMark, tmpStart)
        If tmpEnd < 0 Then Return tmpText.Substring(tmpStart)
        Return tmpText.Substring(tmpStart, tmpEnd - tmpStart)
    End Function
End Class

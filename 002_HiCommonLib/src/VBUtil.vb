Public Class VBUtil
    ''' <summary>
    ''' Nothing and "" are empty.
    ''' </summary>
    Public Shared Function IsEmpty(ByVal tmpText As String) As Boolean
        Return (tmpText Is Nothing OrElse tmpText.Length = 0)
    End Function
    ''' <summary>
    ''' Nothing and an array with no items are empty.
    ''' </summary>
    Public Shared Function IsEmpty(ByVal tmpTexts As String()) As Boolean
        Return (tmpTexts Is Nothing OrElse tmpTexts.Length = 0)
    End Function
End Class

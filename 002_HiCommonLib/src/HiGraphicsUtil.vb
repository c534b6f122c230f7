Public Class HiGraphicsUtil
    ''' <summary>
    ''' Places a rectangle of tmpSize inside tmpOuterRect at the given alignment. With
    ''' tmpbFitInRect a size larger than the outer rectangle is cut down to it first.
    ''' </summary>
    Public Shared Function GetRectInRect(ByVal tmpOuterRect As Rectangle, ByVal tmpAlignment As ContentAlignment, ByVal tmpSize As Size, ByVal tmpbFitInRect As Boolean) As Rectangle
        Dim tmpWidth As Integer = tmpSize.Width
        Dim tmpHeight As Integer = tmpSize.Height
        If tmpbFitInRect Then
            tmpWidth = Math.Min(tmpWidth, tmpOuterRect.Width)
            tmpHeight = Math.Min(tmpHeight, tmpOuterRect.Height)
        End If

        Dim tmpX As Integer = tmpOuterRect.X
        Dim tmpY As Integer = tmpOuterRect.Y
        Select Case tmpAlignment
            Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                tmpX += (tmpOuterRect.Width - tmpWidth) \ 2
            Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                tmpX += tmpOuterRect.Width - tmpWidth
        End Select
        Select Case tmpAlignment
            Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                tmpY += (tmpOuterRect.Height - tmpHeight) \ 2
            Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                tmpY += tmpOuterRect.Height - tmpHeight
        End Select
        Return New Rectangle(tmpX, tmpY, tmpWidth, tmpHeight)
    End Function

    ''' <summary>
    ''' Draws one line of text aligned in the rectangle. With tmpbClip the text is cut at the
    ''' rectangle's edges and ends with an ellipsis when it does not fit.
    ''' </summary>
    Public Shared Sub DrawStringInRect(ByVal tmpGraphics As Graphics, ByVal tmpRect As Rectangle, ByVal tmpAlignment As ContentAlignment, ByVal tmpText As String, ByVal tmpFont As Font, ByVal tmpBrush As Brush, ByVal tmpbClip As Boolean)
        If String.IsNullOrEmpty(tmpText) OrElse tmpRect.Width <= 0 OrElse tmpRect.Height <= 0 Then Exit Sub

        Dim tmpTextSize As Size = Size.Ceiling(tmpGraphics.MeasureString(tmpText, tmpFont))
        Dim tmpTextRect As Rectangle = GetRectInRect(tmpRect, tmpAlignment, tmpTextSize, tmpbClip)
        Using tmpStringFormat As New StringFormat(StringFormatFlags.NoWrap)
            If tmpbClip Then tmpStringFormat.Trimming = StringTrimming.EllipsisCharacter
            tmpGraphics.DrawString(tmpText, tmpFont, tmpBrush, tmpTextRect, tmpStringFormat)
        End Using
    End Sub
End Class

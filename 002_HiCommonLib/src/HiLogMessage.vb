''' <summary>
''' Holds one log entry (time, type, class and text) and converts it to and from a single
''' comma-separated line. The four-value constructor replaces CRLF with a literal \n so an entry
''' stays on one line. GetFormattedText joins the fields with commas, and Parse splits them back,
''' rejoining everything after the third comma into the text so that commas in the text survive.
''' Type and class must contain no comma to round-trip intact.
''' </summary>
Public Class HiLogMessage
    Public mDateTime As DateTime
    Public mType As String
    Public mClass As String
    Public mText As String
    Public Sub New(tmpDateTime As DateTime, tmpType As String, tmpClass As String, tmpText As String)
        mDateTime = tmpDateTime
        ' Only CRLF pairs are replaced; a lone LF is left as it is.
        mType = Replace(tmpType, vbCrLf, "\n")
        mClass = Replace(tmpClass, vbCrLf, "\n")
        mText = Replace(tmpText, vbCrLf, "\n")
    End Sub
    Public Sub New(tmpMessage As String)
        Parse(tmpMessage)
    End Sub

    Public Property Datatime As DateTime
        Get
            Return mDateTime
        End Get
        Set(value As DateTime)
            mDateTime = value
        End Set
    End Property
    Public Property Type As String
        Get
            Return mType
        End Get
        Set(value As String)
            mType = value
        End Set
    End Property
    Public Property LogClass As String
        Get
            Return mClass
        End Get
        Set(value As String)
            mClass = value
        End Set
    End Property
    Public Property Text As String
        Get
            Return mText
        End Get
        Set(value As String)
            mText = value
        End Set
    End Property

    Public Sub Parse(tmpMessage As String)
        Dim tmpText As String

        ' All fields are reset first, so an empty line leaves a Nothing date and empty strings.
        mDateTime = Nothing
        mType = Space(0)
        mClass = Space(0)
        mText = Space(0)

        tmpText = tmpMessage.Trim
        If tmpText.Length <= 0 Then Exit Sub

        Dim tmpStringArray As String()
        tmpStringArray = Split(tmpText, ",")
        If tmpStringArray Is Nothing OrElse tmpStringArray.Length <= 0 Then Exit Sub

        If tmpStringArray.Length >= 1 Then
            ' An unreadable date is ignored and leaves the default value. DateTime.Parse uses the
            ' current culture, so the write format must be one that culture can read.
            Try
                mDateTime = DateTime.Parse(Trim(tmpStringArray(0)))
            Catch ex As Exception
            End Try
        End If
        If tmpStringArray.Length >= 2 Then
            mType = Trim(tmpStringArray(1))
        End If
        If tmpStringArray.Length >= 3 Then
            mClass = Trim(tmpStringArray(2))
        End If
        If tmpStringArray.Length >= 4 Then
            mText = Space(0)
            ' For example, "t, INFO, Main, a,b" gives text " a,b": the pieces are rejoined
            ' untrimmed, unlike type and class.
            For tmpIndex As Integer = 3 To tmpStringArray.Length - 1
                If tmpIndex > 3 Then mText &= ","
                mText &= tmpStringArray(tmpIndex)
            Next
        End If
    End Sub
    Public Function GetFormattedText(tmpDateTimeFormatCode As String) As String
        Dim tmpRetValue As String
        Dim tmpDateText As String
        Dim tmpStringBuilder As New System.Text.StringBuilder()

        ' No space is added after the commas; Parse trims type and class but not the text.
        tmpDateText = Format(mDateTime, tmpDateTimeFormatCode)
        tmpStringBuilder.Append(tmpDateText)
        tmpStringBuilder.Append("," & mType)
        tmpStringBuilder.Append("," & mClass)
        tmpStringBuilder.Append("," & mText)
        tmpRetValue = tmpStringBuilder.ToString
        Return tmpRetValue
    End Function
End Class

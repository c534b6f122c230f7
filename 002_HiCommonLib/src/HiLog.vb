' Writes and reads timestamped log lines in text files whose folder and file name depend on the
' entry's date and on mLogUnitInAFile. Write and Read dispatch on mFileType to WriteTxt and
' ReadTXT. Both call GenLogFilePath with a DateTime, so a read for a date finds the file that
' writes with the same date produced. Each line is a HiLogMessage rendered by GetFormattedText and
' parsed back by its string constructor. When mFileSize is positive, WriteTxt keeps the file as a
' rolling window of at most that many lines.
Imports System.IO

Public Class HiLog
    Public mFolderPath As String
    Public mFileName As String
    Public mLogUnitInAFile As LogUnitInAFile
    Public mFileType As LogFileType
    Public mFileSize As Integer
    Public mFileRecordLength As Integer
    Public mDateTimeFormatCode As String = "yyyy-MM-dd HH:mm:ss"
    Public Sub New(tmpFolderPath As String, tmpFileName As String, tmpLogUnitInAFile As LogUnitInAFile, tmpFileType As LogFileType, tmpFileSize As Integer, tmpFileRecordLength As Integer, tmpDateTimeFormatCode As String)
        mFolderPath = tmpFolderPath
        mFileName = tmpFileName
        mLogUnitInAFile = tmpLogUnitInAFile
        mFileType = tmpFileType
        mFileSize = tmpFileSize
        mFileRecordLength = tmpFileRecordLength
        ' A null or empty format code falls back to the same default as the field initializer.
        mDateTimeFormatCode = IIf(String.IsNullOrEmpty(tmpDateTimeFormatCode), "yyyy-MM-dd HH:mm:ss", tmpDateTimeFormatCode)
    End Sub

    Public Sub Write(tmpDateTime As DateTime, tmpType As String, tmpClass As String, tmpText As String)
        Select Case mFileType
            Case LogFileType.TXT
                WriteTxt(tmpDateTime, tmpType, tmpClass, tmpText)
            Case Else
                ' Only the TXT type has a writer; any other type throws before anything is
                ' written.
                Throw New Exception("HiLog.LogMessage: Undefine file type [" & mFileType & "]!")
        End Select
    End Sub
    Public Function Read(tmpDateTime As DateTime, ByRef tmpLogMessages As List(Of HiLogMessage)) As Integer
        Dim tmpRetValue As Integer
        ' The list is emptied first, so the caller receives only the messages from the one file
        ' for that date.
        tmpLogMessages.Clear()
        Select Case mFileType
            Case LogFileType.TXT
                tmpRetValue = ReadTXT(tmpDateTime, tmpLogMessages)
            Case Else
                Throw New Exception("HiLog.ReadMessages: Undifine file type[" & mFileType & "]!")
        End Select
        Return tmpRetValue
    End Function

    ''' <summary>
    ''' Returns the full path and also hands the folder and bare file name back through the ByRef
    ''' arguments. WriteTxt needs the folder to create it.
    ''' </summary>
    Public Function GenLogFilePath(tmpLogDateTime As DateTime, ByRef tmpFolderPath As String, ByRef tmpFileName As String) As String
        Dim tmpRetValue As String
        Dim tmpYear As String
        Dim tmpMonth As String
        Dim tmpDay As String

        tmpRetValue = Space(0)

        If mFolderPath IsNot Nothing AndAlso mFolderPath.Length > 0 Then
            tmpRetValue = mFolderPath & "\"
        End If

        ' Right() pads to a fixed width: month 3 becomes Right("003", 2) = "03", so names sort in
        ' date order.
        tmpYear = Right("0000" & Year(tmpLogDateTime), 4)
        tmpMonth = Right("00" & Month(tmpLogDateTime), 2)
        tmpDay = Right("00" & DateAndTime.Day(tmpLogDateTime), 2)

        Select Case mLogUnitInAFile
            Case LogUnitInAFile.Ever
                ' Ever and Year keep everything in the base folder; a Nothing folder becomes an
                ' empty string.
                tmpFolderPath = If(mFolderPath, "")
                tmpFileName = mFileName

            Case LogUnitInAFile.Year
                tmpFolderPath = If(mFolderPath, "")
                tmpFileName = tmpYear & "_" & mFileName

            Case LogUnitInAFile.Monthly
                ' Monthly adds a year subfolder. A backslash is inserted only when the base folder
                ' is non-empty and does not already end in one; an empty base gives just the year
                ' as a relative folder.
                tmpFolderPath = mFolderPath & IIf(mFolderPath IsNot Nothing AndAlso mFolderPath.Length > 0 AndAlso mFolderPath.Substring(mFolderPath.Length - 1, 1) <> "\", "\", "") & tmpYear
                tmpFileName = tmpYear & "-" & tmpMonth & "_" & mFileName

            Case LogUnitInAFile.Daily
                ' Daily adds year and month subfolders, giving
                ' mFolderPath\YYYY\MM\YYYY-MM-DD_mFileName.
                tmpFolderPath = mFolderPath & IIf(mFolderPath IsNot Nothing AndAlso mFolderPath.Length > 0 AndAlso mFolderPath.Substring(mFolderPath.Length - 1, 1) <> "\", "\", "") & tmpYear & "\" & tmpMonth
                tmpFileName = tmpYear & "-" & tmpMonth & "-" & tmpDay & "_" & mFileName

        End Select

        ' Joins folder and name with a single backslash; with an empty folder the result is the
        ' bare file name, resolved against the current directory.
        tmpRetValue = tmpFolderPath & IIf(tmpFolderPath.Length > 0 AndAlso tmpFolderPath.Substring(tmpFolderPath.Length - 1, 1) <> "\", "\", "") & tmpFileName
        Return tmpRetValue
    End Function
    Private Sub WriteTxt(tmpDateTime As DateTime, tmpType As String, tmpClass As String, tmpText As String)
        Dim tmpDateTimeString As String
        Dim tmpFolderPath As String
        Dim tmpFileName As String
        Dim tmpLogFilePath As String
        Dim tmpMessage As HiLogMessage
        Dim tmpMessageText As String

        tmpDateTimeString = Format(tmpDateTime, mDateTimeFormatCode)

        tmpFolderPath = Space(0)
        tmpFileName = Space(0)
        ' The folder and file name come back through the ByRef arguments.
        tmpLogFilePath = GenLogFilePath(tmpDateTime, tmpFolderPath, tmpFileName)

        If tmpFolderPath.Length > 0 AndAlso Not File.Exists(tmpFolderPath) Then
            Directory.CreateDirectory(tmpFolderPath)
        End If

        tmpMessage = New HiLogMessage(tmpDateTime, tmpType, tmpClass, tmpText)
        tmpMessageText = tmpMessage.GetFormattedText(mDateTimeFormatCode)

        ' A size of zero or less means no line limit: each entry is appended.
        If mFileSize <= 0 Then
            File.AppendAllText(tmpLogFilePath, tmpMessageText & vbCrLf)
        Else
            Dim tmpOldMessageArray As String()
            Dim tmpStartIndex As Integer
            Dim tmpNewMessageArray As String()

            tmpOldMessageArray = Nothing
            If File.Exists(tmpLogFilePath) Then
                tmpOldMessageArray = File.ReadAllLines(tmpLogFilePath)
            End If

            ' Below the limit, or with no file yet, the new line is simply appended.
            If tmpOldMessageArray Is Nothing OrElse tmpOldMessageArray.Length < mFileSize Then
                File.AppendAllText(tmpLogFilePath, tmpMessageText & vbCrLf)
            Else
                tmpStartIndex = tmpOldMessageArray.Length - mFileSize + 1
                ReDim tmpNewMessageArray(0 To mFileSize - 1)
                Array.Copy(tmpOldMessageArray, tmpStartIndex, tmpNewMessageArray, 0, mFileSize - 1)
                tmpNewMessageArray(mFileSize - 1) = tmpMessageText
                ' The whole file is rewritten, so each capped write costs a full read and write of
                ' the file.
                File.WriteAllLines(tmpLogFilePath, tmpNewMessageArray)
            End If
        End If
    End Sub
    Private Function ReadTXT(tmpDateTime As DateTime, ByRef tmpLogMessages As List(Of HiLogMessage)) As Integer
        Dim tmpFolderPath As String
        Dim tmpFileName As String
        Dim tmpLogFilePath As String
        Dim tmpMessage As HiLogMessage
        Dim tmpOldMessageArray As String()

        tmpLogMessages.Clear()

        tmpFolderPath = Space(0)
        tmpFileName = Space(0)
        tmpLogFilePath = Space(0)
        tmpLogFilePath = GenLogFilePath(tmpDateTime, tmpFolderPath, tmpFileName)

        '判断文件是否存在
        If Not File.Exists(tmpLogFilePath) Then Return 0

        '判断是否有消息文本
        tmpOldMessageArray = File.ReadAllLines(tmpLogFilePath)
        If tmpOldMessageArray Is Nothing AndAlso tmpOldMessageArray.Length <= 0 Then Return 0

        '解析消息
        For Each tmpText As String In tmpOldMessageArray
            ' Blank lines are skipped rather than parsed into empty messages.
            If tmpText.Trim.Length > 0 Then
                tmpMessage = New HiLogMessage(tmpText)
                tmpLogMessages.Add(tmpMessage)
            End If
        Next

        ' The count is of lines in the file, blank ones included, so it can exceed the number of
        ' messages added.
        Return tmpOldMessageArray.Length
    End Function
End Class

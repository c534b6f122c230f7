''' <summary>
''' Shares one HiLog across the program through a Shared field. Init must run first to build it;
''' Write and Read then pass straight through to it. Calling either before Init uses a Nothing log,
''' and calling Init again replaces the shared log.
''' </summary>
Public Class HiLogUtil
    Public Shared mLog As HiLog
    Public Shared Sub Init(tmpFolderPath As String, tmpFileName As String, tmpLogUnitInAFile As LogUnitInAFile, tmpFileType As LogFileType, tmpFileSize As Integer, tmpFileRecordLength As Integer, tmpDateTimeFormatCode As String)
        mLog = New HiLog(tmpFolderPath, tmpFileName, tmpLogUnitInAFile, tmpFileType, tmpFileSize, tmpFileRecordLength, tmpDateTimeFormatCode)
    End Sub
    Public Shared Sub Write(tmpDateTime As DateTime, tmpType As String, tmpClass As String, tmpText As String)
        mLog.Write(tmpDateTime, tmpType, tmpClass, tmpText)
    End Sub
    Public Shared Function Read(tmpDateTime As DateTime, ByRef tmpLogMessages As List(Of HiLogMessage)) As Integer
        Dim tmpRetValue As Integer
        tmpRetValue = mLog.Read(tmpDateTime, tmpLogMessages)
        Return tmpRetValue
    End Function
End Class

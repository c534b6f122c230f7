''' <summary>
''' How much time one log file covers; HiLog.GenLogFilePath names the file after it.
''' </summary>
Public Enum LogUnitInAFile
    Ever
    Year
    Monthly
    Daily
End Enum

''' <summary>
''' The log file formats HiLog can write and read.
''' </summary>
Public Enum LogFileType
    TXT
End Enum

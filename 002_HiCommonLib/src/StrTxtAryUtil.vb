Imports System.IO
Imports System.Text

''' <summary>
''' Text file helpers. Files are read and written as UTF-8, so any text survives a save and a
''' load.
''' </summary>
Public Class StrTxtAryUtil
    Public Shared Function txt2str(ByVal tmpFilePath As String) As String
        Return File.ReadAllText(tmpFilePath, Encoding.UTF8)
    End Function
    ''' <summary>
    ''' One item a line; CR LF, LF and CR all end a line.
    ''' </summary>
    Public Shared Function str2ary(ByVal tmpText As String) As String()
        Return tmpText.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
    End Function
    Public Shared Sub str2txt(ByVal tmpText As String, ByVal tmpFilePath As String)
        File.WriteAllText(tmpFilePath, tmpText, Encoding.UTF8)
    End Sub
End Class

Imports System.Globalization
Imports System.IO
Imports System.Threading

''' <summary>
''' Multi-language support: the culture of the resource strings is chosen by a set file.
''' </summary>
Public Class MLResourceUtil
    ''' <summary>
    ''' The set file's first line is a culture name such as "en-US" or "zh-TW". It becomes the
    ''' current thread's UI culture and culture. No file, an empty line or an unknown name leaves
    ''' the culture as it is.
    ''' </summary>
    Public Shared Sub MLSwitchCultureInfoBySetFile(ByVal tmpSetFilePath As String)
        If Not File.Exists(tmpSetFilePath) Then Exit Sub
        Dim tmpLines As String() = File.ReadAllLines(tmpSetFilePath)
        If tmpLines.Length = 0 OrElse tmpLines(0).Trim.Length = 0 Then Exit Sub

        Dim tmpCultureInfo As CultureInfo
        Try
            tmpCultureInfo = New CultureInfo(tmpLines(0).Trim)
        Catch ex As ArgumentException
            Exit Sub
        End Try
        Thread.CurrentThread.CurrentUICulture = tmpCultureInfo
        Thread.CurrentThread.CurrentCulture = tmpCultureInfo
    End Sub
End Class

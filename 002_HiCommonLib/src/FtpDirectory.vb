Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' One entry of an FTP LIST reply.
''' </summary>
Public Class FtpFileInfo
    Public mName As String
    Public mFullName As String
    Public mSize As Long
    Public mFileDateTime As Date
    Public mIsDirectory As Boolean
End Class

''' <summary>
''' The entries of an FTP LIST reply, one per line. Unix-style lines
''' ("drwxr-xr-x 2 owner group 4096 Jan 31 12:00 name") and Windows-style lines
''' ("01-31-24  12:00PM  &lt;DIR&gt;  name") are read; lines of another form are skipped.
''' </summary>
Public Class FtpDirectory
    Inherits List(Of FtpFileInfo)

    Private Shared ReadOnly mUnixLine As New Regex("^([\-dl])\S{9}\S*\s+\d+\s+\S+\s+\S+\s+(\d+)\s+(\w{3}\s+\d{1,2}\s+(?:\d{1,2}:\d{2}|\d{4}))\s+(.+)$")
    Private Shared ReadOnly mWindowsLine As New Regex("^(\d{2}-\d{2}-\d{2,4}\s+\d{1,2}:\d{2}[AP]M)\s+(<DIR>|\d+)\s+(.+)$", RegexOptions.IgnoreCase)

    Public Sub New(ByVal tmpListing As String, ByVal tmpDirectory As String)
        Dim tmpPath As String = If(tmpDirectory, "").TrimEnd("/"c)
        For Each tmpLine As String In tmpListing.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim tmpInfo As New FtpFileInfo
            Dim tmpMatch As Match = mUnixLine.Match(tmpLine)
            If tmpMatch.Success Then
                tmpInfo.mIsDirectory = (tmpMatch.Groups(1).Value = "d")
                tmpInfo.mSize = CLng(tmpMatch.Groups(2).Value)
                tmpInfo.mFileDateTime = ParseUnixDate(tmpMatch.Groups(3).Value)
                tmpInfo.mName = tmpMatch.Groups(4).Value
            Else
                tmpMatch = mWindowsLine.Match(tmpLine)
                If Not tmpMatch.Success Then Continue For
                Date.TryParse(tmpMatch.Groups(1).Value, CultureInfo.InvariantCulture, DateTimeStyles.None, tmpInfo.mFileDateTime)
                tmpInfo.mIsDirectory = (tmpMatch.Groups(2).Value.ToUpper = "<DIR>")
                If Not tmpInfo.mIsDirectory Then tmpInfo.mSize = CLng(tmpMatch.Groups(2).Value)
                tmpInfo.mName = tmpMatch.Groups(3).Value
            End If
            tmpInfo.mFullName = If(tmpPath.Length > 0, tmpPath & "/", "") & tmpInfo.mName
            Add(tmpInfo)
        Next
    End Sub

    ''' <summary>
    ''' "Jan 31 12:00" is in the current year (the year before when that would be in the future);
    ''' "Jan 31 2020" carries its year.
    ''' </summary>
    Private Shared Function ParseUnixDate(ByVal tmpText As String) As Date
        Dim tmpParts As String() = Regex.Split(tmpText.Trim, "\s+")
        Dim tmpDate As Date
        If tmpParts(2).Contains(":") Then
            Date.TryParse(tmpParts(0) & " " & tmpParts(1) & " " & Now.Year & " " & tmpParts(2), CultureInfo.InvariantCulture, DateTimeStyles.None, tmpDate)
            If tmpDate > Now.AddDays(1) Then tmpDate = tmpDate.AddYears(-1)
        Else
            Date.TryParse(tmpParts(0) & " " & tmpParts(1) & " " & tmpParts(2), CultureInfo.InvariantCulture, DateTimeStyles.None, tmpDate)
        End If
        Return tmpDate
    End Function
End Class

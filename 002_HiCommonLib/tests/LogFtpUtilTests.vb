Imports System.Diagnostics
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class LogFtpUtilTests
    <Fact>
    Public Sub LogWritesAndReadsBackPerUnit()
        ' For 2024-03-05, Ever keeps the bare name, Year prefixes "2024_", Monthly adds a 2024
        ' folder and "2024-03_", and Daily adds 2024/03 folders and "2024-03-05_".
        Dim tmpWhen As New Date(2024, 3, 5, 6, 7, 8)
        Dim tmpExpected As New Dictionary(Of LogUnitInAFile, String) From {
            {LogUnitInAFile.Ever, "app.txt"}, {LogUnitInAFile.Year, "2024_app.txt"},
            {LogUnitInAFile.Monthly, Path.Combine("2024", "2024-03_app.txt")},
            {LogUnitInAFile.Daily, Path.Combine("2024", "03", "2024-03-05_app.txt")}}
        For Each tmpUnit As LogUnitInAFile In tmpExpected.Keys
            ' A fresh folder per unit stops one unit's file from satisfying another unit's check.
            Dim tmpFolder As String = NewTempFolder()
            Dim tmpLog As New HiLog(tmpFolder, "app.txt", tmpUnit, LogFileType.TXT, 0, 0, "")
            ' The text contains a comma, so reading it back whole shows that a comma in the text
            ' survives the written line.
            tmpLog.Write(tmpWhen, "Info", "Main", "a,b")
            Assert.True(File.Exists(Path.Combine(tmpFolder, tmpExpected(tmpUnit))), tmpUnit.ToString)
            Dim tmpMessages As New List(Of HiLogMessage)
            ' Read returns how many messages it added for that date.
            Assert.Equal(1, tmpLog.Read(tmpWhen, tmpMessages))
            Assert.Equal(tmpWhen, tmpMessages(0).mDateTime)
            Assert.Equal("Main", tmpMessages(0).mClass)
            Assert.Equal("a,b", tmpMessages(0).mText)
        Next

        ' Without a folder the file goes to the working folder.
        Dim tmpCurrent As String = Environment.CurrentDirectory
        ' A Nothing folder writes relative to the working folder, so the test points it at a temp
        ' folder and restores it in Finally for later tests.
        Environment.CurrentDirectory = NewTempFolder()
        Try
            Dim tmpLog As New HiLog(Nothing, "app.txt", LogUnitInAFile.Year, LogFileType.TXT, 0, 0, "")
            tmpLog.Write(tmpWhen, "Info", "Main", "x")
            Assert.True(File.Exists("2024_app.txt"))
        Finally
            Environment.CurrentDirectory = tmpCurrent
        End Try
    End Sub

    <Fact>
    Public Sub LogWithASizeLimitKeepsTheNewestLines()
        Dim tmpFolder As String = NewTempFolder()
        ' With the 3 passed after the file type, five writes at seconds 1 to 5 leave only line3,
        ' line4 and line5 to read back, the three newest in order.
        HiLogUtil.Init(tmpFolder, "app.txt", LogUnitInAFile.Daily, LogFileType.TXT, 3, 0, "yyyy-MM-dd HH:mm:ss")
        For i As Integer = 1 To 5
            HiLogUtil.Write(New Date(2024, 3, 5, 6, 7, i), "Info", "Main", "line" & i)
        Next
        Dim tmpMessages As New List(Of HiLogMessage)
        Assert.Equal(3, HiLogUtil.Read(New Date(2024, 3, 5), tmpMessages))
        Assert.Equal(New String() {"line3", "line4", "line5"}, tmpMessages.ConvertAll(Function(m) m.mText).ToArray)
    End Sub

    <Fact>
    Public Sub FtpClientWorksAgainstALocalServer()
        Dim tmpRoot As String = NewTempFolder()
        ' Port 0 lets the system pick a free port; the listener stops at once so the FTP server
        ' process can bind that port.
        Dim tmpListener As New TcpListener(IPAddress.Loopback, 0)
        tmpListener.Start()
        Dim tmpPort As Integer = CType(tmpListener.LocalEndpoint, IPEndPoint).Port
        tmpListener.Stop()
        ' Starts the ftpserver.py script from the test output folder with python3, passing the
        ' port, the served root folder, the user name and the password.
        Dim tmpServer As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ftpserver.py") & """ " & tmpPort & " " & tmpRoot & " tester secret") With {.UseShellExecute = False, .RedirectStandardError = True})
        Try
            WaitForPort(tmpPort)
            Dim tmpClient As New HiFtpClient("127.0.0.1:" & tmpPort, "tester", "secret", False, True)
            Dim tmpLocal As String = Path.Combine(NewTempFolder(), "up.txt")
            File.WriteAllText(tmpLocal, "hello")

            Assert.True(tmpClient.FtpCreateDirectory("docs"))
            Assert.True(tmpClient.UploadFile(tmpLocal, "docs/a.txt"))
            Assert.True(tmpClient.FtpFileExists("docs/a.txt"))
            Assert.Equal(5L, tmpClient.GetFtpFileSize("docs/a.txt"))
            ' After the upload the root holds only the docs folder, and ListDirectory returns bare
            ' names.
            Assert.Equal(New String() {"docs"}, tmpClient.ListDirectory("").ToArray)

            Dim tmpRootListing As FtpDirectory = tmpClient.ListDirectoryDetails("")
            Assert.True(tmpRootListing.Find(Function(f) f.mName = "docs").mIsDirectory)
            Dim tmpListing As FtpDirectory = tmpClient.ListDirectoryDetails("docs")
            Assert.Equal("a.txt", tmpListing(0).mName)
            Assert.Equal("docs/a.txt", tmpListing(0).mFullName)
            Assert.Equal(5L, tmpListing(0).mSize)
            Assert.False(tmpListing(0).mIsDirectory)

            ' The new name carries no folder, yet the file is then found at docs/b.txt, so the
            ' rename stays in the file's own folder.
            Assert.True(tmpClient.FtpRename("docs/a.txt", "b.txt"))
            Dim tmpDownload As String = Path.Combine(NewTempFolder(), "down.txt")
            Assert.True(tmpClient.DownloadFile("docs/b.txt", tmpDownload))
            Assert.Equal("hello", File.ReadAllText(tmpDownload))
            Assert.True(tmpClient.FtpDelete("docs/b.txt"))
            Assert.False(tmpClient.FtpFileExists("docs/b.txt"))
            Assert.True(tmpClient.FtpDeleteDirectory("docs"))
            ' The delete is checked on the server's disk, not only through the client.
            Assert.False(Directory.Exists(Path.Combine(tmpRoot, "docs")))
        Finally
            ' Killing in Finally keeps the server from outliving a failed assertion.
            tmpServer.Kill()
        End Try

        ' A host that makes no URI is reported, and the listing is Nothing.
        Using tmpCloser As New MessageBoxCloser
            ' A host with a space makes no URI; the closer answers and counts the message box that
            ' reports it, and the listing comes back Nothing.
            Assert.Null(New HiFtpClient("bad host", False).ListDirectory(""))
            Assert.True(tmpCloser.mCount > 0)
        End Using
    End Sub

    ''' <summary>
    ''' Tries up to 100 connections 100 ms apart, about ten seconds, and returns on the first
    ''' success; if none succeeds it returns quietly and the next FTP call fails instead.
    ''' </summary>
    Private Sub WaitForPort(ByVal tmpPort As Integer)
        For i As Integer = 1 To 100
            Try
                Using tmpSocket As New TcpClient("127.0.0.1", tmpPort)
                    Return
                End Using
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
    End Sub

    <Fact>
    Public Sub FtpListingReadsWindowsLines()
        ' A listing line has a date in month-day-year order, a 12-hour time, then either "<DIR>"
        ' or a size, then the name, which may contain spaces; the full name joins the name to the
        ' given base path, and 01:15PM becomes 13:15.
        Dim tmpListing As New FtpDirectory("01-31-24  01:15PM       <DIR>          sub" & vbCrLf & "01-31-24  01:15PM                 1234 my file.txt" & vbCrLf, "/data")
        Assert.True(tmpListing(0).mIsDirectory)
        Assert.Equal("my file.txt", tmpListing(1).mName)
        Assert.Equal("/data/my file.txt", tmpListing(1).mFullName)
        Assert.Equal(1234L, tmpListing(1).mSize)
        Assert.Equal(New Date(2024, 1, 31, 13, 15, 0), tmpListing(1).mFileDateTime)
    End Sub

    <Fact>
    Public Sub QuotedStringWithAndWithoutMarks()
        ' The text between the marks is returned; the same mark may open and close, and text
        ' without the marks comes back unchanged.
        Assert.Equal("12", StringUtil.GetQuotedString("Total <12> rows", "<", ">"))
        Assert.Equal("Zone1", StringUtil.GetQuotedString("""Zone1""", """", """"))
        Assert.Equal("plain", StringUtil.GetQuotedString("plain", "<", ">"))
        Assert.True(VBUtil.IsEmpty(CType(Nothing, String())))
    End Sub

    <Fact>
    Public Sub TextFileKeepsChineseLines()
        Dim tmpPath As String = Path.Combine(NewTempFolder(), "zones.almc")
        ' Lines are split on vbLf, and the Chinese text must come back from the file unchanged, so
        ' writing and reading keep those characters.
        StrTxtAryUtil.str2txt("""Zone1"",""前門開啟""" & vbLf & """Zone2"",""後門""" & vbLf, tmpPath)
        Dim tmpLines As String() = StrTxtAryUtil.str2ary(StrTxtAryUtil.txt2str(tmpPath))
        Assert.Equal("""Zone1"",""前門開啟""", tmpLines(0))
        Assert.Equal("""Zone2"",""後門""", tmpLines(1))
    End Sub

    <Fact>
    Public Sub SetFileSwitchesTheCulture()
        Dim tmpOriginal As CultureInfo = Thread.CurrentThread.CurrentUICulture
        Try
            Dim tmpSetFile As String = Path.Combine(NewTempFolder(), "App.Set")
            ' A set file that does not exist leaves the culture as it was.
            MLResourceUtil.MLSwitchCultureInfoBySetFile(tmpSetFile)
            Assert.Equal(tmpOriginal.Name, Thread.CurrentThread.CurrentUICulture.Name)
            File.WriteAllText(tmpSetFile, "zh-TW" & vbLf)
            ' A known name on the first line sets both the UI and the formatting culture.
            MLResourceUtil.MLSwitchCultureInfoBySetFile(tmpSetFile)
            Assert.Equal("zh-TW", Thread.CurrentThread.CurrentUICulture.Name)
            Assert.Equal("zh-TW", Thread.CurrentThread.CurrentCulture.Name)
            File.WriteAllText(tmpSetFile, "xx-Nowhere")
            ' An unknown culture name leaves the previous one in place.
            MLResourceUtil.MLSwitchCultureInfoBySetFile(tmpSetFile)
            Assert.Equal("zh-TW", Thread.CurrentThread.CurrentUICulture.Name)
        Finally
            Thread.CurrentThread.CurrentUICulture = tmpOriginal
            Thread.CurrentThread.CurrentCulture = tmpOriginal
        End Try
    End Sub

    <Fact>
    Public Sub ColumnInfoAndSupportCommandConvert()
        Dim tmpField As New ucHiListView.FieldDefinition With {.mName = "Zone", .mCaption = "Zone No", .mInitWidth = 40, .mTextAlign = HorizontalAlignment.Right}
        Dim tmpColumn As New HiColumnInfo(tmpField)
        Assert.Equal("Zone No", tmpColumn.mCaption)
        Assert.Equal(HorizontalAlignment.Right, tmpColumn.mTextAlign)
        ' "hide,1" is parsed without regard to case and prints back as "Hide,Enable".
        Dim tmpCommand As HiListViewSupportCommand = New HiListViewSupportCommandConverter().ConvertFrom(Nothing, Nothing, "hide,1")
        Assert.Equal("Hide,Enable", tmpCommand.ToString)
        Assert.True(New HiListViewSupportCommandConverter().CanConvertFrom(Nothing, GetType(String)))
    End Sub
End Class

''' <summary>
''' One window that uses the library's controls together. Every action writes a line to a daily
''' log under the working folder, and the total label counts those lines.
''' </summary>
Public Class frmExample
    Inherits Form

    ''' <summary>
    ''' Each item of the stacked menu gets its own LogClient, so opening or closing an item logs
    ''' "&lt;item name&gt; opened" or "&lt;item name&gt; closed". ClientClose always returns True,
    ''' so a close is never refused and a selection change always goes through.
    ''' </summary>
    Private Class LogClient
        Implements IClientOpenClose
        Private mName As String
        Private mForm As frmExample
        Public Sub New(ByVal tmpForm As frmExample, ByVal tmpName As String)
            mForm = tmpForm
            mName = tmpName
        End Sub
        Public Sub ClientOpen() Implements IClientOpenClose.ClientOpen
            mForm.WriteLog(mName & " opened")
        End Sub
        Public Function ClientClose() As Boolean Implements IClientOpenClose.ClientClose
            mForm.WriteLog(mName & " closed")
            Return True
        End Function
    End Class

    Private WithEvents btnDateTime As New Button With {.Text = "Date-time...", .Location = New Point(100, 10), .Size = New Size(100, 30)}
    Private WithEvents btnProgress As New Button With {.Text = "Progress", .Location = New Point(210, 10), .Size = New Size(100, 30)}
    Private WithEvents btnList As New Button With {.Text = "List", .Location = New Point(430, 10), .Size = New Size(60, 30)}
    Private WithEvents chkYearView As New CheckBox With {.Text = "Year view", .Location = New Point(100, 45), .Width = 100}
    ''' <summary>
    ''' WithEvents is needed here because UcCalendarButton_OnFormDeactivate below handles this
    ''' button's OnFormDeactivate event.
    ''' </summary>
    Private WithEvents UcCalendarButton As New ucHiCalendarControlButton With {.Location = New Point(10, 10), .Size = New Size(80, 60)}
    Private UcMenu As New ucStackedButtonMenu With {.Location = New Point(10, 80), .Size = New Size(180, 300)}
    Private UcLine As New ucLineV With {.Location = New Point(200, 80), .Size = New Size(10, 300)}
    Private UcLogTotal As New ucTotal With {.Location = New Point(220, 50), .Width = 200}
    Private txtHost As New TextBox With {.Text = "127.0.0.1", .Location = New Point(320, 15), .Width = 100}
    Private lstFiles As New ListBox With {.Location = New Point(220, 80), .Size = New Size(270, 300)}
    Private lblResult As New Label With {.Location = New Point(10, 390), .Size = New Size(480, 20)}

    ''' <summary>
    ''' HiLogUtil.Init runs before Application.Run, so the daily log is set up before any handler
    ''' calls WriteLog.
    ''' </summary>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        HiLogUtil.Init(IO.Directory.GetCurrentDirectory(), "example.log", LogUnitInAFile.Daily, LogFileType.TXT, 0, 0, "")
        Application.Run(New frmExample)
    End Sub

    Public Sub New()
        Text = "HiCommonLib example"
        ClientSize = New Size(500, 420)
        Controls.AddRange(New Control() {UcCalendarButton, chkYearView, btnDateTime, btnProgress, txtHost, btnList, UcMenu, UcLine, UcLogTotal, lstFiles, lblResult})

        ' The groups and date infos are added before LoadFormObj(Today). A month grid copies each
        ' cell's date infos when it loads, so infos added after loading would not show. The range
        ' runs from Today+3 through Today+5.
        Dim tmpGroup As HiCalendarDateInfoGroup = UcCalendarButton.CreateDateInfoGroup("Marks", "", Nothing)
        tmpGroup.IndicatorBrush = Brushes.Red
        tmpGroup.AddDateInfo(Today, "Today", "", Nothing)
        tmpGroup.AddDateInfo(Today.AddDays(3), Today.AddDays(5), "Trip", "three days", Nothing)
        UcCalendarButton.LoadFormObj(Today)
        UcCalendarButton.SetFormLocationAndSizeRelatedControl(UcCalendarButton, False, 0, 2)

        ' This builds two groups with two items each: "Files 1", "Files 2", "Tools 1" and "Tools
        ' 2". Each item's LogClient carries the same name, so log lines identify the item.
        ' LoadFormObj runs once, after all groups exist.
        For Each tmpGroupName As String In New String() {"Files", "Tools"}
            Dim tmpMenuGroup As StackedButtonGroup = UcMenu.CreateStackedButtonGroup(tmpGroupName, "")
            For i As Integer = 1 To 2
                tmpMenuGroup.AddStackedButtonItem(tmpGroupName & " " & i, "", New LogClient(Me, tmpGroupName & " " & i), Nothing)
            Next
        Next
        UcMenu.LoadFormObj()
    End Sub

    ''' <summary>
    ''' The message list that Read fills is not used further. Only Read's return value reaches
    ''' UcLogTotal, and lblResult shows the latest text.
    ''' </summary>
    Public Sub WriteLog(ByVal tmpText As String)
        HiLogUtil.Write(Now, "Info", "frmExample", tmpText)
        Dim tmpMessages As New List(Of HiLogMessage)
        UcLogTotal.Value = HiLogUtil.Read(Now, tmpMessages)
        lblResult.Text = tmpText
    End Sub

    ''' <summary>
    ''' With no day selected the joined list is empty and the line ends after "selected: ".
    ''' </summary>
    Private Sub UcCalendarButton_OnFormDeactivate() Handles UcCalendarButton.OnFormDeactivate
        WriteLog("Calendar closed, selected: " & String.Join(", ", UcCalendarButton.SelectedDates.ConvertAll(Function(d) d.ToShortDateString)))
    End Sub

    Private Sub chkYearView_CheckedChanged(sender As Object, e As EventArgs) Handles chkYearView.CheckedChanged
        ' IIf returns Object, and the chosen enum value is converted back when ViewType is
        ' assigned.
        UcCalendarButton.ViewType = IIf(chkYearView.Checked, HiCalendarBoxViewType.YearView, HiCalendarBoxViewType.MonthView)
        WriteLog("Calendar view: " & UcCalendarButton.ViewType.ToString)
    End Sub

    Private Sub btnDateTime_Click(sender As Object, e As EventArgs) Handles btnDateTime.Click
        Dim tmpForm As New frmHiDateTimeBox
        tmpForm.LoadFormObj(Now, "yyyy-MM-dd HH:mm:ss")
        tmpForm.ShowDialog(Me)
        ' The dialog ends by hiding itself, after which Mono leaves its owner disabled.
        Enabled = True
        ' ExitByOK and mNewDateTime are read before Dispose below. Because the dialog ends by
        ' hiding itself, it must be disposed here.
        WriteLog(IIf(tmpForm.ExitByOK, "Date-time: " & Format(tmpForm.mNewDateTime, "yyyy-MM-dd HH:mm:ss"), "Date-time cancelled"))
        tmpForm.Dispose()
    End Sub

    Private Sub btnProgress_Click(sender As Object, e As EventArgs) Handles btnProgress.Click
        Dim tmpProgress As New frmHiProgress
        tmpProgress.LoadFormObj(Me, Nothing, "Progress", "Counting to 100")
        tmpProgress.Start()
        ' i takes the values 0, 5, …, 100, giving 21 steps of 50 ms, about 1.05 s. The loop runs
        ' on the UI thread, so DoEvents lets the progress window repaint between steps.
        For i As Integer = 0 To 100 Step 5
            tmpProgress.SetProgress(i)
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
        tmpProgress.Close()
        WriteLog("Progress done")
    End Sub

    Private Sub btnList_Click(sender As Object, e As EventArgs) Handles btnList.Click
        ' The list is cleared first, so a failed listing leaves it empty.
        lstFiles.Items.Clear()
        Dim tmpListing As FtpDirectory
        Try
            tmpListing = New HiFtpClient(txtHost.Text, "", "", False, True).ListDirectoryDetails("")
        Catch ex As Net.WebException
            WriteLog("List failed: " & ex.Message)
            Exit Sub
        End Try
        If tmpListing IsNot Nothing Then
            For Each tmpFile As FtpFileInfo In tmpListing
                ' A directory shows as "[name]". A file shows as its name, two spaces and its
                ' size, for example "a.txt  1024".
                lstFiles.Items.Add(IIf(tmpFile.mIsDirectory, "[" & tmpFile.mName & "]", tmpFile.mName & "  " & tmpFile.mSize))
            Next
        End If
        ' The count is taken from the list box, so a Nothing listing is logged as 0 entries.
        WriteLog("Listed " & txtHost.Text & ": " & lstFiles.Items.Count & " entries")
    End Sub
End Class

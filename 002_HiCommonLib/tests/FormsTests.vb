''' <summary>
''' Builds the library's WinForms pieces in code and calls their private click and closing handlers
''' through reflection, then checks the state a user would see. The date-time dialog always starts
''' from one fixed original value, and each test either accepts a typed text or keeps that original.
''' The stacked menu is filled with recording clients to check three things: opening a group first
''' closes the previous client, a client that refuses to close keeps its group open, and an empty
''' group cannot open. Shorter checks cover a progress form, a show/hide switch button, a pool form
''' that hides instead of closing, a vertical line and a total label.
''' </summary>
Public Class FormsTests
    ''' <summary>
    ''' Counts ClientOpen and ClientClose calls so the test can see what the menu asked of each
    ''' client; setting mbRefuseClose makes ClientClose return False, which the menu must treat as a
    ''' refusal.
    ''' </summary>
    Private Class RecordingClient
        Implements IClientOpenClose
        Public mOpens As Integer
        Public mCloses As Integer
        Public mbRefuseClose As Boolean
        Public Sub ClientOpen() Implements IClientOpenClose.ClientOpen
            mOpens += 1
        End Sub
        Public Function ClientClose() As Boolean Implements IClientOpenClose.ClientClose
            mCloses += 1
            Return Not mbRefuseClose
        End Function
    End Class

    ''' <summary>
    ''' Every dialog starts from this value, so a rejected or cancelled edit can be proved by
    ''' mNewDateTime still equalling it.
    ''' </summary>
    Private ReadOnly mOriginal As New Date(2020, 1, 2, 3, 4, 5)

    ''' <summary>
    ''' Each call gives a fresh dialog showing the formatted original, 2020-01-02 03:04:05, then
    ''' overwrites the text as a user would, before OK or Cancel is clicked.
    ''' </summary>
    Private Function LoadedDateTimeBox(ByVal tmpText As String) As frmHiDateTimeBox
        Dim tmpForm As New frmHiDateTimeBox
        tmpForm.LoadFormObj(mOriginal, "yyyy-MM-dd HH:mm:ss")
        Assert.Equal("2020-01-02 03:04:05", tmpForm.UcHiDateTime.txtDateTime.Text)
        tmpForm.UcHiDateTime.txtDateTime.Text = tmpText
        Return tmpForm
    End Function

    <Fact>
    Public Sub DateTimeBoxOkTakesAValidText()
        Dim tmpForm As frmHiDateTimeBox = LoadedDateTimeBox("2021-06-07 08:09:10")
        CallHandler(tmpForm, "btnOk_Click")
        Assert.True(tmpForm.ExitByOK)
        Assert.Equal(New Date(2021, 6, 7, 8, 9, 10), tmpForm.mNewDateTime)
    End Sub

    <Fact>
    Public Sub DateTimeBoxRejectsAnInvalidTextAndCancelKeepsTheOriginal()
        ' Month 13 and day 40 cannot parse, so OK must not exit, must keep the original value and
        ' must set an error message on the text box.
        Dim tmpForm As frmHiDateTimeBox = LoadedDateTimeBox("2021-13-40 08:09")
        CallHandler(tmpForm, "btnOk_Click")
        Assert.False(tmpForm.ExitByOK)
        Assert.Equal(mOriginal, tmpForm.mNewDateTime)
        Assert.NotEmpty(tmpForm.UcHiDateTime.ErrorProvider.GetError(tmpForm.UcHiDateTime.txtDateTime))

        ' A valid text followed by Cancel still keeps the original, so only OK copies the parsed
        ' value.
        tmpForm = LoadedDateTimeBox("2021-06-07 08:09:10")
        CallHandler(tmpForm, "btnCancel_Click")
        Assert.False(tmpForm.ExitByOK)
        Assert.Equal(mOriginal, tmpForm.mNewDateTime)
    End Sub

    <Fact>
    Public Sub StackedMenuSwitchesClientsAndKeepsARefusingOne()
        Dim tmpMenu As New ucStackedButtonMenu
        tmpMenu.Size = New Size(175, 400)
        ' i \ 2 puts items 0 and 1 in group 0 and items 2 and 3 in group 1; a group is created on
        ' each even i, before its first item is added.
        Dim tmpClients(3) As RecordingClient
        Dim tmpGroups(1) As StackedButtonGroup
        For i As Integer = 0 To 3
            tmpClients(i) = New RecordingClient
            If i Mod 2 = 0 Then tmpGroups(i \ 2) = tmpMenu.CreateStackedButtonGroup("Group" & i \ 2, "")
            tmpGroups(i \ 2).AddStackedButtonItem("Item" & i, "", tmpClients(i), Nothing)
        Next
        ' Loading opens the first item of the first group exactly once.
        tmpMenu.LoadFormObj()
        Assert.Equal(1, tmpClients(0).mOpens)

        ' The open first group lies between its caption and the second group's caption.
        Dim tmpRects As New List(Of Rectangle) From {tmpGroups(0).mRectCaption, tmpGroups(0).mRectContent, tmpGroups(1).mRectCaption}
        Assert.True(tmpGroups(0).mRectContent.Top >= tmpGroups(0).mRectCaption.Bottom)
        Assert.True(tmpGroups(0).mRectContent.Bottom <= tmpGroups(1).mRectCaption.Top)
        Assert.True(tmpGroups(0).mRectContent.Contains(tmpGroups(0).mStackedButtonItems(1).mRect))
        For i As Integer = 0 To tmpRects.Count - 1
            For j As Integer = i + 1 To tmpRects.Count - 1
                Assert.False(tmpRects(i).IntersectsWith(tmpRects(j)))
            Next
        Next
        Assert.False(tmpGroups(0).mStackedButtonItems(0).mRect.IntersectsWith(tmpGroups(0).mStackedButtonItems(1).mRect))

        ' Opening group 1 must close client 0, open client 2 (its first item), select that item
        ' and collapse group 0's content rectangle to empty.
        tmpGroups(1).OpenMe()
        Assert.True(tmpClients(0).mCloses > 0)
        Assert.Equal(1, tmpClients(2).mOpens)
        Assert.Same(tmpGroups(1).mStackedButtonItems(0), tmpMenu.SelectedStackedButtonItem)
        Assert.True(tmpGroups(0).mRectContent.IsEmpty)

        ' Client 2 now refuses, so the switch to group 0 fails: group 1 stays open and selected
        ' and client 0 is not opened again.
        tmpClients(2).mbRefuseClose = True
        tmpGroups(0).OpenMe()
        Assert.True(tmpGroups(1).IsOpen)
        Assert.Same(tmpGroups(1).mStackedButtonItems(0), tmpMenu.SelectedStackedButtonItem)
        Assert.Equal(1, tmpClients(0).mOpens)

        ' A group with no item cannot be opened and leaves the menu as it was.
        tmpClients(2).mbRefuseClose = False
        Dim tmpEmpty As StackedButtonGroup = tmpMenu.CreateStackedButtonGroup("Empty", "")
        Assert.ThrowsAny(Of Exception)(Sub() tmpEmpty.OpenMe())
        Assert.True(tmpGroups(1).IsOpen)
        ' Once the refusal is cleared and the empty group has failed, a normal switch back to
        ' group 0 still works.
        tmpGroups(0).OpenMe()
        Assert.Same(tmpGroups(0).mStackedButtonItems(0), tmpMenu.SelectedStackedButtonItem)
    End Sub

    <Fact>
    Public Sub ProgressSwitchButtonPoolAndLineWork()
        Dim tmpParent As New Form With {.Size = New Size(600, 400)}
        tmpParent.Show()
        Dim tmpProgress As New frmHiProgress
        tmpProgress.LoadFormObj(tmpParent, Nothing, "Copying", "Please wait")
        tmpProgress.Start()
        tmpProgress.SetProgress(50)
        Assert.Equal(50, tmpProgress.Progress)
        Assert.True(tmpProgress.Visible)
        Assert.NotNull(tmpProgress.PicImage.Image)

        Dim tmpSwitch As New ucFormControlSwitchButton
        Dim tmpTarget As New Form
        tmpSwitch.LoadFormObj(tmpTarget)
        tmpSwitch.ShowForm()
        Assert.True(tmpSwitch.FormVisible)
        ' Only the image sizes are compared; a shown form must give the button an image of the
        ' "FormHide" size.
        Assert.Equal(tmpSwitch.ImageListForButton8x8.Images("FormHide").Size, tmpSwitch.btnFormControlSwitch.Image.Size)
        tmpSwitch.HideForm()
        Assert.False(tmpTarget.Visible)

        ' A normal Close only hides the pool form, but a close for an application exit, sent
        ' straight to its FormClosing handler, must not be cancelled.
        Dim tmpPool As New frmPool
        tmpPool.Show()
        tmpPool.Close()
        Assert.False(tmpPool.IsDisposed)
        Assert.False(tmpPool.Visible)
        Dim tmpExit As New FormClosingEventArgs(CloseReason.ApplicationExitCall, False)
        GetType(frmPool).GetMethod("frmPool_FormClosing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tmpPool, New Object() {Nothing, tmpExit})
        Assert.False(tmpExit.Cancel)

        Dim tmpLine As New ucLineV With {.Size = New Size(10, 20)}
        Using tmpBitmap As New Bitmap(10, 20)
            tmpLine.DrawToBitmap(tmpBitmap, New Rectangle(0, 0, 10, 20))
            ' Pixel (1,5) lies beside the line, where the control paints white.
            Assert.Equal(Color.White.ToArgb, tmpBitmap.GetPixel(1, 5).ToArgb)
        End Using
        tmpParent.Close()
    End Sub

    <Fact>
    Public Sub TotalLabelShowsItsValue()
        Dim tmpTotal As New ucTotal
        tmpTotal.Value = 5
        Assert.Equal("<5>", tmpTotal.lblTotal.Text)
        ' In simple mode the label moves to the left edge.
        tmpTotal.Mode = ucTotal.DisplayMode.simple
        Assert.Equal(0, tmpTotal.lblTotal.Left)
    End Sub
End Class

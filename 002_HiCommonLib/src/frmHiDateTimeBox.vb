''' <summary>
''' Shows a modal-style date/time prompt around the UcHiDateTime control. Callers run LoadFormObj
''' with a starting value and format, set the prompt texts, and then read mNewDateTime and ExitByOK
''' after the form hides. OK validates through CheckFormObj and copies the value through SaveFormObj
''' before hiding. Cancel only hides, leaving the original value and ExitByOK as False. The form
''' hides rather than closes, so the instance and its fields stay readable afterwards.
''' </summary>
Public Class frmHiDateTimeBox

    ''' <summary>
    ''' This holds the value passed to LoadFormObj until SaveFormObj replaces it with the control's
    ''' value.
    ''' </summary>
    Public mNewDateTime As Date
    Public mbExitByOK As Boolean
    Public mDateTimeFormatCode As String

    Public Property DisableHiCalendarBox() As Boolean
        Get
            Return Me.UcHiDateTime.DisableHiCalendarBox
        End Get
        Set(ByVal value As Boolean)
            Me.UcHiDateTime.DisableHiCalendarBox = value
        End Set
    End Property
    Public ReadOnly Property ExitByOK As Boolean
        Get
            Return mbExitByOK
        End Get
    End Property

    Public Property PromptLineText As String
        Get
            Return Me.lblPromptLine.Text
        End Get
        Set(ByVal value As String)
            Me.lblPromptLine.Text = value
        End Set
    End Property
    Public Property PromptLeadingText As String
        Get
            Return Me.lblPromptLeading.Text
        End Get
        Set(ByVal value As String)
            Me.lblPromptLeading.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The fields are assigned both before and after the control loads, so they hold the passed
    ''' values once the call returns.
    ''' </summary>
    Public Sub LoadFormObj(ByVal OriginalDateTime As Date, _
                           ByVal DateTimeFormatCode As String)
        Me.mNewDateTime = OriginalDateTime
        Me.mbExitByOK = False
        Me.mDateTimeFormatCode = DateTimeFormatCode
        UcHiDateTime.LoadFormObj(OriginalDateTime, DateTimeFormatCode)
        Me.mNewDateTime = OriginalDateTime
        Me.mbExitByOK = False
        Me.mDateTimeFormatCode = DateTimeFormatCode
    End Sub
    ''' <summary>
    ''' Lays the form out in rows with a 4-pixel gap: the prompt line if it has text, then the
    ''' leading label beside the date control, then the buttons. The client size is then set to fit.
    ''' </summary>
    Public Sub LayoutFormObj()
        Dim tmpGapX As Integer = 4, tmpGapY As Integer = 4
        Dim tmpX As Integer, tmpY As Integer
        Dim tmpXMax As Integer

        tmpY = tmpGapY
        tmpX = tmpGapX
        If lblPromptLine.Text.Length > 0 Then
            lblPromptLine.Location = New Point(tmpX, tmpY)
            tmpY = tmpY + lblPromptLine.Height + tmpGapY
        End If

        tmpXMax = 0
        If lblPromptLeading.Text.Length > 0 Then
            lblPromptLeading.Location = New Point(tmpX, tmpY)
            tmpX = tmpX + lblPromptLeading.Width + tmpGapX
            tmpXMax = tmpXMax + lblPromptLeading.Width + tmpGapX
        End If

        UcHiDateTime.Location = New Point(tmpX, tmpY)
        ' The row height is the taller of the leading label and the date control, and the label's
        ' height counts even when its text is empty.
        tmpY = tmpY + CInt(IIf(lblPromptLeading.Height > UcHiDateTime.Height, lblPromptLeading.Height, UcHiDateTime.Height))
        tmpY = tmpY + tmpGapY
        tmpXMax = tmpXMax + UcHiDateTime.Width

        ' The buttons are right-aligned to the date control's right edge. For example, with Right
        ' = 300 and two 75-pixel buttons, OK sits at 146 and Cancel at 225, ending at 300.
        tmpX = UcHiDateTime.Right - btnOk.Width - tmpGapX - btnCancel.Width
        btnOk.Location = New Point(tmpX, tmpY)
        tmpX = tmpX + btnOk.Width + tmpGapX
        btnCancel.Location = New Point(tmpX, tmpY)

        Me.ClientSize = New Size(UcHiDateTime.Right + tmpGapX, btnOk.Bottom + tmpGapY)

    End Sub

    Public Function CheckFormObj() As Boolean
        Return UcHiDateTime.CheckFormObj
    End Function

    Public Sub SaveFormObj()
        UcHiDateTime.SaveFormObj()
        Me.mNewDateTime = UcHiDateTime.DateTime
        Me.mbExitByOK = True
    End Sub

    ''' <summary>
    ''' With invalid input the form stays open and nothing is saved.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        If CheckFormObj() Then
            SaveFormObj()
            Me.Hide()
        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Layout is re-run on every resize, so the controls keep their positions relative to the date
    ''' control.
    ''' </summary>
    Private Sub frmHiDateTimeBox_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        LayoutFormObj()

    End Sub
End Class

''' <summary>
''' Shows a small owned window centred over a parent form, with an optional picture, a subject line,
''' a message line and a progress bar. LoadFormObj must run first, because it stores the parent that
''' Start centres on and fills in the labels. LayoutFormObj then stacks the parts and fits the
''' window height. SetProgress or Progress moves the bar.
''' </summary>
Public Class frmHiProgress
#Region "Global Object"
    Private mImage As Image
    Private mParentForm As Form
#End Region

#Region "FormObj"
    Public Sub LoadFormObj(ByVal tmpParentForm As Form, ByVal tmpImage As image, ByVal tmpSubject As String, ByVal tmpMessage As String)
        mParentForm = tmpParentForm
        image = tmpImage
        Subject = tmpSubject
        Message = tmpMessage
        ProgressBar.Value = 0
        If Not (image Is Nothing) Then PicImage.Image = image
        LayoutFormObj()
    End Sub
    Public Sub LayoutFormObj()
        Dim tmpLeftGap As Integer = 4
        Dim tmpTopGap As Integer = 4
        Dim tmpRightGap As Integer = 4
        Dim tmpBottonGap As Integer = 4

        Dim tmpNextLeft As Integer = tmpLeftGap
        Dim tmpNextTop As Integer = tmpTopGap

        If Not (PicImage.Image Is Nothing) Then
            PicImage.Location = New Point(tmpNextLeft, tmpNextTop)
            ' The labels start to the right of the picture, shifted by the picture's height plus
            ' the 4-pixel gap.
            tmpNextLeft += PicImage.Height + tmpBottonGap
        End If
        lblSubject.Location = New Point(tmpNextLeft, tmpNextTop)
        lblSubject.Width = Me.ClientRectangle.Left + Me.ClientRectangle.Width - tmpNextLeft - tmpRightGap
        tmpNextTop += lblSubject.Height + tmpBottonGap

        lblMessage.Location = New Point(tmpNextLeft, tmpNextTop)
        lblMessage.Width = lblSubject.Width
        tmpNextLeft = tmpRightGap
        tmpNextTop += lblMessage.Height + tmpBottonGap

        ' The bar goes below whichever ends lower, the two labels or the picture.
        If tmpNextTop < PicImage.Top + PicImage.Height + tmpBottonGap Then tmpNextTop = PicImage.Top + PicImage.Height + tmpBottonGap
        ProgressBar.Width = Me.ClientRectangle.Width - tmpRightGap - tmpRightGap
        ProgressBar.Location = New Point(tmpNextLeft, tmpNextTop)

        ' Outer height minus client height is the frame, so the client area ends 4 pixels under
        ' the bar: a bar top of 60 and a bar height of 23 give a client height of 87. The resize
        ' re-enters this method through SizeChanged, and that second pass computes the same
        ' height.
        Me.Height = Me.Height - Me.ClientRectangle.Height + ProgressBar.Top + ProgressBar.Height + tmpTopGap
    End Sub
#End Region

#Region "Access Property"
    Property Image() As Image
        Set(ByVal tmpImage As Image)
            mImage = tmpImage
        End Set
        Get
            Return mImage
        End Get
    End Property
    Property Subject() As String
        Set(ByVal tmpSubject As String)
            lblSubject.Text = tmpSubject
        End Set
        Get
            Return lblSubject.Text
        End Get
    End Property
    Public Property Message() As String
        Set(ByVal tmpMessage As String)
            lblMessage.Text = tmpMessage
        End Set
        Get
            Return lblMessage.Text
        End Get
    End Property
    ''' <summary>
    ''' ProgressBar.Value throws ArgumentOutOfRangeException outside the bar's Minimum to Maximum
    ''' range, and no clamping is done here.
    ''' </summary>
    Public Property Progress() As Integer
        Set(ByVal tmpProgress As Integer)
            ProgressBar.Value = tmpProgress
        End Set
        Get
            Return ProgressBar.Value
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Centres the window in the parent's client area, converts that point to the screen, and shows
    ''' the window non-modally with the parent as owner, so Start returns at once.
    ''' </summary>
    Public Sub Start()
        Dim tmpMyRect As Rectangle = HiGraphicsUtil.GetRectInRect(mParentForm.ClientRectangle, ContentAlignment.MiddleCenter, Me.ClientSize, False)
        Dim tmpLocation As Point = mParentForm.PointToScreen(tmpMyRect.Location)
        Me.Location = tmpLocation
        Me.Show(mParentForm)
    End Sub
    Public Sub SetProgress(ByVal tmpProgress As Integer)
        Progress = tmpProgress
    End Sub
    Private Sub frmHiProgress_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        LayoutFormObj()
    End Sub


End Class

''' <summary>
''' Shows a record count in a total label, with an optional title label beside it. Setting Value
''' rewrites the count inside the total label's text. Setting Value or Mode ends by calling
''' LayoutFormObj, which also runs on load and on every resize to place the labels in one row.
''' </summary>
Public Class ucTotal
    Private Const mFirstSymbol As String = "<"
    Private Const mEndSymbol As String = ">"
    Private Const mSpace As Integer = 3

    ' count of record
    Public mValue As Integer

    Public mDisplayMode As DisplayMode = DisplayMode.complete

    Public Enum DisplayMode As Integer
        simple = 0
        complete = 1
    End Enum

    Public Property Value() As Integer
        Get
            Return mValue
        End Get
        Set(ByVal value As Integer)
            ChangeValue(value)
            mValue = value
            LayoutFormObj()
        End Set
    End Property

    Public Property Mode() As DisplayMode
        Get
            Return mDisplayMode
        End Get
        Set(ByVal value As DisplayMode)
            mDisplayMode = value
            Select Case mDisplayMode
                Case DisplayMode.simple
                    lblTitle.Visible = False
                Case DisplayMode.complete
                    lblTitle.Visible = True
            End Select
            Me.LayoutFormObj()
        End Set
    End Property

    Public Function LayoutFormObj() As Boolean
        Dim i As Integer
        Dim j As Integer
        ' The control's height is the title label's height plus 2, so both labels are placed at y
        ' = 1 inside it.
        Me.Height = lblTitle.Height + 2
        If lblTitle.RightToLeft = Windows.Forms.RightToLeft.Yes Then
            ' Right-to-left lays the labels out from the right edge: width 200, total width 50 and
            ' title width 40 put the total at x = 150 and the title at 150 - 3 - 40 = 107.
            i = Me.Width
            j = 1
            i = i - Me.lblTotal.Width
            Me.lblTotal.Location = New Point(i, j)
            If Me.lblTitle.Visible = True Then
                i = i - mSpace - Me.lblTitle.Width
                Me.lblTitle.Location = New Point(i, j)
            End If
        Else
            i = 0
            j = 1
            If Me.lblTitle.Visible = True Then
                Me.lblTitle.Location = New Point(i, j)
                i = lblTitle.Location.X + lblTitle.Width + mSpace
            End If
            Me.lblTotal.Location = New Point(i, j)
        End If
    End Function

    Private Sub ChangeValue(ByVal tmpNewValue As Integer)
        Dim tmpSubStr As String
        Dim tmpOldStr As String = ""
        ' The text that StringUtil.GetQuotedString extracts between "<" and ">" is replaced with
        ' the new number; Replace changes every match of that text in the label.
        tmpOldStr = Me.lblTotal.Text
        tmpSubStr = StringUtil.GetQuotedString(tmpOldStr, mFirstSymbol, mEndSymbol)
        tmpOldStr = tmpOldStr.Replace(tmpSubStr, tmpNewValue.ToString())
        Me.lblTotal.Text = tmpOldStr
    End Sub

    Private Sub ucTotal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LayoutFormObj()
    End Sub

    Private Sub ucTotal_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        LayoutFormObj()
    End Sub

End Class

Public Class frmPool

    ''' <summary>
    ''' 載入必要物件
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadFormObj(ByVal tmpIfrmPool As IfrmPool)


    End Sub

    Private Sub frmPool_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    End Sub

    Private Sub frmPool_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing by the user is cancelled and the window only hidden, so the same instance stays
        ' alive for the next Show; an application exit, shutdown or owner close goes through.
        If e.CloseReason <> CloseReason.UserClosing Then Return
        e.Cancel = True
        Me.Hide()
    End Sub

    Private Sub frmPool_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class

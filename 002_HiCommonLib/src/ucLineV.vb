' Draws a vertical etched separator line. On each paint it draws a dark system-colour line down
' the left edge of the client area and a white line one pixel to its right, then disposes both
' pens.
Imports System.Drawing.Drawing2D

Public Class ucLineV

    Private Sub ucLineV_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim G As Graphics
        Dim myRec As Rectangle
        Dim tmpPen As New Pen(System.Drawing.SystemColors.ControlDark, 1)
        G = e.Graphics
        myRec = Me.ClientRectangle
        Dim tmpPen1 As New Pen(System.Drawing.Color.White)
        G.DrawLine(tmpPen, myRec.Left, myRec.Top, myRec.Left, myRec.Bottom)
        G.DrawLine(tmpPen1, myRec.Left + 1, myRec.Top, myRec.Left + 1, myRec.Bottom)
        tmpPen.Dispose()
        tmpPen1.Dispose()
    End Sub
End Class

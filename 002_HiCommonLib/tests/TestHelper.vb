Imports System.Linq
Imports System.Reflection

' The forms share one display, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a control's private event handler the way its button or menu would.
''' </summary>
Module TestHelper
    Public Sub CallHandler(ByVal tmpTarget As Object, ByVal tmpHandlerName As String)
        tmpTarget.GetType().GetMethod(tmpHandlerName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tmpTarget, New Object() {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Answers OK to every modal window, such as a MsgBox, that the code under test opens, and
    ''' counts them.
    ''' </summary>
    Public Class MessageBoxCloser
        Implements IDisposable
        Public mCount As Integer
        Private ReadOnly mSeen As New HashSet(Of Form)
        Private WithEvents mTimer As New Timer With {.Interval = 50, .Enabled = True}

        Private Sub mTimer_Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
            For Each tmpForm As Form In Application.OpenForms.Cast(Of Form).ToList
                If tmpForm.Visible AndAlso tmpForm.Modal AndAlso mSeen.Add(tmpForm) Then
                    mCount += 1
                    tmpForm.DialogResult = DialogResult.OK
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mTimer.Dispose()
        End Sub
    End Class

    Public Function NewTempFolder() As String
        Dim tmpFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(tmpFolder)
        Return tmpFolder
    End Function
End Module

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

    Public Function NewTempFolder() As String
        Dim tmpFolder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(tmpFolder)
        Return tmpFolder
    End Function
End Module

''' <summary>
''' A list view whose columns are described by field definitions.
''' </summary>
Public Class ucHiListView
    Inherits ListView

    Public Class FieldDefinition
        Public mName As String
        Public mCaption As String
        Public mInitWidth As Integer
        Public mTextAlign As HorizontalAlignment = HorizontalAlignment.Left
    End Class
End Class

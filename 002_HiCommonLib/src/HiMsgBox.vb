''' <summary>
''' A message box with a caption and a message; the detail and the tip, when given, follow the
''' message on lines of their own.
''' </summary>
Public Class HiMsgBox
    Public mCaption As String
    Public mMessage As String
    Public mDetail As String
    Public mTip As String

    Public Sub New(ByVal tmpCaption As String, ByVal tmpMessage As String, ByVal tmpDetail As String, ByVal tmpTip As String)
        mCaption = tmpCaption
        mMessage = tmpMessage
        mDetail = tmpDetail
        mTip = tmpTip
    End Sub

    Public Function ShowInformation() As DialogResult
        Dim tmpText As String = mMessage
        If Not VBUtil.IsEmpty(mDetail) Then tmpText &= vbCrLf & vbCrLf & mDetail
        If Not VBUtil.IsEmpty(mTip) Then tmpText &= vbCrLf & vbCrLf & mTip
        Return MessageBox.Show(tmpText, mCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Function
End Class

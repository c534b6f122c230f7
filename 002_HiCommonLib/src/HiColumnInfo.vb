' Holds the settings for one list column: field name, caption, starting width and text alignment.
' Each constructor fills them from a different source: a property descriptor, a plain name,
' explicit values or a ucHiListView.FieldDefinition.
Imports System.ComponentModel

Public Class HiColumnInfo
    Public mName As String
    Public mCaption As String
    Public mInitWidth As Integer
    Public mTextAlign As HorizontalAlignment = HorizontalAlignment.Left
    Public mPropertyDescriptor As PropertyDescriptor
    ''' <summary>
    ''' Name and caption come from the descriptor's Name and DisplayName, and the descriptor is
    ''' kept; width 0 and left alignment are the defaults.
    ''' </summary>
    Public Sub New(tmpPropertyDescriptor As PropertyDescriptor)
        mName = tmpPropertyDescriptor.Name
        mCaption = tmpPropertyDescriptor.DisplayName
        mInitWidth = 0
        mTextAlign = HorizontalAlignment.Left
        mPropertyDescriptor = tmpPropertyDescriptor
    End Sub
    ''' <summary>
    ''' Caption, width and alignment are given explicitly; mName is not assigned here.
    ''' </summary>
    Public Sub New(tmpPropertyDescriptor As PropertyDescriptor, tmpCaption As String, tmpInitWidth As Integer, tmpTextAlignMent As HorizontalAlignment)
        mPropertyDescriptor = tmpPropertyDescriptor
        mCaption = tmpCaption
        mInitWidth = tmpInitWidth
        mTextAlign = tmpTextAlignMent
    End Sub
    Public Sub New(tmpFieldName As String, tmpCaption As String, tmpInitWidth As Integer, tmpTextAlignMent As HorizontalAlignment)
        mName = tmpFieldName
        mCaption = tmpCaption
        mInitWidth = tmpInitWidth
        mTextAlign = tmpTextAlignMent
    End Sub
    ''' <summary>
    ''' The caption repeats the name; no descriptor is kept.
    ''' </summary>
    Public Sub New(tmpName As String)
        mName = tmpName
        mCaption = tmpName
        mInitWidth = 0
        mTextAlign = HorizontalAlignment.Left
    End Sub
    ''' <summary>
    ''' Copies the four values from the field definition; no descriptor is kept.
    ''' </summary>
    Public Sub New(tmpFieldDefinition As ucHiListView.FieldDefinition)
        mName = tmpFieldDefinition.mName
        mCaption = tmpFieldDefinition.mCaption
        mInitWidth = tmpFieldDefinition.mInitWidth
        mTextAlign = tmpFieldDefinition.mTextAlign
    End Sub
End Class

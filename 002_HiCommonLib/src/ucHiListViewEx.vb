' Defines a two-flag setting (visible and enabled) for list-view commands, and the TypeConverter
' that lets a property grid show it as an expandable item and edit it as text. Setting either flag
' raises OnMemberDataChanged so an owner can react. ToString renders the pair as text such as
' "Visible,Disable", and ConvertFrom reads such text back into a new instance.
Imports System.ComponentModel, System.Drawing.Drawing2D

''' <summary>
''' Ties the class to the converter below, which the property grid uses for display and text entry.
''' </summary>
<TypeConverter(GetType(HiListViewSupportCommandConverter))>
Public Class HiListViewSupportCommand
    Inherits Object

    ''' <summary>
    ''' Raised on every set, even when the value does not change.
    ''' </summary>
    Public Event OnMemberDataChanged()

    Public mVisible As Boolean = True
    Public Property Visible As Boolean
        Get
            Return mVisible
        End Get
        Set(value As Boolean)
            mVisible = value
            RaiseEvent OnMemberDataChanged()
        End Set
    End Property

    Public mEnable As Boolean = True
    Public Property Enable As Boolean
        Get
            Return mEnable
        End Get
        Set(value As Boolean)
            mEnable = value
            RaiseEvent OnMemberDataChanged()
        End Set
    End Property

    Sub New()
    End Sub
    ''' <summary>
    ''' The constructor sets the flags through the properties, so the events fire before any handler
    ''' can be attached.
    ''' </summary>
    Sub New(tmpVisible As Boolean, tmpEnable As Boolean)
        Visible = tmpVisible
        Enable = tmpEnable
    End Sub

    Public Overrides Function ToString() As String
        Dim tmpString As String = Space(0)
        tmpString &= IIf(Visible, "Visible", "Hide")
        tmpString &= ","
        tmpString &= IIf(Enable, "Enable", "Disable")
        Return tmpString
    End Function
End Class

Public Class HiListViewSupportCommandConverter
    Inherits ExpandableObjectConverter

    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As System.Type) As Boolean
        ' Accepting strings lets typed text be parsed by ConvertFrom.
        If sourceType Is GetType(String) Then Return True
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As System.Type) As Boolean
        If destinationType Is GetType(HiListViewSupportCommand) Then
            Return True
        Else
            Return MyBase.CanConvertTo(context, destinationType)
        End If
    End Function

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
        ' Converting to the same type returns the instance unchanged.
        If destinationType Is GetType(HiListViewSupportCommand) AndAlso TypeOf (value) Is HiListViewSupportCommand Then Return value
        If destinationType Is GetType(String) AndAlso TypeOf (value) Is HiListViewSupportCommand Then
            Dim tmpHiListViewSupportCommand As HiListViewSupportCommand
            tmpHiListViewSupportCommand = DirectCast(value, HiListViewSupportCommand)
            tmpHiListViewSupportCommand.ToString()
        End If
        ' For a string target the base converter falls back to the value's ToString, giving text
        ' such as "Visible,Enable".
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
        If TypeOf value Is String Then
            Dim tmpString As String
            Dim tmpStringArray As String()
            Dim tmpVisibleString As String
            Dim tmpEnableString As String
            Dim tmpIsVisible As Boolean
            Dim tmpIsEnable As Boolean
            tmpString = TryCast(value, String)
            ' Empty entries are dropped, so "Visible,,Enable" still splits into two parts.
            tmpStringArray = tmpString.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            ' Any other number of parts yields a command with both flags False.
            If tmpStringArray.Length = 2 Then
                ' Matching ignores case but not spaces, so "Visible, Enable" reads the second part
                ' as " ENABLE", which matches nothing and leaves Enable False.
                tmpVisibleString = UCase(tmpStringArray(0))
                If tmpVisibleString = "VISIBLE" OrElse tmpVisibleString = "1" OrElse tmpVisibleString = "TRUE" OrElse tmpVisibleString = "T" Then
                    tmpIsVisible = True
                ElseIf tmpVisibleString = "HIDE" OrElse tmpVisibleString = "0" OrElse tmpVisibleString = "FALSE" OrElse tmpVisibleString = "F" Then
                    tmpIsVisible = False
                End If

                tmpEnableString = UCase(tmpStringArray(1))
                ' The accepted tokens are ENABLE/DISABLE, 1/0, TRUE/FALSE and T/F; an unrecognised
                ' token leaves the flag False.
                If tmpEnableString = "ENABLE" OrElse tmpEnableString = "1" OrElse tmpEnableString = "TRUE" OrElse tmpEnableString = "T" Then
                    tmpIsEnable = True
                ElseIf tmpEnableString = "DISABLE" OrElse tmpEnableString = "0" OrElse tmpEnableString = "FALSE" OrElse tmpEnableString = "F" Then
                    tmpIsEnable = False
                End If
            End If
            Return New HiListViewSupportCommand(tmpIsVisible, tmpIsEnable)
        End If
        ' Values that are not strings are handed to the base converter.
        Return MyBase.ConvertFrom(context, culture, value)
    End Function
End Class

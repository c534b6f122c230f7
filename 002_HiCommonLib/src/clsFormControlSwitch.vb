''' <summary>
''' Abstract base that exposes one public ucFormControlSwitchButton field.
''' </summary>
Public MustInherit Class clsFormControlSwitch

   Public LaunchFormControlButton As ucFormControlSwitchButton

End Class

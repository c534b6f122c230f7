''' <summary>
''' The client behind a StackedButtonItem. ClientClose may refuse by returning False, and the old
''' selection then stays.
''' </summary>
Public Interface IClientOpenClose
    Sub ClientOpen()
    Function ClientClose() As Boolean
End Interface

''' <summary>
''' What the stacked button menu is animating: nothing, a group opening or a group closing.
''' </summary>
Public Enum AnimationState
    None
    Open
    Close
End Enum

''' <summary>
''' Pen gesture codes. Each code is also the registry value name that holds the action chosen for
''' that gesture (frmOption Gesture_Regedit/Gesture_RegLoad, PenGesture.GetRegValue).
''' </summary>
Public Enum HotKeyCode
    CircleClockwise = 104
    CircleCounterClockwise = 106
    DoubleClick = 113
End Enum

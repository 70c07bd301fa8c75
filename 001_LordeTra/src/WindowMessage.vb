''' <summary>
''' Window message numbers that MessageRedirectFilter forwards.
''' </summary>
Public Enum WindowMessage As Integer
    WM_MOUSEWHEEL = &H20A
End Enum

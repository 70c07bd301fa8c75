''' <summary>
''' Window message numbers that MessageRedirectFilter passes on to another window.
''' </summary>
Friend Enum WindowMessage As Integer
    WM_MOUSEWHEEL = &H20A
End Enum

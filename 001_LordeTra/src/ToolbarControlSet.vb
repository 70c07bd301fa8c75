''' <summary>
''' Holds one ObjectList per toolbar control plus frame and main. _isReady starts False.
''' </summary>
Friend NotInheritable Class ToolbarControlSet
    Friend BookPanelControl As ObjectList
    Friend ToolStripControl As ObjectList
    Friend TopicsButtonControl As ObjectList
    Friend BookmarkButtonControl As ObjectList
    Friend SeparatorControl As ObjectList
    Friend UpdateButtonControl As ObjectList
    Friend AlertButtonControl As ObjectList
    Friend SideBySideButtonControl As ObjectList
    Friend ToolTipControl As ObjectList
    Friend FrameControl As ObjectList
    Friend MainControl As ObjectList
    Friend _isReady As Boolean = False
End Class

''' <summary>
''' Holds the main window's view state for code that keeps one beside its own (frmMain's
''' ProgressDialogInstance, WebCacheManager's ViewMode field): the page and the result kind.
''' </summary>
Public Class ViewModeState
    Friend Page As ViewMode = ViewMode.None
    Friend Result As ViewMode = ViewMode.Can_all
End Class

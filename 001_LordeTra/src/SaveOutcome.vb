''' <summary>
''' What became of one page in frmMain's save loop (SavePageSet/SavePage); the result of each
''' page is the choice handed to the next.
''' </summary>
Public Enum SaveOutcome
    None = 0
    Overwrite
    Rename
    Skip
    Cancel
End Enum

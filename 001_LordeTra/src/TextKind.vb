''' <summary>Whether the text given to CompressedText is plain text or its packed form.</summary>
Public Enum TextKind As Integer
    Plain = 0
    Packed = 1
End Enum

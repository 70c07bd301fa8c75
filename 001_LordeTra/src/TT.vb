''' <summary>
''' Declares connection and initialization state enums, plus delegate signatures for a string
''' message and for a key-value pair.
''' </summary>
Public Enum ConnectionState2
    None
    Disconnected
    Authorization
    Connected
    Closed
End Enum
Public Delegate Sub MessageHandler(ByVal message As String)

Public Delegate Sub KeyValueHandler(ByVal key As String, ByVal value As String)

Public Enum InitState
    none
    Initial
    Selected
End Enum

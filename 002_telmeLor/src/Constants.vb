' Module-wide values: an integer of -1, a date, and the tail of an out-of-bounds message appended
' after a name.
Imports System
Module Constants
    Friend cyviTia_Index_Updated As Integer = -1
    Friend DATE_NOT_FOUND As Date = "1/1/1900"
    Friend cyviTiaFieldOutOfBounds As String = " could not be located. It has a value higher than the maximum elements in the cyviTia field definitons."
End Module

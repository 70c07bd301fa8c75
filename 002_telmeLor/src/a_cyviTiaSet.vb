Option Strict On
Option Explicit On

Imports System
''' <summary> - Collection of ArrayList objects. This is the workhorse for holding data in ArrayLists under cyviTia
''' </summary>
''' <remarks> It is used for field data along with meta data - fixed width of fields, fieldtypes, etc.</remarks>
Public Class a_cyviTiaSet
    Inherits ArrayList

    ''' <summary>
    ''' The debugger treats this empty constructor as non-user code and steps over it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
    End Sub

End Class

Option Strict Off
Option Explicit On

Imports System.Windows.Forms

''' <summary>
''' Runs single-key and multi-key lookups on the main cursor and on the second async cursor. Each
''' call sets the IO mode flag before handing off to cyviTia.IO.
''' </summary>
Public Class a_cyviTiaLookup
    Private cyviTia As CyviTia
    Public LookupSet As a_cyviTiaSet
    Friend LookupSetType As a_cyviTiaSet
    Public IsDirty As Boolean = False


    Friend Sub New(ByVal cyviTiaParm As CyviTia)
        Try
            cyviTia = cyviTiaParm
        Catch excep As Exception
            cyviTiaException(excep, "")
        End Try
    End Sub

    Public Sub SetClean()
        Try
            IsDirty = False
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clears MultiKey and restarts _LookupIndex at 0, so every call searches from the first entry.
    ''' </summary>
    Public Function Lookup(ByVal MainTable As CyviTia) As Boolean
        Try

            If cyviTia.Setup.CheckClosed("cyviTia.Lookup.Lookup", False) = False Then
                Lookup = False
                Exit Function
            End If

            'note we are not using the nullcheck prop here hence
            'no overload will result
            cyviTia.IO.MultiKey = False
            cyviTia.IO._LookupIndex = 0

            Lookup = cyviTia.IO.Lookup(MainTable)
        Catch excep As Exception
            ' With debug mode off, the exception is kept in Debug.Exception and rethrown with only
            ' its message. With it on, it is reported through cyviTiaException and False is
            ' returned. The same pattern is used below.
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = excep

                Throw New System.InvalidOperationException(excep.Message)
            Else
                cyviTiaException(excep, "")
                Lookup = False
            End If

        End Try
    End Function

    Public Function Lookup(ByVal LookupString As String) As Boolean
        Try

            If cyviTia.Setup.CheckClosed("cyviTia.Lookup.Lookup", False) = False Then
                Lookup = False
                Exit Function
            End If
            'note we are not using the nullcheck prop here hence
            'no overload will result
            cyviTia.IO.MultiKey = False
            cyviTia.IO._LookupIndex = 0

            ' With no rows, IO.Lookup is not called and the result stays at its default of False.
            If cyviTia.DataHolder.Count > 0 Then
                Lookup = cyviTia.IO.Lookup(LookupString)
            End If

            ' An _Index of -1 means there is no current row, so False is returned even if
            ' IO.Lookup returned True.
            If cyviTia._Index = -1 Then
                Lookup = False
            End If
        Catch excep As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = excep

                Throw New System.InvalidOperationException(excep.Message)
            Else
                cyviTiaException(excep, "")
                Lookup = False
            End If


        End Try
    End Function

    ''' <summary>
    ''' Unlike Lookup, this does not reset _AsyncLookupIndex. Call AsyncInitialize to restart the
    ''' async search from the first entry.
    ''' </summary>
    Public Function AsyncLookup(ByVal LookupString As String) As Boolean
        Try

            If cyviTia.Setup.CheckClosed("cyviTia.Lookup.AsyncLookup", False) = False Then
                AsyncLookup = False
                Exit Function
            End If

            'note we are not using the nullcheck prop here hence
            'no overload will result
            cyviTia.IO.AsyncMultiKey = False


            AsyncLookup = cyviTia.IO.AsyncLookup(LookupString)

            ' An AsyncIndex of -1 means the async cursor has no current row.
            If cyviTia.AsyncIndex = -1 Then
                AsyncLookup = False
            End If
        Catch excep As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = excep

                Throw New System.InvalidOperationException(excep.Message)
            Else
                cyviTiaException(excep, "")
                AsyncLookup = False
            End If


        End Try
    End Function

    Public Function LookupMultiKey(ByVal MainTable As CyviTia) As Boolean
        'NOTE: must pass in a connected maintable with a valid
        '      dtindex index created earlier

        Try

            If cyviTia.Setup.CheckClosed("cyviTia.Lookup.LookupMultiKey", False) = False Then
                LookupMultiKey = False
                Exit Function
            End If

            ' _LookupIndex is left where it is, so repeated multi-key calls continue from the last
            ' position. Call Initialize to start over.
            cyviTia.IO.MultiKey = True

            LookupMultiKey = cyviTia.IO.Lookup(MainTable)
        Catch excep As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = excep

                Throw New System.InvalidOperationException(excep.Message)
            Else
                cyviTiaException(excep, "")
                LookupMultiKey = False
            End If


        End Try
    End Function
    ''' <summary>
    ''' Restarts the main cursor's lookup position at the first entry.
    ''' </summary>
    Public Sub Initialize()
        Try
            cyviTia.IO._LookupIndex = 0
        Catch excep As Exception
            cyviTiaException(excep, "")
        End Try
    End Sub
    Public Sub AsyncInitialize()
        Try
            cyviTia.IO._AsyncLookupIndex = 0
        Catch excep As Exception
            cyviTiaException(excep, "")
        End Try
    End Sub

    Public Function LookupMultiKey(ByVal LookupString As String) As Boolean
        Try
            If cyviTia.Setup.CheckClosed("cyviTia.Lookup.LookupMultiKey", False) = False Then
                LookupMultiKey = False
                Exit Function
            End If

            cyviTia.IO.MultiKey = True

                LookupMultiKey = cyviTia.IO.Lookup(LookupString)

        Catch excep As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = excep

                Throw New System.InvalidOperationException(excep.Message)
            Else
                cyviTiaException(excep, "")
                LookupMultiKey = False
            End If
        End Try
    End Function
    Public Function AsyncLookupMultiKey(ByVal LookupString As String) As Boolean
        Try
            If cyviTia.Setup.CheckClosed("cyviTia.Lookup.LookupMultiKey", False) = False Then
                AsyncLookupMultiKey = False
                Exit Function
            End If

            cyviTia.IO.AsyncMultiKey = True

            AsyncLookupMultiKey = cyviTia.IO.AsyncLookup(LookupString)

        Catch excep As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = excep

                Throw New System.InvalidOperationException(excep.Message)
            Else
                cyviTiaException(excep, "")
                AsyncLookupMultiKey = False
            End If
        End Try

    End Function

End Class

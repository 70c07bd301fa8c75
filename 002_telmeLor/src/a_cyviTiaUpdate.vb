' Collects update key field numbers and writes the current field values back through cyviTia.IO.
' Update and UpdateAtIndex run one sequence. They set up the connection once per instance, save
' the field values, validate them with CheckEachField, call UpdateDb, and then restore the fields.
' Both return -1 when a step fails. When debug mode is off, an exception is stored in
' cyviTia.Debug.Exception and rethrown as InvalidOperationException carrying only its message.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Public Class a_cyviTiaUpdate

    ''' <summary>
    ''' Holds field numbers as their string form. ResetUpdateKeys replaces it with a new set instead
    ''' of emptying it.
    ''' </summary>
    Friend UpdateKeys As a_cyviTiaSet
    Private cyviTia As CyviTia

    Friend Sub New(ByRef cyviTiaParent As CyviTia)
        Try
            cyviTia = cyviTiaParent
            UpdateKeys = New a_cyviTiaSet()
        Catch excep As Exception
            cyviTiaException(excep, "")

        End Try
    End Sub
    ''' <summary>
    ''' Returns True after the key is added. It returns False if the table is closed, or if an error
    ''' is reported while debug mode is on.
    ''' </summary>
    Public Function AddUpdateKey(ByVal FieldEnum As Integer) As Boolean
        Try
            AddUpdateKey = True
            If cyviTia.Setup.CheckClosed("cyviTia.Update.AddUpdateKey", False) = False Then
                AddUpdateKey = False
                Exit Function
            End If
            ' The largest accepted FieldEnum is DbFields.Count - 1. For example, with 5 fields, 4
            ' is added and 5 throws.
            If FieldEnum > cyviTia.Setup.FieldMap.DbFields.Count - 1 Then
                Throw New System.InvalidOperationException("Error in cyviTia.Update.AddUpdate.AddUpdateKey Field: " &
                FieldEnum.ToString() & Constants.cyviTiaFieldOutOfBounds)
            End If
            UpdateKeys.Add(FieldEnum.ToString())
        Catch excep As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = excep

                Throw New System.InvalidOperationException(excep.Message)
            Else
                cyviTiaException(excep, "")
                AddUpdateKey = False
            End If

        End Try
    End Function

    ''' <summary>
    ''' Unlike the other methods, this one always reports an exception through cyviTiaException and
    ''' returns False, whatever the debug mode.
    ''' </summary>
    Public Function ResetUpdateKeys() As Boolean
        Try
            ResetUpdateKeys = True
            If cyviTia.Setup.CheckClosed("cyviTia.Update.ResetUpdateKeys", False) = False Then
                ResetUpdateKeys = False
                Exit Function
            End If
            UpdateKeys = New a_cyviTiaSet()
        Catch excep As Exception
            cyviTiaException(excep, "")
            ResetUpdateKeys = False
        End Try
    End Function

    ''' <summary>
    ''' Returns -1 when the table is closed, when CheckEachField fails, or when an exception is
    ''' reported. Otherwise it returns whatever UpdateDb(False) returns.
    ''' </summary>
    Public Function Update() As Integer
        Try
            If cyviTia.Setup.CheckClosed("cyviTia.Update.Update", False) = False Then
                Update = -1
                Exit Function
            End If

            ' The first call clears LookupPerformed and sets up the connection. The
            ' ConnectionInitialized flag then keeps later calls from repeating this.
            If cyviTia.ConnectionInitialized = False Then
                cyviTia.IO.LookupPerformed = False
                cyviTia.IO.SetConnection(False)
                cyviTia.ConnectionInitialized = True
            End If

            ' DatabaseFieldsSave runs before the write and DatabaseFieldsRestore after it. When
            ' CheckEachField fails or an exception occurs, Restore still runs.
            cyviTia.Util.DatabaseFieldsSave()

            Try
                If cyviTia.IO.CheckEachField() = False Then
                    Update = -1
                    Exit Function
                End If

                Update = cyviTia.IO.UpdateDb(False)
            Finally
                cyviTia.Util.DatabaseFieldsRestore()
            End Try

        Catch excep As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = excep

                Throw New System.InvalidOperationException(excep.Message)
            Else
                cyviTiaException(excep, "")
                Update = -1
            End If

        End Try
    End Function
    ''' <summary>
    ''' Works like Update, with two differences: it passes True to UpdateDb and it does not call
    ''' CheckClosed first.
    ''' </summary>
    Public Function UpdateAtIndex() As Integer
        Try
            If cyviTia.ConnectionInitialized = False Then
                cyviTia.IO.LookupPerformed = False
                cyviTia.IO.SetConnection(False)
                cyviTia.ConnectionInitialized = True
            End If

            cyviTia.Util.DatabaseFieldsSave()

            Try
                If cyviTia.IO.CheckEachField() = False Then
                    UpdateAtIndex = -1

                    Exit Function
                End If

                UpdateAtIndex = cyviTia.IO.UpdateDb(True)
            Finally
                cyviTia.Util.DatabaseFieldsRestore()
            End Try

        Catch excep As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = excep

                Throw New System.InvalidOperationException(excep.Message)
            Else
                cyviTiaException(excep, "")
                UpdateAtIndex = -1
            End If

        End Try
    End Function

End Class

Option Explicit On
Option Strict On

''' <summary>
''' Record-level operations on the parent CyviTia table. Every public function returns False on
''' failure instead of throwing. Outside debug mode the exception is kept in Debug.Exception; in
''' debug mode it is passed to cyviTiaException. DataHolder and DataUpdated are kept as parallel
''' lists with the same length and order.
''' </summary>
Public Class a_cyviTiaData

    'Pointers
    Private cyviTia As CyviTia 'Private pointer to cyviTia object

    'stored values
    Friend StoredIndexedData As a_cyviTiaSet 'Variable is an array to hold the IndexedData of a single record
    ''' <summary>
    ''' Row position captured by SaveIndexedData and read back by RestoreIndexedData.
    ''' </summary>
    Friend StoredIndex As Integer = 0

    'New Constructor function to store pointer to cyviTia object
    Friend Sub New(ByVal Parent As CyviTia)
        cyviTia = Parent
    End Sub

    Public Function Add() As Boolean
        'Find out if the data is closed

        Try
            ' Set to True before the checks so every early exit below has to clear it
            ' explicitly.
            Add = True

            ' Can we do this?
            If cyviTia.Setup.CheckClosed("cyviTia.Data.Add", False) = False Then
                Add = False : Exit Function
            End If

            ' Add a New Row for User
            cyviTia.DFields = New a_cyviTiaSet ' SWAPPED 080120
            ' A new set is built for each call, so the added row is a separate object from the
            ' previous one. A default that renders as an empty string is stored as "" rather
            ' than as the default object itself.
            For intC As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                If cyviTia.Setup.FieldMaps.DataDefaultValue.Item(intC).ToString = "" Then
                    cyviTia.DFields.Add("")
                Else
                    cyviTia.DFields.Add(cyviTia.Setup.FieldMaps.DataDefaultValue.Item(intC))
                End If
            Next

            cyviTia.DataHolder.Add(cyviTia.DFields)
            ' A matching slot in DataUpdated keeps both lists the same length.
            cyviTia.DataUpdated.Add(Nothing)
            cyviTia._Count = cyviTia.DataHolder.Count
            ' The new row is always last, so after this Index points at it.
            cyviTia.Index = cyviTia.DataHolder.Count - 1


            cyviTia.IO.LookupPerformed = False
            cyviTia.Lookup.IsDirty = True
        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Return False
            Else
                cyviTiaException(exp, "")
                Return False
            End If
        End Try

    End Function

    Public Function AsyncAdd() As Boolean
        'Find out if the data is closed

        Try
            AsyncAdd = True

            ' Can we do this?
            If cyviTia.Setup.CheckClosed("cyviTia.Data.Add", False) = False Then
                AsyncAdd = False : Exit Function
            End If

            ' Add a New Row for User
            cyviTia.DFields = New a_cyviTiaSet ' SWAPPED 080120
            For intC As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                If cyviTia.Setup.FieldMaps.DataDefaultValue.Item(intC).ToString = "" Then
                    cyviTia.DFields.Add("")
                Else
                    cyviTia.DFields.Add(cyviTia.Setup.FieldMaps.DataDefaultValue.Item(intC))
                End If
            Next

            cyviTia.DataHolder.Add(cyviTia.DFields)
            cyviTia.DataUpdated.Add(Nothing)
            cyviTia._Count = cyviTia.DataHolder.Count
            ' Only AsyncIndex moves here; Index and the current record are left as they were.
            cyviTia.AsyncIndex = cyviTia.DataHolder.Count - 1


            cyviTia.IO.LookupPerformed = False
            cyviTia.Lookup.IsDirty = True
        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Return False
            Else
                cyviTiaException(exp, "")
                Return False
            End If
        End Try
    End Function

    'Allow delete of single record at pointer
    Public Function DeleteAtIndex() As Boolean
        Try
            DeleteAtIndex = True

            ' Can we do this?
            If cyviTia.Setup.CheckClosed("cyviTia.Data.DeleteAtIndex", True) = False Then
                DeleteAtIndex = False : Exit Function
            End If

            'Set record to nothing to remove data
            If cyviTia._Index > -1 Then
                cyviTia.DataHolder.Item(cyviTia._Index) = Nothing
            End If

            cyviTia.Setup.DeleteWasUsed = True 'Flag to save that delete was applied
            cyviTia.Setup.DeleteListView = True 'Flag to reload listview
            cyviTia.IO.LookupPerformed = False
            cyviTia.Lookup.IsDirty = True

            cyviTia._Count = cyviTia.DataHolder.Count

        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Return False
            Else
                cyviTiaException(exp, "")
                Return False
            End If
        End Try
    End Function

    ''' <summary>
    ''' The new row takes the position of the current record and pushes it down one place. For
    ''' example, with 5 rows and _Index 2, the new row goes to 2, the old row moves to 3, and
    ''' Count becomes 6.
    ''' </summary>
    Public Function InsertBeforeIndex(ByVal CopyIndexedData As Boolean) As Boolean
        'Inserts a new row just before index position so that the new row can be inserted into the correct postion

        Dim TempSet As a_cyviTiaSet

        Try
            InsertBeforeIndex = True

            ' Can we do this?
            If cyviTia.Setup.CheckClosed("cyviTia.Data.InsertBeforeIndex", True) = False Then
                InsertBeforeIndex = False : Exit Function
            End If

            ' Does cyviTia have an empty set?
            If cyviTia.DataHolder.Count = 0 Then
                Throw New InvalidOperationException("cyviTia.Data.InsertBeforeIndex - Cannot be used on an empy cyviTiaSet. Use cyviTia.Data.Add().")
            End If

            ' Valid index?
            If cyviTia._Index < 0 Or cyviTia._Index >= cyviTia.Count Then
                Throw New InvalidOperationException("cyviTia.Data.InsertBeforeIndex - Use cyviTia.Index to point at a valid record.")
            End If

            'Add new blank row just before current index


            TempSet = New a_cyviTiaSet
            For intC As Integer = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                If CopyIndexedData = True Then
                    ' DataRow is read before the insert, so the copy is taken from the record
                    ' that was current when the call was made.
                    TempSet.Add(cyviTia.DataRow.Item(intC))
                Else
                    If cyviTia.Setup.FieldMaps.DataDefaultValue.Item(intC).ToString <> "" Then
                        TempSet.Add(cyviTia.Setup.FieldMaps.DataDefaultValue.Item(intC))
                    Else
                        TempSet.Add("")
                    End If
                End If
            Next

            cyviTia.DataHolder.Insert(cyviTia._Index, TempSet)
            cyviTia.DataUpdated.Insert(cyviTia._Index, Nothing)

            cyviTia._Count = cyviTia.DataHolder.Count
            ' _Index is unchanged after the insert, so it now refers to the new row, and
            ' DataRow is pointed at it.
            cyviTia.DataRow = CType(cyviTia.DataHolder.Item(cyviTia._Index), a_cyviTiaSet) ' SWAPPED 080120


            cyviTia.Setup.DeleteListView = True
            cyviTia.IO.LookupPerformed = False
            cyviTia.Lookup.IsDirty = True

        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Return False
            Else
                cyviTiaException(exp, "")
                Return False
            End If
        End Try
    End Function

    Public Function DeleteLastEntry() As Boolean
        ' This function will delete the last record in the set of records.
        ' It would most likely be used from within a select that was not creating any MatchRecords

        Try
            DeleteLastEntry = True

            ' Can we do this?
            If cyviTia.Setup.CheckClosed("cyviTia.Data.DeleteLastEntry", False) = False Then
                DeleteLastEntry = False : Exit Function
            End If

            ' Always removes the last entry, whatever the current record is. _Index is moved
            ' back only when it pointed at the removed entry.
            cyviTia.DataHolder.RemoveAt(cyviTia.DataHolder.Count - 1)
            cyviTia.DataUpdated.RemoveAt(cyviTia.DataUpdated.Count - 1)
            cyviTia._Count = cyviTia.DataHolder.Count
            If cyviTia._Index >= cyviTia.DataHolder.Count Then
                cyviTia._Index = cyviTia.DataHolder.Count - 1
                If cyviTia._Index > -1 Then
                    cyviTia.DataRow = CType(cyviTia.DataHolder.Item(cyviTia._Index), a_cyviTiaSet)
                Else
                    cyviTia.DataRow = Nothing
                End If
            End If
            cyviTia.IO.LookupPerformed = False
            cyviTia.Lookup.IsDirty = True
        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Return False
            Else
                cyviTiaException(exp, "")
                Return False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Drops the Nothing slots left by DeleteAtIndex. For example, 5 rows with 2 deleted become
    ''' 3 rows, and the survivors keep their order.
    ''' </summary>
    Public Function ReIndex() As Boolean
        Dim intC As Integer

        Try
            'reset the delete flag
            cyviTia.Setup.DeleteWasUsed = False
            cyviTia.Setup.DeleteListView = False

            ' Can we do this?
            If cyviTia.Setup.CheckClosed("cyviTia.Data.Reindex", False) = False Then
                ReIndex = False : Exit Function
            End If
            ReIndex = True

            cyviTia.NewDataHolder = New a_cyviTiaSet ' Holds Records that will not have been deleted
            cyviTia.NewDataUpdated = New a_cyviTiaSet ' Holds Records that will not have been deleted

            For intC = 0 To cyviTia.DataHolder.Count - 1
                If Not cyviTia.DataHolder.Item(intC) Is Nothing Then
                    cyviTia.NewDataHolder.Add(cyviTia.DataHolder.Item(intC))
                    ' Every surviving row gets a fresh Nothing entry in DataUpdated, so
                    ' earlier update markers are discarded.
                    cyviTia.NewDataUpdated.Add(Nothing)
                End If
            Next

            'Replace DataTable With new reindexed table
            cyviTia.DataHolder = cyviTia.NewDataHolder
            cyviTia.DataUpdated = cyviTia.NewDataUpdated
            cyviTia._Count = cyviTia.DataHolder.Count

        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Return False
            Else
                cyviTiaException(exp, "")
                Return False
            End If
        End Try

    End Function


    Public Function SaveIndexedData() As Boolean
        'this allows the user to save the indexed data so that it can be restored later. Not all data has to be saved, just the fields modified
        Dim intC As Integer
        Try
            ' Can we do this?
            If cyviTia.Setup.CheckClosed("cyviTia.Data.SaveIndexedData", False) = False Then
                SaveIndexedData = False : Exit Function
            End If
            SaveIndexedData = True

            ' Only one save is held at a time; a second call overwrites the first.
            StoredIndex = cyviTia.Index 'Store Index
            ' Values go into a separate set, so fields replaced through DataRow afterwards do
            ' not change the saved copy.
            StoredIndexedData = New a_cyviTiaSet
            For intC = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                StoredIndexedData.Add(cyviTia.DataRow(intC))
            Next
        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Return False
            Else
                cyviTiaException(exp, "")
                Return False
            End If
        End Try

    End Function

    Public Function RestoreIndexedData() As Boolean
        'Resoters the indexed data to it's orignal state and also restores the orignal Data.Index state

        Dim StoredIndex As Integer
        Dim intC As Integer
        Try
            ' Can we do this?
            If cyviTia.Setup.CheckClosed("cyviTia.Data.RestoreIndexedData", False) = False Then
                RestoreIndexedData = False : Exit Function
            End If
            RestoreIndexedData = True

            'Check that a save has taken place
            If StoredIndexedData Is Nothing Then
                Throw New InvalidOperationException("cyviTia.Data.RestoreIndexedData() - Called without a matching SaveIndexedData.")
            End If

            'Save State of Index
            StoredIndex = cyviTia._Index
            'Set Index to storedindex
            cyviTia.Index = Me.StoredIndex
            'Restore row data
            For intC = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                cyviTia.DataRow(intC) = StoredIndexedData(intC)
            Next
            ' Cleared so that a second restore without a new save throws.
            StoredIndexedData = Nothing
            'Restore Index to previous state
            cyviTia.Index = StoredIndex
        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Return False
            Else
                cyviTiaException(exp, "")
                Return False
            End If
        End Try

    End Function


    Public Function CopyAndAdd() As Boolean
        Dim intC As Integer

        Try
            ' Can we do this?
            If cyviTia.Setup.CheckClosed("cyviTia.Data.CopyAndAdd", False) = False Then
                CopyAndAdd = False : Exit Function
            End If
            CopyAndAdd = True

            ' _Index must point at a record because its values are copied into the new row.
            If cyviTia._Index = -1 Then
                Throw New InvalidOperationException("cyviTia.Data.CopyAndAdd cannot be used until a cyviTia.Index is set. Also cannot be used on a blank table.")
            End If

            ' Add a New Row for User
            cyviTia.DFields = New a_cyviTiaSet ' SWAPPED 080120
            For intC = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                cyviTia.DFields.Add(cyviTia.DataRow.Item(intC))
            Next

            cyviTia.DataHolder.Add(cyviTia.DFields)
            cyviTia.DataUpdated.Add(Nothing)
            cyviTia._Count = cyviTia.DataHolder.Count

            ' _Index is set directly rather than through Index, and DataRow is pointed at the
            ' new last row by hand.
            cyviTia._Index = cyviTia.DataHolder.Count - 1
            cyviTia.DataRow = CType(cyviTia.DataHolder.Item(cyviTia._Index), a_cyviTiaSet) ' SWAPPED 080120

            cyviTia.IO.LookupPerformed = False
            cyviTia.Lookup.IsDirty = True
        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Return False
            Else
                cyviTiaException(exp, "")
                Return False
            End If
        End Try

    End Function

    Public Function CopyFieldsSameName(ByVal FromTable As CyviTia) As Boolean
        ' Copys Data from one cyviTia Object to another. The FromTable object must have the same field names as the calling object
        ' It does not have to contain exactly the same fields.

        Dim strFieldName As String, intC1 As Integer, intC2 As Integer
        Try
            CopyFieldsSameName = True
            If FromTable Is Nothing Then
                Throw New InvalidOperationException("cyviTia.Data.CopyAndAdd -> Function Parameter 'FromTable' was not instantiated.")
            End If

            If FromTable._Index = -1 Then
                Throw New InvalidOperationException("cyviTia.Data.CopyAndAdd -> cyviTia 'FromTable' does not have a valid index. Use cyviTia.Index to set data pointer.")
            End If

            If cyviTia._Index = -1 Then
                Throw New InvalidOperationException("cyviTia.Data.CopyAndAdd -> cyviTia.Index must be used before index has been set.")
            End If

            ' Names are compared in upper case, so "Name" matches "NAME". Fields without a
            ' match in FromTable keep their values. If FromTable repeats a name, the last
            ' match wins.
            For intC1 = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                strFieldName = CStr(cyviTia.Setup.FieldMap.DbFields.Item(intC1))
                For intC2 = 0 To FromTable.Setup.FieldMap.DbFields.Count - 1
                    If strFieldName.ToUpper = FromTable.Setup.FieldMap.DbFields.Item(intC2).ToString.ToUpper Then
                        cyviTia.Item(intC1) = FromTable.Item(intC2)
                    End If
                Next
            Next
        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                CopyFieldsSameName = False : Exit Function
            Else
                cyviTiaException(exp, "")
                CopyFieldsSameName = False : Exit Function
            End If
        End Try
    End Function

    Public Function AsyncCopyFieldsSameName(ByVal FromTable As CyviTia) As Boolean
        ' Copys Data from one cyviTia Object to another. The FromTable object must have the same field names as the calling object
        ' It does not have to contain exactly the same fields.

        Dim strFieldName As String, intC1 As Integer, intC2 As Integer
        Try
            AsyncCopyFieldsSameName = True
            If FromTable Is Nothing Then
                Throw New InvalidOperationException("cyviTia.Data.CopyAndAdd -> Function Parameter 'FromTable' was not instantiated.")
            End If

            If FromTable._AsyncIndex = -1 Then
                Throw New InvalidOperationException("cyviTia.Data.CopyAndAdd -> cyviTia 'FromTable' does not have a valid index. Use cyviTia.Index to set data pointer.")
            End If

            If cyviTia._AsyncIndex = -1 Then
                Throw New InvalidOperationException("cyviTia.Data.CopyAndAdd -> cyviTia.Index must be used before index has been set.")
            End If


            ' Both tables have DataRow moved to their AsyncIndex rows before copying, and
            ' DataRow stays on those rows after this returns.
            FromTable.DataRow = CType(FromTable.DataHolder.Item(FromTable.AsyncIndex), a_cyviTiaSet)
            cyviTia.DataRow = CType(cyviTia.DataHolder.Item(cyviTia.AsyncIndex), a_cyviTiaSet)

            For intC1 = 0 To cyviTia.Setup.FieldMap.DbFields.Count - 1
                strFieldName = CStr(cyviTia.Setup.FieldMap.DbFields.Item(intC1))
                For intC2 = 0 To FromTable.Setup.FieldMap.DbFields.Count - 1
                    If strFieldName.ToUpper = FromTable.Setup.FieldMap.DbFields.Item(intC2).ToString.ToUpper Then
                        cyviTia.AsyncField(intC1) = FromTable.AsyncField(intC2)
                    End If
                Next
            Next
        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Return False
            Else
                cyviTiaException(exp, "")
                Return False
            End If
        End Try
    End Function

    Public Sub Clear(ByVal ClearLvwColumns As Boolean)
        Try
            ' Only the row lists are replaced. Setup and the field map are kept.
            cyviTia.DataHolder = New a_cyviTiaSet
            cyviTia.DataUpdated = New a_cyviTiaSet
            cyviTia._Count = 0
            cyviTia._Index = -1
            ' The list view is cleared only when one is attached.
            If Not cyviTia.ListView.MyListview Is Nothing Then
                cyviTia.ListView.ClearListView(ClearLvwColumns)
            End If
        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Exit Sub
            Else
                cyviTiaException(exp, "")
                Exit Sub
            End If
        End Try
    End Sub

    Public Sub ClearDataOnly() ' ADDED 22.03.12 To remove data but keep setup
        Try
            ' Same as Clear but leaves any attached list view untouched.
            cyviTia.DataHolder = New a_cyviTiaSet
            cyviTia.DataUpdated = New a_cyviTiaSet
            cyviTia._Count = 0
            cyviTia._Index = -1
        Catch exp As Exception
            If cyviTia.Debug.UseDebugMode = False Then
                cyviTia.Debug.Exception = exp
                Exit Sub
            Else
                cyviTiaException(exp, "")
                Exit Sub
            End If
        End Try
    End Sub

End Class

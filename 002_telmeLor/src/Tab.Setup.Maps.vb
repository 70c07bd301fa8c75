''' <summary>
''' Builds per-column field maps from the setup's FieldContainer, which holds cyviTiaSetupMap rows
''' whose MapField lists field names. Close uses the name count of the first row to decide how many
''' a_cyviTiaFieldMap entries to append to FieldMaps.Maps. It then adds the i-th name of every row
''' to the i-th map's DbFields, turning rows into columns. A second pass fills each map's two sorted
''' lists. AddDBField must have filled FieldContainer before Close runs.
''' </summary>
Friend Class a_cyviTiaSetupMaps
    Private a_cyviTia As CyviTia

    Friend Sub New(ByRef cyviTiaParent As CyviTia)
        Try
            a_cyviTia = cyviTiaParent

        Catch ex As Exception

            cyviTiaException(ex, "")
        End Try
    End Sub
    Friend Sub Close()
        Dim lMap As cyviTiaSetupMap
        Dim lMapFldCnt As Integer
        Dim lFieldMap As a_cyviTiaFieldMap
        Dim lPos As Integer
        Dim lcMap As cyviTiaSetupMap
        Dim lField As String
        Dim lFieldMapX As a_cyviTiaFieldMap
        Dim lFieldPos As Integer
        Dim lFieldX As Integer
        Dim lFieldSortX As String

        ' Reset before any building, so it stays False even when the steps below fail.
        a_cyviTia.Setup.FirstCallComplete = False

        Try
            ' Setup Dbfields mapping
            ' ----------------------
            If a_cyviTia.Setup.FieldContainer.Count = 0 Then
                Throw New InvalidOperationException("cyviTia.Setup.Close() - Function:  cyviTia.Tab.Setup.AddDBField(FieldENum was not called.")
            End If
            lMap = CType(a_cyviTia.Setup.FieldContainer.Item(0), cyviTiaSetupMap)
            ' Maps is a fixed number and setup in cyviTia Setup
            For lMapFldCnt = 0 To lMap.MapField.Count - 1
                lFieldMap = New a_cyviTiaFieldMap
                lFieldMap.DbFields = New a_cyviTiaSet
                lFieldMap.DbFieldsSorted = New a_cyviTiaSet
                lFieldMap.DbFieldsSortedIndex = New a_cyviTiaSet
                a_cyviTia.Setup.FieldMaps.Maps.Add(lFieldMap)
            Next
            For lPos = 0 To a_cyviTia.Setup.FieldContainer.Count - 1
                lcMap = CType(a_cyviTia.Setup.FieldContainer.Item(lPos), cyviTiaSetupMap)
                For lMapFldCnt = 0 To lcMap.MapField.Count - 1
                    lField = CType(lcMap.MapField(lMapFldCnt), String)
                    lFieldMapX = CType(a_cyviTia.Setup.FieldMaps.Maps(lMapFldCnt), a_cyviTiaFieldMap)
                    lFieldMapX.DbFields.Add(lField)
                Next
            Next
        Catch ex As Exception

            cyviTiaException(ex, "")
        End Try

        ' Runs in its own Try, so it still runs over whatever maps exist when the first pass
        ' stopped at an error.
        Try

            For lPos = 0 To a_cyviTia.Setup.FieldMaps.Maps.Count - 1
                lFieldMapX = CType(a_cyviTia.Setup.FieldMaps.Maps(lPos), a_cyviTiaFieldMap)
                For lFieldPos = 0 To lFieldMapX.DbFields.Count - 1
                    ' Each name is padded to 20 and stored upper-cased in DbFieldsSorted. The
                    ' padded name plus its original position as five digits (3 becomes "00003")
                    ' goes into DbFieldsSortedIndex without upper-casing, so after sorting each
                    ' entry still carries its DbFields position.
                    lFieldSortX = a_cyviTiaUtil.PadString(CType(lFieldMapX.DbFields(lFieldPos), String), 20)
                    ' Sorted
                    ' ------------------------------- To Upper
                    lFieldMapX.DbFieldsSorted.Add(lFieldSortX.ToUpper)
                    ' Sorted and Indexed
                    ' ------------------
                    lFieldSortX = lFieldSortX & a_cyviTiaUtil.PadString(lFieldPos.ToString("00000"), 5)
                    lFieldMapX.DbFieldsSortedIndex.Add(lFieldSortX)
                Next
                lFieldMapX.DbFieldsSorted.Sort()
                lFieldMapX.DbFieldsSortedIndex.Sort()
            Next

        Catch ex As Exception

            cyviTiaException(ex, "")
        End Try

    End Sub

End Class
''' <summary>
''' One row of field names; MapField is created in the constructor, so it is never Nothing.
''' </summary>
Friend Class cyviTiaSetupMap

    Friend MapField As a_cyviTiaSet

    Friend Sub New()
        MapField = New a_cyviTiaSet
    End Sub
End Class
''' <summary>
''' None of these lists is created here, so each one is Nothing until other code assigns it;
''' DoReadSkipBlank starts as False.
''' </summary>
Friend Class cyviTiaFieldMaps

    Friend Maps As a_cyviTiaSet
    Friend DataType As a_cyviTiaSet
    Friend DataDefaultValue As a_cyviTiaSet
    '
    ' Now the Control Stuff
    '---------------------
    Friend lvwSize As a_cyviTiaSet
    Friend lvwAlias As a_cyviTiaSet
    'Display formatting purposes and read parameters
    Friend FieldStringFormat As a_cyviTiaSet
    Friend FieldOverrideType As a_cyviTiaSet
    Friend FieldOverrideNull As a_cyviTiaSet
    Friend FieldNoNulls As a_cyviTiaSet
    Friend FieldIndexes As a_cyviTiaSet
    'Skipping empty fields from DB 
    Friend FieldReadSkipBlank As a_cyviTiaSet
    Friend DoReadSkipBlank As Boolean = False
End Class
''' <summary>
''' DbFields keeps the insertion order from Close, and the two sorted lists are derived from it.
''' </summary>
Friend Class a_cyviTiaFieldMap
    Friend DbFields As a_cyviTiaSet
    Friend DbFieldsSorted As a_cyviTiaSet
    Friend DbFieldsSortedIndex As a_cyviTiaSet
End Class

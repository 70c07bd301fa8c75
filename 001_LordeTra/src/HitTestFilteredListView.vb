' Drops left-button-down and double-click messages (0x201, 0x203) whose hit test finds no part of
' the list or falls outside the client area, so the base ListView never receives them; all other
' messages reach the base unchanged.
#Region "HitTestFilteredListView"

Public NotInheritable Class HitTestFilteredListView
    Inherits ListView
    Protected Overrides Sub WndProc(ByRef m As Message)

        If m.Msg = &H201 OrElse m.Msg = &H203 Then
            ' LParam packs the client x in its low 16 bits and the y in its high 16 bits; for
            ' example, 0x00320014 gives the point (20, 50).
            Dim ht As ListViewHitTestInfo = MyBase.HitTest(New Point(m.LParam.ToInt32() And &HFFFF, m.LParam.ToInt32() >> 16))

            Select Case ht.Location
                Case ListViewHitTestLocations.None
                    Exit Sub
                Case ListViewHitTestLocations.AboveClientArea
                    Exit Sub
                Case ListViewHitTestLocations.BelowClientArea
                    Exit Sub
                Case ListViewHitTestLocations.LeftOfClientArea
                    Exit Sub
                Case ListViewHitTestLocations.RightOfClientArea
                    Exit Sub
                Case Else
                    Exit Select
            End Select

        End If
        MyBase.WndProc(m)
    End Sub

End Class
#End Region ' HitTestFilteredListView

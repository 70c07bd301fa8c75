' Draws a ListView's rows itself: each sub-item is filled with a vertical gradient, accent colours
' for a selected row and panel colours otherwise, and the default text is drawn on top, while
' column headers keep their standard look. The constructor wires the three handlers. ItemStates
' holds one entry per item, and ResetItemStates must rebuild it after the items change so that
' selection events can index it.
Imports System.Drawing.Drawing2D

Friend NotInheritable Class ListViewStyler
    Friend TargetListView As System.Windows.Forms.ListView
    Private ItemStates As ArrayList
    Private Dark As System.Drawing.Color = Color.FromArgb(230, 238, 246)

    Sub New(ByVal e As System.Windows.Forms.ListView)
        Try
            TargetListView = e

            Application.EnableVisualStyles()
            ' DrawSubItem and DrawColumnHeader are raised only while OwnerDraw is True, so the
            ' handlers attached below depend on this line.
            TargetListView.OwnerDraw = True
            TargetListView.BackColor = Dark

            ItemStates = New ArrayList

            AddHandler TargetListView.DrawSubItem, AddressOf OnDrawSubItem
            AddHandler TargetListView.DrawColumnHeader, AddressOf OnDrawColumnHeader
            AddHandler TargetListView.ItemSelectionChanged, AddressOf OnItemSelectionChanged

        Catch ex As Exception
        End Try
    End Sub


    Friend Sub ResetItemStates()
        Try
            ItemStates.Clear()

            ' Adds one InitState.none slot per current item, so position i in ItemStates matches
            ' item i; with zero items the list stays empty.
            For intCount As Integer = 0 To TargetListView.Items.Count - 1
                ItemStates.Add(InitState.none)
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnItemSelectionChanged(ByVal sender As Object, ByVal e As ListViewItemSelectionChangedEventArgs)
        Try
            If e.IsSelected Then
                If ItemStates.Count = 0 Then MessageDialog.ShowMessage("OnItemSelectionChanged()")

                ' Only selections are recorded, so a deselected item keeps its Selected mark until
                ' the next ResetItemStates.
                ItemStates(e.ItemIndex) = InitState.Selected
            End If

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub OnDrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs)
        Try
            e.DrawDefault = True

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub OnDrawSubItem(ByVal sender As Object, ByVal e As DrawListViewSubItemEventArgs)
        Try
            Dim lgBrush As LinearGradientBrush = Nothing

            If e.Item.Selected = True Then
                ' The brush spans the whole row rather than e.Bounds, so each sub-item's fill is a
                ' slice of one gradient and the row reads as continuous.
                lgBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorAccentLight, AppSettings.ColorAccent, LinearGradientMode.Vertical)

                Try
                    e.Graphics.FillRectangle(lgBrush, e.Bounds)
                Catch ex As Exception
                Finally
                    ' Disposing in Finally frees the GDI brush even when FillRectangle fails.
                    lgBrush.Dispose()
                    lgBrush = Nothing
                End Try
            Else

                lgBrush = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), AppSettings.ColorPanelLight, AppSettings.ColorControlBack, LinearGradientMode.Vertical)

                Try
                    e.Graphics.FillRectangle(lgBrush, e.Bounds)
                Catch ex As Exception
                Finally
                    lgBrush.Dispose()
                    lgBrush = Nothing
                End Try
            End If

            ' Text is drawn last so it sits above the gradient fill.
            e.DrawText()
        Catch ex As Exception

        End Try
    End Sub
End Class

#Region "Imports"
Imports System.Drawing.Drawing2D
#End Region

Public NotInheritable Class EmailAccountsControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Caption drawn across the top of the panel by EmailGroupPanel_Paint.
    ''' </summary>
    Friend Title As String = StringTable.GetString(-1894304661)

    Private mainForm As LordeTra.frmMain
    Private allowToggle As Boolean = False

#Region "Draw"

    Private Sub EmailGroupPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles EmailGroupPanel.Paint
        ' Painting errors are swallowed so a failed title draw does not interrupt the panel.
        Try
            ColorPanel.DrawCaption(e, Title, Me.Width, 12)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Browser"

    Public Sub SetMainForm(ByVal form As LordeTra.frmMain)
        Try
            mainForm = form
        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Sub AccountsList_DrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs) _
        Handles AccountsList.DrawColumnHeader
        Try
            e.DrawBackground()

            ' Only the first column gets a caption, drawn 8 pixels in from the left and 3 pixels
            ' down.
            If e.ColumnIndex = 0 Then
                Dim bt_PathBackColor As New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(StringTable.GetString(-1894303262), e.Font, bt_PathBackColor, (e.Bounds.X + 8), _
                                      e.Bounds.Y + 3)
                bt_PathBackColor.Dispose()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub NewButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles NewButton.Click
        Try

            mainForm.UrlBox2.ClearFields()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ModifyButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ModifyButton.Click
        Try


            ' Acts only when both the stored accounts and the list have rows; with either empty,
            ' nothing happens.
            If mainForm.Session2.ProjectList.GetCursor() > 0 And AccountsList.Items.Count > 0 Then
                If AccountsList.SelectedItems.Count = 0 Then
                    ' Ensures SelectedItems(0) below exists; selecting a row this way also raises
                    ' SelectedIndexChanged, which clears allowToggle.
                    AccountsList.Items(0).Selected = True
                End If

                Dim bl_Selected As String = AccountsList.SelectedItems(0).Text().ToString()
                Dim bl_Find As Boolean = False
                For i As Integer = 0 To mainForm.Session2.ProjectList.GetCursor() - 1
                    mainForm.Session2.ProjectList.SelectRecord(i)
                    If mainForm.Session2.ProjectList.GetValue(0) = bl_Selected Then
                        bl_Find = True
                    End If
                Next

                ' If the selected name is not among the stored accounts, the add-account flow runs
                ' instead.
                If Not bl_Find Then
                    NewButton_Click(Nothing, Nothing)
                    Exit Sub
                End If

                mainForm.UrlBox2.LoadSettings()

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AccountsList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) _
        Handles AccountsList.DoubleClick

        Try
            If allowToggle Then
                ' With nothing selected, SelectedItems(0) throws and the handler exits through the
                ' empty Catch.
                Dim bl_Check As Boolean = AccountsList.SelectedItems(0).Checked

                AccountsList.SelectedItems(0).Checked = Not bl_Check
                Dim bl_EmailAddress As String = AccountsList.SelectedItems(0).SubItems(1).Text()
                For i As Integer = 0 To mainForm.Session2.FilterList.GetCursor() - 1
                    mainForm.Session2.FilterList.SelectRecord(i)
                    ' The row is matched on column 1 against the list's second column, the e-mail
                    ' address.
                    If mainForm.Session2.FilterList.GetValue(1) = bl_EmailAddress Then
                        If AccountsList.SelectedItems(0).Checked Then
                            ' Column 5 holds a marker string when checked and an empty string when
                            ' unchecked.
                            mainForm.Session2.FilterList.SetValue(5, StringTable.GetString(-1894315948))
                        Else
                            mainForm.Session2.FilterList.SetValue(5, String.Empty)
                        End If
                        allowToggle = True
                        Exit For
                    End If
                Next

                mainForm.Session2.SaveProjectFile(False, StringTable.GetString(-1894316815))
            End If
            ' Runs whether or not a toggle happened.
            ModifyButton_Click(Nothing, Nothing)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub AccountsList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles AccountsList.SelectedIndexChanged

        ' Any change of selection turns toggling off again.
        allowToggle = False
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles DeleteButton.Click
        Try
            If AccountsList.SelectedItems.Count = 0 Then
                mainForm.Archive.ShowMessageCore(StringTable.GetString(-1894304379), StringTable.GetString(-1894304266), MessageBar.MessageButtons.OK, -1, -1, True)
                Exit Sub
            End If
            Dim bl_Item As ListViewItem = AccountsList.SelectedItems(0)

            If mainForm.Archive.ShowMessageCore(StringTable.GetString(-1894304318), _
                                                  StringTable.GetString(-1894304465) & bl_Item.Text & StringTable.GetString(-1894304500), _
                                                  MessageBar.MessageButtons.YesNo, -1, -1, True) = MsgBoxResult.No Then
                Exit Sub
            End If

            Dim bl_Index As Integer = -1

            For i As Integer = mainForm.Session2.ProjectList.GetCursor() - 1 To 0 Step -1
                mainForm.Session2.ProjectList.SelectRecord(i)
                ' Names are compared case-insensitively here, unlike the exact match in
                ' ModifyButton_Click.
                If mainForm.Session2.ProjectList.GetValue(0).ToUpper() = bl_Item.Text.ToUpper() Then
                    ' Column 5 of the account row holds the key that linked entries store in their
                    ' column 0.
                    bl_Index = CInt(mainForm.Session2.ProjectList.GetValue(5))
                    mainForm.Session2.ProjectList.Counters.ClearCurrentRow()
                    mainForm.Session2.ProjectList.Counters.RemoveDeletedRows()

                    AccountsList.Items.Remove(bl_Item)
                End If
            Next

            ' A value of -1 means no account name matched, so no linked entries are looked up.
            If bl_Index > -1 Then
                ' Walks from the last row down, so removing a linked entry does not shift rows
                ' that are still to be checked.
                For i As Integer = mainForm.Session2.ExtensionList.GetCursor() - 1 To 0 Step -1
                    mainForm.Session2.ExtensionList.SelectRecord(i)
                    If mainForm.Session2.ExtensionList.GetValue(0) = bl_Index.ToString() Then

                        mainForm.Session2.ExtensionList.Counters.ClearCurrentRow()
                        mainForm.Session2.ExtensionList.Counters.RemoveDeletedRows()
                    End If
                Next
            End If
            mainForm.Session2.SaveProjectFile(False, StringTable.GetString(-1894316815))

            mainForm.Session2.ReloadAccountLists()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub AccountsList_DrawSubItem(ByVal sender As Object, ByVal e As DrawListViewSubItemEventArgs) _
        Handles AccountsList.DrawSubItem
        Try

            ' Only the first column is painted by this handler.
            If e.ColumnIndex = 0 Then
                Dim bt_BackColor As LinearGradientBrush = Nothing


                If e.Item.Selected Then
                    ' The gradient spans the whole row's bounds while only this cell is filled, so
                    ' the shading matches the row height.
                    bt_BackColor = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), _
                                                     AppSettings.ColorAccentLight, _
                                                      AppSettings.ColorAccent, _
                                                     LinearGradientMode.Vertical)
                    Try
                        e.Graphics.FillRectangle(bt_BackColor, e.Bounds)
                    Catch er As Exception

                    Finally
                        bt_BackColor.Dispose()
                        bt_BackColor = Nothing
                    End Try

                Else

                    Try
                        bt_BackColor = New LinearGradientBrush(e.Item.GetBounds(ItemBoundsPortion.Entire), _
                                                                              AppSettings.ColorPanelLight, _
                                                                               AppSettings.ColorControlBack, _
                                                                              LinearGradientMode.Vertical)
                        e.Graphics.FillRectangle(bt_BackColor, e.Bounds)
                    Catch er As Exception

                    Finally
                        bt_BackColor.Dispose()
                        bt_BackColor = Nothing
                    End Try
                End If

                e.DrawText()
            End If
        Catch ex As Exception

        End Try
    End Sub



#Region "Other Names"

    ' The accounts table binds to the list as __n83b6...(); the main form sets the caption as
    ' FilterHint.

    Friend Property FilterHint() As String
        Get
            Return Title
        End Get
        Set(ByVal value As String)
            Title = value
        End Set
    End Property

#End Region
End Class

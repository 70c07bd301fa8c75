' Reacts to a selection in the main form's left list by reading the first selected row and
' switching the result tabs. OpenSelectedDate turns a row's date text into the export options'
' single selected date and moves to tab 5. The two reset methods load an activity record by the
' row's id, rebuild the right list through a form initializer, then mark the matching right-list
' row as selected. All three read and write the form's controls and its shared _listState
' directly. Every exception is caught and dropped, so a failure midway leaves earlier steps in
' effect.
Option Strict On

Friend NotInheritable Class ListSelectionHandler

    ''' <summary>
    ''' Set once by the constructor; every method dereferences it, so a Nothing form makes each call
    ''' end silently in its Catch.
    ''' </summary>
    Private _form As LordeTra.frmMain

    Public Sub New(ByVal form As LordeTra.frmMain)
        Try
            Me._form = form
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while tab 6 or 7 is showing; on any other tab or with no selection nothing
    ''' changes.
    ''' </summary>
    Friend Sub OpenSelectedDate()
        Try
            If Me._form.LeftListView.SelectedItems.Count > 0 Then

                Select Case Me._form.ResultTabs.SelectedIndex

                    Case 6, 7

                        Me._form.ExportOptionsValue.SelectedDates = _
                            New System.Collections.ArrayList
                        ' Keeps the first ten characters of column 1, e.g. "2021-03-04 10:15"
                        ' gives "2021-03-04"; text shorter than ten characters throws and ends the
                        ' method before the selected dates are touched.
                        Dim s As String = _
                            Me._form.LeftListView.SelectedItems.Item(0).SubItems(1).Text.Substring( _
                                0, _
                                10)

                        Me._form.ExportOptionsValue.SelectedDates.Add(s)
                        ' If this CDate fails, SelectedDates has already been replaced with the
                        ' one-item list but LastRun and ApplySelectedDates are skipped.
                        Me._form.LastRun = CDate(s)
                        Me._form.ExportOptionsValue.ApplySelectedDates()
                        Me._form.ResultTabs.SelectedIndex = 5
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles tabs 5 and 7 alike and ends on tab 6; only the case 5 branch pumps pending messages
    ''' afterwards.
    ''' </summary>
    Friend Sub ResetSelectedEntry()
        Try
            If Me._form.LeftListView.SelectedItems.Count > 0 Then

                Select Case Me._form.ResultTabs.SelectedIndex

                    Case 5

                        Dim si As String
                        ' Column 6 must hold an integer id; CInt throws on other text, which
                        ' aborts the reset before the right list is rebuilt.
                        si = Me._form.LeftListView.SelectedItems.Item(0).SubItems(6).Text
                        Me._form.Session2.ActivityTable.LoadById(CInt(si))
                        Dim asi As String
                        asi = Me._form.Session2.ActivityTable.SelectField(1)
                        ' The search below runs after this call, so the stored index refers to the
                        ' right list as this initializer leaves it.
                        Me._form.InitializeFirstSession()
                        Dim i As Integer

                        ' Stops at the first row whose column 1 equals the record's field; with no
                        ' match SelectedRowIndex and SelectedCellIndex keep their old values.
                        For i = 0 To Me._form.RightListView.Items.Count - 1

                            If Me._form.RightListView.Items(i).SubItems(1).Text = asi Then
                                Me._form._listState.SelectedRowIndex = i
                                Me._form._listState.SelectedCellIndex = -1

                                Exit For
                            End If
                        Next

                        Me._form.LeftListView.SelectedItems.Clear()
                        Dim x As Integer

                        ' Puts every tracked row back to Initial so no highlight from the earlier
                        ' selection survives; Invalidate then forces the left list to repaint with
                        ' these states.
                        For x = 0 To Me._form._listState.RowStates.Count - 1
                            Me._form._listState.RowStates.Item(x) = _
                                AppSettings.ItemState.Initial
                        Next

                        Me._form.LeftListView.Invalidate()
                        Me._form.ResultTabs.SelectedIndex = 6
                        ' Lets the tab change and repaint be processed before control returns to
                        ' the caller.
                        System.Windows.Forms.Application.DoEvents()

                    Case 7

                        Dim si As String
                        si = Me._form.LeftListView.SelectedItems.Item(0).SubItems(6).Text
                        Me._form.Session2.ActivityTable.LoadById(CInt(si))
                        Dim asi As String
                        asi = Me._form.Session2.ActivityTable.SelectField(1)
                        Me._form.InitializeFirstSession()
                        Dim i As Integer

                        For i = 0 To Me._form.RightListView.Items.Count - 1

                            If Me._form.RightListView.Items(i).SubItems(1).Text = asi Then
                                Me._form._listState.SelectedRowIndex = i
                                Me._form._listState.SelectedCellIndex = -1

                                Exit For
                            End If
                        Next

                        Me._form.LeftListView.SelectedItems.Clear()
                        Dim x As Integer

                        For x = 0 To Me._form._listState.RowStates.Count - 1
                            Me._form._listState.RowStates.Item(x) = _
                                AppSettings.ItemState.Initial
                        Next

                        Me._form.LeftListView.Invalidate()
                        Me._form.ResultTabs.SelectedIndex = 6
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as ResetSelectedEntry but matches on the record's field 5 date, rebuilds through
    ''' InitializeThirdSession and ends on tab 7.
    ''' </summary>
    Friend Sub ResetSelectedEntryByDate()
        Try
            If Me._form.LeftListView.SelectedItems.Count > 0 Then

                Select Case Me._form.ResultTabs.SelectedIndex

                    Case 5

                        Dim si As String
                        si = Me._form.LeftListView.SelectedItems.Item(0).SubItems(6).Text
                        Me._form.Session2.ActivityTable.LoadById(CInt(si))
                        Dim asi As String
                        ' Field 5 must be at least ten characters long; the first ten are compared
                        ' with column 1 of each right-list row.
                        asi = Me._form.Session2.ActivityTable.SelectField(5).Substring(0, 10)
                        Me._form.InitializeThirdSession()
                        Dim i As Integer

                        For i = 0 To Me._form.RightListView.Items.Count - 1

                            If Me._form.RightListView.Items(i).SubItems(1).Text = asi Then
                                Me._form._listState.SelectedRowIndex = i
                                Me._form._listState.SelectedCellIndex = -1

                                Exit For
                            End If
                        Next

                        Me._form.LeftListView.SelectedItems.Clear()
                        Dim x As Integer

                        For x = 0 To Me._form._listState.RowStates.Count - 1
                            Me._form._listState.RowStates.Item(x) = _
                                AppSettings.ItemState.Initial
                        Next

                        Me._form.LeftListView.Invalidate()
                        Me._form.ResultTabs.SelectedIndex = 7
                        System.Windows.Forms.Application.DoEvents()

                    ' Tab 7 is listed with no statements, so a call made while tab 7 is showing
                    ' changes nothing.
                    Case 7

                    ' Identical to the tab 5 branch, including the final message pumping.
                    Case 6

                        Dim si As String
                        si = Me._form.LeftListView.SelectedItems.Item(0).SubItems(6).Text
                        Me._form.Session2.ActivityTable.LoadById(CInt(si))
                        Dim asi As String
                        asi = Me._form.Session2.ActivityTable.SelectField(5).Substring(0, 10)
                        Me._form.InitializeThirdSession()
                        Dim i As Integer

                        For i = 0 To Me._form.RightListView.Items.Count - 1

                            If Me._form.RightListView.Items(i).SubItems(1).Text = asi Then
                                Me._form._listState.SelectedRowIndex = i
                                Me._form._listState.SelectedCellIndex = -1

                                Exit For
                            End If
                        Next

                        Me._form.LeftListView.SelectedItems.Clear()
                        Dim x As Integer

                        For x = 0 To Me._form._listState.RowStates.Count - 1
                            Me._form._listState.RowStates.Item(x) = _
                                AppSettings.ItemState.Initial
                        Next

                        Me._form.LeftListView.Invalidate()
                        Me._form.ResultTabs.SelectedIndex = 7
                        System.Windows.Forms.Application.DoEvents()
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

''' <summary>
''' The calendar of the Find tab (frmMain grp_Calendar, reached as ExportOptionsValue): the days
''' selected in it limit the results to the entries of those dates (MainFormController), and the
''' days that have entries are shown in bold.
''' </summary>
Public Class CalendarGroupPanel
    Inherits UserControl

    Private _mainForm As frmMain

    Friend WithEvents Calendar As MonthCalendar
    ''' <summary>The days to list, as date text (yyyy-MM-dd or the first 10 characters of a stamp).</summary>
    Friend SelectedDates As New ArrayList

    Public Sub New()
        Calendar = New MonthCalendar()
        Calendar.Dock = DockStyle.Top
        Calendar.MaxSelectionCount = 366
        Controls.Add(Calendar)
    End Sub

    Public Sub SetMainForm(ByVal frm As LordeTra.frmMain)
        _mainForm = frm
        Calendar.ContextMenuStrip = frm.mnu_Cal
        AddHandler frm.mnu_Cal_Week.Click, AddressOf SelectWeek
        AddHandler frm.mnu_Cal_Month.Click, AddressOf SelectMonth
    End Sub

    ''' <summary>True while the calendar has the keyboard focus.</summary>
    Friend ReadOnly Property IsActive() As Boolean
        Get
            Return Calendar.ContainsFocus
        End Get
    End Property

    ''' <summary>First day of the calendar's selection, kept with the form's settings.</summary>
    Friend ReadOnly Property SelectedDate() As Date
        Get
            Return Calendar.SelectionStart
        End Get
    End Property

    ''' <summary>Selects the days of SelectedDates in the calendar and lists the entries of those days.</summary>
    Friend Sub ApplySelectedDates()
        If SelectedDates.Count = 0 Then Return
        Dim first As Date = CDate(SelectedDates(0))
        Dim last As Date = first
        For Each d As Object In SelectedDates
            If CDate(d) < first Then first = CDate(d)
            If CDate(d) > last Then last = CDate(d)
        Next
        Calendar.SetSelectionRange(first, last)
        Dim controller As New MainFormController(_mainForm)
        controller.RefreshWithDates(SelectedDates)
    End Sub

    Private Sub SelectRange(ByVal first As Date, ByVal last As Date)
        SelectedDates = New ArrayList
        Dim d As Date = first.Date
        While d <= last.Date
            SelectedDates.Add(d.ToString("yyyy-MM-dd"))
            d = d.AddDays(1)
        End While
        ApplySelectedDates()
    End Sub

    Private Sub Calendar_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles Calendar.DateSelected
        SelectRange(e.Start, e.End)
    End Sub

    Private Sub SelectWeek(ByVal sender As Object, ByVal e As EventArgs)
        Dim first As Date = Calendar.SelectionStart.AddDays(-CInt(Calendar.SelectionStart.DayOfWeek))
        SelectRange(first, first.AddDays(6))
    End Sub

    Private Sub SelectMonth(ByVal sender As Object, ByVal e As EventArgs)
        Dim first As New Date(Calendar.SelectionStart.Year, Calendar.SelectionStart.Month, 1)
        SelectRange(first, first.AddMonths(1).AddDays(-1))
    End Sub

    ''' <summary>Arrow keys move the selected day (left/right by a day, up/down by a week).</summary>
    Friend Sub HandleKey(ByVal e As KeyEventArgs)
        Dim days As Integer = 0
        Select Case e.KeyCode
            Case Keys.Left : days = -1
            Case Keys.Right : days = 1
            Case Keys.Up : days = -7
            Case Keys.Down : days = 7
        End Select
        If days = 0 Then Return
        Dim day As Date = Calendar.SelectionStart.AddDays(days)
        SelectRange(day, day)
    End Sub

    ''' <summary>Shows in bold every day that has entries (column 1 of the session's date groups).</summary>
    Friend Sub BoldDaysWithEntries()
        Dim days As New List(Of Date)
        Dim groups = _mainForm.Session2.DateGroupList
        For i As Integer = 0 To groups.GetCursor() - 1
            groups.SelectRecord(i)
            Dim text As String = CStr(groups.GetValue(1))
            If text.Length >= 10 AndAlso IsDate(text.Substring(0, 10)) Then days.Add(CDate(text.Substring(0, 10)))
        Next
        Calendar.BoldedDates = days.ToArray()
    End Sub

End Class

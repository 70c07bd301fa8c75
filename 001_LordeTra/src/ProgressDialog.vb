''' <summary>
''' The progress display of a table (Table.Journal). A caller that wants a long read, write or list
''' fill to show progress puts its form and controls here; while they are Nothing, DataTransfer and
''' ListViewBinder show none.
''' </summary>
Public NotInheritable Class ProgressDialog

    Private _owner As Table

    Friend Form As Form
    Friend ProgressBar As ProgressBar
    Friend StatusLabel As Label
    Friend DetailLabel As Label
    Friend StatusBar As StatusStrip

    Friend Sub New(ByVal owner As Table)
        _owner = owner
    End Sub

    Public Function GetForm() As Form
        Return Form
    End Function

    Public Function GetProgressBar() As ProgressBar
        Return ProgressBar
    End Function

    Public Function GetStatusLabel() As Label
        Return StatusLabel
    End Function

    Public Function GetDetailLabel() As Label
        Return DetailLabel
    End Function

    Public Function GetStatusBar() As StatusStrip
        Return StatusBar
    End Function

End Class

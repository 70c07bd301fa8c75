''' <summary>
''' How a table shows in its list (ListViewBinder.ViewOptions, also reached as Main and
''' Formatter): the column widths a table sets for itself, which then stay fixed, how many records
''' a load may show, the field whose empty value hides a record, and whether a load is held back.
''' </summary>
Public NotInheritable Class GridSettings

    ''' <summary>The width a column gets when its table sets none.</summary>
    Friend Const DefaultWidth As Integer = 100

    Private _owner As Table
    Private _hidden As Boolean = False
    Private _scrollOffset As Integer = 0
    Private _dirty As Boolean = False
    ''' <summary>A field index: records with an empty value there are not listed; -1 lists all.</summary>
    Friend SelectedIndex As Integer = -1

    Friend Sub New(ByVal owner As Table)
        _owner = owner
    End Sub

    Public Function EmptyValue() As Integer
        Return DefaultWidth
    End Function

    ''' <summary>
    ''' Sets a column's width in the schema layout (0 hides it). From then on the user cannot
    ''' resize the columns (ListViewBinder.OnColumnWidthChanging).
    ''' </summary>
    Public Sub SetResizing(ByVal column As Integer, Optional ByVal width As Integer = 0)
        _owner.Schema.ColumnData.Widths(column) = width
        _dirty = True
    End Sub

    Public Sub SetWidth(ByVal column As Integer, ByVal width As Integer)
        SetResizing(column, width)
    End Sub

    ''' <summary>Sets the header text a column shows in place of its field name.</summary>
    Public Sub SetCaption(ByVal column As Integer, ByVal caption As String)
        _owner.Schema.ColumnData.Captions(column) = caption
    End Sub

    Public Function GetDirty() As Boolean
        Return _dirty
    End Function

    Public Function GetHidden() As Boolean
        Return _hidden
    End Function

    Public Sub SetHidden(ByVal value As Boolean)
        _hidden = value
    End Sub

    Public Function GetScrollOffset() As Integer
        Return _scrollOffset
    End Function

    Public Sub SetScrollOffset(ByVal value As Integer)
        _scrollOffset = value
    End Sub

    Public Function GetSelectedIndex() As Integer
        Return SelectedIndex
    End Function

End Class

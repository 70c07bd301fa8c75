''' <summary>
''' Holds one ObjectList per toolbar control plus frame and main. _isReady starts False.
''' </summary>
Friend NotInheritable Class ToolbarControlSet
    Friend BookPanelControl As ObjectList
    Friend ToolStripControl As ObjectList
    Friend TopicsButtonControl As ObjectList
    Friend BookmarkButtonControl As ObjectList
    Friend SeparatorControl As ObjectList
    Friend UpdateButtonControl As ObjectList
    Friend AlertButtonControl As ObjectList
    Friend SideBySideButtonControl As ObjectList
    Friend ToolTipControl As ObjectList
    Friend FrameControl As ObjectList
    Friend MainControl As ObjectList
    Friend _isReady As Boolean = False
    ' The per-column lists under the names the schema's callers give them. AddColumn fills
    ' every list with one entry per column.

    ''' <summary>The type each column was created with (FieldType.Text).</summary>
    Friend ReadOnly Property Types() As ObjectList
        Get
            Return ToolStripControl
        End Get
    End Property

    Friend ReadOnly Property FieldTypes() As ObjectList
        Get
            Return ToolStripControl
        End Get
    End Property

    ''' <summary>The type a column is defined as (SetColumnFlags); -1 when none was given.</summary>
    Friend ReadOnly Property SourceTypes() As ObjectList
        Get
            Return AlertButtonControl
        End Get
    End Property

    Friend ReadOnly Property DisplayTypes() As ObjectList
        Get
            Return AlertButtonControl
        End Get
    End Property

    Friend ReadOnly Property Formats() As ObjectList
        Get
            Return TopicsButtonControl
        End Get
    End Property

    Friend ReadOnly Property Widths() As ObjectList
        Get
            Return BookmarkButtonControl
        End Get
    End Property

    Friend ReadOnly Property Captions() As ObjectList
        Get
            Return SeparatorControl
        End Get
    End Property

    ''' <summary>The value a new record takes in each column (GetColumnValue/SetColumnValue).</summary>
    Friend ReadOnly Property DefaultValues() As ObjectList
        Get
            Return UpdateButtonControl
        End Get
    End Property

    Friend ReadOnly Property Fields() As ObjectList
        Get
            Return UpdateButtonControl
        End Get
    End Property

    Friend ReadOnly Property NullPolicies() As ObjectList
        Get
            Return ToolTipControl
        End Get
    End Property

    Friend ReadOnly Property Required() As ObjectList
        Get
            Return MainControl
        End Get
    End Property

    Friend ReadOnly Property CheckRequired() As Boolean
        Get
            Return _isReady
        End Get
    End Property

    ''' <summary>The field names of the first table layout, the current table after Open.</summary>
    Friend ReadOnly Property Headers() As ObjectList
        Get
            Return DirectCast(BookPanelControl(0), TableLayout).Headers
        End Get
    End Property

End Class

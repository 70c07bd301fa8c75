''' <summary>
''' Defines a set of table layouts, each a sealed subclass of Table whose constructor turns its
''' nested eField enum into columns and then opens the schema. The constructor walks the enum values
''' in ascending order and passes each value and its member name to Schema.AddColumn. Column index
''' and column name therefore both come from the enum, so reordering or inserting a member shifts
''' every later column index. After the columns exist, FileInfo.State is set and Schema.Open is
''' called, and per-column settings such as resizing or numeric flags are applied only after Open.
''' Some layouts also call FileInfo.AssignPath(True), and TopicSubscription adds row accessors and a
''' key-seeking helper.
''' </summary>
Friend NotInheritable Class FileLocationSettings
    Inherits Table

    Public Sub New()
        Try
            ' Enum members carry implicit values 0, 1, 2 and so on, so the first member becomes
            ' column 0; the integer loop variable is both the column index and the argument
            ' GetName uses to recover the member name.
            For Each eValue As Integer In [Enum].GetValues(GetType(eField))
                Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
            Next

            ' State is set before Open in every layout here, and Open comes after the loop so it
            ' sees the complete column list.
            FileInfo.State(SchemaKind.dick)
            Schema.Open()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' DirKey_NAT becomes column 0 and Filename_NAT column 1, and these exact spellings are stored
    ''' as the column names.
    ''' </summary>
    Friend Enum eField As Integer

        DirKey_NAT
        Filename_NAT
    End Enum


End Class
Friend NotInheritable Class MailAccountSettings
    Inherits Table

    Public Sub New()
        Try
            For Each eValue As Integer In [Enum].GetValues(GetType(eField))
                Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
            Next

            FileInfo.State(SchemaKind.dick)
            Schema.Open()


            ' Column 0 is eMailAddress and gets 200; columns 1 to 5 (POPServer, Password, Port,
            ' SSL, idx) get 0. These literal indexes follow eField and must change if members are
            ' added or reordered.
            Buffers.ViewOptions.SetResizing(0, 200)

            Buffers.ViewOptions.SetResizing(1, 0)
            Buffers.ViewOptions.SetResizing(2, 0)
            Buffers.ViewOptions.SetResizing(3, 0)
            Buffers.ViewOptions.SetResizing(4, 0)
            Buffers.ViewOptions.SetResizing(5, 0)
        Catch ex As Exception
        End Try
    End Sub
    Friend Enum eField

        eMailAddress
        POPServer
        Password
        Port
        SSL

        ''' <summary>
        ''' idx takes value 5, matching the last SetResizing call in the constructor.
        ''' </summary>
        idx

    End Enum

End Class

''' <summary>
''' The constructor has no Try block, so an exception from AddColumn, State or Open reaches the
''' caller.
''' </summary>
Public NotInheritable Class KeyRecord
    Inherits Table
    Public Sub New()
        For Each eValue As Integer In [Enum].GetValues(GetType(eField))
            Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
        Next

        FileInfo.State(SchemaKind.dick)
        Schema.Open()

    End Sub

    Friend Enum eField As Integer
        Key
    End Enum
End Class
Public NotInheritable Class FeedEntry
    Inherits Table

    Public Sub New()
        For Each eValue As Integer In [Enum].GetValues(GetType(eField))
            Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
        Next

        FileInfo.State(SchemaKind.dick)
        Schema.Open()

        FileInfo.AssignPath(True) 'Just in case people want to move it to different folders or something.

    End Sub
    ''' <summary>
    ''' Seventeen members give columns 0 to 16, with LastURL as column 16.
    ''' </summary>
    Friend Enum eField As Integer
        Key
        URL
        FriendlyName
        IsAlert
        Strip
        AlertInterval
        LastChecked
        Alarm
        Deleted
        KeyTopic
        NewsWire
        Active
        NumFound
        BucketType
        AlwaysDisplayAlert
        RobotsOK
        LastURL
    End Enum
End Class
Public NotInheritable Class KeyIndex
    Inherits Table

    Public Sub New()
        For Each eValue As Integer In [Enum].GetValues(GetType(eField))
            Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
        Next

        FileInfo.State(SchemaKind.dick)
        Schema.Open()

    End Sub

    Friend Enum eField As Integer
        Key

    End Enum
End Class

Friend NotInheritable Class UndoLogEntry
    Inherits Table

    Public Sub New()
        Try
            For Each eValue As Integer In [Enum].GetValues(GetType(eField))
                Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
            Next

            FileInfo.State(SchemaKind.dick)
            Schema.Open()

            ' The flags are set after Open on columns 4 and 5: counting Sequence=0, Action=1,
            ' From_=2, To_=3 makes these Undo_Key and Undo_Unique_Key.
            Schema.SetColumnFlags(4, FieldType.Numeric)
            Schema.SetColumnFlags(5, FieldType.Numeric)
        Catch ex As Exception
        End Try

    End Sub

    Friend Enum eField As Integer
        Sequence

        Action

        From_

        To_

        Undo_Key

        Undo_Unique_Key
    End Enum

End Class
Public NotInheritable Class NewsFeedRecord
    Inherits Table

    Public Sub New()
        For Each eValue As Integer In [Enum].GetValues(GetType(eField))
            Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
        Next

        FileInfo.State(SchemaKind.dick)
        Schema.Open()

        FileInfo.AssignPath(True) 'Just in case people want to move it to different folders or something.

    End Sub

    ''' <summary>
    ''' The first ten members match FeedEntry's in name and position, but column 10 is named
    ''' IsNewsWire here and NewsWire there.
    ''' </summary>
    Friend Enum eField As Integer
        Key
        URL
        FriendlyName
        IsAlert
        Strip
        AlertInterval
        LastChecked
        Alarm
        Deleted
        KeyTopic
        IsNewsWire

    End Enum
End Class

Public NotInheritable Class TopicSubscription
    Inherits Table

    Public Sub New()
        For Each eValue As Integer In [Enum].GetValues(GetType(eField))
            Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
        Next

        FileInfo.State(SchemaKind.dick)
        ' FileInfo.AssignPath(True) runs before Schema.Open() here, while the other layouts call it
        ' afterwards.
        FileInfo.AssignPath(True)
        Schema.Open()


    End Sub

    ''' <summary>
    ''' Wraps GetRecordIndex from Table and adds no computation of its own.
    ''' </summary>
    Public Function GetLastRowNumb() As Integer
        Return GetRecordIndex()
    End Function

    ''' <summary>
    ''' index is a column position as laid out by eField, so 1 reads Topic and 3 reads IsAllTopics.
    ''' </summary>
    Public Function GetCurrentRowArray(ByVal index As Integer) As String
        Return GetValue(index)
    End Function

    ''' <summary>Setting TopicName.Value selects the topic record with that key (as Cursors.Find).</summary>
    Friend ReadOnly Property TopicName() As TopicKeySeek
        Get
            ' Each access builds a new TopicKeySeek over this table, and because the wrapper holds
            ' only the table reference, separate instances behave the same.
            Return New TopicKeySeek(Me)
        End Get
    End Property

    Friend NotInheritable Class TopicKeySeek
        Private ReadOnly _table As Table
        Friend Sub New(ByVal table As Table)
            _table = table
        End Sub
        Friend Property Value() As String
            Get
                ' Column 0 is eField.Key, so reading Value gives the Key column of the table's
                ' current record.
                Return _table.GetValue(0)
            End Get
            Set(ByVal key As String)
                _table.Cursors.Find(key)
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Key must stay column 0 because TopicKeySeek.Value reads GetValue(0).
    ''' </summary>
    Friend Enum eField As Integer
        Key
        Topic
        Deleted
        IsAllTopics
    End Enum
End Class


Public NotInheritable Class AlarmFeedRecord
    Inherits Table

    Public Sub New()
        For Each eValue As Integer In [Enum].GetValues(GetType(eField))
            Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
        Next

        FileInfo.State(SchemaKind.dick)
        Schema.Open()

        FileInfo.AssignPath(True) 'Just in case people want to move it to different folders or something.

    End Sub

    ''' <summary>
    ''' URL is column 8 here but column 1 in FeedEntry, so column indexes cannot be shared between
    ''' the two layouts.
    ''' </summary>
    Friend Enum eField As Integer
        Key
        FriendlyName
        KeyTopic
        NewsWire
        Alarm
        AlwaysDisplay
        AlertInterval
        Active
        URL
    End Enum
End Class

Friend NotInheritable Class FileIndexRecord
    Inherits Table

    Public Sub New()
        Try
            For Each eValue As Integer In [Enum].GetValues(GetType(eField))
                Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
            Next

            FileInfo.State(SchemaKind.dick)
            Schema.Open()

            ' Columns 4 and 5 are Undo_Key and Undo_Unique_Key, the same positions UndoLogEntry
            ' flags as numeric.
            Schema.SetColumnFlags(4, FieldType.Numeric)
            Schema.SetColumnFlags(5, FieldType.Numeric)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' FIle_Index keeps its mixed casing, and because GetName supplies the column name, lookups by
    ''' name must use this exact spelling.
    ''' </summary>
    Friend Enum eField As Integer
        FileName_NAT
        FileName_HDV
        FileName_NEW
        FIle_Index

        Undo_Key
        Undo_Unique_Key

    End Enum

End Class
Friend NotInheritable Class FileAssociation
    Inherits Table

    Public Sub New()
        Try
            For Each eValue As Integer In [Enum].GetValues(GetType(eField))
                Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
            Next

            FileInfo.State(SchemaKind.dick)
            Schema.Open()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Six columns, from Holder at 0 to Active at 5.
    ''' </summary>
    Friend Enum eField As Integer
        Holder
        Extension
        Program
        Path
        Permanent
        Active
    End Enum

End Class

Friend NotInheritable Class DirectoryUpdate
    Inherits Table

    Public Sub New()
        Try
            For Each eValue As Integer In [Enum].GetValues(GetType(eField))
                Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
            Next

            FileInfo.State(SchemaKind.dick)
            Schema.Open()

            FileInfo.AssignPath(True)
        Catch ex As Exception
        End Try


    End Sub

    Friend Enum eField As Integer
        Path_PV
        Path_NAT
        Dir_Key
        Dir_Action
        Updated

    End Enum
End Class
Friend NotInheritable Class DirectoryMapping
    Inherits Table

    Public Sub New()
        Try
            For Each eValue As Integer In [Enum].GetValues(GetType(eField))
                Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
            Next

            FileInfo.State(SchemaKind.dick)
            Schema.Open()
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Dir_Action is column 2 here but column 3 in DirectoryUpdate, so the two layouts share member
    ''' names but not positions.
    ''' </summary>
    Friend Enum eField As Integer
        Dir_Name
        Dir_Key_ORG
        Dir_Action

    End Enum

End Class

Friend NotInheritable Class OptionEntry
    Inherits Table

    Public Sub New()
        Try
            For Each eValue As Integer In [Enum].GetValues(GetType(eField))
                Schema.AddColumn(eValue, [Enum].GetName(GetType(eField), eValue))
            Next

            FileInfo.State(SchemaKind.dick)
            Schema.Open()
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Two columns, with Opt at 0 and Value at 1.
    ''' </summary>
    Friend Enum eField As Integer
        Opt
        Value
    End Enum

End Class

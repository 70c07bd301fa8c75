' Declares the column layouts of the application's tables as Table subclasses, plus IndexState,
' which holds plain fields and has no behavior. Each schema constructor creates one column per
' member of its nested eField enum and names the column after that member. It then loads the
' standard worksheet definition and default arrays, and finally overrides the types or sizing of
' particular columns by number. Because enum members number from 0 in declaration order, a
' column's index is its enum position. Inserting or reordering members therefore moves every later
' column and changes what the hard-coded column numbers below refer to.
Option Explicit On 

Public NotInheritable Class IndexState

   Friend Root As XrefTable
   Friend Folders As Collections.ArrayList
   Friend Files As Collections.ArrayList
   Friend Stream As IO.FileStream
   Friend Offset As Integer
   Friend Words As Collections.ArrayList
   Friend Pages As Collections.ArrayList
   Friend Count As Integer
   Friend Buffer() As Byte
   Friend BufferPos As Integer
   Friend BufferLength As Integer
End Class

Public NotInheritable Class FeedItemSchema
   Inherits Table
   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      ' enum here
      For Each intI In [Enum].GetValues(GetType(eField))
         ' GetValues yields each member in value order and GetName gives its name, so column 0 is
         ' named "eUniqueID" and column 5 "eRead".
         Schema.SetupColumn(intI, _
            [Enum].GetName(GetType(eField), intI))
      Next

      ' The worksheet definition and default arrays are applied only after every column exists.
      ' This table is also marked as a worksheet, as are ArticleSchema and the two group schemas.
      Me.FileInfo.WsDefGet(SchemaKind.Standard)
      Me.FileInfo.SetIsWorksheet(True)
      Me.Schema.SetDefaultArray()

   End Sub

#Region "Enum"

   Friend Enum eField As Integer
      eUniqueID
      eItemNum
      eHeadLine
      eSummary
      eURL
      eRead
   End Enum

#End Region

End Class

Public NotInheritable Class ArticleSchema
   Inherits Table

   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      ' Enum here
      For Each intI In [Enum].GetValues(GetType(eField))
         ' Creates eleven columns, from Key at 0 through Modified at 10.
         Schema.SetupColumn(intI, _
            [Enum].GetName(GetType(eField), intI))
      Next

      Me.FileInfo.WsDefGet(SchemaKind.Standard)
      Me.FileInfo.SetIsWorksheet(True)
      Me.Schema.SetDefaultArray()


   End Sub

   ''' <summary>The key look-ups under the article editor's name (Links.mGetlinkType selects an article by its key).</summary>
   Friend ReadOnly Property Links() As SearchController
      Get
         Return Cursors
      End Get
   End Property

#Region "Enum"

   Friend Enum eField As Integer
      Key
      TabMain
      DateTime
      TopicKey
      Headline
      URL
      Body
      OrigHeadline
      OrigBody
      AssignedCount
      Modified
   End Enum

#End Region

End Class


Public NotInheritable Class SortKeySchema
   Inherits Table

   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      For Each intI In [Enum].GetValues(GetType(eField))
         Schema.SetupColumn(intI, _
            [Enum].GetName(GetType(eField), intI))
      Next

      Me.FileInfo.WsDefGet(SchemaKind.Standard)
      Me.Schema.SetDefaultArray()

      ' Column 1 is eUniqueID and column 0 is eItemNum; only eItemNum gets a non-zero second
      ' argument, 200. This table is not marked as a worksheet.
      Me.Buffers.Main.SetResizing(1, 0)
      Me.Buffers.Main.SetResizing(0, 200)

   End Sub


   Friend Enum eField As Integer
      eItemNum
      eUniqueID
   End Enum
End Class


Public NotInheritable Class GroupSchema
   Inherits Table


   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      ' enum here
      For Each intI In [Enum].GetValues(GetType(eField))
         ' Creates three columns: ScoopKey at 0, GroupName at 1 and Modified at 2.
         Schema.SetupColumn(intI, _
            [Enum].GetName(GetType(eField), intI))

      Next

      Me.FileInfo.WsDefGet(SchemaKind.Standard)
      Me.FileInfo.SetIsWorksheet(True)
      Me.Schema.SetDefaultArray()

   End Sub

#Region "Enum"

   Friend Enum eField As Integer
      ScoopKey
      GroupName
      Modified
   End Enum

#End Region

End Class

Public NotInheritable Class GroupDateSchema
   Inherits Table

   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      ' enum here

      For Each intI In [Enum].GetValues(GetType(eField))
         Schema.SetupColumn(intI, _
            [Enum].GetName(GetType(eField), intI))
      Next

      Me.FileInfo.WsDefGet(SchemaKind.Standard)
      Me.FileInfo.SetIsWorksheet(True)
      Me.Schema.SetDefaultArray()

      ' Date and Time column
      Me.Schema.SetupColumn(1, FieldType.DateTime)

   End Sub

#Region "Enum"

   Friend Enum eField As Integer
      GroupName
      DateTime
      Deleted
   End Enum

#End Region

End Class

Public NotInheritable Class MailSchema
   Inherits Table


   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      ' Enum
      For Each intI In [Enum].GetValues((GetType(eField)))
         ' The [To] member needs brackets because To is a Visual Basic keyword. GetName still
         ' returns "To", so that column is named without the e prefix the other columns carry.
         Schema.SetupColumn(intI, _
            [Enum].GetName(GetType(eField), intI))
      Next

      Me.FileInfo.WsDefGet(SchemaKind.Standard)
      Me.Schema.SetDefaultArray()
      ' By enum position, 4 is eDateTime, 9 is eSequence and 6 is eBody, so these become date,
      ' numeric and binary columns.
      Me.Schema.SetupColumn(4, FieldType.DateTime)
      Me.Schema.SetupColumn(9, FieldType.Numeric)
      Me.Schema.SetupColumn(6, FieldType.Binary)

   End Sub

#Region "Enum"

   Friend Enum eField As Integer
      eAccount
      eUniqueID
      eFrom
      [To]
      eDateTime
      eSubject
      eBody
      eDeleted
      eRead
      eSequence
   End Enum

#End Region

End Class

#Region "clsFile"

Friend NotInheritable Class FileUndoSchema
   Inherits Table

   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      ' enum here

      Try

         ' An exception during setup is caught and dropped, so the constructor returns with only
         ' the columns configured before it. FileUndoSchema, UndoActionSchema, FileColumnSchema,
         ' ExcludeSchema, LayoutSchema and WordSchema all do this.
         For Each intI In [Enum].GetValues(GetType(eField))
            Schema.SetupColumn(intI, _
               [Enum].GetName(GetType(eField), intI))

         Next

         Me.FileInfo.WsDefGet(SchemaKind.Standard)
         Me.Schema.SetDefaultArray()

      Catch ex As Exception

      End Try

   End Sub

   ' The row editor under the names the paste and the results list use to empty the table.
   Friend ReadOnly Property Store() As RowEditor
      Get
         Return Counters
      End Get
   End Property

   ''' <summary>
   ''' Owner and Store both return Counters, so either name reaches the same row editor.
   ''' </summary>
   Friend ReadOnly Property Owner() As RowEditor
      Get
         Return Counters
      End Get
   End Property


#Region "Enum"

   Friend Enum eField As Integer
      ''' <summary>
      ''' Setting 0 explicitly matches the default, so the members run from 0 to 10 and Was_Indexed
      ''' is column 10.
      ''' </summary>
      Dir_Key_NAT = 0
      Dir_Key_HDV
      FileName_NAT
      FileName_PV
      Action
      File_Date
      File_Index
      Dir_Key_ORG
      Undo_Index
      File_Size
      Was_Indexed
   End Enum

#End Region


End Class

Friend NotInheritable Class UndoActionSchema
   Inherits Table

   Public Sub New()
      MyBase.New()
      ' enum
      Dim intI As Integer

      Try

         ' Creates sixteen columns, from Action at 0 through File_Date at 15. File_Date is column
         ' 15 here, while in FileUndoSchema it is column 5.
         For Each intI In [Enum].GetValues(GetType(eField))
            Schema.SetupColumn(intI, _
               [Enum].GetName(GetType(eField), intI))

         Next

         Me.FileInfo.WsDefGet(SchemaKind.Standard)
         Me.Schema.SetDefaultArray()

      Catch ex As Exception

      End Try

   End Sub


   Friend Enum eField As Integer
      Action
      Undo_Key
      Undo_Unique_Key
      Dir_Key_Orig
      Dir_Key_PV
      Dir_Key_Alt
      FileName_Orig
      FileName_PV
      Undo_File_Index
      DirName_Orig
      DirName_PV
      Can_Undo_TEMP
      Sync_Done
      DirName_NAT
      FileName_NAT
      File_Date
   End Enum

End Class
#End Region

Friend NotInheritable Class FileColumnSchema
   Inherits Table


   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      ' enum
      Try

         ' FileName_PV, File_Size, FileExt and File_Date become columns 0 to 3.
         For Each intI In [Enum].GetValues(GetType(eField))
            Schema.SetupColumn(intI, _
               [Enum].GetName(GetType(eField), intI))
         Next

         Me.FileInfo.WsDefGet(SchemaKind.Standard)
         Me.Schema.SetDefaultArray()

      Catch ex As Exception

      End Try

   End Sub


   Friend Enum eField As Integer
      FileName_PV
      File_Size
      FileExt
      File_Date
   End Enum

End Class

Public NotInheritable Class ItemColumnSchema
   Inherits Table

   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      ' Enum
      For Each intI In [Enum].GetValues(GetType(eField))
         Schema.SetupColumn(intI, _
            [Enum].GetName(GetType(eField), intI))
      Next

      Me.FileInfo.WsDefGet(SchemaKind.Standard)
      Me.Schema.SetDefaultArray()
      ' Column 2 is eUniqueID, so it is set as the search column. The sizing calls touch columns
      ' 2, 1 and 3, which are eUniqueID, eDateTime and eAccount; there is no call for eItem or
      ' eSequence.
      Me.Navigator.SearchColumnSet(2)

      Me.Buffers.Main.SetResizing(2, 0)
      Me.Buffers.Main.SetResizing(1, 0)
      Me.Buffers.Main.SetResizing(3, 0)

   End Sub

#Region "Enum"

   Friend Enum eField As Integer
      eItem
      eDateTime
      eUniqueID
      eAccount
      eSequence
   End Enum

#End Region

End Class

Public NotInheritable Class UrlSchema
   Inherits Table


   Public Sub New()
      MyBase.New()
      ' enum
      Dim intI As Integer

      For Each intI In [Enum].GetValues(GetType(eField))
         ' Holds a single column, URL, at index 0.
         Schema.SetupColumn(intI, _
            [Enum].GetName(GetType(eField), intI))
      Next

      Me.FileInfo.WsDefGet(SchemaKind.Standard)
      Me.Schema.SetDefaultArray()

   End Sub

#Region "Enum"

   Friend Enum eField As Integer
      URL
   End Enum

#End Region

End Class


Friend NotInheritable Class ExcludeSchema
   Inherits Table

   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      Try

         For Each intI In [Enum].GetValues(GetType(eField))
            Schema.SetupColumn(intI, _
               [Enum].GetName(GetType(eField), intI))
         Next

         Me.FileInfo.WsDefGet(SchemaKind.Standard)
         Me.Schema.SetDefaultArray()

      Catch ex As Exception

      End Try


   End Sub


   Friend Enum eField As Integer
      Path
      Exclude
   End Enum

End Class


Friend NotInheritable Class LayoutSchema
   Inherits Table

   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      Try
         ' Unlike the other schemas, this one loads the worksheet definition before creating its
         ' columns.
         Me.FileInfo.WsDefGet(SchemaKind.Standard)

         For Each intI In [Enum].GetValues(GetType(eField))
            Schema.SetupColumn(intI, _
               [Enum].GetName(GetType(eField), intI))
         Next

         Me.Schema.SetDefaultArray()

      Catch ex As Exception

      End Try


   End Sub

#Region "Enum"

   Friend Enum eField As Integer
      ControlName
      FieldIndex
      Top
      Left
      Bottom
      Height
      Width
      X
      Y
      SplitterDistance
      State
      ColWidth
   End Enum

#End Region

End Class


Friend NotInheritable Class WordSchema
   Inherits Table

   Public Sub New()
      MyBase.New()
      Dim intI As Integer

      Try

         For Each intI In [Enum].GetValues(GetType(eField))
            Schema.SetupColumn(intI, _
               [Enum].GetName(GetType(eField), intI))
         Next

         Me.FileInfo.WsDefGet(SchemaKind.Standard)
         Me.Schema.SetDefaultArray()
         ' Columns 1 and 2, Undo_Index and Word_Number, are changed to small integers after the
         ' default array is applied. The Word column gets no explicit type.
         Me.Schema.SetupColumn(1, FieldType.SmallInt)
         Me.Schema.SetupColumn(2, FieldType.SmallInt)

      Catch ex As Exception

      End Try

   End Sub

#Region "Enum"

   Friend Enum eField As Integer
      Word
      Undo_Index
      Word_Number
   End Enum

#End Region

End Class

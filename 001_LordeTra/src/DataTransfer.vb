#Region " Imports "

Imports System.IO
Imports System.Text
Imports System.Data.OleDb

#End Region

''' <summary>
''' Moves a Table's records between their stored form and the in-memory lists Job.Records,
''' Job.Modified2 and Job.Pending. OLE DB sources go through one shared command and connection.
''' Delimited, Csv and Lines files go through stream readers and writers, plain or gzip-compressed.
''' It also builds the statement text it runs and looks records up by key in the table's sorted key
''' list.
''' </summary>
Friend NotInheritable Class DataTransfer
	Implements IDisposable

#Region " Class Member Declarations "

	''' <summary>
	''' Slot count for the progress bar. ComputeProgressStep sets the bar's Maximum to it and
	''' divides the row total by it to get the update step. For example, 10000 rows give a step of
	''' 40, so 250 updates fill the bar.
	''' </summary>
	Private ProgressSteps As Object = 250
	''' <summary>
	''' Built by TryOpenConnection for the database kinds only; for Delimited, Csv and Lines it
	''' stays Nothing. The database methods open it when closed and usually close it again before
	''' returning.
	''' </summary>
	Friend Connection As OleDbConnection
	''' <summary>
	''' Plain-text reader used by ReadSourceFile when the file is not compressed. It is recreated
	''' after the progress pre-count so that parsing starts from the first character again.
	''' </summary>
	Private SourceReader As StreamReader
	''' <summary>
	''' Plain-text writer used by WriteTextFile when the file is not compressed; it is closed and
	''' cleared once every row has been written.
	''' </summary>
	Private TargetWriter As StreamWriter
	''' <summary>
	''' Duplicate counter appended to the key by SeekRecord and SeekFixedWidthRecord. A hit adds one
	''' and a miss resets it to 0. Unless KeepMatchIndex is set, it is reset to 0 at the end of
	''' every call.
	''' </summary>
	Friend MatchIndex As Integer = 0
	''' <summary>
	''' Same role as MatchIndex, but for SeekFixedWidthRecordByIndex only, governed by
	''' KeepKeyMatchIndex.
	''' </summary>
	Friend KeyMatchIndex As Integer = 0
	''' <summary>
	''' SeekRecord clears this at its start; the found state itself is written to
	''' Job.Storage.HasMatch.
	''' </summary>
	Friend HasMatch As Boolean = False
	''' <summary>
	''' End-of-data flag. Most entry points clear it at their start, and MoveNext sets it when its
	''' reader runs out of rows. IsDirty reads and writes the same field.
	''' </summary>
	Friend IsAtEnd As Boolean = False
	Friend Job As Table
	Friend KeepMatchIndex As Boolean = False
	Friend KeepKeyMatchIndex As Boolean = False
	''' <summary>
	''' Set by TryOpenConnection when the upper-cased stored connection string contains a fixed
	''' string-table token. When set, BuildSelectStatement and ExecuteValueQueries use their
	''' alternate form: the quote strings are stripped from the statement and the row limit moves
	''' into the filter part.
	''' </summary>
	Friend UsesQuery As Boolean = False
	''' <summary>
	''' Set after a child table (Job.Parent not Nothing) has read or written. Later calls then skip
	''' the file-exists check, and while Job.IsDirty is also set they keep the compressed streams
	''' open instead of reopening or deleting the file.
	''' </summary>
	Friend ReuseStreams As Boolean = False
	''' <summary>
	''' Four-character marker that WriteTextFile writes after a child table's rows in a compressed
	''' file. ReadSourceFile skips a line equal to it after trimming, or ends a child's read at it.
	''' </summary>
	Friend RecordMarker As String = Chr(252) & Chr(251) & Chr(250) & Chr(249)
	''' <summary>
	''' The same four characters as RecordMarker, in the same order, one per field. A reader
	''' compares its builder against them so it can stop as soon as the builder holds exactly the
	''' marker, without waiting for a terminator.
	''' </summary>
	Friend EndMarkerChar1 As Char = ChrW(252)
	Friend EndMarkerChar2 As Char = ChrW(251)
	Friend EndMarkerChar3 As Char = ChrW(250)
	Friend EndMarkerChar4 As Char = ChrW(249)
	''' <summary>
	''' Status label text saved by ComputeProgressStep before it fills in the placeholders.
	''' UpdateProgress formats from this saved copy each time, so the placeholders are still there
	''' for later updates.
	''' </summary>
	Private StatusTemplate As String = String.Empty
	''' <summary>
	''' Detail label counterpart of StatusTemplate, saved and reused in the same way.
	''' </summary>
	Private DetailTemplate As String = String.Empty
	''' <summary>
	''' One command reused for every statement. Each caller sets its Connection and CommandText just
	''' before running it, so no command text carries over between methods.
	''' </summary>
	Private Command As OleDbCommand
	''' <summary>
	''' Last statement built by BuildSelectStatement. ReadRecordFields appends it to the error
	''' message when a field cannot be converted.
	''' </summary>
	Private LastSelect As String = String.Empty
	''' <summary>
	''' Bottom of the compressed-file chain. DataFile sits under CompressionStream, which sits under
	''' CompressedReader or CompressedWriter. All four are fields so that a child table's call can
	''' leave them open for the next call.
	''' </summary>
	Friend DataFile As FileStream = Nothing
	Friend CompressionStream As System.IO.Compression.GZipStream = Nothing
	Friend CompressedReader As StreamReader = Nothing
	Friend CompressedWriter As StreamWriter = Nothing

#End Region

#Region " Constructors "

	''' <summary>
	''' Keeps the table this instance serves and creates the shared command. Outside debug mode a
	''' failure is reported and rethrown. In debug mode it is only shown, and the constructor
	''' returns with Command possibly still Nothing.
	''' </summary>
	Friend Sub New(ByVal job As Table)

		Try
			Me.Job = job
			Me.Command = New OleDbCommand
			' Mono's OleDbCommand finalizer throws and ends the process; Dispose frees the command.
			GC.SuppressFinalize(Me.Command)
		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
			End If
		End Try

	End Sub

#End Region

#Region " Other names "

	' Other classes reach this one under words of their own; each name hands on to the member
	' that does the work.

	''' <summary>Set by the OLE DB readers; the text kinds connect on their own.</summary>
	Friend AutoConnect As Boolean = True
	''' <summary>
	''' Reader held open between MoveNext calls; Nothing means the next MoveNext runs a fresh
	''' select.
	''' </summary>
	Private RowReader As OleDbDataReader = Nothing

	''' <summary>Clearing it lifts the end-of-data guard after a record was added (see IsAtEnd).</summary>
	Friend Property IsDirty() As Boolean
		Get
			Return Me.IsAtEnd
		End Get
		Set(ByVal value As Boolean)
			Me.IsAtEnd = value
		End Set
	End Property

	''' <summary>
	''' Prepare and Configure both forward to TryOpenConnection with the same flag, so they differ
	''' only in the name callers use.
	''' </summary>
	Friend Function Prepare(ByVal Rethrow As Boolean) As Boolean
		Return Me.TryOpenConnection(Rethrow)
	End Function

	Friend Function Configure(ByVal Rethrow As Boolean) As Boolean
		Return Me.TryOpenConnection(Rethrow)
	End Function

	Friend Sub ColumnClick(ByVal lv As System.Windows.Forms.ListView, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
		Me.SortListView(lv, e)
	End Sub

	''' <summary>
	''' Besides returning the step, ComputeProgressStep resets the progress bar and rewrites the
	''' journal labels. Call it once, before the updates start.
	''' </summary>
	Friend Function GetProgressStep(ByVal Total As Integer) As Integer
		Return Me.ComputeProgressStep(Total)
	End Function

	Friend Sub ShowProgress(ByVal Current As Integer, ByVal Total As Integer, ByVal Finished As Boolean)
		Me.UpdateProgress(Current, Total, Finished)
	End Sub

	''' <summary>Reads the stored file again and gives its record count (see RowEditor.GetRowIndex).</summary>
	Friend Function ReadRowIndex() As Integer
		' Goes through ExecuteImport, so the record lists are rebuilt and Job.Cursor (or the
		' parent's cursor) is overwritten. Failures come back as -1, or as an exception outside
		' debug mode.
		Return Me.ExecuteImport()
	End Function

	''' <summary>True when the connection goes through the Jet or ACE provider.</summary>
	Friend ReadOnly Property IsJet() As Boolean
		Get
			' A Nothing connection, which is the case for every text kind, reads as False. The
			' provider name is matched by prefix and case is ignored.
			If Me.Connection Is Nothing Then Return False
			Return Me.Connection.Provider.StartsWith("Microsoft.Jet", StringComparison.OrdinalIgnoreCase) Or Me.Connection.Provider.StartsWith("Microsoft.ACE", StringComparison.OrdinalIgnoreCase)
		End Get
	End Property

	''' <summary>
	''' Steps the open source's reader to its next row; the first call opens the reader on the
	''' table's select statement. False at the end of the rows, and the reader is closed.
	''' </summary>
	Friend Function MoveNext() As Boolean
		' The connection is opened here if it is closed. The statement is the same one
		' ReadRowsFromSource builds.
		If Me.RowReader Is Nothing Then
			If Me.Connection.State = ConnectionState.Closed Then Me.Connection.Open()
			Me.Command.Connection = Me.Connection
			Me.Command.CommandText = Me.BuildSelectStatement()
			Me.RowReader = Me.Command.ExecuteReader()
		End If
		If Me.RowReader.Read() Then Return True
		' Clearing the reader means that a further call runs the select again and starts over from
		' the first row.
		Me.RowReader.Close()
		Me.RowReader = Nothing
		Me.IsAtEnd = True
		Return False
	End Function

	''' <summary>Adds the reader's current row to the records; gives its record index, or -1.</summary>
	Friend Function ReadRecord(ByVal FirstRow As Boolean) As Integer
		' ReadRecordFields does not return -1 when it drops a row for a failed required-field
		' check. In that case the index given is that of the last record added earlier, or -1 when
		' there is none.
		If Me.ReadRecordFields(Me.RowReader, FirstRow) = -1 Then Return -1
		Return Me.Job.Records.Count - 1
	End Function

#End Region

#Region " IDisposable Implementation "

	Public Sub Dispose() Implements IDisposable.Dispose

		Try

			' The writer is disposed before DataFile so that its buffered text is flushed through
			' the gzip stream while the file is still open. Each field is cleared after disposal,
			' so a second Dispose finds nothing left to release.
			If Not Me.CompressedWriter Is Nothing Then
				Me.CompressedWriter.Dispose()
				Me.CompressedWriter = Nothing
			End If

			If Not Me.DataFile Is Nothing Then
				Me.DataFile.Dispose()
				Me.DataFile = Nothing
			End If

			If Not Me.Command Is Nothing Then
				Me.Command.Dispose()
				Me.Command = Nothing
			End If

			If Not Me.Connection Is Nothing Then
				Me.Connection.Dispose()
				Me.Connection = Nothing
			End If

			If Not Me.SourceReader Is Nothing Then
				Me.SourceReader.Dispose()
				Me.SourceReader = Nothing
			End If

			If Not Me.TargetWriter Is Nothing Then
				Me.TargetWriter.Dispose()
				Me.TargetWriter = Nothing
			End If

			If Not Me.CompressionStream Is Nothing Then
				Me.CompressionStream.Dispose()
				Me.CompressionStream = Nothing
			End If

			If Not Me.CompressedReader Is Nothing Then
				Me.CompressedReader.Dispose()
				Me.CompressedReader = Nothing
			End If

			GC.SuppressFinalize(Me)

		Catch ex As Exception

		End Try

	End Sub

#End Region

#Region " Methods "

	''' <summary>
	''' Builds, but does not open, the OLE DB connection for the database kinds, and recomputes
	''' UsesQuery. A stored connection string is used as it is. Otherwise one is assembled from
	''' fixed string-table parts, the folder and the file name. Errors give False. Rethrow only
	''' makes the handler report them in debug mode as well; it never rethrows.
	''' </summary>
	Friend Function TryOpenConnection(ByVal Rethrow As Boolean) As Boolean

		Dim mConnectionString As String
		Dim mIndex As Integer

		Try

			Me.IsAtEnd = False

			' Delimited, Csv and Lines are read with stream readers, so no connection is built for
			' them and the method goes straight to the UsesQuery check.
			If Not (Me.Job.FileInfo.GetKind() = Table.SchemaKind.Delimited) And Not (Me.Job.FileInfo.GetKind() = Table.SchemaKind.Csv) And Not (Me.Job.FileInfo.GetKind() = Table.SchemaKind.Lines) Then

				Try
					If Me.Job.FileInfo.GetKind() = Table.SchemaKind.Excel Or Me.Job.FileInfo.GetKind() = Table.SchemaKind.DBase Then
						' For Excel and DBase the table name is the file name up to its last
						' separator character, found by scanning from the end. With s as the
						' separator, "AsBsC" gives "AsB". A name without the separator throws. A
						' separator only at position 0 matches before the zero check and gives an
						' empty name.
						For mIndex = Me.Job.FileInfo.GetFileName().Length - 1 To 0 Step -1
							If Me.Job.FileInfo.GetFileName().Substring(mIndex, 1) = StringTable.GetString(-1894293728) Then
								Me.Job.FileInfo.SetTableName(Me.Job.FileInfo.GetFileName().Substring(0, mIndex))
								Exit For
							End If
							If mIndex = 0 Then
								Throw New InvalidOperationException(StringTable.GetString(-1894285907))
							End If
						Next mIndex
					End If

					' Every case below builds a connection string only when the stored one is
					' empty.
					mConnectionString = Me.Job.FileInfo.GetConnectionString()

					Select Case Me.Job.FileInfo.GetKind()
						Case Table.SchemaKind.DBase
							If mConnectionString = String.Empty Then
								mConnectionString = StringTable.GetString(-1894285876) & Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894286053)
							End If
						Case Table.SchemaKind.Excel
							If mConnectionString = String.Empty Then
								mConnectionString = StringTable.GetString(-1894285962) & Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName() & StringTable.GetString(-1894286014)
							End If
						Case Table.SchemaKind.Access
							If mConnectionString = String.Empty Then
								If Me.Job.FileInfo.GetFileName() = String.Empty Then
									Throw New InvalidOperationException(StringTable.GetString(-1894285671))
								End If
								mConnectionString = StringTable.GetString(-1894285776) & Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName()
							End If
							' Clearing Recreate keeps WriteToDatabase from deleting and recreating
							' an Access file unless something sets it again.
							Me.Job.FileInfo.Options.Recreate = False
						' These kinds cannot be assembled from a folder and file name, so they
						' need a stored connection string.
						Case Table.SchemaKind.SqlServer, Table.SchemaKind.OleDb
							If mConnectionString = String.Empty Then
								Throw New InvalidOperationException(StringTable.GetString(-1894285722))
							End If
						Case Else
							Throw New InvalidOperationException(StringTable.GetString(-1894285402))
					End Select

					If mConnectionString <> String.Empty Then
						Try
							Me.Connection = New OleDbConnection(mConnectionString)
						Catch ex As Exception
							' The same reporting rule applies in all three handlers of this
							' method. Outside debug mode, or when Rethrow is set, the error goes
							' to HandleException; in debug mode otherwise it goes to
							' ShowDebugMessage. The result is False either way.
							If Not Me.Job.ErrorHandler.DebugMode Or Rethrow Then
								Me.Job.ErrorHandler.HandleException(ex)
								Return False
							End If
							ErrorLogger.ShowDebugMessage(ex, String.Empty)
							Return False
						End Try
					End If

				Catch ex As Exception
					If Not Me.Job.ErrorHandler.DebugMode Or Rethrow Then
						Me.Job.ErrorHandler.HandleException(ex)
						Return False
					End If
					ErrorLogger.ShowDebugMessage(ex, String.Empty)
					Return False
				End Try

			End If

			Me.UsesQuery = False
			' UsesQuery is derived from the stored connection string, not from one assembled
			' above, so an assembled string never sets it.
			If Me.Job.FileInfo.GetConnectionString().ToUpper().Contains(StringTable.GetString(-1894285332)) Then Me.UsesQuery = True
			Return True

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Or Rethrow Then
				Me.Job.ErrorHandler.HandleException(ex)
				Return False
			End If
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
			Return False
		End Try

	End Function

	''' <summary>
	''' Loads every record of the table and stores the count as the cursor. Text kinds go through
	''' ReadSourceFile. Database kinds first probe every field with ExecuteValueQueries, then read
	''' the rows. Transaction items are loaded before that and saved back in a Finally, so the save
	''' also runs when a step fails or returns early.
	''' </summary>
	Friend Function ExecuteImport() As Integer

		Dim mResult As Integer

		Try
			Me.Job.FileInfo.Control.SetCancelled(False)
			Me.IsAtEnd = False

			' A child table reads from its parent's delimited file, so a child of any other kind
			' is refused.
			If Me.Job.Parent IsNot Nothing AndAlso Me.Job.FileInfo.GetKind() <> Table.SchemaKind.Delimited Then
				Throw New InvalidOperationException(StringTable.GetString(-1894285350))
			End If

			Select Case Me.Job.FileInfo.GetKind()
				Case Table.SchemaKind.Csv, Table.SchemaKind.Delimited, Table.SchemaKind.Lines
					' An unreadable file returns -1 before any cursor is touched.
					If Not Me.Job.FileInfo.IsReadable() Then Return -1
					If Me.Job.FileInfo.IsReadable() Then
						mResult = Me.ReadSourceFile()
					Else
						mResult = -1
					End If
				Case Else
					Me.Job.Transaction.LoadItemsFromOwner()
					Try
						If Not Me.ExecuteValueQueries() Then
							Return -1
						End If
						If Me.Job.FileInfo.GetKind() = Table.SchemaKind.OleDb Then
							mResult = Me.NoOperation()
						Else
							mResult = Me.ReadRowsFromSource()
						End If
					Finally
						Me.Job.Transaction.SaveItemsToOwner()
					End Try
			End Select

			' For a child table the count goes to the parent's cursor, and this table's own Cursor
			' keeps its old value.
			If Me.Job.Parent IsNot Nothing Then
				Me.Job.Parent.Cursor = mResult
				Return mResult
			End If

			Me.Job.Cursor = mResult

		Catch ex As Exception
			' The table is marked pending on any failure. Outside debug mode the error is then
			' rethrown with only its message kept.
			Me.Job.IsPending = True
			If Not Me.Job.ErrorHandler.DebugMode Then
				mResult = -1
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mResult = -1
			End If
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Writes all records to the target. Delimited and Lines go through WriteTextFile. SqlServer
	''' and Access go through WriteToDatabase inside the same Transaction load/save bracket as
	''' ExecuteImport, after ExecuteValueQueries has probed the fields. Other database kinds call
	''' WriteToDatabase directly, with AppendChunk forced to False.
	''' </summary>
	Friend Function WriteData(ByVal AppendChunk As Boolean) As Integer

		Dim mResult As Integer

		Try
			Me.IsAtEnd = False

			' Binary columns are allowed only in Delimited files, the only kind that writes
			' length-prefixed values.
			If Me.Job.Schema.HasBinaryColumns() And Not (Me.Job.FileInfo.GetKind() = Table.SchemaKind.Delimited) Then
				Throw New InvalidOperationException(StringTable.GetString(-1894285531))
			End If

			Select Case Me.Job.FileInfo.GetKind()
				Case Table.SchemaKind.Csv
					' Csv is not written by this class; asking for it throws, and outside debug
					' mode the error is reported and rethrown.
					Throw New InvalidOperationException(StringTable.GetString(-1894285496))
				Case Table.SchemaKind.Delimited, Table.SchemaKind.Lines
					mResult = Me.WriteTextFile()
				Case Table.SchemaKind.SqlServer, Table.SchemaKind.Access
					Me.Job.Transaction.LoadItemsFromOwner()
					Try
						If Not Me.ExecuteValueQueries() Then
							Return -1
						End If
						mResult = Me.WriteToDatabase(AppendChunk)
					Finally
						Me.Job.Transaction.SaveItemsToOwner()
					End Try
				Case Else
					mResult = Me.WriteToDatabase(False)
			End Select

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mResult = -1
			End If
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Checks that each named schema field can be selected from the source by running a one-field
	''' select and closing its reader at once. A failing field throws unless IgnoreMissing is set.
	''' In that case its name is cleared: BuildValueList, BuildInsertStatement and
	''' BuildCreateTableStatement then skip it, and BuildSelectStatement puts a fixed entry in its
	''' place. The connection is opened here and closed at the end.
	''' </summary>
	Friend Function ExecuteValueQueries() As Boolean

		Dim mReader As OleDbDataReader = Nothing
		Dim mSelectCommand As String = String.Empty
		Dim mResult As Boolean = True
		Dim mIndex As Integer
		Dim mFieldName As String
		Dim mSource As String
		Dim mPosition As Integer
		Dim mTablePart As String

		Try
			Me.IsAtEnd = False

			If Me.Connection Is Nothing Then
				If Me.Job.FileInfo.GetFileName() <> String.Empty Then
					Throw New InvalidOperationException(StringTable.GetString(-1894287109) & Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName())
				End If
				Throw New InvalidOperationException(StringTable.GetString(-1894287144) & Me.Job.FileInfo.GetConnectionString())
			End If

			If Me.Connection.State = ConnectionState.Closed Then Me.Connection.Open()
			If Me.Connection.State = ConnectionState.Closed Then Me.Connection.Open()

			For mIndex = 0 To Me.Job.Schema.Fields.Names.Count - 1
				If Me.Job.Schema.Fields.Names(mIndex).ToString() <> String.Empty Then

					mFieldName = CStr(Me.Job.Schema.Fields.Names(mIndex))

					' A name holding the separator string is split at its first occurrence into a
					' table part and a column part, each wrapped in the quote strings with a fixed
					' joining string between them. A separator at position 0 leaves the name
					' untouched and unquoted.
					If mFieldName.Contains(StringTable.GetString(-1894293728)) Then
						mPosition = mFieldName.IndexOf(StringTable.GetString(-1894293728))
						If mPosition > 0 Then
							mTablePart = StringTable.GetString(-1894293752) & mFieldName.Substring(0, mPosition) & StringTable.GetString(-1894287322)
							mFieldName = mTablePart & StringTable.GetString(-1894293752) & mFieldName.Substring(mPosition + 1, mFieldName.Length - mPosition - 1) & StringTable.GetString(-1894293760)
						End If
					Else
						mFieldName = StringTable.GetString(-1894293752) & mFieldName & StringTable.GetString(-1894293760)
					End If

					' The source must be set before any field can be probed. It is formatted again
					' for every field, with the same result each time.
					If Me.Job.FileInfo.GetSource() Is Nothing Then
						Throw New InvalidOperationException(StringTable.GetString(-1894287335))
					End If

					mSource = Me.FormatSourceList()

					' For SqlServer the quote strings are removed from both the field and the
					' source. With UsesQuery a different prefix is used and a fixed suffix follows
					' the source.
					If Me.Job.FileInfo.GetKind() = Table.SchemaKind.SqlServer Then
						mFieldName = mFieldName.Replace(StringTable.GetString(-1894293752), String.Empty)
						mFieldName = mFieldName.Replace(StringTable.GetString(-1894293760), String.Empty)
						mSource = mSource.Replace(StringTable.GetString(-1894293752), String.Empty)
						mSource = mSource.Replace(StringTable.GetString(-1894293760), String.Empty)
						If Me.UsesQuery Then
							mSelectCommand = StringTable.GetString(-1894287246) & mFieldName & StringTable.GetString(-1894287264) & mSource & StringTable.GetString(-1894287273)
						Else
							mSelectCommand = StringTable.GetString(-1894286913) & mFieldName & StringTable.GetString(-1894287264) & mSource
						End If
					Else
						mSelectCommand = StringTable.GetString(-1894286913) & mFieldName & StringTable.GetString(-1894287264) & mSource
					End If

					Me.Command.Connection = Me.Connection
					Me.Command.CommandText = mSelectCommand

					Try
						mReader = Me.Command.ExecuteReader()
					Catch ex As Exception
						' Without IgnoreMissing the error names the failing statement and the
						' provider's message. With it, the field is blanked so the rest of the job
						' carries on without it.
						If Not Me.Job.FileInfo.IgnoreMissing Then
							Throw New InvalidOperationException(StringTable.GetString(-1894286933) & mSelectCommand & StringTable.GetString(-1894286963) & ex.Message)
						End If
						Me.Job.Schema.Fields.Names(mIndex) = String.Empty
					End Try

					If mReader IsNot Nothing Then
						mReader.Close()
					End If

				End If
			Next mIndex

			' Leaves the connection closed for the caller, which opens it again when needed.
			Me.Connection.Close()

		Catch ex As Exception
			' The probe's connection is closed on every failure, whichever step threw.
			If Me.Connection IsNot Nothing Then Me.Connection.Close()
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mResult = False
			End If
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Returns the source text unchanged, except when it contains the list separator but neither
	''' the opening quote nor the first of two pass-through strings; then it is rewritten into a
	''' quoted list. Pass-through characters are copied as they are and quote characters are
	''' dropped. Padding characters right after a separator are skipped. The first kept character is
	''' preceded by the opening quote, and the closing quote ends the result.
	''' </summary>
	Private Function FormatSourceList() As String

		Dim mSource As String
		Dim mFirst As Boolean
		Dim mResult As String
		Dim mAfterSeparator As Boolean
		Dim mIndex As Integer

		Try
			If Me.Job.FileInfo.GetSource().Contains(StringTable.GetString(-1894293736)) And Not Me.Job.FileInfo.GetSource().Contains(StringTable.GetString(-1894293752)) And Not Me.Job.FileInfo.GetSource().Contains(StringTable.GetString(-1894293656)) Then

				mSource = Me.Job.FileInfo.GetSource().Trim()
				mResult = String.Empty
				mAfterSeparator = False
				mFirst = True

				For mIndex = 0 To mSource.Length - 1
					' The two pass-through strings are appended as they are and do not clear the
					' after-separator state.
					If Not (mSource.Substring(mIndex, 1) = StringTable.GetString(-1894293656) Or mSource.Substring(mIndex, 1) = StringTable.GetString(-1894309158)) Then

						If mSource.Substring(mIndex, 1) = StringTable.GetString(-1894293752) Or mSource.Substring(mIndex, 1) = StringTable.GetString(-1894293760) Then
							Continue For
						End If

						' Only the padding string, the one the seek methods pad keys with, can be
						' skipped here, since the pass-through strings never reach this test. With
						' s as the separator and p as padding, "AspB" becomes opening quote, A,
						' the joining string, B and closing quote.
						If Not (mAfterSeparator And (mSource.Substring(mIndex, 1) = StringTable.GetString(-1894310039) Or mSource.Substring(mIndex, 1) = StringTable.GetString(-1894293656) Or mSource.Substring(mIndex, 1) = StringTable.GetString(-1894309158))) Then
							mAfterSeparator = False
							If mFirst Then
								mResult &= StringTable.GetString(-1894293752)
								mFirst = False
							End If
							If mSource.Substring(mIndex, 1) = StringTable.GetString(-1894293736) Then
								' Trim drops any whitespace collected before the separator, so the
								' joining string follows the name directly.
								mResult = mResult.Trim()
								mResult &= StringTable.GetString(-1894286975)
								mAfterSeparator = True
							Else
								mResult &= mSource.Substring(mIndex, 1)
							End If
						End If
					Else
						mResult &= mSource.Substring(mIndex, 1)
					End If
				Next mIndex

				Return mResult & StringTable.GetString(-1894293760)
			End If

			Return Me.Job.FileInfo.GetSource()

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				Return String.Empty
			End If
		End Try

	End Function

	''' <summary>
	''' Reads every row of a database source into fresh Records and Modified2 lists. It needs a
	''' source, a provider, an existing file (except for SqlServer), an open connection and valid
	''' relations. When a journal form exists it first counts rows to size the progress. Rows go
	''' through ReadRecordFields, and reading stops at the record limit. The result is
	''' Records.Count, or -1.
	''' </summary>
	Friend Function ReadRowsFromSource() As Integer

		Dim mRecordCount As Integer = -1
		Dim mReader As OleDbDataReader = Nothing
		Dim mPathChecked As Boolean
		Dim mProgressStep As Integer
		Dim mTotalRows As Integer
		Dim mSelectCommand As String
		Dim mFirstRow As Boolean

		Try
			Me.Job.Records = New ObjectList
			Me.Job.Modified2 = New ObjectList

			Try
				' An empty source is shown and gives -1 in every mode, without going through the
				' error handler.
				If Me.Job.FileInfo.GetSource() = String.Empty Then
					Throw New InvalidOperationException(StringTable.GetString(-1894286854) & Me.Job.FileInfo.GetTableName())
				End If
			Catch ex As Exception
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				Return -1
			End Try

			If Me.Connection.Provider <> String.Empty Then

				mPathChecked = True

				Try
					' SqlServer has no local file, so the existence check is skipped for it.
					If Me.Job.FileInfo.GetKind() <> Table.SchemaKind.SqlServer AndAlso Not MyAccessors.GetComputer().FileSystem.FileExists(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName()) Then
						Try
							Throw New InvalidOperationException(StringTable.GetString(-1894287044) & Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName() & StringTable.GetString(-1894287088))
						Catch ex As Exception
							If Not Me.Job.ErrorHandler.DebugMode Then
								Me.Job.ErrorHandler.HandleException(ex)
								Throw New InvalidOperationException(ex.Message)
							Else
								ErrorLogger.ShowDebugMessage(ex, String.Empty)
								Return -1
							End If
						End Try
					End If
				Catch ex As Exception
					If Not Me.Job.ErrorHandler.DebugMode Then
						Me.Job.ErrorHandler.HandleException(ex)
						Throw New InvalidOperationException(ex.Message)
					Else
						ErrorLogger.ShowDebugMessage(ex, String.Empty)
						Return -1
					End If
				End Try

				If Not mPathChecked Then Return mRecordCount

				Try
					' In debug mode a failed open shows the table name, the message and the stack,
					' breaks into an attached debugger, and then carries on with the connection as
					' it is.
					If Me.Connection.State = ConnectionState.Closed Then Me.Connection.Open()
				Catch ex As Exception
					If Not Me.Job.ErrorHandler.DebugMode Then
						Throw New InvalidOperationException(ex.Message)
					End If
					MessageDialog.ShowMessage(StringTable.GetString(-1894286991) & Me.Job.FileInfo.GetTableName() & StringTable.GetString(-1894287025) & ex.Message & StringTable.GetString(-1894286676) & ex.StackTrace)
					Debugger.Break()
				End Try

				' Relations.Validate runs with the connection open; a failure closes it and
				' returns -1.
				If Not Me.Job.Relations.Validate() Then
					Me.Connection.Close()
					Return -1
				End If

				mTotalRows = 0
				mProgressStep = 0

				' Counting costs an extra query, so it runs only when a journal form is there to
				' show progress.
				If Me.Job.Journal.GetForm() IsNot Nothing Then
					mTotalRows = Me.CountSourceRows()
					If mTotalRows = -1 Then
						Return -1
					End If
					mProgressStep = Me.ComputeProgressStep(mTotalRows)
				End If

				mSelectCommand = Me.BuildSelectStatement()

				Me.Command.Connection = Me.Connection
				Me.Command.CommandText = mSelectCommand

				Try
					mReader = Me.Command.ExecuteReader()
				Catch ex As Exception
					If Not Me.Job.ErrorHandler.DebugMode Then
						Me.Job.ErrorHandler.HandleException(ex)
						Throw New InvalidOperationException(ex.Message)
					Else
						ErrorLogger.ShowDebugMessage(ex, StringTable.GetString(-1894286687) & mSelectCommand & StringTable.GetString(-1894286697))
						Return -1
					End If
				End Try

				Try
					mFirstRow = True
					While mReader.Read()

						' mRecordCount starts at -1, so the first row makes it 0. The 1000-row
						' check therefore also fires on the first row, then on rows 1000, 2000 and
						' so on.
						mRecordCount = mRecordCount + 1

						' This file can be large so we allow the interface to recover intermittently
						Try
							If mRecordCount Mod 1000 = 0 Then

								Application.DoEvents()

								If Me.Job.FileInfo.Control.IsCancelled() Then
									Me.Job.FileInfo.Control.SetCancelled(False)
									mReader.Close()
									Me.Connection.Close()
									Return -1
								End If
							End If

							' ReadRecordFields returns -1 only in debug mode. Outside it, a field
							' error arrives here as an exception.
							If Me.ReadRecordFields(mReader, mFirstRow) = -1 Then
								Throw New InvalidOperationException(StringTable.GetString(-1894286597))
							End If

						Catch ex As Exception
							If Not Me.Job.ErrorHandler.DebugMode Then
								Me.Job.ErrorHandler.HandleException(ex)
								Throw New InvalidOperationException(ex.Message)
							Else
								ErrorLogger.ShowDebugMessage(ex, String.Empty)
								mReader.Close()
								Me.Connection.Close()
								Return -1
							End If
						End Try

						mFirstRow = False

						' mProgressStep stays 0 without a journal form and is -1 after a
						' ComputeProgressStep error, so the > 0 test keeps Mod away from both.
						If mProgressStep > 0 AndAlso mRecordCount Mod mProgressStep = 0 Then
							Me.UpdateProgress(mRecordCount, mTotalRows, False)
						End If

						' The counter is zero-based, hence the + 1. With a limit of 50 the loop
						' exits after the row where mRecordCount is 49, which is the 50th row.
						' Rows skipped by ReadRecordFields still count toward the limit.
						If Me.Job.FileInfo.Control.GetRecordLimit() > 0 And mRecordCount + 1 >= Me.Job.FileInfo.Control.GetRecordLimit() Then
							Exit While
						End If

					End While

					' The result is taken from Records.Count, not from the counter, because
					' ReadRecordFields can drop rows that fail a required-field check.
					mRecordCount = Me.Job.Records.Count

				Catch ex As Exception
					If Not Me.Job.ErrorHandler.DebugMode Then
						Me.Job.ErrorHandler.HandleException(ex)
						Throw New InvalidOperationException(ex.Message)
					End If
					' In debug mode the error is replaced by one that names the table, so the
					' row-level detail shown earlier is not repeated.
					Throw New InvalidOperationException(StringTable.GetString(-1894286786) & Me.Job.FileInfo.GetTableName() & StringTable.GetString(-1894287025))
				End Try

				If mProgressStep > 0 Then
					Me.UpdateProgress(mRecordCount, mTotalRows, True)
				End If

				mReader = Nothing

				Me.Connection.Close()
				Return mRecordCount

			End If

			' Reached only with an empty provider, since the branch above always returns.
			If Me.Connection.Provider = String.Empty Then
				Try
					Throw New InvalidOperationException(StringTable.GetString(-1894286834) & Me.Job.FileInfo.GetTableName())
				Catch ex As Exception
					ErrorLogger.ShowDebugMessage(ex, String.Empty)
					Return -1
				End Try
			End If

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mRecordCount = -1
			End If
		End Try

		Return mRecordCount

	End Function

	Friend Function NoOperation() As Integer

	End Function

	''' <summary>
	''' Parses a Delimited, Csv or Lines file into Job.Records. It opens a plain or gzip reader and,
	''' for the progress bar, pre-counts terminators and reopens. It then reads the header to map
	''' schema fields to file columns; Lines maps field i to column i. After that it reads one
	''' record per terminator, splits it, and places the fields into Pending through the column map.
	''' Compressed files may hold length-prefixed binary or encoded fields. A child table leaves its
	''' streams open and sets ReuseStreams; otherwise the Finally closes them.
	''' </summary>
	Friend Function ReadSourceFile() As Integer

		Dim mProgressStep As Integer
		Dim mLastChar As Integer
		Dim mUnquoted As Boolean = False

		' Without reuse, stream fields left from an earlier call are only cleared here; the
		' streams are then opened afresh below.
		If Not Me.ReuseStreams Then
			Me.DataFile = Nothing
			Me.CompressionStream = Nothing
			Me.CompressedReader = Nothing
		End If

		Dim mRecordCount As Integer = 0

		Dim mBinaryTypes As ArrayList
		Dim mHeaders As ObjectList
		Dim mHasBinary As Boolean
		Dim mMissing As ArrayList
		Dim mToken As String
		Dim mLineCount As Integer
		Dim mLine As String
		Dim mPosition As Integer
		Dim mColumnMap As ArrayList
		Dim mChar As Integer
		Dim mBuilder As StringBuilder
		Dim mIndex As Integer
		Dim mInQuotes As Boolean
		Dim mHasUnmatched As Boolean
		Dim mFound As Boolean
		Dim mFieldIndex As Integer
		Dim mFieldName As String
		Dim mHeaderIndex As Integer
		Dim mHeader As String
		Dim mMessage As String
		Dim mMarker As String
		Dim mFields As ObjectList
		Dim mAttempts As Integer
		Dim mMissingRequired As Boolean
		Dim mRowBuilder As StringBuilder
		Dim mRow As ObjectList
		Dim mColumn As Integer
		Dim mIsBinary As Boolean
		Dim mDigit As Integer
		Dim mLength As Integer
		Dim mDecoded As String
		Dim mMore As StringBuilder
		Dim mLastSeparator As Integer
		Dim mSourceColumn As Integer

		Try

			' Compression and encoding are supported only for Delimited, and encoding also
			' requires compression.
			If Me.Job.FileInfo.IsCompressed() AndAlso Me.Job.FileInfo.GetKind() <> Table.SchemaKind.Delimited Then
				Throw New InvalidOperationException(StringTable.GetString(-1894286777))
			End If
			If Me.Job.FileInfo.IsEncoded() AndAlso Me.Job.FileInfo.GetKind() <> Table.SchemaKind.Delimited Then
				Throw New InvalidOperationException(StringTable.GetString(-1894286350))
			End If
			If Me.Job.FileInfo.IsEncoded() And Not Me.Job.FileInfo.IsCompressed() Then
				Throw New InvalidOperationException(StringTable.GetString(-1894286567))
			End If

			mHeaders = New ObjectList

			' A reuse call skips the file check because it reads from streams opened by an earlier
			' call.
			If Not Me.ReuseStreams AndAlso Not MyAccessors.GetComputer().FileSystem.FileExists(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName()) Then
				Throw New InvalidOperationException(StringTable.GetString(-1894287044) & Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName() & StringTable.GetString(-1894287088))
			End If

			If Me.Job.FileInfo.IsCompressed() Then
				' The compressed chain is opened anew unless this is a reuse call on a dirty
				' table. In that case reading goes on from where the previous call stopped.
				If Not Me.ReuseStreams Or Not Me.Job.IsDirty Then
					Try
						Me.DataFile = New FileStream(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName(), FileMode.OpenOrCreate, FileAccess.Read, FileShare.Read)
					Catch ex As Exception
						Throw
					End Try
					Me.CompressionStream = New System.IO.Compression.GZipStream(Me.DataFile, System.IO.Compression.CompressionMode.Decompress)
					Me.CompressedReader = New StreamReader(Me.CompressionStream)
				End If
			Else
				Me.SourceReader = New StreamReader(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName())
			End If

			' A child table takes its parent's schema, so its fields map against the shared file's
			' columns.
			If Me.Job.Parent IsNot Nothing Then
				Me.Job.Schema = Me.Job.Parent.Schema
			End If

			mLineCount = 0
			' Terminators are counted over the whole file to size the bar. The reader is then
			' rebuilt, a fresh FileStream and GZipStream when compressed, because the pass has
			' consumed the stream. A reuse call on a dirty table skips the count and only discards
			' buffered data.
			If Me.Job.Journal.GetForm() IsNot Nothing AndAlso Me.Job.Journal.GetProgressBar() IsNot Nothing Then
				If Me.Job.FileInfo.IsCompressed() Then
					If Not Me.ReuseStreams Or Not Me.Job.IsDirty Then
						While Me.CompressedReader.Peek() >= 0
							If Me.CompressedReader.Read() = TextFormatHelper.PlaceholderCodeB Then mLineCount = mLineCount + 1
						End While
						Me.CompressedReader.Dispose()
						Me.DataFile = New FileStream(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName(), FileMode.OpenOrCreate, FileAccess.Read, FileShare.Read)
						Me.CompressionStream = New System.IO.Compression.GZipStream(Me.DataFile, System.IO.Compression.CompressionMode.Decompress)
						Me.CompressedReader = New StreamReader(Me.CompressionStream)
					End If
					Me.CompressedReader.DiscardBufferedData()
				Else
					While Me.SourceReader.Peek() >= 0
						If Me.SourceReader.Read() = TextFormatHelper.PlaceholderCodeB Then mLineCount = mLineCount + 1
					End While
					Me.SourceReader.Dispose()
					Me.SourceReader = New StreamReader(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName())
					Me.SourceReader.DiscardBufferedData()
				End If
				Me.Job.Journal.GetProgressBar().Minimum = 0
				Me.Job.Journal.GetProgressBar().Maximum = mLineCount
				Me.Job.Journal.GetProgressBar().Value = 0
				' The bar moves in steps of a 25th of the line count, at least 1. For example,
				' 1000 lines give a step of 40.
				mProgressStep = CInt(mLineCount / 25)
				If mProgressStep = 0 Then mProgressStep = 1
				Me.Job.Journal.GetProgressBar().Visible = True
			End If

			mPosition = 0
			mToken = String.Empty

			Select Case Me.Job.FileInfo.GetKind()

				Case Table.SchemaKind.Delimited

					' The Delimited header is everything up to the first PlaceholderCodeB. Each
					' PlaceholderCharA-separated token is unquoted and stored upper-cased. With a
					' as PlaceholderCharA, "NAMEaAGEa" gives NAME and AGE, because a separator in
					' the last position does not add an empty name; "NAMEaaAGE" gives NAME, an
					' empty name and AGE.
					mBuilder = New StringBuilder(99)

					If Me.Job.FileInfo.IsCompressed() Then
						Try
							While Me.CompressedReader.Peek() >= 0
								mChar = Me.CompressedReader.Read()
								If mChar = TextFormatHelper.PlaceholderCodeB Then
									Exit While
								End If
								mBuilder.Append(Chr(mChar))
							End While
							mLine = mBuilder.ToString()
						Catch ex As Exception
							' A decompression error while reading the header marks the table
							' pending and returns the count so far, which is 0. The Finally still
							' releases the streams.
							Me.Job.IsPending = True
							Return mRecordCount
						End Try
					Else
						While Me.SourceReader.Peek() >= 0
							mChar = Me.SourceReader.Read()
							If mChar = TextFormatHelper.PlaceholderCodeB Then
								Exit While
							End If
							mBuilder.Append(Chr(mChar))
						End While
						mLine = mBuilder.ToString()
					End If

					While mPosition <= mLine.Length - 1
						For mIndex = mPosition To mLine.Length - 1
							If mLine.Substring(mIndex, 1) = TextFormatHelper.PlaceholderCharA Or mIndex = mLine.Length - 1 Then
								If mIndex = mLine.Length - 1 Then
									If mLine.Substring(mIndex, 1) = TextFormatHelper.PlaceholderCharA Then
										mToken = mLine.Substring(mPosition, mIndex - mPosition)
									Else
										mToken = mLine.Substring(mPosition, mIndex - mPosition + 1)
									End If
								Else
									mToken = mLine.Substring(mPosition, mIndex - mPosition)
								End If
								mPosition = mIndex + 1
								Exit For
							End If
						Next mIndex
						mUnquoted = TextFormatHelper.TryUnquote(mToken)
						mHeaders.Add(mToken.ToUpper())
					End While

					' PadFields adds empty header names until there are as many as schema fields.
					' That raises the header count used both for the -1 slots below and for the
					' field-count goal when records are split.
					If Me.Job.FileInfo.PadFields() Then
						While mHeaders.Count < Me.Job.Schema.Fields.Names.Count
							mHeaders.Add(String.Empty)
						End While
					End If

				Case Table.SchemaKind.Csv

					' Csv files are never compressed here, so the header is one ReadLine from the
					' plain reader.
					mLine = Me.SourceReader.ReadLine()

					While mPosition <= mLine.Length - 1
						mInQuotes = False
						For mIndex = mPosition To mLine.Length - 1
							' Each quote string flips mInQuotes, so a separator between an opening
							' and a closing quote stays inside the token.
							If mLine.Substring(mIndex, 1) = StringTable.GetString(-1894308724) Then
								mInQuotes = Not mInQuotes
							End If
							' And binds tighter than Or, so the last character of the line always
							' ends a token, even inside quotes.
							If mLine.Substring(mIndex, 1) = StringTable.GetString(-1894293736) And Not mInQuotes Or mIndex = mLine.Length - 1 Then
								If mIndex = mLine.Length - 1 Then
									If mLine.Substring(mIndex, 1) = StringTable.GetString(-1894293736) Then
										mToken = mLine.Substring(mPosition, mIndex - mPosition)
									Else
										mToken = mLine.Substring(mPosition, mIndex - mPosition + 1)
									End If
								Else
									mToken = mLine.Substring(mPosition, mIndex - mPosition)
								End If
								mPosition = mIndex + 1
								Exit For
							End If
						Next mIndex
						mUnquoted = TextFormatHelper.TryUnquote(mToken)
						' Escaped pairs are removed after unquoting, so a doubled quote inside a
						' header name is reduced to one before it is upper-cased.
						mUnquoted = Me.Job.Transaction.RemoveEscapedPairs(mToken)
						mHeaders.Add(mToken.ToUpper())
					End While

					If Me.Job.FileInfo.PadFields() Then
						While mHeaders.Count < Me.Job.Schema.Fields.Names.Count
							mHeaders.Add(String.Empty)
						End While
					End If

			End Select

			' mMissing holds one entry per schema field: a fixed found marker, or empty when the
			' name is not in the header. mColumnMap gets the header index for each field found, or
			' -1 for an ignored missing field.
			mMissing = New ArrayList
			mColumnMap = New ArrayList

			Select Case Me.Job.FileInfo.GetKind()
				Case Table.SchemaKind.Lines
					For mIndex = 0 To Me.Job.Schema.Fields.Names.Count - 1
						mColumnMap.Add(mIndex)
					Next mIndex

				Case Else
					mHasUnmatched = False
					For mFieldIndex = 0 To Me.Job.Schema.Fields.Names.Count - 1
						mFieldName = CStr(Me.Job.Schema.Fields.Names(mFieldIndex))
						mFound = False
						mMissing.Add(String.Empty)
						For mHeaderIndex = 0 To mHeaders.Count - 1
							mHeader = CStr(mHeaders(mHeaderIndex))
							If mFieldName.ToUpper() = mHeader.ToUpper() Then
								mColumnMap.Add(mHeaderIndex)
								mMissing(mFieldIndex) = StringTable.GetString(-1894315948)
								mFound = True
								Exit For
							End If
						Next mHeaderIndex

						If Not mFound Then
							' A schema field missing from the header is an error unless
							' IgnoreMissing is set. Outside debug mode it is reported and -1
							' returned, instead of being thrown.
							If Not Me.Job.FileInfo.IgnoreMissing Then
								mMessage = CStr(StringTable.GetString(-1894286505) & Me.Job.Schema.Fields.Names(mFieldIndex) & StringTable.GetString(-1894288207) & Me.Job.FileInfo.GetTableName() & StringTable.GetString(-1894288179))
								If Not Me.Job.ErrorHandler.DebugMode Then
									Me.Job.ErrorHandler.HandleException(New InvalidOperationException(mMessage))
									Return -1
								End If
								Throw New InvalidOperationException(mMessage)
							End If
							' An ignored missing field gets a -1 slot, which stays empty in
							' Pending, only while the map is still shorter than the header list.
							If mColumnMap.Count < mHeaders.Count Then
								mColumnMap.Add(-1)
								mHasUnmatched = True
							End If
						End If
					Next mFieldIndex

					' Second pass: a field that was not found is still an error when no field
					' received a -1 slot.
					For mIndex = 0 To mMissing.Count - 1
						mMarker = CStr(mMissing(mIndex))
						If mMarker = String.Empty And Not mHasUnmatched Then
							mMessage = CStr(StringTable.GetString(-1894288372) & Me.Job.Schema.Fields.Names(mIndex) & StringTable.GetString(-1894288258))
							If Not Me.Job.ErrorHandler.DebugMode Then
								Me.Job.ErrorHandler.HandleException(New InvalidOperationException(mMessage))
								Return -1
							End If
							Throw New InvalidOperationException(mMessage)
						End If
					Next mIndex
			End Select

			mBinaryTypes = Nothing
			mHasBinary = False

			' For a child table, any Binary source type in the parent's schema, or encoding,
			' switches reading to the length-prefixed path. The type list is kept to tell which
			' columns are binary.
			If Me.Job.Parent IsNot Nothing Then
				For mIndex = 0 To Me.Job.Parent.Schema.Columns.SourceTypes.Count - 1
					If Me.Job.Parent.Schema.Columns.SourceTypes(mIndex) = Table.FieldType.Binary Or Me.Job.FileInfo.IsEncoded() Then
						mHasBinary = True
						mBinaryTypes = Me.Job.Parent.Schema.Columns.SourceTypes
					End If
				Next mIndex
			End If

			If Me.Job.FileInfo.IsEncoded() Then
				mHasBinary = True
			End If

			' Binary and encoded fields exist only in compressed files, so a plain file with them
			' is refused.
			If Not Me.Job.FileInfo.IsCompressed() And mHasBinary Then
				Throw New ApplicationException(StringTable.GetString(-1894287939))
			End If

			Me.Job.Records = New ObjectList
			Me.Job.Modified2 = New ObjectList

			' One pass per record: read the raw text up to the terminator, split it by kind, map
			' it into Pending, check required fields, then add it.
			Do

				If Me.Job.FileInfo.IsCompressed() Then

					If Me.CompressedReader.EndOfStream Then
						Exit Do
					End If

					mRowBuilder = New StringBuilder(99)

					' Each column is read in turn. A binary column is read as a six-character
					' decimal length followed by that many characters; for example, a prefix of
					' 000005 reads the next five characters. Any other column runs up to
					' PlaceholderCodeA (end of field), PlaceholderCodeB (end of record) or the
					' four-character marker.
					If mHasBinary Then

						mRow = New ObjectList
						mColumn = 0

						While True
							mIsBinary = False
							If mBinaryTypes IsNot Nothing Then
								If mColumn < mBinaryTypes.Count AndAlso mBinaryTypes(mColumn) = Table.FieldType.Binary Then
									mIsBinary = True
								ElseIf Me.Job.FileInfo.IsEncoded() Then
									mIsBinary = True
								End If
							ElseIf Me.Job.FileInfo.IsEncoded() Then
								mIsBinary = True
							End If

							' With encoding, a column index past the tag count abandons this row
							' and restarts the outer loop at the next character.
							If Me.Job.FileInfo.IsEncoded() And mColumn > Me.Job.Tags.Count - 1 Then
								Continue Do
							End If

							If mIsBinary Then
								mRowBuilder = New StringBuilder(99)
								For mDigit = 6 To 1 Step -1
									If Me.CompressedReader.Peek() >= 0 Then
										mChar = Me.CompressedReader.Read()
										mRowBuilder.Append(ChrW(mChar))
									End If
								Next mDigit

								mLength = CInt(mRowBuilder.ToString())
								mRowBuilder = New StringBuilder(99)

								' If the stream ends early, the counter still runs down, so the
								' field ends up shorter than its prefix stated.
								While mLength > 0
									Try
										If Me.CompressedReader.Peek() >= 0 Then
											mChar = Me.CompressedReader.Read()
											mRowBuilder.Append(ChrW(mChar))
										End If
										mLength = mLength - 1
									Catch ex As Exception
									End Try
								End While

								If Me.Job.FileInfo.IsEncoded() Then
									mDecoded = TextCodec.Decode(mRowBuilder.ToString())
									mRow.Add(mDecoded)
								Else
									mRow.Add(mRowBuilder.ToString())
								End If

								' With encoding every column is binary and has no field
								' terminator. The record is therefore complete after the last
								' schema field, and one further character is read and dropped.
								If Me.Job.FileInfo.IsEncoded() And mColumn = Me.Job.Schema.Fields.Names.Count - 1 Then
									Me.Job.Records.Add(mRow)
									Me.Job.Modified2.Add(Nothing)
									mChar = Me.CompressedReader.Read()
								End If
							Else
								mRowBuilder = New StringBuilder(99)
								While Me.CompressedReader.Peek() >= 0
									mLastChar = Me.CompressedReader.Read()
									If mLastChar = TextFormatHelper.PlaceholderCodeA OrElse mLastChar = TextFormatHelper.PlaceholderCodeB Then
										Exit While
									End If
									mRowBuilder.Append(ChrW(mLastChar))
									If mRowBuilder.Length = 4 AndAlso (mRowBuilder.Chars(0) = Me.EndMarkerChar1 And mRowBuilder.Chars(1) = Me.EndMarkerChar2 And mRowBuilder.Chars(2) = Me.EndMarkerChar3 And mRowBuilder.Chars(3) = Me.EndMarkerChar4) Then
										Exit While
									End If
								End While

								mLine = mRowBuilder.ToString()

								' A line equal to the marker is skipped, and the outer loop goes
								' back to the end-of-stream test.
								If mLine.Trim() = Me.RecordMarker Then
									Continue Do
								End If

								' The character that ended the field decides what happens.
								' PlaceholderCodeA adds the field to the current row.
								' PlaceholderCodeB first adds the pending field to the row, then
								' adds the row as a record, and the outer loop starts a new row.
								If mLastChar = TextFormatHelper.PlaceholderCodeA Then
									mRow.Add(mLine)
								ElseIf mLastChar = TextFormatHelper.PlaceholderCodeB Then
									Me.Job.Records.Add(mRow)
									Me.Job.Modified2.Add(Nothing)
									mRecordCount = mRecordCount + 1
									mColumn = 0

									' Cancellation is checked only on every 1000th record; the
									' flag is cleared before -1 is returned.
									If mRecordCount Mod 1000 = 0 AndAlso Me.Job.FileInfo.Control.IsCancelled() Then
										Me.Job.FileInfo.Control.SetCancelled(False)
										Return -1
									End If

									' The bar moves only while one more step still stays below
									' Maximum, so from here it stops short of Maximum.
									If Me.Job.Journal.GetForm() IsNot Nothing AndAlso Me.Job.Journal.GetProgressBar() IsNot Nothing AndAlso mProgressStep > 0 AndAlso mRecordCount Mod mProgressStep = 0 AndAlso Me.Job.Journal.GetProgressBar().Value + mProgressStep < Me.Job.Journal.GetProgressBar().Maximum Then
										Me.Job.Journal.GetProgressBar().Value += mProgressStep
										Application.DoEvents()
									End If

									If Not (Me.Job.FileInfo.Control.GetRecordLimit() > 0 And mRecordCount > Me.Job.FileInfo.Control.GetRecordLimit()) Then
										Continue Do
									End If
									Continue Do
								End If
							End If

							mColumn = mColumn + 1
						End While

					Else

						' Without binary columns a compressed record is read like a plain one, up
						' to PlaceholderCodeB or the marker. For a child table a marker line ends
						' this table's rows.
						While Me.CompressedReader.Peek() >= 0
							mChar = Me.CompressedReader.Read()
							If mChar = TextFormatHelper.PlaceholderCodeB Then
								Exit While
							End If
							mRowBuilder.Append(ChrW(mChar))
							If mRowBuilder.Length = 4 AndAlso (mRowBuilder.Chars(0) = Me.EndMarkerChar1 And mRowBuilder.Chars(1) = Me.EndMarkerChar2 And mRowBuilder.Chars(2) = Me.EndMarkerChar3 And mRowBuilder.Chars(3) = Me.EndMarkerChar4) Then
								Exit While
							End If
						End While

						mLine = mRowBuilder.ToString()

						If Me.Job.Parent IsNot Nothing AndAlso mLine.Trim() = Me.RecordMarker Then
							Exit Do
						End If

					End If

				Else

					If Me.SourceReader.EndOfStream Then
						Exit Do
					End If

					mRowBuilder = New StringBuilder(99)
					While Me.SourceReader.Peek() >= 0
						mChar = Me.SourceReader.Read()
						If mChar = TextFormatHelper.PlaceholderCodeB Then
							Exit While
						End If
						mRowBuilder.Append(Chr(mChar))
					End While
					mLine = mRowBuilder.ToString()

				End If

				mAttempts = 0
				mFields = Nothing
				mLastSeparator = -1

				' A Lines record is a single field: all the text up to the terminator.
				If Me.Job.FileInfo.GetKind() = Table.SchemaKind.Lines Then

					mFields = New ObjectList
					mFields.Add(mLine)

				ElseIf Me.Job.FileInfo.GetKind() = Table.SchemaKind.Delimited Then

					' A record is split at each PlaceholderCharA. If that yields fewer than one
					' less than the header count, the text up to the next terminator is appended
					' and the split retried, so a value containing the terminator is joined back.
					' The retries stop at 50.
					If Not mHasBinary Then

						While True
							mFields = New ObjectList
							mLastSeparator = -1

							For mIndex = 0 To mLine.Length - 1
								If mLine.Substring(mIndex, 1) = TextFormatHelper.PlaceholderCharA Then
									' A separator in the first position, or right after another
									' separator, produces an empty field. With a as
									' PlaceholderCharA, "xaay" splits into x, an empty field and,
									' via the tail step below, y.
									If mIndex = 0 Then
										mFields.Add(String.Empty)
									ElseIf mIndex > 0 And mLine.Substring(mIndex - 1, 1) = TextFormatHelper.PlaceholderCharA Then
										mFields.Add(String.Empty)
									Else
										mFields.Add(mLine.Substring(mLastSeparator + 1, mIndex - mLastSeparator - 1))
									End If
									mLastSeparator = mIndex
								End If
							Next mIndex

							' One field short is accepted, because the last field has no separator
							' after it and is added after the loop.
							If mFields.Count >= mHeaders.Count - 1 Then
								Exit While
							End If

							If Me.Job.FileInfo.IsCompressed() Then
								mMore = New StringBuilder(99)
								While Me.CompressedReader.Peek() >= 0
									mChar = Me.CompressedReader.Read()
									If mChar = TextFormatHelper.PlaceholderCodeB Then
										Exit While
									End If
									If mMore.Length = 4 AndAlso (mMore.Chars(0) = Me.EndMarkerChar1 And mMore.Chars(1) = Me.EndMarkerChar2 And mMore.Chars(2) = Me.EndMarkerChar3 And mMore.Chars(3) = Me.EndMarkerChar4) Then
										Exit While
									End If
									mMore.Append(Chr(mChar))
								End While
								mLine &= mMore.ToString()
							Else
								mMore = New StringBuilder(99)
								While Me.SourceReader.Peek() >= 0
									mChar = Me.SourceReader.Read()
									If mChar = TextFormatHelper.PlaceholderCodeB Then
										Exit While
									End If
									mMore.Append(Chr(mChar))
								End While
								mLine &= mMore.ToString()
							End If

							If mAttempts >= 50 Then
								Exit While
							End If
							mAttempts = mAttempts + 1
						End While

						' The text after the last separator becomes the final field, unless it is
						' empty or starts with another separator.
						If mLastSeparator < mLine.Length - 1 AndAlso mLine.Substring(mLastSeparator + 1, 1) <> TextFormatHelper.PlaceholderCharA Then
							mFields.Add(mLine.Substring(mLastSeparator + 1, mLine.Length - 1 - mLastSeparator))
						End If

						' Short records are padded with empty fields up to the header count, so
						' every mapped column index below has a value.
						If mFields.Count < mHeaders.Count Then
							For mIndex = mFields.Count To mHeaders.Count - 1
								mFields.Add(String.Empty)
							Next mIndex
						End If

					End If

				ElseIf Me.Job.FileInfo.GetKind() = Table.SchemaKind.Csv Then

					' Csv records are split like the header. A record whose last character is
					' still inside quotes pulls in the text up to the next terminator and starts
					' over, so quoted values may contain the terminator.
					mFields = New ObjectList

					Do
						mInQuotes = False
						mPosition = 0
						While mPosition <= mLine.Length - 1
							mInQuotes = False
							For mIndex = mPosition To mLine.Length - 1
								If mLine.Substring(mIndex, 1) = StringTable.GetString(-1894308724) Then
									mInQuotes = Not mInQuotes
								End If
								If mLine.Substring(mIndex, 1) = StringTable.GetString(-1894293736) And Not mInQuotes Or mIndex = mLine.Length - 1 Then
									If mIndex = mLine.Length - 1 And mInQuotes Then
										If Me.Job.FileInfo.IsCompressed() Then
											mMore = New StringBuilder(99)
											While Me.CompressedReader.Peek() >= 0
												mChar = Me.CompressedReader.Read()
												If mChar = TextFormatHelper.PlaceholderCodeB Then
													Exit While
												End If
												If mMore.Length = 4 AndAlso (mMore.Chars(0) = Me.EndMarkerChar1 And mMore.Chars(1) = Me.EndMarkerChar2 And mMore.Chars(2) = Me.EndMarkerChar3 And mMore.Chars(3) = Me.EndMarkerChar4) Then
													Exit While
												End If
												mMore.Append(Chr(mChar))
											End While
											mLine &= mMore.ToString()
										Else
											mMore = New StringBuilder(99)
											While Me.SourceReader.Peek() >= 0
												mChar = Me.SourceReader.Read()
												If mChar = TextFormatHelper.PlaceholderCodeB Then
													Exit While
												End If
												mMore.Append(Chr(mChar))
											End While
											mLine &= mMore.ToString()
										End If
										mFields = New ObjectList
										Continue Do
									End If

									If mIndex = mLine.Length - 1 Then
										If mLine.Substring(mIndex, 1) = StringTable.GetString(-1894293736) Then
											mToken = mLine.Substring(mPosition, mIndex - mPosition)
										Else
											mToken = mLine.Substring(mPosition, mIndex - mPosition + 1)
										End If
									Else
										mToken = mLine.Substring(mPosition, mIndex - mPosition)
									End If
									mPosition = mIndex + 1
									Exit For
								End If
							Next mIndex

							' A token that starts with a quote loses its first and last
							' characters, then has its escaped pairs removed.
							If mToken.Length > 1 AndAlso mToken.Substring(0, 1) = StringTable.GetString(-1894308724) Then
								mToken = mToken.Substring(1, mToken.Length - 2)
							End If
							mUnquoted = Me.Job.Transaction.RemoveEscapedPairs(mToken)
							mFields.Add(mToken)
						End While
						Exit Do
					Loop

				End If

				' Pending gets one empty slot per column-map entry. Each slot then takes the field
				' its entry points at; -1 entries, and indexes past the record's field count, stay
				' empty.
				Me.Job.Pending = New ObjectList
				For mIndex = 0 To mColumnMap.Count - 1
					Me.Job.Pending.Add(String.Empty)
				Next mIndex

				If mFields IsNot Nothing Then
					For mIndex = 0 To mColumnMap.Count - 1
						Try
							If Val(mColumnMap(mIndex)) > -1 Then
								mSourceColumn = CInt(Val(mColumnMap(mIndex)))
								If mSourceColumn < mFields.Count Then
									Me.Job.Pending(mIndex) = mFields(mSourceColumn)
								End If
							End If
						Catch ex As Exception
							If Not Me.Job.ErrorHandler.DebugMode Then
								Me.Job.ErrorHandler.HandleException(ex)
								Throw New InvalidOperationException(ex.Message)
							End If
							ErrorLogger.ShowDebugMessage(ex, CStr(StringTable.GetString(-1894287873) & Me.Job.FileInfo.GetTableName() & StringTable.GetString(-1894287911) & (mRecordCount + CDbl((2).ToString(StringTable.GetString(-1894297362)))) & StringTable.GetString(-1894288065) & Me.Job.Schema.Fields.Names(mIndex) & StringTable.GetString(-1894288088)))
							Return -1
						End Try
					Next mIndex
				End If

				' With CheckRequired, a record with an empty required slot is dropped and not
				' counted. Unlike ReadRecordFields, a zero value passes here.
				mMissingRequired = False
				If Me.Job.Schema.Columns.CheckRequired Then
					For mIndex = 0 To Me.Job.Schema.Columns.Required.Count - 1
						If Me.Job.Schema.Columns.Required(mIndex) = True AndAlso Me.Job.Pending(mIndex) = String.Empty Then
							mMissingRequired = True
						End If
					Next mIndex
				End If

				If Not mMissingRequired Then
					Me.Job.Records.Add(Me.Job.Pending)
					Me.Job.Modified2.Add(Nothing)
					mRecordCount = mRecordCount + 1
					If mRecordCount Mod 1000 = 0 AndAlso Me.Job.FileInfo.Control.IsCancelled() Then
						Me.Job.FileInfo.Control.SetCancelled(False)
						Return -1
					End If
				End If

				If Me.Job.Journal.GetForm() IsNot Nothing AndAlso Me.Job.Journal.GetProgressBar() IsNot Nothing AndAlso mProgressStep > 0 AndAlso mRecordCount Mod mProgressStep = 0 AndAlso Me.Job.Journal.GetProgressBar().Value + mProgressStep < Me.Job.Journal.GetProgressBar().Maximum Then
					Me.Job.Journal.GetProgressBar().Value += mProgressStep
					Application.DoEvents()
				End If

				' This limit compares the one-based count of kept records, so a limit of 50 stops
				' after the 50th record added.
				If Me.Job.FileInfo.Control.GetRecordLimit() > 0 And mRecordCount >= Me.Job.FileInfo.Control.GetRecordLimit() Then
					Exit Do
				End If

				If Me.Job.FileInfo.PadFields() Then
					While mFields.Count < Me.Job.Schema.Fields.Names.Count
						mFields.Add(String.Empty)
					End While
				End If

			Loop

			' A child table hands its lists to the parent and keeps its streams open for the next
			' call. Otherwise the reader that was in use is closed.
			If Me.Job.Parent IsNot Nothing Then
				Me.Job.Parent.Records = Me.Job.Records
				Me.Job.Parent.Modified2 = Me.Job.Modified2
			ElseIf Me.Job.FileInfo.IsCompressed() Then
				Me.CompressedReader.Close()
				Me.CompressedReader.Dispose()
				Me.CompressedReader = Nothing
			Else
				Me.SourceReader.Close()
				Me.SourceReader.Dispose()
				Me.SourceReader = Nothing
			End If

			' The count returned is taken from the list, which holds only the records kept.
			mRecordCount = Me.Job.Records.Count

			If Me.Job.Parent IsNot Nothing Then
				Me.ReuseStreams = True
			End If

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mRecordCount = -1
			End If
		Finally
			' Outside child mode the compressed chain is released even after a failure; a child
			' keeps it for its next call.
			If Me.Job.Parent Is Nothing Then
				If Me.DataFile IsNot Nothing Then
					Me.DataFile.Dispose()
					Me.DataFile = Nothing
				End If
				If Me.CompressedReader IsNot Nothing Then
					Me.CompressedReader.Close()
					Me.CompressedReader.Dispose()
					Me.CompressedReader = Nothing
				End If
			End If
		End Try

		Return mRecordCount

	End Function

	''' <summary>
	''' Splits the text at each occurrence of a fixed string-table separator. Each segment, read as
	''' a number n, becomes the character with code (n + 100) * 2 / 20, that is n / 10 + 10. With S
	''' as the separator, "10S20" yields the characters with codes 11 and 12. A segment that is not
	''' numeric makes the arithmetic throw, and the empty Catch returns whatever was built so far.
	''' </summary>
	Friend Shared Function PackText(ByVal ToConvert As String) As String

		Dim mReturnValue As String = String.Empty
		Dim FinalIndex As Integer
		Dim FieldPosition As Integer
		Dim mOutput As String
		Dim mOutValue As String
		Dim LastCharacter As Integer
		Dim FirstCharacter As Integer
		Dim mIndex As String
		Dim mNextCharacter As Integer
		Dim mNextAddition As String
		Dim mNextInt As Integer
		Dim mNextChar As String
		Dim mStartInt As Integer

		Try

			mOutput = String.Empty
			FinalIndex = 0
			FieldPosition = 0
			LastCharacter = 0
			mOutValue = String.Empty
			mReturnValue = String.Empty

			For LastCharacter = 1 To ToConvert.Length
				' Text of one character, or empty text, builds nothing.
				If LastCharacter = ToConvert.Length Then Exit For
				FirstCharacter = 0
				FirstCharacter = InStr(LastCharacter, ToConvert, StringTable.GetString(-1894315472), CompareMethod.Binary)
				FieldPosition = LastCharacter
				FieldPosition = FieldPosition - 1

				LastCharacter = FirstCharacter
				' No further separator: the rest of the text is the last segment, and the loop
				' ends.
				If LastCharacter = 0 Then

					For mNextCharacter = FieldPosition To ToConvert.Length
						If mNextCharacter = ToConvert.Length Then Exit For
						mOutValue = mOutValue + ToConvert.Chars(mNextCharacter)
					Next mNextCharacter

					mIndex = String.Empty

					mOutValue = mOutValue + 100
					mOutValue = mOutValue * 2
					mOutValue = mOutValue / 20
					mIndex = Chr(CInt(mOutValue))

					mOutput = mOutput + mIndex
					mReturnValue = mOutput
					Exit For

				End If

				If FieldPosition > FinalIndex Then

					FirstCharacter = FirstCharacter - 1

					For mNextInt = FieldPosition To FirstCharacter
						If mNextInt = FirstCharacter Then Exit For
						mOutValue = mOutValue + ToConvert.Chars(mNextInt)
					Next mNextInt

					mOutValue = mOutValue + 100
					mOutValue = mOutValue * 2
					mOutValue = mOutValue / 20

					mNextAddition = Chr(CInt(mOutValue))
					mOutValue = String.Empty
					mOutput = mOutput + mNextAddition
					mReturnValue = mOutput

				Else

					' The first segment is read from index 0; FinalIndex stays 0, so every later
					' segment takes the branch above.
					FinalIndex = FieldPosition

					FirstCharacter = FirstCharacter - 1

					For mStartInt = 0 To FirstCharacter
						If mStartInt = FirstCharacter Then Exit For
						mOutValue = mOutValue + ToConvert.Chars(mStartInt)
					Next mStartInt

					mOutValue = mOutValue + 100
					mOutValue = mOutValue * 2
					mOutValue = mOutValue / 20

					mNextChar = Chr(CInt(mOutValue))

					mOutValue = String.Empty
					mOutput = mOutput + mNextChar
					mReturnValue = mOutput
				End If
			Next LastCharacter

		Catch ex As Exception
		End Try

		Return mReturnValue

	End Function

	''' <summary>
	''' Builds the select run by ReadRowsFromSource and MoveNext. After a fixed opening comes either
	''' the stored select prefix (upper-cased, with one fixed string removed) or the distinct and
	''' row-limit clauses. Next come the fields, quoted and separated by the list string; qualified
	''' names are split as in ExecuteValueQueries and unnamed fields become a fixed entry. The
	''' statement ends with a fixed connector, the formatted source list and the filter. The result
	''' is kept in LastSelect; errors give an empty string.
	''' </summary>
	Friend Function BuildSelectStatement() As String

		Dim mCommand As String = StringTable.GetString(-1894287246)
		Dim mResult As String = String.Empty
		Dim mSource As String
		Dim mPrefix As String
		Dim mIndex As Integer
		Dim mField As String
		Dim mPosition As Integer
		Dim mTablePart As String
		Dim mFilter As String
		Dim mLimit As String

		Try
			If Me.Job.FileInfo.GetSelectPrefix() <> String.Empty Then
				mPrefix = Me.Job.FileInfo.GetSelectPrefix().ToUpper()
				mPrefix = mPrefix.Replace(StringTable.GetString(-1894288050), String.Empty)
				mCommand = mCommand & mPrefix & StringTable.GetString(-1894310039)
			Else
				If Me.Job.FileInfo.IsDistinct() Then
					mCommand &= StringTable.GetString(-1894287684)
				End If
				' The row limit goes in front of the fields only in the direct form; with
				' UsesQuery it is added to the filter part instead.
				If Me.Job.FileInfo.Control.GetRecordLimit() > 0 And Not Me.UsesQuery Then
					mCommand = mCommand & StringTable.GetString(-1894287700) & Me.Job.FileInfo.Control.GetRecordLimit().ToString(StringTable.GetString(-1894297362)) & StringTable.GetString(-1894310039)
				End If
			End If

			For mIndex = 0 To Me.Job.Schema.Fields.Names.Count - 1
				Try
					mField = CStr(Me.Job.Schema.Fields.Names(mIndex))
					If mField <> String.Empty Then
						If mField.Contains(StringTable.GetString(-1894293728)) Then
							mPosition = mField.IndexOf(StringTable.GetString(-1894293728))
							If mPosition > 0 Then
								mTablePart = StringTable.GetString(-1894293752) & mField.Substring(0, mPosition) & StringTable.GetString(-1894287322)
								mField = mTablePart & StringTable.GetString(-1894293752) & mField.Substring(mPosition + 1, mField.Length - mPosition - 1) & StringTable.GetString(-1894293760)
							End If
						Else
							mField = StringTable.GetString(-1894293752) & mField.Substring(0, mField.Length) & StringTable.GetString(-1894293760)
						End If
						mCommand &= mField
						mCommand &= String.Empty
					Else
						mCommand &= StringTable.GetString(-1894287711)
					End If
					mCommand &= StringTable.GetString(-1894287718)
				Catch ex As Exception
					ErrorLogger.ShowDebugMessage(ex, String.Empty)
					Return String.Empty
				End Try
			Next mIndex

			' Cuts off the last two characters, removing the list string appended after the final
			' field.
			mCommand = mCommand.Substring(0, mCommand.Length - 2)

			mSource = Me.FormatSourceList()
			mCommand = mCommand & StringTable.GetString(-1894287731) & mSource

			' The alternate form strips the quote strings from the whole statement and from the
			' filter. If the upper-cased filter lacks a given keyword, it puts a limit clause with
			' the record limit in front of the filter, adding a second keyword unless that one is
			' already present.
			If Me.UsesQuery Then
				mCommand = mCommand.Replace(StringTable.GetString(-1894293752), String.Empty)
				mCommand = mCommand.Replace(StringTable.GetString(-1894293760), String.Empty)
				mFilter = Me.Job.FileInfo.GetFilterClause()
				If Me.Job.FileInfo.Control.GetRecordLimit() > 0 Then
					mLimit = String.Empty
					If Not mFilter.ToUpper().Contains(StringTable.GetString(-1894287744)) Then
						If Not mFilter.ToUpper().Contains(StringTable.GetString(-1894287626)) Then
							mLimit = StringTable.GetString(-1894287626)
						End If
						mLimit = mLimit & StringTable.GetString(-1894287643) & Me.Job.FileInfo.Control.GetRecordLimit().ToString(StringTable.GetString(-1894297362))
					End If
					mFilter = mLimit & StringTable.GetString(-1894310039) & mFilter
				End If
				mFilter = mFilter.Replace(StringTable.GetString(-1894293752), String.Empty)
				mFilter = mFilter.Replace(StringTable.GetString(-1894293760), String.Empty)
				mCommand = mCommand & StringTable.GetString(-1894310039) & mFilter
				mResult = mCommand
				Me.LastSelect = mCommand
			End If

			' The direct form appends the filter as it is. A trailing limit clause is added only
			' when the upper-cased statement does not already contain a given keyword.
			If Not Me.UsesQuery Then
				mCommand = mCommand & StringTable.GetString(-1894310039) & Me.Job.FileInfo.GetFilterClause()
				If Me.Job.FileInfo.Control.GetRecordLimit() > 0 AndAlso Not mCommand.ToUpper().Contains(StringTable.GetString(-1894287657)) Then
					mCommand = mCommand & StringTable.GetString(-1894287670) & Me.Job.FileInfo.Control.GetRecordLimit().ToString(StringTable.GetString(-1894297362)) & StringTable.GetString(-1894310039)
				End If
				mResult = mCommand
				Me.LastSelect = mCommand
			End If

		Catch ex As Exception
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
			mResult = String.Empty
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Turns the reader's current row into trimmed strings in Job.Pending, one per reader column,
	''' choosing the getter and text form by schema type and optional format. A null becomes an
	''' empty string, or a formatted zero or default date when a format is set. Formats are applied
	''' by calling a method named in the string table on the value through CallByName. The row is
	''' added with a Nothing in Modified2 unless a required check fails. Returns 0, or -1 after a
	''' debug-mode error.
	''' </summary>
	Friend Function ReadRecordFields(ByRef Reader As OleDbDataReader, ByVal FirstRow As Boolean) As Integer

		Dim mResult As Integer
		Dim mValue As String
		Dim mSkipRow As Boolean
		Dim mIndex As Integer
		Dim mField As Integer
		Dim mType As Table.FieldType
		Dim mNumber As Long

		Try
			Me.IsAtEnd = False
			Me.Job.Pending = New ObjectList
			mValue = String.Empty
			mSkipRow = False

			' Types are replaced by position from the reader's type names, so the schema's Types
			' list needs at least as many entries as the reader has columns.
			If FirstRow And Me.Job.Relations.MapTypes Then
				For mIndex = 0 To Reader.FieldCount - 1
					Me.Job.Schema.Columns.Types(mIndex) = Me.Job.Relations.MapFieldType(Reader.GetDataTypeName(mIndex))
				Next mIndex
			End If

			' Reader column i is read as schema column i. The loop follows the reader's column
			' count, not the schema's.
			For mField = 0 To Reader.FieldCount - 1

				mType = CType(Me.Job.Schema.Columns.Types(mField), Table.FieldType)
				mValue = String.Empty

				Try
					Select Case mType

						Case Table.FieldType.Currency
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									mValue = CStr(CallByName(Reader.GetDecimal(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = Reader.GetDecimal(mField).ToString(StringTable.GetString(-1894287829))
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(CDbl(StringTable.GetString(-1894297362)), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						Case Table.FieldType.Decimal_
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									mValue = CStr(CallByName(Reader.GetDecimal(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = Reader.GetDecimal(mField).ToString(String.Empty)
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(CDec(StringTable.GetString(-1894297362)), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						Case Table.FieldType.Numeric
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									' Numeric first tries a 32-bit read and falls back to a 64-bit
									' read when GetInt32 throws.
									Try
										mValue = CStr(CallByName(Reader.GetInt32(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
									Catch ex As Exception
										mValue = CStr(CallByName(Reader.GetInt64(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
									End Try
								Else
									Try
										mValue = Reader.GetInt32(mField).ToString(String.Empty)
									Catch ex As Exception
										mValue = Reader.GetInt64(mField).ToString(String.Empty)
									End Try
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(CLng(StringTable.GetString(-1894297362)), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						Case Table.FieldType.Boolean_
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									mValue = Format(Reader.GetBoolean(mField), CStr(Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = CStr(Reader.GetBoolean(mField))
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(CLng(StringTable.GetString(-1894297362)), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						Case Table.FieldType.Tiny
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									mValue = CStr(CallByName(Reader.GetByte(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = Reader.GetByte(mField).ToString(String.Empty)
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(CLng(StringTable.GetString(-1894297362)), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						Case Table.FieldType.SmallInt
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									mValue = CStr(CallByName(Reader.GetInt16(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = Reader.GetInt16(mField).ToString(String.Empty)
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(CLng(StringTable.GetString(-1894297362)), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						Case Table.FieldType.Single_
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									mValue = CStr(CallByName(Reader.GetFloat(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = Reader.GetFloat(mField).ToString(String.Empty)
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(CLng(StringTable.GetString(-1894297362)), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						Case Table.FieldType.Double_
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									mValue = CStr(CallByName(Reader.GetDouble(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = Reader.GetDouble(mField).ToString(String.Empty)
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(CDbl(StringTable.GetString(-1894297362)), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						Case Table.FieldType.DateOnly
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									mValue = CStr(CallByName(Reader.GetDateTime(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = Reader.GetDateTime(mField).ToString(StringTable.GetString(-1894287848))
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(Defaults.DefaultDate, StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						Case Table.FieldType.TimeOnly
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									mValue = CStr(CallByName(Reader.GetDateTime(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = Reader.GetDateTime(mField).ToString(StringTable.GetString(-1894287745))
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(Val(Defaults.DefaultDate), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						Case Table.FieldType.DateTime
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									mValue = CStr(CallByName(Reader.GetDateTime(mField), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = Reader.GetDateTime(mField).ToString(StringTable.GetString(-1894287848))
								End If
							ElseIf Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
								mValue = CStr(CallByName(Val(Defaults.DefaultDate), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
							Else
								mValue = String.Empty
							End If

						' Binary values are not read; their slot stays empty.
						Case Table.FieldType.Binary
							mValue = String.Empty

						Case Table.FieldType.Text
							If Not Reader.IsDBNull(mField) Then
								If Me.Job.Schema.Columns.Formats(mField) <> String.Empty Then
									' A formatted text column goes through Val first, so it holds
									' a number: "12abc" is formatted as 12, and "abc" as 0.
									mValue = CStr(CallByName(Val(Reader.GetString(mField)), StringTable.GetString(-1894287814), CallType.Method, Me.Job.Schema.Columns.Formats(mField)))
								Else
									mValue = Reader.GetString(mField)
								End If
							Else
								mValue = String.Empty
							End If

					End Select

				Catch ex As Exception
					If Not Me.Job.ErrorHandler.DebugMode Then
						Me.Job.ErrorHandler.HandleException(ex)
						' Outside debug mode the error message is extended with LastSelect, so the
						' failing statement can be seen.
						Throw New InvalidOperationException(ex.Message & StringTable.GetString(-1894287767) & Me.LastSelect)
					End If
					ErrorLogger.ShowDebugMessage(ex, CStr(StringTable.GetString(-1894287778) & Me.Job.Records.Count.ToString() & StringTable.GetString(-1894287796) & Me.Job.Schema.Fields.Names(mField) & StringTable.GetString(-1894287427)))
					Return -1
				End Try

				' A required field marks the row for skipping when its value is empty or parses as
				' the whole number 0; " 00 " counts as missing. Date and time types are not
				' checked, and a required Binary field always marks the row.
				If Me.Job.Schema.Columns.CheckRequired AndAlso CBool(Me.Job.Schema.Columns.Required(mField)) Then
					Select Case mType
						Case Table.FieldType.DateTime, Table.FieldType.DateOnly, Table.FieldType.TimeOnly
						Case Table.FieldType.Binary
							mSkipRow = True
						Case Else
							If mValue.Trim() = String.Empty Then
								mSkipRow = True
							End If
							If Long.TryParse(mValue.Trim(), mNumber) AndAlso mNumber = 0 Then
								mSkipRow = True
							End If
					End Select
				End If

				Me.Job.Pending.Add(mValue.Trim())

			Next mField

			If Not mSkipRow Then
				Me.Job.Records.Add(Me.Job.Pending)
				Me.Job.Modified2.Add(Nothing)
			End If

			Me.Job.Pending = Nothing
			' Any row read, kept or not, marks the sorted index dirty. The seek methods then
			' refuse to run until something clears the flag.
			Me.Job.Cursors.IndexDirty = True

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mResult = -1
			End If
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Writes Job.Records to a Delimited or Lines file, plain or gzip-compressed. Delimited files
	''' get a header of the named fields; then each record up to GetMaxRows is written, and a record
	''' with an empty key column is left out. A child table forces compression and writes the
	''' parent's records. Its writer is left open behind RecordMarker and ReuseStreams is set, so
	''' the next child goes on in the same file.
	''' </summary>
	Friend Function WriteTextFile() As Integer

		Dim mProgressStep As Integer
		Dim mResult As Integer

		Me.IsAtEnd = False

		Dim mDeleteFile As Boolean
		Dim mHeader As String
		Dim mTotal As Integer
		Dim mIndex As Integer
		Dim mRecord As Integer
		Dim mRow As ObjectList
		Dim mWrite As Boolean
		Dim mLine As String
		Dim mField As Integer
		Dim mText As String
		Dim mBuilder As StringBuilder

		Try
			If Me.Job.FileInfo.IsCompressed() AndAlso Me.Job.FileInfo.GetKind() <> Table.SchemaKind.Delimited Then
				Throw New InvalidOperationException(StringTable.GetString(-1894286777))
			End If

			If Me.Job.Parent IsNot Nothing Then
				Me.Job.FileInfo.SetCompressed(True)
			End If

			' The old file is deleted except on a reuse call for a dirty table, which goes on
			' writing into the stream left open.
			mDeleteFile = True
			If Me.ReuseStreams And Me.Job.IsDirty Then
				mDeleteFile = False
			End If

			If mDeleteFile AndAlso MyAccessors.GetComputer().FileSystem.FileExists(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName()) Then
				Try
					Try
						MyAccessors.GetComputer().FileSystem.DeleteFile(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName(), FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
					Catch exDelete As Exception
						' Mono's DeleteFile with these options looks for a folder; the file is deleted outright.
						System.IO.File.Delete(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName())
					End Try
				Catch ex As Exception
					If Not Me.Job.ErrorHandler.DebugMode Then
						Me.Job.ErrorHandler.HandleException(ex)
						Throw New InvalidOperationException(ex.Message)
					Else
						ErrorLogger.ShowDebugMessage(ex, String.Empty)
						Return -1
					End If
				End Try
			End If

			Try
				If Me.Job.FileInfo.IsCompressed() Then
					If Not Me.ReuseStreams Or Not Me.Job.IsDirty Then
						' FileMode.Create truncates any file still in place, for example when the
						' delete above was skipped.
						Me.DataFile = New FileStream(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName(), FileMode.Create)
						Me.CompressionStream = New System.IO.Compression.GZipStream(Me.DataFile, System.IO.Compression.CompressionMode.Compress)
						Me.CompressedWriter = New StreamWriter(Me.CompressionStream)
					End If
				Else
					Me.TargetWriter = New StreamWriter(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName(), False)
				End If

				mHeader = String.Empty

				If Me.Job.Parent IsNot Nothing Then
					Me.Job.Schema = Me.Job.Parent.Schema
				End If

				' The header lists the named fields, each followed by PlaceholderCharA, and ends
				' with PlaceholderCharB. Unnamed fields are left out here and in every row, so
				' columns line up with what ReadSourceFile maps by name.
				For mIndex = 0 To Me.Job.Schema.Fields.Names.Count - 1
					If Me.Job.Schema.Fields.Names(mIndex) <> String.Empty Then
						mHeader &= Me.Job.Schema.Fields.Names(mIndex) & TextFormatHelper.PlaceholderCharA
					End If
				Next mIndex

				mHeader &= TextFormatHelper.PlaceholderCharB

				If Me.Job.FileInfo.GetKind() = Table.SchemaKind.Delimited Then
					If Me.Job.FileInfo.IsCompressed() Then
						Me.CompressedWriter.Write(mHeader)
					Else
						Me.TargetWriter.Write(mHeader)
					End If
				End If

				If Me.Job.Journal.GetForm() IsNot Nothing AndAlso Me.Job.Journal.GetProgressBar() IsNot Nothing Then
					Me.Job.Journal.GetProgressBar().Minimum = 0
					Me.Job.Journal.GetProgressBar().Maximum = Me.Job.Records.Count
					Me.Job.Journal.GetProgressBar().Value = 0
					mProgressStep = CInt(Me.Job.Records.Count / 25)
					If mProgressStep = 0 Then mProgressStep = 1
					Me.Job.Journal.GetProgressBar().Visible = True
				End If

				If Me.Job.Parent IsNot Nothing Then
					Me.Job.Records = Me.Job.Parent.Records
				End If

				mTotal = Me.Job.Records.Count
				' A GetMaxRows above zero caps the rows written: with 500 records and a maximum of
				' 100, only the first 100 are written.
				If Me.Job.FileInfo.Options.GetMaxRows() > 0 AndAlso Me.Job.FileInfo.Options.GetMaxRows() < Me.Job.Records.Count Then
					mTotal = Me.Job.FileInfo.Options.GetMaxRows()
				End If

				For mRecord = 0 To mTotal - 1
					mRow = CType(Me.Job.Records(mRecord), ObjectList)

					Try
						' mProgressStep is set only when the journal form and bar both exist, and
						' the same test guards this Mod, so the step is never 0 here.
						If Me.Job.Journal.GetForm() IsNot Nothing AndAlso Me.Job.Journal.GetProgressBar() IsNot Nothing AndAlso (mRecord Mod mProgressStep = 0 AndAlso Me.Job.Journal.GetProgressBar().Value + mProgressStep < Me.Job.Journal.GetProgressBar().Maximum) Then
							Me.Job.Journal.GetProgressBar().Value += mProgressStep
						End If

						mLine = String.Empty
						mWrite = True

						Select Case Me.Job.FileInfo.GetKind()
							Case Table.SchemaKind.Delimited
								For mField = 0 To Me.Job.Schema.Fields.Names.Count - 1
									If Me.Job.Schema.Fields.Names(mField) <> String.Empty Then

										' When a key column is set and is not binary, a row whose
										' key is Nothing or empty after
										' ReplacePlaceholdersWithSpaces is built but not written.
										If Me.Job.FileInfo.Options.GetKeyColumn() <> -1 AndAlso ((mField = Me.Job.FileInfo.Options.GetKeyColumn()) And Me.Job.Schema.Columns.SourceTypes(mField) <> Table.FieldType.Binary) AndAlso (mRow(mField) Is Nothing Or TextFormatHelper.ReplacePlaceholdersWithSpaces(CStr(mRow(mField))) = String.Empty) Then
											mWrite = False
										End If

										' A binary or encoded value is written as its length,
										' formatted with a fixed string-table format, followed by
										' the text. No separator follows because the reader knows
										' the length. ReadSourceFile reads the length back as six
										' characters, and the cut at 999990 characters keeps it
										' within six digits.
										If Me.Job.Schema.Columns.SourceTypes(mField) = Table.FieldType.Binary Or Me.Job.FileInfo.IsEncoded() Then
											If mRow(mField) IsNot Nothing Then
												mText = CStr(mRow(mField))
												If Me.Job.FileInfo.IsEncoded() Then
													mText = TextCodec.Encode(mText)
												End If
												If mText.Length > 999990 Then
													mText = mText.Substring(0, 999990)
												End If
												mLine &= mText.Length.ToString(StringTable.GetString(-1894287452))
												mLine &= mText
											Else
												mLine &= StringTable.GetString(-1894287452)
											End If
										ElseIf mRow(mField) IsNot Nothing Then
											' Separator and terminator characters inside a value
											' are replaced by the padding string, so they cannot
											' split the field when it is read back.
											mBuilder = New StringBuilder(mRow(mField).ToString())
											mBuilder.Replace(TextFormatHelper.PlaceholderCharA, StringTable.GetString(-1894310039))
											mBuilder.Replace(TextFormatHelper.PlaceholderCharB, StringTable.GetString(-1894310039))
											mLine = mLine & mBuilder.ToString() & TextFormatHelper.PlaceholderCharA
											mBuilder = Nothing
										Else
											mLine &= TextFormatHelper.PlaceholderCharA
										End If
									End If
								Next mField
								mLine &= TextFormatHelper.PlaceholderCharB

							Case Table.SchemaKind.Lines
								' A Lines record is written as its first column only, with no
								' terminator added.
								mLine = CStr(mRow(0))
						End Select

						If mWrite Then
							If Me.Job.FileInfo.IsCompressed() Then
								Me.CompressedWriter.Write(mLine)
							Else
								Me.TargetWriter.Write(mLine)
							End If
						End If

					Catch ex As Exception
						If Not Me.Job.ErrorHandler.DebugMode Then
							Me.Job.ErrorHandler.HandleException(ex)
							Throw New InvalidOperationException(ex.Message)
						Else
							ErrorLogger.ShowDebugMessage(ex, String.Empty)
							Return -1
						End If
					End Try
				Next mRecord

				' A child writes RecordMarker after its rows and leaves the writer open, so a
				' reader can find where this table ends. Otherwise closing the writer flushes the
				' gzip stream and the file.
				If Me.Job.FileInfo.IsCompressed() Then
					If Me.Job.Parent IsNot Nothing Then
						Me.CompressedWriter.Write(Me.RecordMarker)
					Else
						Me.CompressedWriter.Close()
						Me.CompressedWriter.Dispose()
						Me.CompressedWriter = Nothing
					End If
				Else
					Me.TargetWriter.Close()
					Me.TargetWriter.Dispose()
					Me.TargetWriter = Nothing
				End If

				If Me.Job.Parent IsNot Nothing Then
					Me.ReuseStreams = True
				End If

				Return mResult

			Catch ex As Exception
				If Not Me.Job.ErrorHandler.DebugMode Then
					Me.Job.ErrorHandler.HandleException(ex)
					Throw New InvalidOperationException(ex.Message)
				Else
					ErrorLogger.ShowDebugMessage(ex, String.Empty)
					Return -1
				End If
			End Try

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mResult = -1
			End If
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Throws when any column type is Binary. Outside debug mode the error is reported and
	''' rethrown; in debug mode it is shown. Every path that does not throw returns False.
	''' </summary>
	Private Function CheckNoBinaryFields() As Boolean

		Dim mResult As Boolean
		Dim mIndex As Integer

		Try
			mResult = False
			For mIndex = 0 To Me.Job.Schema.Columns.Types.Count - 1
				Select Case Me.Job.Schema.Columns.Types(mIndex)
					Case Table.FieldType.Binary
						Throw New InvalidOperationException(CStr(StringTable.GetString(-1894287461) & Me.Job.Schema.Fields.Names(mIndex) & StringTable.GetString(-1894287479)))
				End Select
			Next mIndex

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mResult = False
			End If
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Inserts records into the target table, one statement per record from BuildValueList. Unless
	''' the job is prepared, it first validates relations on a briefly opened connection, and
	''' qualified field names are refused. Without append mode it either deletes the file and
	''' creates the table (Recreate) or runs a fixed statement on the table name. AppendChunk limits
	''' the run to the current record and turns off progress.
	''' </summary>
	Friend Function WriteToDatabase(ByVal AppendChunk As Boolean) As Integer

		Dim mResult As Integer
		Dim mEnd As Integer
		Dim mProgressStep As Integer
		Dim mStart As Integer
		Dim mInclude As Boolean
		Dim mRecord As Integer
		Dim mInsertCommand As String

		Try
			If Not Me.Job.IsPrepared Then
				If Me.Connection.State = ConnectionState.Closed Then Me.Connection.Open()
				If Not Me.Job.Relations.Validate() Then
					Me.Connection.Close()
					Return -1
				End If
				Me.Connection.Close()
			End If

			If Me.HasQualifiedFieldNames() Then
				Throw New InvalidOperationException(StringTable.GetString(-1894287423))
			End If

			Me.IsAtEnd = False
			Me.Command.Connection = Me.Connection

			If Me.Connection.State = ConnectionState.Closed Then Me.Connection.Open()

			' With Recreate and an existing file, the connection is closed before the delete and
			' opened again for the create statement. When the file does not exist, the connection
			' simply stays open.
			If Not Me.Job.FileInfo.Options.AppendMode() Then
				If Me.Job.FileInfo.Options.Recreate Then
					If MyAccessors.GetComputer().FileSystem.FileExists(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName()) Then
						Try
							If Me.Connection.State = ConnectionState.Open Then Me.Connection.Close()
							If MyAccessors.GetComputer().FileSystem.FileExists(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName()) Then
								MyAccessors.GetComputer().FileSystem.DeleteFile(Me.Job.FileInfo.GetFolder() & StringTable.GetString(-1894306900) & Me.Job.FileInfo.GetFileName())
							End If
						Catch ex As Exception
							If Not Me.Job.ErrorHandler.DebugMode Then
								Me.Job.ErrorHandler.HandleException(ex)
								Throw New InvalidOperationException(ex.Message)
							Else
								ErrorLogger.ShowDebugMessage(ex, String.Empty)
								Return -1
							End If
						End Try
						Me.Connection.Open()
					End If

					Me.Command.CommandText = Me.BuildCreateTableStatement()
					Try
						Me.Command.ExecuteNonQuery()
					Catch ex As Exception
						If Not Me.Job.ErrorHandler.DebugMode Then
							Me.Job.ErrorHandler.HandleException(ex)
							Throw New InvalidOperationException(ex.Message)
						Else
							ErrorLogger.ShowDebugMessage(ex, String.Empty)
							Return -1
						End If
					End Try
				Else
					' Without Recreate, a fixed statement against the table name runs before any
					' insert.
					Me.Command.CommandText = StringTable.GetString(-1894287513) & Me.Job.FileInfo.GetTableName()
					Try
						Me.Command.ExecuteNonQuery()
					Catch ex As Exception
						If Not Me.Job.ErrorHandler.DebugMode Then
							Me.Job.ErrorHandler.HandleException(ex)
							Throw New InvalidOperationException(ex.Message)
						Else
							ErrorLogger.ShowDebugMessage(ex, String.Empty)
							Return -1
						End If
					End Try
				End If
			End If

			mProgressStep = 0
			If Not AppendChunk And Not (Me.Job.Journal.GetForm() Is Nothing) Then
				mProgressStep = Me.ComputeProgressStep(Me.Job.Records.Count)
			End If

			mEnd = Me.Job.Records.Count
			If Me.Job.FileInfo.Options.GetMaxRows() > 0 AndAlso Me.Job.FileInfo.Options.GetMaxRows() < Me.Job.Records.Count Then
				mEnd = Me.Job.FileInfo.Options.GetMaxRows()
			End If

			mStart = 0
			' In append mode only the record at GetRecordIndex is written; index 7 gives the range
			' 7 to 7.
			If AppendChunk Then
				mStart = Me.Job.GetRecordIndex()
				mEnd = Me.Job.GetRecordIndex() + 1
			End If

			For mRecord = mStart To mEnd - 1
				Me.Job.Values = CType(Me.Job.Records(mRecord), ObjectList)
				mInclude = True
				' SelectRecord makes the row current so that GetValue reads its key; a row with an
				' empty key is not inserted.
				If Me.Job.FileInfo.Options.GetKeyColumn() <> -1 Then
					Me.Job.SelectRecord(mRecord)
					If Me.Job.GetValue(Me.Job.FileInfo.Options.GetKeyColumn()) = String.Empty Then
						mInclude = False
					End If
				End If

				If mInclude Then
					Try
						If mProgressStep > 0 And Not AppendChunk AndAlso mRecord Mod mProgressStep = 0 Then
							Me.UpdateProgress(mRecord, Me.Job.Records.Count, False)
						End If
					Catch ex As Exception
						If Not Me.Job.ErrorHandler.DebugMode Then
							Me.Job.ErrorHandler.HandleException(ex)
							Throw New InvalidOperationException(ex.Message)
						Else
							ErrorLogger.ShowDebugMessage(ex, String.Empty)
							Return -1
						End If
					End Try

					mInsertCommand = String.Empty
					Try
						mInsertCommand = Me.BuildValueList()
					Catch ex As Exception
						If Not Me.Job.ErrorHandler.DebugMode Then
							Me.Job.ErrorHandler.HandleException(ex)
							Throw New InvalidOperationException(ex.Message)
						Else
							ErrorLogger.ShowDebugMessage(ex, String.Empty)
							Return -1
						End If
					End Try

					Me.Command.CommandText = mInsertCommand
					Try
						' Only OleDbException is caught here; any other error reaches the outer
						' handler.
						Me.Command.ExecuteNonQuery()
					Catch ex As OleDbException
						If Not Me.Job.ErrorHandler.DebugMode Then
							Me.Job.ErrorHandler.HandleException(ex)
							Throw New InvalidOperationException(ex.Message)
						Else
							ErrorLogger.ShowDebugMessage(ex, String.Empty)
							Return -1
						End If
					End Try
				End If
			Next mRecord

			If Not AppendChunk Then
				Me.UpdateProgress(Me.Job.Records.Count, Me.Job.Records.Count, True)
			End If

			' A prepared job keeps its connection open after the run; otherwise it is closed here.
			If Not Me.Job.IsPrepared Then
				Me.Connection.Close()
			End If

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mResult = -1
			End If
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Builds one statement for the current Job.Values. The column list comes after a fixed opening
	''' with the table name, and the value list after a fixed opening of its own; both are separated
	''' by the list string and closed by the same closing string. Only named fields that pass the
	''' field-prefix filter are included, in schema order, and each value is rendered by its column
	''' type.
	''' </summary>
	Friend Function BuildValueList() As String

		Dim mResult As String = String.Empty
		Dim mHasColumn As Boolean
		Dim mColumns As String
		Dim mValues As String
		Dim mIndex As Integer
		Dim mInclude As Boolean
		Dim mNullPolicy As Table.NullPolicy
		Dim mIsDate As Boolean
		Dim mDate As DateTime
		Dim mDateText As String
		Dim mTime As DateTime
		Dim mNumberText As String
		Dim mNumber As Double

		Try
			mColumns = StringTable.GetString(-1894287536) & Me.Job.FileInfo.GetTableName() & StringTable.GetString(-1894290991)
			mValues = StringTable.GetString(-1894289219)
			mHasColumn = False

			For mIndex = 0 To Me.Job.Schema.Fields.Names.Count - 1
				mInclude = True
				If Me.Job.Schema.Fields.Names(mIndex) <> String.Empty Then

					' A field is kept only when its name starts with the field prefix, compared
					' upper-cased.
					If Me.Job.FileInfo.Options.GetFieldPrefix() <> String.Empty AndAlso Me.Job.FileInfo.Options.GetFieldPrefix().ToUpper() <> Me.Job.Schema.Fields.Names(mIndex).ToString().Substring(0, Me.Job.FileInfo.Options.GetFieldPrefix().Length).ToUpper() Then
						mInclude = False
					End If

					If mInclude Then
						If mHasColumn Then
							mColumns &= StringTable.GetString(-1894287718)
							mValues &= StringTable.GetString(-1894287718)
						End If
						mHasColumn = True
						mColumns &= StringTable.GetString(-1894293752) & Me.Job.Schema.Fields.Names(mIndex) & StringTable.GetString(-1894293760)

						Try
							mNullPolicy = CType(Me.Job.Schema.Columns.NullPolicies(mIndex), Table.NullPolicy)

							Select Case Me.Job.Schema.Columns.Types(mIndex)

								' An empty date uses DefaultDateText when set; otherwise the
								' default date when nulls are not allowed, or else the fixed entry
								' used for absent values. A text that does not parse falls back to
								' DefaultDateText or that entry. A valid date is reformatted with
								' a fixed pattern and quoted.
								Case Table.FieldType.DateOnly, Table.FieldType.DateTime
									If Me.Job.Values(mIndex) = String.Empty Then
										If Me.Job.FileInfo.DefaultDateText <> String.Empty Then
											mValues &= TextFormatHelper.QuoteAndEscape(Me.Job.FileInfo.DefaultDateText)
										ElseIf mNullPolicy = Table.NullPolicy.NoNullsAllowed Then
											mValues &= TextFormatHelper.QuoteAndEscape(CStr(Defaults.DefaultDate))
										Else
											mValues &= StringTable.GetString(-1894289230)
										End If
									Else
										mIsDate = DateTime.TryParse(CStr(Me.Job.Values(mIndex)), mDate)
										If Not mIsDate Then
											If Me.Job.FileInfo.DefaultDateText <> String.Empty Then
												mValues &= TextFormatHelper.QuoteAndEscape(Me.Job.FileInfo.DefaultDateText)
											Else
												mValues &= StringTable.GetString(-1894289230)
											End If
										Else
											mDateText = Format(CDate(Me.Job.Values(mIndex).ToString()), StringTable.GetString(-1894287848))
											mValues &= TextFormatHelper.QuoteAndEscape(mDateText)
										End If
									End If

								' A valid time is quoted with the default date in front of it, so
								' it is sent as a full date and time.
								Case Table.FieldType.TimeOnly
									If Me.Job.Values(mIndex) = String.Empty Then
										If mNullPolicy = Table.NullPolicy.NoNullsAllowed Then
											mValues &= TextFormatHelper.QuoteAndEscape(CStr(Defaults.DefaultDate))
										Else
											mValues &= StringTable.GetString(-1894289230)
										End If
									ElseIf Not DateTime.TryParse(CStr(Me.Job.Values(mIndex)), mTime) Then
										If Me.Job.FileInfo.DefaultDateText <> String.Empty Then
											mValues &= TextFormatHelper.QuoteAndEscape(Me.Job.FileInfo.DefaultDateText)
										Else
											mValues &= TextFormatHelper.QuoteAndEscape(CStr(Defaults.DefaultDate))
										End If
									Else
										mValues &= TextFormatHelper.QuoteAndEscape(CStr(Defaults.DefaultDate & Me.Job.Values(mIndex)))
									End If

								' Numbers are parsed in the current culture but written with a
								' fixed format under InvariantCulture, so the decimal mark in the
								' statement does not depend on the machine. An unparseable value
								' uses the column default, or a fixed entry when there is none.
								Case Table.FieldType.Currency, Table.FieldType.Numeric
									mNumberText = String.Empty
									If Me.Job.Values(mIndex) = String.Empty Then
										mNumberText = StringTable.GetString(-1894297362)
									Else
										mNumber = 0
										If Not Double.TryParse(CStr(Me.Job.Values(mIndex)), mNumber) Or Me.Job.Values(mIndex) = String.Empty Then
											If Me.Job.Schema.Columns.DefaultValues(mIndex) <> String.Empty Then
												mNumberText = CStr(Me.Job.Schema.Columns.DefaultValues(mIndex))
											Else
												mNumberText = StringTable.GetString(-1894297362)
											End If
										Else
											mNumberText = mNumber.ToString(StringTable.GetString(-1894289241), System.Globalization.CultureInfo.InvariantCulture)
										End If
									End If
									mValues &= mNumberText

								' An empty text uses the column default as it is, without quoting.
								' With no default it uses one of two fixed entries, depending on
								' whether the null policy is non-zero.
								Case Table.FieldType.Text
									If Me.Job.Values(mIndex) = String.Empty Then
										If Me.Job.Schema.Columns.DefaultValues(mIndex) <> String.Empty Then
											mValues &= Me.Job.Schema.Columns.DefaultValues(mIndex)
										ElseIf CBool(mNullPolicy) Then
											mValues &= StringTable.GetString(-1894289230)
										Else
											mValues &= StringTable.GetString(-1894289256)
										End If
									Else
										mValues &= TextFormatHelper.QuoteAndEscape(CStr(Me.Job.Values(mIndex)))
									End If

								' Only a value matching one fixed upper-case entry gives the other
								' entry; anything else, including empty, gives the entry also used
								' for empty numbers.
								Case Table.FieldType.Boolean_
									If Me.Job.Values(mIndex) = String.Empty Then
										mValues &= StringTable.GetString(-1894297362)
									ElseIf Me.Job.Values(mIndex).ToString().ToUpper() = StringTable.GetString(-1894289261) Then
										mValues &= StringTable.GetString(-1894315122)
									Else
										mValues &= StringTable.GetString(-1894297362)
									End If

								Case Else
									If Me.Job.Values(mIndex) = String.Empty Then
										If CBool(mNullPolicy) Then
											mValues &= StringTable.GetString(-1894289230)
										Else
											mValues &= StringTable.GetString(-1894289256)
										End If
									Else
										mValues &= TextFormatHelper.QuoteAndEscape(CStr(Me.Job.Values(mIndex)))
									End If

							End Select

						Catch ex As Exception
							If Not Me.Job.ErrorHandler.DebugMode Then
								Me.Job.ErrorHandler.HandleException(ex)
								Throw New InvalidOperationException(ex.Message)
							Else
								ErrorLogger.ShowDebugMessage(ex, String.Empty)
								Return CStr(-1)
							End If
						End Try
					End If
				End If
			Next mIndex

			mColumns &= StringTable.GetString(-1894309158)
			mValues &= StringTable.GetString(-1894309158)
			mResult = mColumns & StringTable.GetString(-1894310039) & mValues

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mResult = CStr(-1)
			End If
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Builds a statement in which each included field is written as its quoted name, a fixed
	''' connector and its value, after a fixed opening with the table name. A closing part then
	''' matches every key field against the value computed for it. Values follow the same type rules
	''' as BuildValueList except for dates. Navigator.KeyFields holds field indexes as strings and
	''' is sorted first, so BinarySearch can place each field's value.
	''' </summary>
	Friend Function BuildInsertStatement() As String

		Dim mResult As String = String.Empty
		Dim mHasColumn As Boolean
		Dim mKeyValues As ObjectList
		Dim mValue As String
		Dim mCommand As String
		Dim mWhere As String
		Dim mIndex As Integer
		Dim mField As Integer
		Dim mInclude As Boolean
		Dim mKeyPosition As Integer
		Dim mNullPolicy As Table.NullPolicy
		Dim mIsDate As Boolean
		Dim mDate As DateTime
		Dim mDateText As String
		Dim mTime As DateTime
		Dim mNumber As Double
		Dim mKey As Integer

		Try
			mCommand = StringTable.GetString(-1894289276) & Me.Job.FileInfo.GetTableName() & StringTable.GetString(-1894289158)
			mHasColumn = False

			' KeyFields is sorted as strings, so field 10 sorts before field 2, and the closing
			' part follows that order.
			Me.Job.Navigator.KeyFields.Sort()

			mKeyValues = New ObjectList
			For mIndex = 0 To Me.Job.Navigator.KeyFields.Count - 1
				mKeyValues.Add(String.Empty)
			Next mIndex

			mValue = String.Empty

			For mField = 0 To Me.Job.Schema.Fields.Names.Count - 1
				mInclude = True
				If Me.Job.Schema.Fields.Names(mField) <> String.Empty Then

					If Me.Job.FileInfo.Options.GetFieldPrefix() <> String.Empty AndAlso Me.Job.FileInfo.Options.GetFieldPrefix().ToUpper() <> Me.Job.Schema.Fields.Names(mField).ToString().Substring(0, Me.Job.FileInfo.Options.GetFieldPrefix().Length).ToUpper() Then
						mInclude = False
					End If

					If mInclude Then
						mKeyPosition = Me.Job.Navigator.KeyFields.BinarySearch(mField.ToString())

						If mHasColumn Then
							mCommand &= StringTable.GetString(-1894287718)
						End If
						mHasColumn = True
						mCommand &= StringTable.GetString(-1894293752) & Me.Job.Schema.Fields.Names(mField) & StringTable.GetString(-1894289170)

						Try
							mNullPolicy = CType(Me.Job.Schema.Columns.NullPolicies(mField), Table.NullPolicy)

							Select Case Me.Job.Schema.Columns.Types(mField)

								' Unlike BuildValueList, an empty date gives the absent-value
								' entry whatever the null policy, and an unparseable date falls
								' back to the default date.
								Case Table.FieldType.DateOnly, Table.FieldType.DateTime
									If Me.Job.Values(mField) = String.Empty Then
										If Me.Job.FileInfo.DefaultDateText <> String.Empty Then
											mValue = TextFormatHelper.QuoteAndEscape(Me.Job.FileInfo.DefaultDateText)
										ElseIf mNullPolicy = Table.NullPolicy.NoNullsAllowed Then
											mValue = StringTable.GetString(-1894289230)
										Else
											mValue = StringTable.GetString(-1894289230)
										End If
									Else
										mIsDate = DateTime.TryParse(CStr(Me.Job.Values(mField)), mDate)
										If Not mIsDate Then
											If Me.Job.FileInfo.DefaultDateText <> String.Empty Then
												mValue = TextFormatHelper.QuoteAndEscape(Me.Job.FileInfo.DefaultDateText)
											Else
												mValue = TextFormatHelper.QuoteAndEscape(CStr(Defaults.DefaultDate))
											End If
										Else
											mDateText = Format(CDate(Me.Job.Values(mField).ToString()), StringTable.GetString(-1894287848))
											mValue = TextFormatHelper.QuoteAndEscape(mDateText)
										End If
									End If

								Case Table.FieldType.TimeOnly
									If Me.Job.Values(mField) = String.Empty Then
										If mNullPolicy = Table.NullPolicy.NoNullsAllowed Then
											mValue = TextFormatHelper.QuoteAndEscape(CStr(Defaults.DefaultDate))
										Else
											mValue = StringTable.GetString(-1894289230)
										End If
									ElseIf Not DateTime.TryParse(CStr(Me.Job.Values(mField)), mTime) Then
										If Me.Job.FileInfo.DefaultDateText <> String.Empty Then
											mValue = TextFormatHelper.QuoteAndEscape(Me.Job.FileInfo.DefaultDateText)
										Else
											mValue = TextFormatHelper.QuoteAndEscape(CStr(Defaults.DefaultDate))
										End If
									Else
										mValue = TextFormatHelper.QuoteAndEscape(CStr(Defaults.DefaultDate & Me.Job.Values(mField)))
									End If

								Case Table.FieldType.Currency, Table.FieldType.Numeric
									If Me.Job.Values(mField) = String.Empty Then
										mValue = StringTable.GetString(-1894297362)
									Else
										mNumber = 0
										If Not Double.TryParse(CStr(Me.Job.Values(mField)), mNumber) Or Me.Job.Values(mField) = String.Empty Then
											If Me.Job.Schema.Columns.DefaultValues(mField) <> String.Empty Then
												mValue = CStr(Me.Job.Schema.Columns.DefaultValues(mField))
											Else
												mValue = StringTable.GetString(-1894297362)
											End If
										Else
											mValue = mNumber.ToString(StringTable.GetString(-1894289241), System.Globalization.CultureInfo.InvariantCulture)
										End If
									End If

								Case Table.FieldType.Text
									If Me.Job.Values(mField) = String.Empty Then
										If Me.Job.Schema.Columns.DefaultValues(mField) <> String.Empty Then
											mValue = CStr(Me.Job.Schema.Columns.DefaultValues(mField))
										ElseIf CBool(mNullPolicy) Then
											mValue = StringTable.GetString(-1894289230)
										Else
											mValue = StringTable.GetString(-1894289256)
										End If
									Else
										mValue = TextFormatHelper.QuoteAndEscape(CStr(Me.Job.Values(mField)))
									End If

								Case Table.FieldType.Boolean_
									If Me.Job.Values(mField) = String.Empty Then
										mValue = StringTable.GetString(-1894297362)
									ElseIf Me.Job.Values(mField).ToString().ToUpper() = StringTable.GetString(-1894289261) Then
										mValue = StringTable.GetString(-1894315122)
									Else
										mValue = StringTable.GetString(-1894297362)
									End If

								Case Else
									If Me.Job.Values(mField) = String.Empty Then
										If CBool(mNullPolicy) Then
											mValue = StringTable.GetString(-1894289230)
										Else
											mValue = StringTable.GetString(-1894289256)
										End If
									Else
										mValue = TextFormatHelper.QuoteAndEscape(CStr(Me.Job.Values(mField)))
									End If

							End Select

							mCommand &= mValue

							' mKeyValues slots follow the sorted KeyFields, so key k in the
							' closing part gets the value stored at position k. A key field that
							' is unnamed or left out by the prefix filter keeps an empty string.
							If mKeyPosition >= 0 Then
								mKeyValues(mKeyPosition) = mValue
							End If

						Catch ex As Exception
							If Not Me.Job.ErrorHandler.DebugMode Then
								Me.Job.ErrorHandler.HandleException(ex)
								Throw New InvalidOperationException(ex.Message)
							Else
								ErrorLogger.ShowDebugMessage(ex, String.Empty)
								Return CStr(-1)
							End If
						End Try
					End If
				End If
			Next mField

			mWhere = StringTable.GetString(-1894289181)
			mHasColumn = False

			For mKey = 0 To Me.Job.Navigator.KeyFields.Count - 1
				If mHasColumn Then
					mWhere &= StringTable.GetString(-1894289199)
				End If
				mWhere &= StringTable.GetString(-1894293752) & Me.Job.Schema.Fields.Names(CInt(Val(Me.Job.Navigator.KeyFields(mKey)))) & StringTable.GetString(-1894289170) & mKeyValues(mKey)
				mHasColumn = True
			Next mKey

			mResult = mCommand & mWhere

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mResult = CStr(-1)
			End If
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Builds the statement that WriteToDatabase runs after deleting the file. After a fixed
	''' opening with the table name, each included named field is followed by a type entry chosen by
	''' column type; the three date and time types share one entry, and unlisted types use the text
	''' entry. Field names are not quoted here, unlike in the two statement builders above.
	''' </summary>
	Friend Function BuildCreateTableStatement() As String

		Dim mResult As String = String.Empty
		Dim mHasColumn As Boolean
		Dim mIndex As Integer
		Dim mInclude As Boolean

		Try
			Me.IsAtEnd = False

			mResult = StringTable.GetString(-1894289211) & Me.Job.FileInfo.GetTableName() & StringTable.GetString(-1894289359)
			mHasColumn = False

			For mIndex = 0 To Me.Job.Schema.Fields.Names.Count - 1
				Try
					mInclude = True
					If Me.Job.FileInfo.Options.GetFieldPrefix() <> String.Empty AndAlso Me.Job.FileInfo.Options.GetFieldPrefix().ToUpper() <> Me.Job.Schema.Fields.Names(mIndex).ToString().ToUpper().Substring(0, Me.Job.FileInfo.Options.GetFieldPrefix().Length) Then
						mInclude = False
					End If

					If mInclude And Me.Job.Schema.Fields.Names(mIndex) <> String.Empty Then
						If mHasColumn Then
							mResult &= StringTable.GetString(-1894287718)
						End If
						mHasColumn = True
						mResult &= Me.Job.Schema.Fields.Names(mIndex)

						Select Case Me.Job.Schema.Columns.Types(mIndex)
							Case Table.FieldType.Text
								mResult &= StringTable.GetString(-1894289365)
							Case Table.FieldType.DateTime
								mResult &= StringTable.GetString(-1894289382)
							Case Table.FieldType.DateOnly
								mResult &= StringTable.GetString(-1894289382)
							Case Table.FieldType.TimeOnly
								mResult &= StringTable.GetString(-1894289382)
							Case Table.FieldType.Currency
								mResult &= StringTable.GetString(-1894289398)
							Case Table.FieldType.Numeric
								mResult &= StringTable.GetString(-1894289286)
							Case Else
								mResult &= StringTable.GetString(-1894289365)
						End Select
					End If

				Catch ex As Exception
					ErrorLogger.ShowDebugMessage(ex, String.Empty)
					Return String.Empty
				End Try
			Next mIndex

			mResult &= StringTable.GetString(-1894309158)

		Catch ex As Exception
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
			mResult = String.Empty
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Finds the record in this table whose key matches the current record of Other. The key is
	''' built from Other's values column by column: normalised by key type, padded or cut by width,
	''' followed by MatchIndex, and upper-cased unless the sorter is case-sensitive. It is then
	''' looked up with BinarySearch in Sorter.Keys. A hit makes the record current; a miss makes
	''' record 0 current and sets Storage.IsAtEnd.
	''' </summary>
	Friend Function SeekRecord(ByVal Other As Table) As Boolean

		Dim mFound As Boolean
		Dim mPosition As Integer
		Dim mKey As String
		Dim mValue As String
		Dim mNumber As Double
		Dim mIndex As Integer
		Dim mWidth As Integer
		Dim mDate As DateTime
		Dim mPad As Integer
		Dim mRecord As Integer
		Dim mOffset As Integer
		Dim mColumn As Integer

		Try
			Me.HasMatch = False
			Me.IsAtEnd = False

			If Me.Job.Sorter.Keys Is Nothing Or Me.Job.Sorter.Keys Is Nothing Then
				Throw New InvalidOperationException(StringTable.GetString(-1894289298))
			End If
			' Both tables' indexes must be current, because the lookup binary-searches
			' Sorter.Keys.
			If Me.Job.Cursors.IndexDirty Then
				Throw New InvalidOperationException(StringTable.GetString(-1894289016))
			End If
			If Other.Cursors.IndexDirty Then
				Throw New InvalidOperationException(StringTable.GetString(-1894289033))
			End If
			If Me.Job.RecordIndex < 0 Then
				Throw New InvalidOperationException(StringTable.GetString(-1894288847))
			End If
			' Both tables must use the same number of key columns.
			If Other.Cursors.KeyColumns.Count - 1 <> Me.Job.Cursors.KeyColumns.Count - 1 Then
				Throw New InvalidOperationException(StringTable.GetString(-1894288463) & Me.Job.FileInfo.GetTableName() & StringTable.GetString(-1894288394) & Other.FileInfo.GetTableName())
			End If

			mKey = String.Empty

			For mIndex = 0 To Other.Cursors.KeyColumns.Count - 1
				mValue = Other.GetValue(CInt(Other.Cursors.KeyColumns(mIndex)))

				' A key type of 0 or less leaves the value exactly as read.
				If Other.Cursors.KeyTypes(mIndex) > 0 Then
					Select Case Other.Cursors.KeyTypes(mIndex)
						' Floating types are reformatted with a fixed pattern; a value that does
						' not parse becomes a fixed entry.
						Case Table.FieldType.Currency, Table.FieldType.Decimal_, Table.FieldType.Double_, Table.FieldType.Single_
							If Double.TryParse(mValue, mNumber) Then
								mValue = mNumber.ToString(StringTable.GetString(-1894288591))
							Else
								mValue = StringTable.GetString(-1894297362)
							End If
						' Numeric, SmallInt and Tiny values are reformatted with a fixed pattern,
						' and this column's sorter width is set to 20.
						Case Table.FieldType.Numeric, Table.FieldType.SmallInt, Table.FieldType.Tiny
							If mValue <> String.Empty Then
								mValue = CLng(mValue).ToString(StringTable.GetString(-1894288622))
							Else
								mValue = StringTable.GetString(-1894297362)
							End If
							Me.Job.Sorter.Widths(mIndex) = 20
						Case Table.FieldType.SmallInt
							If mValue <> String.Empty Then
								mValue = CInt(mValue).ToString(StringTable.GetString(-1894288521))
							Else
								mValue = StringTable.GetString(-1894297362)
							End If
							Me.Job.Sorter.Widths(mIndex) = 10
						Case Table.FieldType.Tiny
							If mValue <> String.Empty Then
								mValue = CInt(mValue).ToString(StringTable.GetString(-1894287452))
							Else
								mValue = StringTable.GetString(-1894297362)
							End If
							Me.Job.Sorter.Widths(mIndex) = 6
						Case Table.FieldType.DateTime, Table.FieldType.DateOnly, Table.FieldType.TimeOnly
							If mValue <> String.Empty Then
								If DateTime.TryParse(mValue, mDate) Then
									mValue = Format(CDate(mValue), StringTable.GetString(-1894288538))
								Else
									mValue = String.Empty
								End If
							End If
					End Select
				End If

				mWidth = CInt(Me.Job.Sorter.Widths(mIndex))

				' A width of 20 or less pads or cuts the value to exactly 20 characters; a wider
				' column pads or cuts to its own width. Width 8 with "ABC" still gives "ABC" plus
				' 17 padding characters.
				If mWidth <= 20 Then
					If mValue.Length < 20 Then
						mKey = mKey & mValue & StringTable.GetString(-1894288561).Substring(0, 20 - mValue.Length)
					Else
						mKey &= mValue.Substring(0, 20)
					End If
				Else
					If mValue.Length > mWidth Then
						mValue = mValue.Substring(0, mWidth)
					End If
					mKey &= mValue
					For mPad = 0 To mWidth - mValue.Length - 1
						mKey &= StringTable.GetString(-1894310039)
					Next mPad
				End If
			Next mIndex

			' MatchIndex rises by one after each hit while KeepMatchIndex is set, so repeated
			' calls look up the same key with 0, 1, 2 and so on appended.
			mKey &= Me.MatchIndex.ToString(StringTable.GetString(-1894282067))

			If Not Me.Job.Sorter.IsCaseSensitive() Then
				mKey = mKey.ToUpper()
			End If

			mPosition = Me.Job.Sorter.Keys.BinarySearch(mKey)

			' Keys and Entries are read at the same position, so both lists must be in the same
			' order. The record number sits after the key columns as seven characters; with two
			' columns of width 20 it is read from characters 40 to 46.
			If mPosition >= 0 Then
				mFound = True
				mOffset = 0
				For mColumn = 0 To Me.Job.Cursors.KeyColumns.Count - 1
					mOffset = CInt(mOffset + Me.Job.Sorter.Widths(mColumn))
				Next mColumn
				mRecord = CInt(Val(Me.Job.Sorter.Entries(mPosition).ToString().Substring(mOffset, 7)))
				If mRecord >= 0 Then
					Me.Job.RecordIndex = mRecord
					Me.Job.Values = CType(Me.Job.Records(Me.Job.RecordIndex), ObjectList)
				Else
					Throw New InvalidOperationException(StringTable.GetString(-1894282077))
				End If
			Else
				mFound = False
			End If

			' On a miss record 0 becomes current. On an empty table that read fails and the Catch
			' returns False.
			If Not mFound Then
				Me.MatchIndex = 0
				Me.Job.RecordIndex = 0
				Me.Job.Values = CType(Me.Job.Records(Me.Job.RecordIndex), ObjectList)
				Me.Job.Storage.HasMatch = False
				Me.Job.Storage.IsAtEnd = True
			Else
				Me.MatchIndex = Me.MatchIndex + 1
				Me.Job.Storage.HasMatch = True
			End If

			If Not Me.KeepMatchIndex Then
				Me.MatchIndex = 0
			End If

		Catch ex As Exception
			' Every error here goes to ShowDebugMessage and gives False, without the debug-mode
			' test the other methods make.
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
			mFound = False
		End Try

		Return mFound

	End Function

	''' <summary>
	''' Looks up a one-column key given as text. The key is normalised by the sorter's KeyKind,
	''' padded or cut to the column width, followed by MatchIndex and upper-cased whatever the
	''' sorter's case setting, then found with BinarySearch. The position is kept in
	''' Sorter.LastPosition. A hit and a miss set the current record as in SeekRecord, and both set
	''' Storage.IsAtEnd.
	''' </summary>
	Friend Function SeekFixedWidthRecord(ByVal Key As String) As Boolean

		Dim mFound As Boolean
		Dim mPadding As String
		Dim mPosition As Integer
		Dim mKey As String
		Dim mWidth As Integer
		Dim mRecord As Integer
		Dim mOffset As Integer
		Dim mColumn As Integer

		Try
			If Me.Job.Cursors.KeyColumns Is Nothing Then
				Throw New InvalidOperationException(StringTable.GetString(-1894282205))
			End If
			If Me.Job.Cursors.IndexDirty Then
				Throw New InvalidOperationException(StringTable.GetString(-1894281814))
			End If
			If Me.Job.Cursors.KeyColumns.Count <> 1 Then
				Throw New InvalidOperationException(StringTable.GetString(-1894281947))
			End If

			mWidth = CInt(Me.Job.Sorter.Widths(0))
			' Padding is the padding string repeated width + 10 times, enough for any pad up to
			' the width.
			mPadding = StrDup(mWidth + 10, StringTable.GetString(-1894310039))
			mKey = String.Empty

			' Normalising is skipped when KeyKind is None or the key list is empty.
			If Me.Job.Sorter.KeyKind <> Table.ColumnKind.None AndAlso Me.Job.Sorter.Keys.Count > 0 Then
				Select Case Me.Job.Sorter.KeyKind
					Case Table.ColumnKind.Decimal_
						' Val reads the leading number, so "42 units" is formatted as 42 with the
						' column's pattern.
						Key = Format(Val(Key), StringTable.GetString(-1894281583))
					Case Table.ColumnKind.Numeric
						Key = Format(Val(Key), StringTable.GetString(-1894288622))
					Case Table.ColumnKind.SmallInt
						Key = Format(Val(Key), StringTable.GetString(-1894288521))
					Case Table.ColumnKind.Tiny
						Key = Format(Val(Key), StringTable.GetString(-1894287452))
					Case Table.ColumnKind.Date_
						If Key <> String.Empty Then
							Key = Format(CDate(Key), StringTable.GetString(-1894288538))
						End If
				End Select
			End If

			' Only a width of exactly 20 uses the 20-character rule; any other width pads or cuts
			' to itself. Width 5 turns "ABCDEFG" into "ABCDE" and "AB" into "AB" plus 3 padding
			' characters.
			If mWidth = 20 Then
				If Key.Length < 20 Then
					mKey = mKey & Key & mPadding.Substring(0, 20 - Key.Length)
				Else
					mKey &= Key.Substring(0, 20)
				End If
			Else
				If Key.Length > mWidth Then
					Key = Key.Substring(0, mWidth)
				End If
				mKey &= Key
				Try
					If mWidth - Key.Length > 0 Then
						mKey &= mPadding.Substring(0, mWidth - Key.Length)
					End If
				Catch ex As Exception
					Return False
				End Try
			End If

			mKey &= Me.MatchIndex.ToString(StringTable.GetString(-1894282067))
			mKey = mKey.ToUpper()

			mPosition = Me.Job.Sorter.Keys.BinarySearch(mKey)
			' Kept even on a miss, where BinarySearch gives the bitwise complement of the
			' insertion point.
			Me.Job.Sorter.LastPosition = mPosition

			If mPosition >= 0 Then
				mFound = True
				mOffset = 0
				For mColumn = 0 To Me.Job.Cursors.KeyColumns.Count - 1
					mOffset = CInt(mOffset + Me.Job.Sorter.Widths(mColumn))
				Next mColumn
				mRecord = CInt(Val(Me.Job.Sorter.Entries(mPosition).ToString().Substring(mOffset, 7)))
				If mRecord >= 0 Then
					Me.Job.RecordIndex = mRecord
					Me.Job.Values = CType(Me.Job.Records(Me.Job.RecordIndex), ObjectList)
				Else
					Throw New InvalidOperationException(StringTable.GetString(-1894281476))
				End If
			Else
				mFound = False
			End If

			If Not mFound Then
				Me.MatchIndex = 0
				Me.Job.RecordIndex = 0
				If Me.Job.Records.Count > 0 Then
					Me.Job.Values = CType(Me.Job.Records(Me.Job.RecordIndex), ObjectList)
				End If
				Me.Job.Storage.HasMatch = False
				Me.Job.Storage.IsAtEnd = True
			Else
				Me.MatchIndex = Me.MatchIndex + 1
				Me.Job.Storage.HasMatch = True
				Me.Job.Storage.IsAtEnd = True
			End If

			If Not Me.KeepMatchIndex Then
				Me.MatchIndex = 0
			End If

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mFound = False
			End If
		End Try

		Return mFound

	End Function

	''' <summary>
	''' Same lookup as SeekFixedWidthRecord, but it uses its own counter KeyMatchIndex with
	''' KeepKeyMatchIndex. The record is selected through Job.SelectAltRecord instead of being set
	''' as RecordIndex and Values, and a miss selects record 0. Sorter.LastPosition is not updated
	''' here.
	''' </summary>
	Friend Function SeekFixedWidthRecordByIndex(ByVal Key As String) As Boolean

		Dim mFound As Boolean
		Dim mPadding As String
		Dim mPosition As Integer
		Dim mKey As String
		Dim mWidth As Integer
		Dim mRecord As Integer
		Dim mOffset As Integer
		Dim mColumn As Integer

		Try
			If Me.Job.Cursors.KeyColumns Is Nothing Then
				Throw New InvalidOperationException(StringTable.GetString(-1894281607))
			End If
			If Me.Job.Cursors.IndexDirty Then
				Throw New InvalidOperationException(StringTable.GetString(-1894281217))
			End If
			If Me.Job.Cursors.KeyColumns.Count <> 1 Then
				Throw New InvalidOperationException(StringTable.GetString(-1894281355))
			End If

			mWidth = CInt(Me.Job.Sorter.Widths(0))
			mPadding = StrDup(mWidth + 10, StringTable.GetString(-1894310039))
			mKey = String.Empty

			If Me.Job.Sorter.KeyKind <> Table.ColumnKind.None AndAlso Me.Job.Sorter.Keys.Count > 0 Then
				Select Case Me.Job.Sorter.KeyKind
					Case Table.ColumnKind.Decimal_
						Key = Format(Val(Key), StringTable.GetString(-1894281583))
					Case Table.ColumnKind.Numeric
						Key = Format(Val(Key), StringTable.GetString(-1894288622))
					Case Table.ColumnKind.SmallInt
						Key = Format(Val(Key), StringTable.GetString(-1894288521))
					Case Table.ColumnKind.Tiny
						Key = Format(Val(Key), StringTable.GetString(-1894282067))
					Case Table.ColumnKind.Date_
						If Key <> String.Empty Then
							Key = Format(CDate(Key), StringTable.GetString(-1894288538))
						End If
				End Select
			End If

			If mWidth = 20 Then
				If Key.Length < 20 Then
					mKey = mKey & Key & mPadding.Substring(0, 20 - Key.Length)
				Else
					mKey &= Key.Substring(0, 20)
				End If
			Else
				If Key.Length > mWidth Then
					Key = Key.Substring(0, mWidth)
				End If
				mKey &= Key
				mKey &= mPadding.Substring(0, mWidth - Key.Length)
			End If

			mKey &= Me.KeyMatchIndex.ToString(StringTable.GetString(-1894282067))
			mKey = mKey.ToUpper()

			mPosition = Me.Job.Sorter.Keys.BinarySearch(mKey)

			If mPosition >= 0 Then
				mFound = True
				mOffset = 0
				For mColumn = 0 To Me.Job.Cursors.KeyColumns.Count - 1
					mOffset = CInt(mOffset + Me.Job.Sorter.Widths(mColumn))
				Next mColumn
				mRecord = CInt(Val(Me.Job.Sorter.Entries(mPosition).ToString().Substring(mOffset, 7)))
				If mRecord >= 0 Then
					Me.Job.SelectAltRecord(mRecord)
				Else
					Throw New InvalidOperationException(StringTable.GetString(-1894283044))
				End If
			Else
				mFound = False
			End If

			If Not mFound Then
				Me.KeyMatchIndex = 0
				Me.Job.SelectAltRecord(0)
				Me.Job.Storage.HasMatch = False
				Me.Job.Storage.IsAtEnd = True
			Else
				Me.KeyMatchIndex = Me.KeyMatchIndex + 1
				Me.Job.Storage.HasMatch = True
				Me.Job.Storage.IsAtEnd = True
			End If

			If Not Me.KeepKeyMatchIndex Then
				Me.KeyMatchIndex = 0
			End If

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			Else
				ErrorLogger.ShowDebugMessage(ex, String.Empty)
				mFound = False
			End If
		End Try

		Return mFound

	End Function

	''' <summary>
	''' Uses Job.Lock as the ListView's comparer. Clicking the column it already sorts by flips the
	''' order.
	''' </summary>
	Friend Sub SortListView(ByVal lv As System.Windows.Forms.ListView, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

		Try

			lv.ListViewItemSorter = Me.Job.Lock

			If e.Column = Me.Job.Lock.GetColumn() Then
				If Me.Job.Lock.GetOrder() = SortOrder.Ascending Then
					Me.Job.Lock.SetOrder(System.Windows.Forms.SortOrder.Descending)
				Else
					Me.Job.Lock.SetOrder(System.Windows.Forms.SortOrder.Ascending)
				End If
			Else
				' Set the column number that is to be sorted; default to ascending.
				Me.Job.Lock.SetColumn(e.Column)
				Me.Job.Lock.SetOrder(System.Windows.Forms.SortOrder.Ascending)
			End If

			' Perform the sort with these new sort options.
			lv.Sort()

		Catch ex As Exception
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
		End Try

	End Sub

	''' <summary>
	''' Counts source rows with one query built from fixed parts around the first named field and
	''' the raw source text, not the formatted list. It keeps the first column, read as Int32, of
	''' the last row returned. A schema without a named field is an error. Failures are rethrown in
	''' both modes, in debug mode with a fixed message.
	''' </summary>
	Private Function CountSourceRows() As Integer

		Dim mCount As Integer = 0
		Dim mReader As OleDbDataReader = Nothing
		Dim mFieldName As String
		Dim mCommandText As String
		Dim mIndex As Integer

		Try
			mFieldName = String.Empty
			For mIndex = 0 To Me.Job.Schema.Fields.Names.Count - 1
				If Me.Job.Schema.Fields.Names(mIndex) <> String.Empty Then
					mFieldName = CStr(Me.Job.Schema.Fields.Names(mIndex))
					Exit For
				End If
			Next mIndex

			If mFieldName = String.Empty Then
				Throw New InvalidOperationException(StringTable.GetString(-1894283180))
			End If

			mCommandText = StringTable.GetString(-1894282876) & mFieldName & StringTable.GetString(-1894282765) & Me.Job.FileInfo.GetSource()

			Me.Command.Connection = Me.Connection
			Me.Command.CommandText = mCommandText

			mReader = Me.Command.ExecuteReader()
			While mReader.Read()
				mCount = mReader.GetInt32(0)
			End While
			mReader.Close()
			mReader = Nothing

		Catch ex As Exception
			If Not Me.Job.ErrorHandler.DebugMode Then
				Me.Job.ErrorHandler.HandleException(ex)
				Throw New InvalidOperationException(ex.Message)
			End If
			Throw New InvalidOperationException(StringTable.GetString(-1894282784))
		End Try

		Return mCount

	End Function

	''' <summary>
	''' Prepares the journal display and returns how many rows pass between updates. The bar is
	''' reset to 0 through ProgressSteps and shown. Each label saves its text as a template and is
	''' filled with 0 and the total where the placeholders appear. The step is Total / ProgressSteps
	''' rounded, but at least 20: 1000 rows give 4, raised to 20. Errors give -1.
	''' </summary>
	Friend Function ComputeProgressStep(ByVal Total As Integer) As Integer

		Dim mStep As Integer

		Try
			If Me.Job.Journal.GetProgressBar() IsNot Nothing Then
				Me.Job.Journal.GetProgressBar().Minimum = 0
				Me.Job.Journal.GetProgressBar().Maximum = CInt(Me.ProgressSteps)
				Me.Job.Journal.GetProgressBar().Value = 0
				Me.Job.Journal.GetForm().Show()
				Me.Job.Journal.GetForm().Refresh()
				Me.Job.Journal.GetProgressBar().Visible = True
			End If

			If Not (Me.Job.Journal.GetStatusLabel() Is Nothing) And Not (Me.Job.Journal.GetStatusLabel() Is Nothing) Then
				Me.StatusTemplate = Me.Job.Journal.GetStatusLabel().Text
				' A template holding both placeholder strings gets 0 and the total; one holding
				' only the second gets the total alone; any other text is kept as it is.
				If Me.StatusTemplate.Contains(StringTable.GetString(-1894282814)) And Me.StatusTemplate.Contains(StringTable.GetString(-1894282956)) Then
					Me.Job.Journal.GetStatusLabel().Text = String.Format(Me.StatusTemplate, StringTable.GetString(-1894297362), Total.ToString(StringTable.GetString(-1894308402)))
				ElseIf Me.StatusTemplate.Contains(StringTable.GetString(-1894282956)) Then
					Me.Job.Journal.GetStatusLabel().Text = String.Format(Me.StatusTemplate, Total.ToString(StringTable.GetString(-1894308402)))
				Else
					Me.Job.Journal.GetStatusLabel().Text = Me.StatusTemplate
				End If
				Me.Job.Journal.GetStatusLabel().Visible = True
			End If

			If Not (Me.Job.Journal.GetForm() Is Nothing) And Not (Me.Job.Journal.GetDetailLabel() Is Nothing) Then
				Me.DetailTemplate = Me.Job.Journal.GetDetailLabel().Text
				If Me.DetailTemplate.Contains(StringTable.GetString(-1894282814)) And Me.DetailTemplate.Contains(StringTable.GetString(-1894282956)) Then
					Me.Job.Journal.GetDetailLabel().Text = String.Format(Me.DetailTemplate, StringTable.GetString(-1894297362), Total.ToString(StringTable.GetString(-1894308402)))
				ElseIf Me.DetailTemplate.Contains(StringTable.GetString(-1894282956)) Then
					Me.Job.Journal.GetDetailLabel().Text = String.Format(Me.DetailTemplate, Total.ToString(StringTable.GetString(-1894308402)))
				Else
					Me.Job.Journal.GetDetailLabel().Text = Me.DetailTemplate
				End If
				Me.Job.Journal.GetDetailLabel().Visible = True
			End If

			mStep = CInt(Total / Me.ProgressSteps)
			If mStep < 20 Then
				mStep = 20
			End If
			If mStep = 0 Then
				mStep = 1
			End If

		Catch ex As Exception
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
			mStep = -1
		End Try

		Return mStep

	End Function

	''' <summary>
	''' Moves the bar one slot per call up to Maximum and fills it when Finished, then rewrites each
	''' label from its saved template. The saved templates must come from an earlier
	''' ComputeProgressStep call.
	''' </summary>
	Friend Sub UpdateProgress(ByVal Current As Integer, ByVal Total As Integer, ByVal Finished As Boolean)

		Try
			If Not (Me.Job.Journal.GetProgressBar() Is Nothing) And Not (Me.Job.Journal.GetForm() Is Nothing) Then
				If Me.Job.Journal.GetProgressBar().Value < Me.Job.Journal.GetProgressBar().Maximum Then
					Me.Job.Journal.GetProgressBar().Value += 1
				End If
				If Finished Then
					Me.Job.Journal.GetProgressBar().Value = Me.Job.Journal.GetProgressBar().Maximum
				End If
			End If

			If Not (Me.Job.Journal.GetForm() Is Nothing) And Not (Me.Job.Journal.GetStatusLabel() Is Nothing) Then
				Me.Job.Journal.GetStatusLabel().Text = Me.StatusTemplate
				' Unless finished, a count above 100 is rounded to hundreds through CInt's
				' banker's rounding: 1234 becomes 1200, 1260 becomes 1300, and 1250 becomes 1200
				' because 12.5 rounds to the even 12.
				If Not Finished AndAlso Current > 100 Then
					Current = CInt(Current / 100)
					Current = Current * 100
				End If
				If Me.StatusTemplate.Contains(StringTable.GetString(-1894282814)) And Me.StatusTemplate.Contains(StringTable.GetString(-1894282956)) Then
					Me.Job.Journal.GetStatusLabel().Text = String.Format(Me.StatusTemplate, Current + CDbl((1).ToString(StringTable.GetString(-1894282962))), Total + CDbl((1).ToString(StringTable.GetString(-1894282962))))
				ElseIf Me.Job.Journal.GetStatusLabel().Text.Contains(StringTable.GetString(-1894282956)) Then
					Me.Job.Journal.GetStatusLabel().Text = String.Format(Me.StatusTemplate, Current + CDbl((1).ToString(StringTable.GetString(-1894282962))))
				Else
					Me.Job.Journal.GetStatusLabel().Text = Me.StatusTemplate
				End If
				Me.Job.Journal.GetStatusLabel().Refresh()
			End If

			If Not (Me.Job.Journal.GetForm() Is Nothing) And Not (Me.Job.Journal.GetDetailLabel() Is Nothing) Then
				Me.Job.Journal.GetDetailLabel().Text = Me.DetailTemplate
				If Not Finished AndAlso Current > 100 Then
					Current = CInt(Current / 100)
					Current = Current * 100
				End If
				If Me.DetailTemplate.Contains(StringTable.GetString(-1894282814)) And Me.DetailTemplate.Contains(StringTable.GetString(-1894282956)) Then
					Me.Job.Journal.GetDetailLabel().Text = String.Format(Me.DetailTemplate, Current + CDbl((1).ToString(StringTable.GetString(-1894282962))), Total + CDbl((1).ToString(StringTable.GetString(-1894282962))))
				ElseIf Me.DetailTemplate.Contains(StringTable.GetString(-1894282956)) Then
					Me.Job.Journal.GetDetailLabel().Text = String.Format(Me.DetailTemplate, Current + CDbl((1).ToString(StringTable.GetString(-1894282962))))
				Else
					Me.Job.Journal.GetDetailLabel().Text = Me.DetailTemplate
				End If
				Me.Job.Journal.GetDetailLabel().Refresh()
			End If

		Catch ex As Exception
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
		End Try

	End Sub

	''' <summary>
	''' Returns True as soon as a schema field name holds the separator string, checked by calling a
	''' string-table-named method on the name through CallByName. WriteToDatabase and
	''' ExecuteInsertBatch throw when it is True. Errors give False.
	''' </summary>
	Private Function HasQualifiedFieldNames() As Boolean

		Dim mResult As Boolean
		Dim mIndex As Integer

		Try
			For mIndex = 0 To Me.Job.Schema.Fields.Names.Count - 1
				If CBool(CallByName(Me.Job.Schema.Fields.Names(mIndex), StringTable.GetString(-1894282974), CallType.Method, StringTable.GetString(-1894293728))) Then
					Return True
				End If
			Next mIndex

		Catch ex As Exception
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
			mResult = False
		End Try

		Return mResult

	End Function

	''' <summary>
	''' Sends records with statements from BuildInsertStatement. It needs a supported database kind,
	''' no binary or qualified fields and at least one key field, and validates relations unless the
	''' job is prepared. Two passes follow over the same range: first the records whose Modified2
	''' entry equals Defaults.DefaultIndex, then every record whose key column is not empty. A
	''' record can therefore be sent in both passes. Errors are shown and give -1.
	''' </summary>
	Friend Function ExecuteInsertBatch(ByVal AppendChunk As Boolean) As Integer

		Dim mResult As Integer
		Dim mCommandText As String = String.Empty

		Try
			' A binary column makes CheckNoBinaryFields throw outside debug mode, and the Catch
			' below turns that into -1; otherwise it gives False and execution continues.
			If Me.CheckNoBinaryFields() Then
				Return mResult
			End If

			If Me.HasQualifiedFieldNames() Then
				Throw New InvalidOperationException(StringTable.GetString(-1894282989))
			End If

			Select Case Me.Job.FileInfo.GetKind()
				' These four kinds pass; any other kind throws into the Catch and gives -1.
				Case Table.SchemaKind.DBase, Table.SchemaKind.SqlServer, Table.SchemaKind.Access, Table.SchemaKind.Excel
				Case Else
					Throw New InvalidOperationException(StringTable.GetString(-1894282938))
			End Select

		Catch ex As Exception
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
			Return -1
		End Try

		Try
			If Me.Job.Navigator.KeyFields Is Nothing Then
				Throw New InvalidOperationException(StringTable.GetString(-1894282551))
			End If
			If Me.Job.Navigator.KeyFields.Count = 0 Then
				Throw New InvalidOperationException(StringTable.GetString(-1894282551))
			End If
		Catch ex As Exception
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
			Return -1
		End Try

		Dim mUpdated As Integer
		Dim mEnd As Integer
		Dim mProgressStep As Integer
		Dim mModifiedCount As Integer
		Dim mStart As Integer
		Dim mIndex As Integer
		Dim mRecord As Integer
		Dim mInclude As Boolean

		Try
			If Not Me.Job.IsPrepared Then
				If Me.Connection.State = ConnectionState.Closed Then Me.Connection.Open()
				If Not Me.Job.Relations.Validate() Then
					mResult = -1
					Me.Connection.Close()
					Return mResult
				End If
				Me.Connection.Close()
			End If

			Me.Command.Connection = Me.Connection

			If Me.Connection.State = ConnectionState.Closed Then Me.Connection.Open()

			mModifiedCount = 0
			mProgressStep = 0

			' Only non-Nothing Modified2 entries are counted, and that count sizes the progress.
			For mIndex = 0 To Me.Job.Modified2.Count - 1
				If Me.Job.Modified2(mIndex) IsNot Nothing Then
					mModifiedCount = mModifiedCount + 1
				End If
			Next mIndex

			If Not AppendChunk And Not (Me.Job.Journal.GetForm() Is Nothing) Then
				mProgressStep = Me.ComputeProgressStep(mModifiedCount)
			End If

			Me.IsAtEnd = False

			mEnd = Me.Job.Records.Count
			mStart = 0
			If AppendChunk Then
				mStart = Me.Job.GetRecordIndex()
				mEnd = Me.Job.GetRecordIndex() + 1
			End If

			mUpdated = 0

			For mRecord = mStart To mEnd - 1
				' Freshly read records carry Nothing in Modified2, so they are skipped in this
				' pass.
				If Me.Job.Modified2(mRecord) IsNot Nothing AndAlso Me.Job.Modified2(mRecord) = Defaults.DefaultIndex Then
					Me.Job.SelectRecord(mRecord)
					mUpdated = mUpdated + 1
					Me.Job.Values = CType(Me.Job.Records(mRecord), ObjectList)

					If mProgressStep > 0 And Not AppendChunk AndAlso mRecord Mod mProgressStep = 0 Then
						Me.UpdateProgress(mUpdated, mModifiedCount, False)
					End If

					Try
						mCommandText = Me.BuildInsertStatement()
					Catch ex As Exception
						ErrorLogger.ShowDebugMessage(ex, String.Empty)
						Return -1
					End Try

					Me.Command.CommandText = mCommandText
					Try
						Me.Command.ExecuteNonQuery()
					Catch ex As OleDbException
						ErrorLogger.ShowDebugMessage(ex, String.Empty)
						Return -1
					End Try
				End If
			Next mRecord

			' In append mode the second pass covers the current record only, like the first.
			If AppendChunk Then
				mStart = Me.Job.GetRecordIndex()
				mEnd = Me.Job.GetRecordIndex() + 1
			End If

			For mRecord = mStart To mEnd - 1
				Me.Job.Values = CType(Me.Job.Records(mRecord), ObjectList)
				mInclude = True
				If Me.Job.FileInfo.Options.GetKeyColumn() <> -1 Then
					Me.Job.SelectRecord(mRecord)
					If Me.Job.GetValue(Me.Job.FileInfo.Options.GetKeyColumn()) = String.Empty Then
						mInclude = False
					End If
				End If

				If mInclude Then
					Try
						If mProgressStep > 0 And Not AppendChunk AndAlso mRecord Mod mProgressStep = 0 Then
							Me.UpdateProgress(mRecord, Me.Job.Records.Count, False)
						End If
					Catch ex As Exception
						ErrorLogger.ShowDebugMessage(ex, String.Empty)
						Return -1
					End Try

					Try
						mCommandText = Me.BuildInsertStatement()
					Catch ex As Exception
						ErrorLogger.ShowDebugMessage(ex, String.Empty)
						Return -1
					End Try

					Me.Command.CommandText = mCommandText
					Try
						Me.Command.ExecuteNonQuery()
					Catch ex As OleDbException
						ErrorLogger.ShowDebugMessage(ex, String.Empty)
						Return -1
					End Try
				End If
			Next mRecord

			If Not AppendChunk Then
				Me.UpdateProgress(Me.Job.Records.Count, Me.Job.Records.Count, True)
			End If

			If Not Me.Job.IsPrepared Then
				Me.Connection.Close()
			End If

		Catch ex As Exception
			ErrorLogger.ShowDebugMessage(ex, String.Empty)
			mResult = -1
		End Try

		Return mResult

	End Function

#End Region

End Class

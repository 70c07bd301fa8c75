' Holds the database settings for a CyviTia parent: format, path and file name, table name, SQL
' fragments, JET connection string and compression and encryption flags. Each property wraps its
' field access in Try and routes failures to cyviTiaException. Some setters change other settings:
' DBFormat resets WriteOptions.FileToBeDeleted, FileName splits a full path into path and file and
' clears the JET connection string, and a non-empty JETConnectionString clears path and file name.
' TableExists first runs the parent's setup check, then either tests for the file on disk or opens
' the parent's OLE DB connection and searches its table schema.
Imports System.Data.OleDb
Imports System.IO

''' <summary>
''' ClassName: <b>a_cyviTia_DB</b>
''' </summary>
''' <version>3.1.0.0     </version>
Public Class a_cyviTia_DB
    ''' <summary>
    ''' Option objects are built from the parent before a_cyviTia is set, so they cannot rely on
    ''' this instance yet. Every accessor below sends exceptions to cyviTiaException instead of
    ''' throwing them.
    ''' </summary>
    Public ReadOptions As a_cyviTiaReadOptions
    ''' <summary>
    ''' Its FileToBeDeleted flag is overwritten every time DBFormat is set, so a value set before
    ''' choosing the format does not survive.
    ''' </summary>
    Public WriteOptions As a_cyviTiaWriteOptions

    ' Below Default is set to UNKNOWN
    Private a_cyviTia As CyviTia
    '
    Protected a_DbFormat As CyviTia.dbFormat = CyviTia.dbFormat.Unknown
    Protected a_OverrideFormat As CyviTia.dbFormat = CyviTia.dbFormat.Unknown
    Protected a_PathName As String
    Protected a_TableName As String
    Protected a_FileName As String
    Protected a_SQLJoin As String
    Protected a_SQLSelectKeyword As String
    Protected a_SQLFollowing As String
    '
    Protected a_JETConnectionString As String
    Protected a_UseCompression As Boolean = False
    Protected a_UseEncryption As Boolean = False
    'Property setting
    Friend _SkipFieldNotExist As Boolean = False
    Friend _DefaultDate As String
    Protected a_SQLDistinct As Boolean = False


    ''' <summary>
    ''' The option objects receive Parent directly because this instance is not yet linked to it;
    ''' a_PathName starts as an empty string rather than Nothing.
    ''' </summary>
    Friend Sub New(ByVal Parent As CyviTia)
        Try
            a_DbFormat = CyviTia.dbFormat.Unknown
            a_PathName = New String("")
            ReadOptions = New a_cyviTiaReadOptions(Parent)
            WriteOptions = New a_cyviTiaWriteOptions(Parent)
            a_cyviTia = Parent
        Catch ex As Exception

            cyviTiaException(ex, "")
        End Try
    End Sub
    Public Property SQLDistinct() As Boolean
        Get
            Try
                Return a_SQLDistinct

            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)

            Try
                a_SQLDistinct = value
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
    Public Property SkipFieldNotExist() As Boolean
        Get
            Try
                Return _SkipFieldNotExist

            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal Value As Boolean)

            Try
                _SkipFieldNotExist = Value

            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
    Public Property DBFormat() As CyviTia.dbFormat
        Get
            Try
                Return a_DbFormat
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As CyviTia.dbFormat)
            ' FileToBeDeleted is first forced to True and then turned off only for MYSQL and JET.
            ' For example, setting MYSQL gives False, while MDB, Unknown or any other format gives
            ' True.
            Try
                a_DbFormat = value
                ' Setting A DefaultValue
                Me.WriteOptions.FileToBeDeleted = True
                Select Case value
                    Case CyviTia.dbFormat.MYSQL
                        Me.WriteOptions.FileToBeDeleted = False
                    Case CyviTia.dbFormat.JET

                        Me.WriteOptions.FileToBeDeleted = False
                End Select
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Returns whatever connection object the parent's IO currently holds; if that lookup fails and
    ''' cyviTiaException returns, the result is Nothing.
    ''' </summary>
    Public ReadOnly Property GetOleDBConnection() As OleDb.OleDbConnection
        Get
            Dim lRc As OleDb.OleDbConnection = Nothing

            Try
                lRc = a_cyviTia.IO.OleDbConnection
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try

            Return lRc
        End Get
    End Property
    Public Property PathName() As String
        Get
            ' If cyviTiaException returns instead of throwing, the getter falls through and
            ' returns this empty string. The Boolean getters return False in the same case.
            PathName = ""

            Try
                Return a_PathName
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal Value As String)

            Try

                ' Setting A DefaultValue
                a_PathName = Value

            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
    Public Property FileName() As String
        Get
            FileName = ""

            Try

                Return a_FileName
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As String)
            ' Receives the directory part of value, which may be empty when value has no
            ' directory.
            Dim lPath As String

            Try
                ' For "C:\data\x.mdb" the file name becomes "x.mdb" and the path "C:\data". A bare
                ' "x.mdb" has an empty directory part, so the earlier path is kept. In both cases
                ' the connection string is cleared so that the file takes over from it. An empty
                ' value clears only the file name and leaves path and connection string as they
                ' were.
                If value <> "" Then
                    a_FileName = System.IO.Path.GetFileName(value)
                    lPath = System.IO.Path.GetDirectoryName(value)
                    If lPath <> "" Then
                        a_PathName = lPath
                    End If
                    ' Resetting the ConnectionString
                    Me.a_JETConnectionString = ""
                Else
                    a_FileName = ""
                End If
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
    Public Property SQLJoinStmt() As String
        Get
            SQLJoinStmt = ""

            Try
                Return a_SQLJoin
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As String)
            Try

                a_SQLJoin = value
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
    Public Property SQLSelectKeyWord() As String
        Get
            SQLSelectKeyWord = ""

            Try
                Return a_SQLSelectKeyword
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As String)
            Try
                a_SQLSelectKeyword = value
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    Public Property SQLFollowing() As String
        Get
            SQLFollowing = ""
            Try
                Return a_SQLFollowing
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As String)
            Try
                a_SQLFollowing = value
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    Public Property TableName() As String
        Get
            TableName = ""
            Try
                Return a_TableName
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal Value As String)
            Try

                a_TableName = Value

            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
    Public Property JETConnectionString() As String
        Get
            JETConnectionString = ""
            Try
                Return a_JETConnectionString

            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As String)
            Try
                ' Setting an empty string only clears the connection string; path and file name
                ' stay as they are.
                a_JETConnectionString = value
                'A connection string replaces path and file name
                If value <> "" Then
                    a_PathName = ""
                    a_FileName = ""
                End If
            Catch ex As Exception
                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
    Public Property UseCompression() As Boolean
        Get
            Try
                Return a_UseCompression
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)

            Try
                a_UseCompression = value
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property
    Public Property UseEncryption() As Boolean
        Get
            Try
                Return a_UseEncryption
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                a_UseEncryption = value
            Catch ex As Exception

                cyviTiaException(ex, "")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the setup check fails, when a file-based table's file is missing, or when
    ''' no schema row matches. Outside debug mode, errors leave as InvalidOperationException.
    ''' </summary>
    Public Function TableExists() As Boolean
        Dim lFile As String
        Dim lJetDBSchemaTable As System.Data.DataTable
        Dim lcn As OleDbConnection = Nothing
        Dim lOraWcd As String
        Dim lOraPos As Integer
        Dim lOraWEndPos As Integer
        Dim lRc As Boolean
        Dim I As Integer

        Try
            ' When the setup check for this caller name fails, the method returns False before
            ' touching the file system or the connection.
            If Not a_cyviTia.Setup.CheckClosed("cyviTia.Setup.DB.Exists", False) Then
                Return False
            End If

            ' Uses this instance's path and file, while the format and table name below are read
            ' through the parent's DB object. For example, path "C:\data" and file "t.dat" give
            ' "C:\data\t.dat", and an empty path gives "\t.dat".
            lFile = a_PathName & "\" & a_FileName
            ' For formats other than JET, MDB and MYSQL, an existing file counts as the table
            ' existing. JET and MDB look the table up in the schema below.
            If a_cyviTia.DB.a_DbFormat <> CyviTia.dbFormat.JET And a_cyviTia.DB.a_DbFormat <> CyviTia.dbFormat.MDB And a_cyviTia.DB.a_DbFormat <> CyviTia.dbFormat.MYSQL Then
                ' A missing file is not reported here: such formats match neither branch below, so
                ' lRc stays False.
                If My.Computer.FileSystem.FileExists(lFile) Then
                    Return True
                End If

            End If
            lJetDBSchemaTable = Nothing

            If a_cyviTia.DB.a_DbFormat = CyviTia.dbFormat.MDB Or a_cyviTia.DB.a_DbFormat = CyviTia.dbFormat.JET Then
                ' Jet Format the Setting only
                ' ----------------------------
                Me.a_cyviTia.Setup.cyviTia.IO.SetConnection(False)
                lcn = Me.a_cyviTia.Setup.cyviTia.IO.OleDbConnection
                lcn.Open()
                ' Getting an Oracle Schema
                If a_cyviTia.IO.IsOracleDB Then
                    lOraWcd = a_cyviTia.IO.OleDbConnection.ConnectionString
                    Dim lWcd As String = ""
                    ' A missing "USER ID=" is rejected. The
                    ' search is case-insensitive because it runs on the upper-cased string.
                    lOraPos = lOraWcd.ToUpper.IndexOf("USER ID=")
                    If lOraPos < 0 Then
                        Throw New InvalidOperationException("Oracle Connection String must contain 'USER ID='.Aborting")
                    End If
                    lOraWEndPos = lOraWcd.ToUpper.IndexOf(";", lOraPos)
                    If lOraWEndPos <= 0 Then
                        Throw New InvalidOperationException("Oracle Connection String must contain 'USER ID=' with ':' as termination.Aborting")
                    End If
                    lWcd = lOraWcd.Substring(lOraPos + 8, lOraWEndPos - lOraPos - 8).Trim
                    lJetDBSchemaTable = lcn.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Tables, _
                                       New Object() {Nothing, lWcd.ToUpper, Nothing, Nothing})

                Else
                    ' With no restrictions, every table the provider reports is scanned.
                    lJetDBSchemaTable = lcn.GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Tables, _
                                       New Object() {Nothing, Nothing, Nothing, Nothing})
                End If
                ' Only rows whose TABLE_TYPE is exactly "TABLE" count, so views and system tables
                ' are skipped. Names are compared upper-cased on both sides, and the scan stops at
                ' the first match. A table name that was never set makes ToUpper fail, and that
                ' error goes to the Catch below.
                For I = 0 To lJetDBSchemaTable.Rows.Count - 1
                    If lJetDBSchemaTable.Rows(I).Item("TABLE_TYPE").ToString = "TABLE" Then
                        If Me.a_cyviTia.DB.a_TableName.ToUpper = lJetDBSchemaTable.Rows(I).Item("TABLE_NAME").ToString.ToUpper Then
                            lRc = True
                            Exit For
                        End If
                    End If
                Next
                lcn.Close()
            ElseIf a_cyviTia.DB.a_DbFormat = CyviTia.dbFormat.MYSQL Then
            End If

        Catch ex As Exception
            ' Outside debug mode, the error is rethrown as an InvalidOperationException that
            ' carries only the message. In debug mode it goes to cyviTiaException and the
            ' method returns the current result.
            If a_cyviTia.Debug.UseDebugMode = False Then
                Throw New InvalidOperationException(ex.Message)
            End If
            cyviTiaException(ex, "")
        Finally
            If lcn IsNot Nothing Then
                lcn.Close()
            End If
        End Try
        ' lRc starts as False, so every path that never sets it reports that the table does not
        ' exist.
        Return (lRc)
    End Function

End Class

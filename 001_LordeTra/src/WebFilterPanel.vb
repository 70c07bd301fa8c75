''' <summary>
''' A panel whose find box and find button act on the result tab selected in the main form.
''' SetMainForm must be called before any find, because every lookup goes through the stored main
''' form. Pressing Enter in the box runs the same handler as the button. On tab 1 it opens the
''' selected index item in the bookmark store. On tab 0 it downloads the search entry's address over
''' HTTP and shows the returned source.
''' </summary>
Public Class WebFilterPanel

    ''' <summary>
    ''' Main form set by SetMainForm; it stays Nothing until that call.
    ''' </summary>
    Private mapp As LordeTra.frmMain

    Public Sub New()
        InitializeComponent()

    End Sub

    Private Sub sp_Filter_Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Try

        Catch ex As Exception

        End Try


    End Sub
    Public Sub SetMainForm(ByVal a_m_App As LordeTra.frmMain)
        mapp = a_m_App
    End Sub
    Private Sub txt_Find_Text_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Find_Text.KeyUp
        Try


            ' KeyData includes modifier flags, so only a bare Enter matches; Shift+Enter does not
            ' run the find.
            If e.KeyData = Keys.Enter Then
                ' The click handler never reads its sender or event arguments, so Nothing is
                ' passed for both.
                cmd_Find_FindIt_Click(Nothing, Nothing)

            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmd_Find_FindIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Find_FindIt.Click
        Try
            ' need to see which tab we are on
            Dim a_fle As FeedEntry = mapp.Session2.IndexEntry
            Dim hf As BookmarkBrowser = mapp.RedirectBox


            Dim tvw As ScoopTable = mapp.Session2.IndexTable


            Select Case mapp.ResultTabs.SelectedIndex
                Case 1
                    a_fle = mapp.Session2.IndexEntry
                    hf = mapp.RedirectBox
                    tvw = mapp.Session2.IndexTable
                Case 0
                    a_fle = mapp.Session2.SearchEntry
                    hf = mapp.ResumeBox
                    tvw = mapp.Session2.SearchTable
            End Select

            ' Exactly one row must be selected; on zero or several rows it returns early, and the
            ' outer Finally still resets the cursor.
            If hf.FileList.SelectedItems.Count <> 1 Then
                Return
            End If

            ' Need to get the file from that listview
            a_fle.Cursors.Locate(hf.FileList.SelectedItems(0).Text)

            ' The flag is set before both branches and is not cleared here.
            mapp.BookmarkStore.Navigating = True
            Select Case mapp.ResultTabs.SelectedIndex
                Case 1
                    ' Indexing tab

                    Dim boo As Boolean = False

                    ' Column 13 of the located entry decides the second argument given to
                    ' Navigate, and column 0 supplies the target.
                    If a_fle.GetValue(13) = StringTable.GetString(-1894289836) Then
                        boo = True

                    End If

                    If boo = False Then
                        mapp.BookmarkStore.Navigate(a_fle.GetValue(0), False)
                        Return
                    End If
                    mapp.BookmarkStore.Navigate(a_fle.GetValue(0), True)
                    Return

                Case 0
                    ' Search

                    Dim obj_WebRequest As System.Net.HttpWebRequest

                    Try
                        mapp.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        Dim boo_Done As Boolean = False
                        ' The address is column 1 of the search entry; each request uses a 10000
                        ' ms (10 second) timeout and no keep-alive.
                        obj_WebRequest = CType(System.Net.WebRequest.Create(mapp.Session2.SearchEntry.GetValue(1)), System.Net.HttpWebRequest)
                        obj_WebRequest.KeepAlive = False
                        obj_WebRequest.Timeout = 10000

                        obj_WebRequest.ContentType = StringTable.GetString(-1894295938)
                        obj_WebRequest.UserAgent = mapp.BookmarkStore.GetUserAgent()

                        Dim obj_WebResponse As System.Net.HttpWebResponse = Nothing

                        Try
                            ' HttpWebRequest raises error status codes as exceptions, so those and
                            ' network failures alike set boo_Done and skip the display.
                            obj_WebResponse = CType(obj_WebRequest.GetResponse(), System.Net.HttpWebResponse) ' Get Response
                        Catch ex As Exception
                            boo_Done = True
                        End Try


                        If boo_Done = False Then

                            Dim sourcecode As String
                            ' Without an explicit encoding, StreamReader decodes the body as UTF-8
                            ' unless a byte order mark says otherwise.
                            Using objStreamReader As New System.IO.StreamReader(obj_WebResponse.GetResponseStream())

                                sourcecode = objStreamReader.ReadToEnd
                            End Using
                            obj_WebResponse.Close()

                            mapp.BookmarkStore.ShowSource(sourcecode, False)
                            ' Showing new source clears the agent box selection by setting its row
                            ' to -1.
                            mapp.AgentBox.SelectedRow = -1


                        End If


                        obj_WebResponse = Nothing

                        obj_WebRequest = Nothing

                    Catch ex As Exception

                    Finally

                    End Try


            End Select

        Catch ex As Exception

        Finally
            ' The outer Finally runs on every exit, including the early Returns, so the wait
            ' cursor never stays on.
            mapp.Cursor = System.Windows.Forms.Cursors.Arrow
        End Try
    End Sub

#Region "Other Names"

    ' The link loaders read the find text through GetFilterBox; the bookmark list and the tab
    ' switch write the state of the selected site into the label as StateLabel/CaptionLabel.

    Friend Function GetFilterBox() As TextBox
        Return txt_Find_Text
    End Function
    Friend ReadOnly Property StateLabel() As Label
        Get
            Return lbl_filter
        End Get
    End Property
    ''' <summary>
    ''' Returns the same label as StateLabel, so text written through either property lands in the
    ''' same label.
    ''' </summary>
    Friend ReadOnly Property CaptionLabel() As Label
        Get
            Return lbl_filter
        End Get
    End Property

#End Region
End Class

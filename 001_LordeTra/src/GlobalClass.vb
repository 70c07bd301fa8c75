' Rebuilds the main form's left results list from source records whose text matches the file name
' in a chosen right-hand row. MainFormHolder and ResultLoader only keep the form they are given,
' and ResultLoader reaches all other state through it. Both scans stop early when their ID no
' longer equals the form's TabWidth. That value is read with VolatileRead and checked again around
' Application.DoEvents, during which the UI may change it.
Option Explicit On 

Friend NotInheritable Class MainFormHolder
   Private mfrm As LordeTra.frmMain

   Public Sub New(vfrm As LordeTra.frmMain)
      MyBase.New()
      mfrm = vfrm

   End Sub

End Class

Friend NotInheritable Class ResultLoader
   Private mfrm As LordeTra.frmMain


   Public Sub New(vfrm As LordeTra.frmMain)

      Try
         mfrm = vfrm

      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Only the FileManagerSearch and frmUnDo views start a scan. Every view still has the panel
   ''' comparer and list sorter cleared afterwards, and exceptions here are dropped without logging.
   ''' </summary>
   Friend Sub RefreshResults(vintAbortID As Integer)

      Try
         Select Case mfrm.PreviousView
            Case AppSettings.ViewMode.FileManagerSearch
               Application.DoEvents()
               mfrm.LeftListView.Items.Clear()
               mfrm.LeftListView.Invalidate()

               ScanAllMatches(vintAbortID)

            Case AppSettings.ViewMode.frmUnDo

               mfrm.LeftListView.Items.Clear()
               mfrm.LeftListView.Invalidate()
               ScanMatches(vintAbortID)
         End Select

         mfrm.FilePanelState.Comparer = Nothing

         mfrm.LeftListView.ListViewItemSorter = Nothing

      Catch ex As Exception

      End Try
   End Sub

   Public Sub ScanMatches(vintAbortID As Integer)

      Try
         mfrm.Session2.Results.Counters.SetListInSync(False)
         mfrm.ProxyStore.HasPictures = False

         ' vintAbortID is both the cancel token and the RightListView row index; subitem 1 of that
         ' row is the name searched for.
         If vintAbortID <> System.Threading.Thread.VolatileRead(mfrm.TabWidth) Then Exit Sub

         Dim strFilename As String
         Dim intMyCounter As Integer = 0

         strFilename = mfrm.RightListView.Items(vintAbortID).SubItems(1).Text

         mfrm.Session2.Source.Cursors.Current_Index_Reset()

         'Move by 0 index
         mfrm.Session2.Source.SelectRecord(0)

         Do While True
            If vintAbortID <> System.Threading.Thread.VolatileRead(mfrm.TabWidth) Then Exit Sub

            ' Unlike ScanAllMatches, this loop also ends when GetCursor returns zero or less.
            If mfrm.Session2.Source.GetCursor() <= 0 OrElse Not mfrm.Session2.Source.Cursors.SearchNext_StringMatch(strFilename) Then Exit Do

            intMyCounter = intMyCounter + 1
            Application.DoEvents()

            ' DoEvents may let a new refresh change TabWidth, so the token is checked again before
            ' a row is added; rows added earlier stay in Results.
            If vintAbortID <> System.Threading.Thread.VolatileRead(mfrm.TabWidth) Then Exit Sub

            mfrm.Session2.Results.Counters.AddItem()

            ' Source columns 6, 3, 5 and 9 fill result columns 6, 0, 1 and 2. Column 7 gets the
            ' searched name and column 8 the 1-based match count, so the third match stores "3".
            mfrm.Session2.Results.SetValue(6, _
               mfrm.Session2.Source.GetValue(6))
            mfrm.Session2.Results.SetValue(0, _
               mfrm.Session2.Source.GetValue(3))
            mfrm.Session2.Results.SetValue(1, _
               mfrm.Session2.Source.GetValue(5))
            mfrm.Session2.Results.SetValue(2, _
               mfrm.Session2.Source.GetValue(9))

            mfrm.Session2.Results.SetValue(7, strFilename)

            mfrm.Session2.Results.SetValue(8, intMyCounter.ToString())

            ' The whole path is upper-cased before GetExtension, so C:\a\Photo.jpg gives ".JPG".
            ' BinarySearch finds it only if FavoriteList is sorted and holds entries in that form.
            ' Once HasPictures is True it stays True for the rest of the scan.
            If AppSettings.FavoriteList.BinarySearch(System.IO.Path.GetExtension(mfrm.Session2.Source.GetValue(3).ToUpper)) > -1 Then
               mfrm.ProxyStore.HasPictures = True
            End If
         Loop

      Catch ex As Exception
         ErrorLogger.LogError(ex, String.Empty)
      End Try

   End Sub


   Public Sub ScanAllMatches(vintAbortID As Integer)

      ' Any exception ends the scan and is logged; rows added before it stay in Results.
      Try
         ' The scan worker is switched off before any cancel check, so it stays off even if this
         ' scan is abandoned at once.
         mfrm.ScanWorker.SetActive(False)
         mfrm.ProxyStore.HasPictures = False
         mfrm.Session2.Results.Counters.SetListInSync(False)

         If vintAbortID <> System.Threading.Thread.VolatileRead(mfrm.TabWidth) Then Exit Sub

         Dim strFilename As String = mfrm.RightListView.Items(vintAbortID).SubItems(1).Text
         Dim intMyCounter As Integer = 0

         mfrm.Session2.Source.Cursors.Current_Index_Reset()

         'Move by 0 index
         mfrm.Session2.Source.SelectRecord(0)

         Do While True
            If vintAbortID <> System.Threading.Thread.VolatileRead(mfrm.TabWidth) Then Exit Sub

            If Not mfrm.Session2.Source.Cursors.SearchNext_StringMatch(strFilename) Then Exit Do

            intMyCounter = intMyCounter + 1
            Dim blnValid As Boolean = True
            Application.DoEvents()

            If blnValid Then
               If vintAbortID <> System.Threading.Thread.VolatileRead(mfrm.TabWidth) Then Exit Sub

               mfrm.Session2.Results.Counters.AddItem()
               mfrm.Session2.Results.SetValue(6, _
                  mfrm.Session2.Source.GetValue(6))
               mfrm.Session2.Results.SetValue(0, _
                  mfrm.Session2.Source.GetValue(3))
               mfrm.Session2.Results.SetValue(1, _
                  mfrm.Session2.Source.GetValue(5))
               mfrm.Session2.Results.SetValue(2, _
                  mfrm.Session2.Source.GetValue(9))
               mfrm.Session2.Results.SetValue(7, strFilename)
               mfrm.Session2.Results.SetValue(8, intMyCounter.ToString())

               If AppSettings.FavoriteList.BinarySearch(System.IO.Path.GetExtension(mfrm.Session2.Source.GetValue(3).ToUpper)) > -1 Then
                  mfrm.ProxyStore.HasPictures = True
               End If
            End If

         Loop

      Catch ex As Exception
         ErrorLogger.LogError(ex, String.Empty)
      End Try

   End Sub

End Class

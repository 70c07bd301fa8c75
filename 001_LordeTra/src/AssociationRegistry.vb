' Reads and writes string settings under the current user's registry hive, and collects the
' programs that can open a given file extension from association data under the classes root and
' current user hives. Program lookups fill a FileAssociation record by record: each loader appends
' a row with Counters.AppendRowFromCurrent, then writes the executable or command into field 3 and
' a display name into field 2. ReadDefaultProgram and LoadProgramList walk a per-extension value
' list, hand each value to LoadAppDescription or LoadFileDescription, and then select the record
' named by a selector value. ResolveProgramPath maps a command's program name to a path through
' one shared lookup key. Registry and file errors are swallowed throughout, so a failed lookup
' adds nothing or returns an empty result.
Imports System.Collections.Generic
Imports System.IO
Imports Microsoft.Win32

Public NotInheritable Class AssociationRegistry
    ''' <summary>
    ''' Main form used only by ApplyAssociatedProgram, which appends its result to the form's
    ''' Session2.FilterList; it stays Nothing until SetMainForm runs.
    ''' </summary>
    Private objMain As LordeTra.frmMain

#Region " Constructor "

    ''' <summary>
    ''' Sets up no state, so SetMainForm has to be called before ApplyAssociatedProgram can add
    ''' anything.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

    '-------------------------------------------------------------------------
    Friend Sub SetMainForm(ByVal main As LordeTra.frmMain)
        ' Each later call replaces the stored form; the reference is kept for the object's
        ' lifetime.
        objMain = main
    End Sub

    '-------------------------------------------------------------------------
    Friend Function ReadUserSetting(ByVal strName As String) As String

        ' Returns Nothing when the key can't be opened, String.Empty when the key exists but the
        ' value doesn't, and the value's text otherwise, so callers can tell a missing key from a
        ' missing value.
        Dim strROOT As String = String.Empty
        ' The key path is a fixed StringTable prefix followed by the configuration file name, so
        ' each configuration file name gets its own subkey under the current user hive.
        Dim strKEY As String = StringTable.GetString(-1894254917)
        strKEY &= AppSettings.ConfigFileName
        Try
            Dim objRegistryKey As RegistryKey = Nothing
            Dim e As String = String.Empty

            ' An exception from OpenSubKey leaves objRegistryKey as Nothing, which the check below
            ' turns into a Nothing result.
            Try
                objRegistryKey = Registry.CurrentUser.OpenSubKey(strKEY)
            Catch
                'nop Handle this below (for example if permissions are insufficient the key will be returned as nothing)
            End Try

            If (objRegistryKey Is Nothing) Then
                strROOT = Nothing
                ' Exit Try jumps straight to the Return, bypassing the empty-string default.
                Exit Try
            End If

            ' GetValue yields Nothing for an absent value name; CStr turns a number into its text,
            ' while a value that can't be converted throws and leaves the result at its initial
            ' String.Empty.
            e = CStr(objRegistryKey.GetValue(strName))
            objRegistryKey.Close()
            If (e Is Nothing) Then
                e = String.Empty
            End If
            strROOT = e

        Catch objException As Exception
            'I realize that exception handling should not drive normal logic flow, but
            'reading through the Registry is a particularly exception-prone function,
            'and it saves a lot of code to implement it this way.
        End Try

        Return strROOT

    End Function

    '-------------------------------------------------------------------------
    Friend Sub WriteUserSetting(ByVal name As String, ByVal value As String)

        ' Same key path as ReadUserSetting, so values written here are the ones it reads back.
        Dim strKEY As String = StringTable.GetString(-1894254917) & AppSettings.ConfigFileName
        Try
            ' CreateSubKey opens the key if it exists and creates it otherwise. Any failure,
            ' including lack of permission, is swallowed and nothing is reported to the caller.
            Dim objRegistryKey As RegistryKey = Registry.CurrentUser.CreateSubKey(strKEY)
            objRegistryKey.SetValue(name, value)
            objRegistryKey.Close()
        Catch objException As Exception

        End Try

    End Sub

    '-------------------------------------------------------------------------
    Friend Function ReadOptionSetting(ByVal name As String) As String

        ' Same three-way result as ReadUserSetting (Nothing for a missing key, empty for a missing
        ' value), but the key path is AppSettings.ResourceText118 alone, with no file name
        ' appended.
        Dim strROOT As String = String.Empty
        Dim strKEY As String = AppSettings.ResourceText118
        Try
            Dim objRegistryKey As RegistryKey = Nothing
            Dim e As String = String.Empty

            Try
                objRegistryKey = Registry.CurrentUser.OpenSubKey(strKEY)
            Catch
                'nop Handle this below (for example if permissions are insufficient the key will be returned as nothing)
            End Try

            If (objRegistryKey Is Nothing) Then
                strROOT = Nothing
                Exit Try
            End If

            e = CStr(objRegistryKey.GetValue(name))
            objRegistryKey.Close()
            If (e Is Nothing) Then
                e = String.Empty
            End If
            strROOT = e

        Catch objException As Exception
            'I realize that exception handling should not drive normal logic flow, but
            'reading through the Registry is a particularly exception-prone function,
            'and it saves a lot of code to implement it this way.
        End Try

        Return strROOT

    End Function

    '-------------------------------------------------------------------------
    Friend Sub WriteOptionSetting(ByVal name As String, ByVal value As String)

        ' Writes to the key that ReadOptionSetting reads; errors are ignored exactly as in
        ' WriteUserSetting.
        Dim strKEY As String = AppSettings.ResourceText118

        Try
            Dim objRegistryKey As RegistryKey = Registry.CurrentUser.CreateSubKey(strKEY)
            objRegistryKey.SetValue(name, value)
            objRegistryKey.Close()
        Catch objException As Exception

        End Try

    End Sub

    '-------------------------------------------------------------------------
    Friend Sub LoadFileTypeProgram(ByVal ext As String, ByVal def As FileAssociation)

        ' Looks up the subkey formed from ext plus a fixed suffix under the classes root and, if
        ' its default value is non-empty, appends one row to def.
        Try
            Dim key As RegistryKey
            Dim keypath As String = ext & StringTable.GetString(-1894254941)
            key = Registry.ClassesRoot.OpenSubKey(keypath)
            Dim OpenWith As String = String.Empty
            If key IsNot Nothing Then
                OpenWith = CStr(key.GetValue(String.Empty))
                key.Close()
            End If
            ' A missing key or default value leaves OpenWith as Nothing or empty; VB string
            ' comparison treats Nothing as equal to String.Empty, so neither case adds a row.
            If (OpenWith <> String.Empty) Then

                ' Every loader calls Counters.AppendRowFromCurrent() before writing field 3 (command or path) and
                ' field 2 (path or description) of the same entry.
                def.Counters.AppendRowFromCurrent()
                def.SetValue(3, OpenWith)

                Dim DefaultBrowserPath As String
                ' Field 2 receives the path ResolveProgramPath finds for the command, or the raw
                ' command text when none is found, so field 2 is never empty.
                DefaultBrowserPath = ResolveProgramPath(OpenWith)
                If DefaultBrowserPath = String.Empty Then
                    DefaultBrowserPath = OpenWith
                End If
                def.SetValue(2, DefaultBrowserPath)
            End If
        Catch ex As Exception
        End Try

    End Sub

    '-------------------------------------------------------------------------
    Friend Sub ApplyAssociatedProgram(ByVal ext As String)

        ' Looks up the extension's command under the classes root, trying a second suffix when the
        ' first subkey is missing, and appends a row to the main form's FilterList only when the
        ' command's program resolves to a path.
        Try
            Dim keypath As String = String.Empty
            keypath = StringTable.GetString(-1894254971) & ext & StringTable.GetString(-1894305261)
            Dim key As RegistryKey

            key = Registry.ClassesRoot.OpenSubKey(keypath)

            If key Is Nothing Then
                keypath = StringTable.GetString(-1894254971) & ext & StringTable.GetString(-1894305163)
                key = Registry.ClassesRoot.OpenSubKey(keypath)
            End If

            Dim OpenWith As String
            If key IsNot Nothing Then
                OpenWith = String.Empty
                ' GetValueKind throws when the key has no default value, and the outer Catch then
                ' ends the method with no row added; a default value of another kind leaves
                ' OpenWith empty, which also ends it.
                If (key.GetValueKind(String.Empty) = RegistryValueKind.[String] Or key.GetValueKind(String.Empty) = RegistryValueKind.ExpandString) Then
                    OpenWith = CStr(key.GetValue(String.Empty))
                End If
                key.Close()

                If OpenWith = String.Empty Then
                    Return
                End If
                ' Splitting on double quotes pulls a quoted program out of the command: a command
                ' made of a quoted a b.exe followed by %1 splits into an empty part, a b.exe and "
                ' %1", three parts, so vv(1) is taken; an unquoted command splits into one part
                ' and is used whole.
                Dim vv() As String = OpenWith.Split(New Char(0) {""""c})
                Dim ic As String = String.Empty
                If vv.Length > 2 Then
                    ic = vv(1)
                Else
                    ic = vv(0)
                End If

                Dim pth As String = ResolveProgramPath(ic)
                Dim key2 As RegistryKey
                Dim openprog As String = String.Empty
                keypath = StringTable.GetString(-1894254863)

                key2 = Registry.CurrentUser.OpenSubKey(keypath)
                If key2 IsNot Nothing Then
                    Dim kl As String = CStr(key2.GetValue(StringTable.GetString(-1894255069)))
                    key2.Close()

                    If kl IsNot Nothing AndAlso kl.Contains(ext) Then
                        openprog = StringTable.GetString(-1894272331)
                    End If
                End If

                ' Field 3 keeps the full command and field 2 the resolved path. If SetMainForm was
                ' never called, objMain is Nothing, the resulting exception is swallowed and no
                ' row is added.
                If pth <> String.Empty Then
                    objMain.Session2.FilterList.Counters.AppendRowFromCurrent()
                    objMain.Session2.FilterList.SetValue(3, OpenWith)
                    objMain.Session2.FilterList.SetValue(2, pth)
                End If
            End If
        Catch ero As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the string data of the value, in a fixed classes-root key, whose name matches the
    ''' program name taken from exec, ignoring case. String.Empty means the key is missing, no name
    ''' matched or an error occurred; being Shared, it needs no main form.
    ''' </summary>
    Friend Shared Function ResolveProgramPath(ByVal exec As String) As String
        Dim pth As String = String.Empty
        Dim keypath As String
        Dim key As RegistryKey = Nothing
        Try
            keypath = StringTable.GetString(-1894255082)

            key = Registry.ClassesRoot.OpenSubKey(keypath)
            If key Is Nothing Then
                Return pth
            End If

            Dim vls() As String = key.GetValueNames()

            Dim fnd As String = String.Empty
            Dim ValueName As String = String.Empty
            ' Extracts the lookup name. When exec does not start with the marker string, all of
            ' exec is used; otherwise the characters after the first are collected up to the next
            ' one-character slice equal to the marker, or to the end. An empty exec runs no
            ' iterations and leaves fnd empty.
            For i As Integer = 0 To exec.Length - 1
                If (i = 0 And exec.Substring(0, 1) <> StringTable.GetString(-1894308724)) Then
                    fnd = exec
                    Exit For
                ElseIf (i = 0) Then
                    Continue For
                ElseIf (exec.Substring(i, 1) = StringTable.GetString(-1894308724)) Then
                    Exit For
                End If
                fnd &= exec.Substring(i, 1)
            Next i

            If key IsNot Nothing Then
                For i As Integer = 0 To vls.Length - 1
                    ' Only String-kind values can match; both names are upper-cased so case is
                    ' ignored, and the first match in GetValueNames order wins.
                    If key.GetValueKind(vls(i)) = RegistryValueKind.[String] AndAlso vls(i).ToUpper() = fnd.ToUpper Then
                        ValueName = CStr(key.GetValue(vls(i)))
                        Return ValueName
                    End If
                Next i
                ' Second try: every occurrence of one fixed substring in the name is replaced by
                ' another, and the same scan runs again.
                If ValueName = String.Empty And (fnd.Contains(StringTable.GetString(-1894255018))) Then
                    fnd = fnd.Replace(StringTable.GetString(-1894255018), StringTable.GetString(-1894306900))
                    For i As Integer = 0 To vls.Length - 1
                        If key.GetValueKind(vls(i)) = RegistryValueKind.[String] AndAlso vls(i).ToUpper() = fnd.ToUpper Then
                            ValueName = CStr(key.GetValue(vls(i)))
                            Return ValueName
                        End If
                    Next i
                End If
            End If

        Catch ero As Exception
        Finally
            ' The Finally closes the key on every path, including the early Returns inside the
            ' loops.
            If key IsNot Nothing Then
                key.Close()
            End If
        End Try
        Return pth
    End Function

    ''' <summary>
    ''' Collects every program listed for appn under a current-user key into a fresh
    ''' FileAssociation, then returns field 3 of the selected record and passes its field 2 out
    ''' through DefaultValueName. When nothing loads, or on an error, it returns String.Empty and
    ''' leaves DefaultValueName untouched.
    ''' </summary>
    Friend Function ReadDefaultProgram(ByVal appn As String, ByRef DefaultValueName As String) As String

        Dim ext As String = String.Empty

        Try
            Dim e As New FileAssociation
            Dim keypath As String
            keypath = StringTable.GetString(-1894255036) & appn & StringTable.GetString(-1894254720)
            Dim key As RegistryKey
            key = Registry.CurrentUser.OpenSubKey(keypath)

            Dim DefaultClass As String
            DefaultClass = String.Empty
            Dim loadedNames As New List(Of String)
            If key IsNot Nothing Then
                Dim vls() As String
                vls = key.GetValueNames()

                For i As Integer = 0 To vls.Length - 1
                    ' Values of other kinds are skipped. The one value whose upper-cased name
                    ' equals a fixed StringTable string is the selector; every other value's data
                    ' is handed to LoadAppDescription as a name to look up.
                    If (key.GetValueKind(vls(i)) = RegistryValueKind.[String] Or key.GetValueKind(vls(i)) = RegistryValueKind.ExpandString) Then
                        If vls(i).ToUpper() = StringTable.GetString(-1894254612) Then
                            DefaultClass = CStr(key.GetValue(vls(i)))
                        Else
                            Dim ooo As String = CStr(key.GetValue(vls(i)))
                            Dim cursorBefore As Integer = e.GetCursor()
                            LoadAppDescription(ooo, e)
                            ' A rising cursor is taken as the sign that a row was appended, so
                            ' loadedNames holds names only for lookups that succeeded, in load
                            ' order.
                            If e.GetCursor() > cursorBefore Then
                                loadedNames.Add(vls(i).ToUpper())
                            End If

                        End If
                    End If

                Next
                key.Close()
            End If

            If e.GetCursor() > 0 Then
                e.SelectRecord(0)
                If DefaultClass <> String.Empty Then
                    ' The upper-cased first letter of the default selector names the value whose
                    ' program is chosen; its record index is the position at which it was loaded.
                    ' SelectRecord(0) just above keeps a selection when the selector is empty or
                    ' its program was not loaded.
                    Dim defaultIndex As Integer = loadedNames.IndexOf(DefaultClass.Substring(0, 1).ToUpper)
                    ' Worked case: if values A, B and C all loaded and the selector's data begins
                    ' with c, IndexOf("C") is 2, so record 2 is selected.
                    If defaultIndex > -1 Then
                        e.SelectRecord(defaultIndex)
                    End If
                End If

                ' Both results come from whichever record SelectRecord left current.
                ext = e.GetValue(3)
                DefaultValueName = e.GetValue(2)

                Return ext
            End If

        Catch ero As Exception
        End Try
        Return ext

    End Function

    ''' <summary>
    ''' Appends to the caller's e the programs listed for ext in two current-user subkeys, selects
    ''' the default one and returns e. If an error escapes to the Catch here, it returns Nothing,
    ''' though rows appended before the error stay in e.
    ''' </summary>
    Friend Function LoadProgramList(ByVal ext As String, ByVal e As FileAssociation) As FileAssociation

        Dim res As FileAssociation = Nothing

        Try
            Dim key As RegistryKey
            Dim keypath As String = String.Empty
            keypath = StringTable.GetString(-1894255036) & ext & StringTable.GetString(-1894254720)

            key = Registry.CurrentUser.OpenSubKey(keypath)
            Dim DefaultClass As String = String.Empty
            Dim loadedNames As New List(Of String)

            If key IsNot Nothing Then
                Dim vls() As String
                vls = key.GetValueNames()

                ' First pass reads value data, as in ReadDefaultProgram: the selector value is
                ' remembered and every other value goes to LoadAppDescription.
                For i As Integer = 0 To vls.Length - 1
                    If (key.GetValueKind(vls(i)) = RegistryValueKind.[String] Or key.GetValueKind(vls(i)) = RegistryValueKind.ExpandString) Then
                        If vls(i).ToUpper() = StringTable.GetString(-1894254612) Then
                            DefaultClass = CStr(key.GetValue(vls(i)))
                        Else

                            Dim ooo As String = CStr(key.GetValue(vls(i)))
                            Dim cursorBefore As Integer = e.GetCursor()
                            LoadAppDescription(ooo, e)
                            If e.GetCursor() > cursorBefore Then
                                loadedNames.Add(vls(i).ToUpper())
                            End If

                        End If
                    End If

                Next
                key.Close()
            End If
            ' Second key under the same prefix and extension but a different suffix. Here the
            ' value names, not their data, are passed on, and Unknown-kind values are accepted
            ' too.
            keypath = StringTable.GetString(-1894255036) & ext & StringTable.GetString(-1894254622)
            key = Registry.CurrentUser.OpenSubKey(keypath)


            If key IsNot Nothing Then
                Dim vls() As String
                vls = key.GetValueNames()
                For i As Integer = 0 To vls.Length - 1
                    If (key.GetValueKind(vls(i)) = RegistryValueKind.[String] Or key.GetValueKind(vls(i)) = RegistryValueKind.ExpandString Or key.GetValueKind(vls(i)) = RegistryValueKind.Unknown) Then
                        Dim ooo As String = vls(i)
                        LoadFileDescription(ooo, e)

                    End If
                Next
                key.Close()
            End If

            If e.GetCursor() > 0 Then
                e.SelectRecord(0)
                If DefaultClass <> String.Empty Then
                    ' Same letter-to-record rule as in ReadDefaultProgram.
                    Dim defaultIndex As Integer = loadedNames.IndexOf(DefaultClass.Substring(0, 1).ToUpper)
                    If defaultIndex > -1 Then
                        e.SelectRecord(defaultIndex)
                    End If
                End If

                ' The selected index is written as text into field 5, for example "2" when the
                ' selector picked record 2.
                If e.GetRecordIndex() > -1 Then
                    e.SetValue(5, e.GetRecordIndex().ToString)
                End If

            End If
            ' res is set only after every step has finished, so an exception anywhere above makes
            ' the method return Nothing.
            res = e

        Catch ero As Exception
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Finds the command registered for the name ext under the classes root, trying three suffixes
    ''' in turn. It extracts the executable path from that command and appends one row holding the
    ''' path in field 3 and the file's description in field 2.
    ''' </summary>
    Friend Sub LoadFileDescription(ByVal ext As String, ByVal e As FileAssociation)

        Try
            Dim key As RegistryKey
            Dim keypath As String = String.Empty

            keypath = ext & StringTable.GetString(-1894305261)

            key = Registry.ClassesRoot.OpenSubKey(keypath)
            If key Is Nothing Then
                keypath = ext & StringTable.GetString(-1894305163)
                key = Registry.ClassesRoot.OpenSubKey(keypath)
            End If
            If key Is Nothing Then
                keypath = ext & StringTable.GetString(-1894305185)
                key = Registry.ClassesRoot.OpenSubKey(keypath)
            End If
            If key IsNot Nothing Then
                Dim first As String = String.Empty
                ' As in ApplyAssociatedProgram, a missing default value makes GetValueKind throw,
                ' and no row is added.
                If (key.GetValueKind(String.Empty) = RegistryValueKind.[String] Or key.GetValueKind(String.Empty) = RegistryValueKind.ExpandString) Then
                    first = CStr(key.GetValue(String.Empty))
                End If
                key.Close()
                If first <> String.Empty Then
                    Dim two As String = first
                    first = String.Empty

                    ' Path extraction: a command that starts with the marker string yields the
                    ' characters up to the next marker, excluding the first one. Any other command
                    ' yields the characters before the first one-character slice equal to a second
                    ' separator string, or the whole text if there is none.
                    If two.StartsWith(StringTable.GetString(-1894308724)) Then

                        For i As Integer = 1 To two.Length - 1

                            If two.Substring(i, 1) = StringTable.GetString(-1894308724) Then
                                Exit For
                            End If
                            first &= two.Substring(i, 1)
                        Next i

                    Else
                        For i As Integer = 0 To two.Length - 1

                            If two.Substring(i, 1) = StringTable.GetString(-1894310039) Then
                                Exit For
                            End If
                            first &= two.Substring(i, 1)
                        Next i
                    End If
                Else
                    Return
                End If

                Dim st As System.Diagnostics.FileVersionInfo
                ' GetVersionInfo throws for a path that doesn't name an existing file, so an
                ' unresolvable command adds no row.
                st = System.Diagnostics.FileVersionInfo.GetVersionInfo(first)

                Dim version As String = st.FileDescription

                ' A file with no description (empty or Nothing, which VB compares as equal) is
                ' shown by its file name with extension.
                If version = String.Empty Then
                    version = Path.GetFileName(first)
                End If

                ' The row is appended before either field is written, the same order every loader
                ' in this class keeps.
                e.Counters.AppendRowFromCurrent()
                e.SetValue(3, first)
                e.SetValue(2, version)

            End If

        Catch ero As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Parses and writes rows exactly as LoadFileDescription does. It differs only in placing exe
    ''' after the same StringTable prefix that ApplyAssociatedProgram uses, so all three subkeys it
    ''' tries lie under that prefix.
    ''' </summary>
    Friend Sub LoadAppDescription(ByVal exe As String, ByVal e As FileAssociation)
        Dim key As RegistryKey
        Dim keypath As String = String.Empty

        Try

            keypath = StringTable.GetString(-1894254971) & exe & StringTable.GetString(-1894305261)

            key = Registry.ClassesRoot.OpenSubKey(keypath)
            If key Is Nothing Then
                keypath = StringTable.GetString(-1894254971) & exe & StringTable.GetString(-1894305163)
                key = Registry.ClassesRoot.OpenSubKey(keypath)
            End If
            If key Is Nothing Then
                keypath = StringTable.GetString(-1894254971) & exe & StringTable.GetString(-1894305185)

                key = Registry.ClassesRoot.OpenSubKey(keypath)
            End If
            If key IsNot Nothing Then
                Dim first As String = String.Empty
                If (key.GetValueKind(String.Empty) = RegistryValueKind.[String] Or key.GetValueKind(String.Empty) = RegistryValueKind.ExpandString) Then
                    first = CStr(key.GetValue(String.Empty))
                End If
                key.Close()
                ' An empty or non-string default value returns without adding a row, which
                ' ReadDefaultProgram and LoadProgramList detect through the unchanged cursor.
                If first <> String.Empty Then
                    Dim two As String = first
                    first = String.Empty

                    If two.StartsWith(StringTable.GetString(-1894308724)) Then

                        For i As Integer = 1 To two.Length - 1

                            If two.Substring(i, 1) = StringTable.GetString(-1894308724) Then
                                Exit For
                            End If
                            first &= two.Substring(i, 1)
                        Next i

                    Else
                        For i As Integer = 0 To two.Length - 1

                            If two.Substring(i, 1) = StringTable.GetString(-1894310039) Then
                                Exit For
                            End If
                            first &= two.Substring(i, 1)
                        Next i
                    End If
                Else
                    Return
                End If

                Dim st As System.Diagnostics.FileVersionInfo
                ' A command whose path names no existing file throws here; the Catch swallows it
                ' and the caller sees no new row.
                st = System.Diagnostics.FileVersionInfo.GetVersionInfo(first)

                Dim version As String = st.FileDescription

                If version = String.Empty Then
                    version = Path.GetFileName(first)
                End If

                e.Counters.AppendRowFromCurrent()
                e.SetValue(3, first)
                e.SetValue(2, version)

            End If

        Catch ero As Exception
        End Try
    End Sub

#Region "Other Names"

    ''' <summary>
    ''' Delegates unchanged to LoadProgramList, so it gives the same results, including Nothing on
    ''' error and e being modified in place.
    ''' </summary>
    Friend Function FindPrograms(ByVal ext As String, ByVal e As FileAssociation) As FileAssociation
        Return LoadProgramList(ext, e)
    End Function

#End Region
End Class

' Resolves semicolon-separated account names typed into rich text boxes against the directory, and
' opens the picker, editor and name-finding dialogs that go with them. HighlightUnresolvedNames
' splits the text and marks the entries, then calls ResolveAccountName for each one.
' ResolveAccountName searches through SearchDirectory and shows a DirectoryPickerForm when a
' search gives zero or several hits. TryLookupAccount, TryLookupAccounts and GetAccountDisplayName
' each build their own filter, open a directory entry and searcher through ActivationModule, and
' read attributes from the results. Every value put into a filter passes through EscapeFilterValue
' first. Failures are not rethrown: the catching methods log through
' ActivationModule.WriteLogEntry and show a message box.
Imports System.DirectoryServices
Imports System.Collections.ObjectModel

Public Class AccountFinder
    Private Const la As String = "ActiveDirectory"
#Region "Methyst"
    ''' <summary>
    ''' Makes two passes over the same split. The first pass marks every non-empty entry that does
    ''' not match the key pattern in red and underlined. The second pass resolves each entry and
    ''' then removes it, replaces it with the resolved name in the window text colour, or leaves it
    ''' red. The result is CStr(found), so it is "True" or "False" and reflects only the last entry
    ''' processed; empty text gives "False".
    ''' </summary>
    Public Function HighlightUnresolvedNames(ByRef rtb As System.Windows.Forms.RichTextBox, ByVal level As Short) As String

        Dim idx As Integer
        Dim pos As Integer
        Dim resolvedName As String = String.Empty
        Dim isDeleted As Boolean
        Dim found As Boolean
        pos = 0
        Try
            If (Not String.IsNullOrEmpty(rtb.Text)) Then
                Dim names() As String = rtb.Text.Split(New Char() {";"c})
                pos = 0
                For idx = 0 To names.Length - 1
                    ' Empty pieces, such as the one after a trailing ";", are skipped, so only
                    ' real entries get coloured.
                    If (Not String.IsNullOrEmpty(names(idx)) AndAlso Not ActivationModule.MatchesKeyPattern(names(idx))) Then
                        Dim fnt As Font = New Font(Control.DefaultFont, FontStyle.Underline)
                        ' IndexOf starts at pos, so a repeated name maps to its next occurrence.
                        ' For "bob;bob" the first selection is at 0 with length 3 and pos becomes
                        ' 3, so the second IndexOf starts at 3 and finds index 4.
                        rtb.Select(rtb.Text.IndexOf(names(idx), pos), names(idx).Length())
                        pos = (rtb.SelectionStart + rtb.SelectionLength())
                        rtb.SelectionColor = Color.Red
                        rtb.SelectionFont = fnt
                    End If
                Next
                ' Reset because the second pass rescans from the start. From here on, pos follows
                ' the end of the last edit, since replacements change the text length.
                pos = 0
                For idx = 0 To names.Length - 1
                    resolvedName = String.Empty
                    isDeleted = False
                    ' The directory is queried with the trimmed entry, but the untrimmed entry is
                    ' what gets selected and replaced. So " bob" is replaced as a whole and its
                    ' leading space disappears.
                    If Not ActivationModule.MatchesKeyPattern(names(idx)) Then
                        ResolveAccountName(names(idx).Trim, resolvedName, isDeleted, level)
                    Else
                        ' An entry matching the key pattern counts as already resolved. It goes
                        ' through the replace branch below, replacing itself and losing the red
                        ' colour, with no directory query.
                        resolvedName = names(idx)
                        found = True
                    End If
                    ' isDeleted can only become True through the picker dialog. The entry text is
                    ' cut out but its separator stays. pos stays at the cut point so the next
                    ' search continues from there.
                    If isDeleted Then
                        rtb.Select(rtb.Text.IndexOf(names(idx), pos), names(idx).Length())
                        pos = rtb.SelectionStart
                        rtb.SelectedText = String.Empty
                    ElseIf Not String.IsNullOrEmpty(resolvedName) Then
                        Dim fnt2 As Font = New Font(Control.DefaultFont, FontStyle.Underline)
                        rtb.Select(rtb.Text.IndexOf(names(idx), pos), names(idx).Length())
                        ' pos is computed before the replacement as the start plus the new length,
                        ' so it points past the inserted text. For example, "bob" at index 4
                        ' replaced by a 9-character name gives pos 13.
                        pos = (rtb.SelectionStart + resolvedName.Length)
                        rtb.SelectedText = resolvedName
                        ' Assigning SelectedText leaves a caret rather than a selection, so the
                        ' inserted text is selected again to recolour it.
                        rtb.SelectionStart = pos - resolvedName.Length
                        rtb.SelectionLength = resolvedName.Length()
                        rtb.SelectionColor = SystemColors.WindowText
                        rtb.SelectionFont = fnt2
                        ' The caret moves to the end with a regular font so that text typed later
                        ' is not underlined.
                        rtb.SelectionStart = rtb.Text.Length()
                        fnt2 = New Font(Control.DefaultFont, FontStyle.Regular)
                        rtb.SelectionFont = fnt2
                        found = True
                    Else
                        ' An unresolved entry keeps the red underline from the first pass.
                        found = False
                    End If
                Next
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.blu(), PayloadStore.ccw())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.bmn(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            HighlightUnresolvedNames = CStr(found)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the picker dialog was shown. A single hit fills emp_name but leaves
    ''' the result False, so callers must read emp_name rather than rely on the result. emp_name and
    ''' is_del go into the dialog as its starting values and come back unless the dialog is
    ''' cancelled.
    ''' </summary>
    Public Function ResolveAccountName(ByVal user_name As String, ByRef emp_name As String, ByRef is_del As Boolean, ByVal ctr As Short) As Boolean
        ResolveAccountName = False
        Dim ufrm As DirectoryPickerForm = Nothing
        Dim ldt As SearchResultCollection = Nothing
        Try
            ' Exit Function still runs the Finally block; emp_name and is_del stay as passed and
            ' the result is False.
            If String.IsNullOrEmpty(user_name) Then
                Exit Function
            End If
            Dim sr As SearchResult = Nothing
            If SearchDirectory(ldt, user_name) Then
                ' Both zero and several hits hand the choice to the user. ctr is passed to the
                ' dialog constructor unchanged.
                If ldt.Count = 0 Or ldt.Count > 1 Then
                    ufrm = New DirectoryPickerForm(ctr)
                    ufrm.SelectedName = emp_name
                    ufrm.DeleteRequested = is_del
                    ufrm.SearchResults = ldt
                    ufrm.ObjectPath = user_name
                    ufrm.ShowDialog()
                    ' Any dialog result other than Cancel is accepted, not just OK.
                    If Not ufrm.DialogResult = DialogResult.Cancel Then
                        emp_name = ufrm.SelectedName
                        is_del = ufrm.DeleteRequested
                    End If
                    ResolveAccountName = True
                ElseIf ldt.Count = 1 Then
                    For Each sr In ldt
                        ' Takes the first value of the PayloadStore.aih() attribute of the only
                        ' result.
                        emp_name = CStr(sr.Properties.Item(PayloadStore.aih())(0))
                        Exit For
                    Next
                End If
            Else
                ' Only a failed search clears emp_name; is_del keeps its incoming value.
                emp_name = String.Empty
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.blu(), PayloadStore.bml())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.bmm(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' SearchDirectory hands ownership of the result collection to this method, so it is
            ' disposed here on every path.
            If ldt IsNot Nothing Then ldt.Dispose()
            If ufrm IsNot Nothing Then ufrm.Dispose()
            ufrm = Nothing
        End Try
    End Function

    ''' <summary>
    ''' qty_data goes to the form through jIaVf and is copied back only when the dialog returns OK.
    ''' On Cancel or an error, the caller's reference is unchanged and the result is False.
    ''' </summary>
    Public Function ShowEditDialog(ByVal sub_id As String, ByVal sub_nam As String, ByVal stk_no As String, ByVal lic_no As String, ByVal act_vis As String, _
                       ByVal qty As Long, ByRef qty_data As Collection(Of AttributePair)) As Boolean
        Try

            Dim nfrm As EntryEditorForm = New EntryEditorForm(sub_id, sub_nam, stk_no, lic_no, act_vis, qty)
            nfrm.jIaVf = qty_data
            nfrm.ShowDialog()
            If nfrm.DialogResult = Windows.Forms.DialogResult.OK Then
                qty_data = nfrm.jIaVf
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.blu(), PayloadStore.bmj())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.bmk(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' The extra values go to the other form constructor. Although nsub_id, nsub_nam and stk_dt are
    ''' ByRef, only qty_data is written back here, and only on OK.
    ''' </summary>
    Public Function ShowEditDialog(ByVal sub_id As String, ByVal sub_nam As String, ByVal stk_no As String, ByVal lic_no As String, ByVal act_vis As String, _
                      ByVal qty As Long, ByRef nsub_id As String, ByRef nsub_nam As String, ByRef stk_dt As String, ByRef qty_data As Collection(Of AttributePair), Optional ByVal dor As String = Nothing, Optional ByVal remark As String = Nothing) As Boolean
        Try
            Dim efrm As EntryEditorForm = New EntryEditorForm(sub_id, sub_nam, stk_no, lic_no, act_vis, nsub_id, nsub_nam, stk_dt, qty, dor, remark)
            efrm.jIaVf = qty_data
            efrm.ShowDialog()
            If efrm.DialogResult = Windows.Forms.DialogResult.OK Then
                qty_data = efrm.jIaVf
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.blu(), PayloadStore.bmh())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.bmi(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Wraps the id in a one-element array for TryLookupAccounts. On success, alias1 takes the
    ''' first alias in the directory's result order, even when several entries matched.
    ''' </summary>
    Public Function TryLookupAccount(ByVal emp_id As String, ByRef alias1 As String) As Boolean
        Dim ret As Boolean = False
        Try
            Dim id(0) As String
            Dim alias2() As String = New String() {}

            id(0) = emp_id
            If TryLookupAccounts(id, alias2) Then
                emp_id = id(0)
                alias1 = alias2(0)
                ret = True
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.blu(), PayloadStore.bme())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.bmg(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            ret = False

        Finally

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Builds one filter from all ids: each escaped id is wrapped in PayloadStore.aid() and bat(),
    ''' the group in bmd() and bat(), and the whole in bma() and В(). alias1 is resized to the hit
    ''' count and filled in result order, so it need not line up with emp_id or have the same
    ''' length. Zero hits set alias1 to Nothing and return False.
    ''' </summary>
    Public Function TryLookupAccounts(ByVal emp_id() As String, ByRef alias1() As String) As Boolean
        Dim ldt As SearchResultCollection = Nothing
        Dim str As String = String.Empty
        Dim filter As String = String.Empty
        Dim emp_name As String = String.Empty
        Dim found As Boolean = False


        Dim result As SearchResult = Nothing
        Dim i As Integer = 0
        Dim dirEntry As DirectoryEntry = Nothing
        Dim srcher As DirectorySearcher = Nothing

        Try
            If emp_id.Length > 0 Then
                For i = 0 To emp_id.GetUpperBound(0)
                    filter = filter & PayloadStore.aid() & EscapeFilterValue(emp_id(i)) & PayloadStore.bat()
                Next
                filter = PayloadStore.bmd() & filter & PayloadStore.bat()
            End If
            If Not String.IsNullOrEmpty(filter) Then
                emp_name = PayloadStore.bma() & filter & PayloadStore.В()
            Else
                ' With an empty id array no clauses exist, and PayloadStore.Г() is used as the
                ' whole filter.
                emp_name = PayloadStore.Г()
            End If

            str = ActivationModule.GetDirectoryProperty("")
            If ActivationModule.TryOpenDirectoryEntry(str, String.Empty, String.Empty, AuthenticationTypes.Secure, dirEntry) Then

                If ActivationModule.TryCreateSearcher(dirEntry, SearchScope.Subtree, New String() {PayloadStore.aih(), PayloadStore.Й()}, emp_name, srcher) Then
                    ldt = srcher.FindAll()
                    If ldt.Count > 0 Then

                        ReDim alias1(ldt.Count - 1)
                        i = 0
                        For Each result In ldt
                            ' An entry without the Й() attribute makes Item(...)(0) throw. The
                            ' Catch handles it, so the whole call returns False.
                            Dim cur_emp As String = result.Properties.Item(PayloadStore.Й())(0).ToString

                            alias1(i) = cur_emp
                            cur_emp = String.Empty
                            i += 1
                        Next
                        found = True
                    Else
                        alias1 = Nothing
                    End If
                End If
                srcher.Dispose()
            End If
            dirEntry.Close()

        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.blu(), PayloadStore.bme())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.bmf(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            found = False

        Finally
            srcher = Nothing
            dirEntry = Nothing
            If ldt IsNot Nothing Then ldt.Dispose()
            ldt = Nothing
            ' The result is set in Finally so that the Catch path also returns the reset flag.
            TryLookupAccounts = found
        End Try
    End Function

    ''' <summary>
    ''' Searches with the escaped id wrapped in blz() and В(), then in bma() and В(). Returns the
    ''' first aih() value of the first result, or "" for an empty id, no hits or an error.
    ''' </summary>
    Public Function GetAccountDisplayName(ByVal emp_id As String) As String


        Dim ldt As SearchResultCollection = Nothing
        Dim str As String = String.Empty
        Dim filter As String = String.Empty
        Dim emp_name As String = String.Empty
        Dim found As Boolean = False
        Dim result As SearchResult = Nothing
        Dim dirEntry As DirectoryEntry = Nothing
        Dim srcher As DirectorySearcher = Nothing
        Dim user_alias As String = ""
        Try
            If Not String.IsNullOrEmpty(emp_id) Then
                filter = PayloadStore.blz() & EscapeFilterValue(emp_id) & PayloadStore.В()
                emp_name = PayloadStore.bma() & filter & PayloadStore.В()
                str = ActivationModule.GetDirectoryProperty("")
                If ActivationModule.TryOpenDirectoryEntry(str, String.Empty, String.Empty, AuthenticationTypes.Secure, dirEntry) Then
                    If ActivationModule.TryCreateSearcher(dirEntry, SearchScope.Subtree, New String() {PayloadStore.aih(), PayloadStore.Й()}, emp_name, srcher) Then
                        ldt = srcher.FindAll()
                        If ldt.Count > 0 Then
                            result = ldt(0)
                            user_alias = result.Properties.Item(PayloadStore.aih())(0).ToString
                            found = True
                        End If
                    End If
                    srcher.Dispose()
                End If
                dirEntry.Close()

            Else
                Return ""
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.blu(), PayloadStore.bmb())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.bmc(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            found = False

        Finally
            dirEntry = Nothing
            srcher = Nothing
            If ldt IsNot Nothing Then ldt.Dispose()
            ldt = Nothing

        End Try
        Return user_alias
    End Function

    ''' <summary>
    ''' The two short overloads forward to the five-argument version, with the missing boxes as
    ''' Nothing; the second one uses level 0.
    ''' </summary>
    Public Sub ShowSelectionDialog(ByRef sub_mod As System.Windows.Forms.RichTextBox, ByRef nsub_mod As Object, ByVal level As Short)
        ShowSelectionDialog(sub_mod, Nothing, Nothing, nsub_mod, level)

    End Sub
    Public Sub ShowSelectionDialog(ByRef sub_mod As System.Windows.Forms.RichTextBox, ByRef sub_mod2 As Windows.Forms.RichTextBox, ByRef nsub_mod As Object)
        ShowSelectionDialog(sub_mod, sub_mod2, Nothing, nsub_mod, 0)

    End Sub

    ''' <summary>
    ''' The dialog edits the passed boxes through its ToText, CcText and BccText properties. A
    ''' non-Nothing nsub_mod is cast to IWin32Window and becomes the modal owner; an object that is
    ''' not a window makes the cast throw, and the Catch handles it.
    ''' </summary>
    Public Sub ShowSelectionDialog(ByRef sub_mod As System.Windows.Forms.RichTextBox, ByRef sub_mod2 As Windows.Forms.RichTextBox, ByRef sub_mod3 As System.Windows.Forms.RichTextBox, ByRef nsub_mod As Object, ByVal level As Short)

        Try
            Dim ufrm As FindNamesDialog = New FindNamesDialog(level)
            ufrm.ToText = sub_mod
            ufrm.CcText = sub_mod2
            ufrm.BccText = sub_mod3
            If Not nsub_mod Is Nothing Then
                ufrm.ShowDialog(CType(nsub_mod, IWin32Window))
            Else
                ufrm.ShowDialog()
            End If

            ufrm.Dispose()
            ufrm = Nothing
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.blu(), PayloadStore.blx())

            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.bly(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True whenever a searcher was created and FindAll ran, even with zero hits. The
    ''' escaped name appears twice, between blr(), bls() and blt(). The caller owns and must dispose
    ''' results.
    ''' </summary>
    Private Function SearchDirectory(ByRef results As SearchResultCollection, ByVal user_name As String) As Boolean
        Dim found As Boolean = False
        Dim str As String = String.Empty
        Dim filter As String = String.Empty
        Dim dirEntry As DirectoryEntry = Nothing
        Dim srcher As DirectorySearcher = Nothing
        Try
            Dim safeName As String = EscapeFilterValue(user_name)
            filter = PayloadStore.blr() & safeName & PayloadStore.bls() & safeName & PayloadStore.blt()
            str = ActivationModule.GetDirectoryProperty("")
            If ActivationModule.TryOpenDirectoryEntry(str, String.Empty, String.Empty, AuthenticationTypes.Secure, dirEntry) Then
                If ActivationModule.TryCreateSearcher(dirEntry, SearchScope.Subtree, New String() {PayloadStore.aih(), PayloadStore.Й()}, filter, srcher) Then
                    results = srcher.FindAll()
                    found = True
                End If
                srcher.Dispose()
            End If
            dirEntry.Close()
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.blu(), PayloadStore.blv())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.blw(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            found = False
        Finally
            ' Repeats the cleanup so it also happens when an exception skips the calls inside Try.
            If srcher IsNot Nothing Then srcher.Dispose()
            If dirEntry IsNot Nothing Then dirEntry.Close()
            srcher = Nothing
            dirEntry = Nothing
            SearchDirectory = found
        End Try
    End Function

    ''' <summary>
    ''' Turns backslash, parentheses and NUL into LDAP filter hex escapes. Backslash is replaced
    ''' first so that the backslashes added by the later replacements are not escaped again. For
    ''' example, "a(b" becomes "a\28b", whereas escaping backslash last would turn it into
    ''' "a\5c28b". Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function EscapeFilterValue(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

#End Region

End Class

' Presents a directory search dialog. The user picks a location from a combo box and fills any of
' several criteria boxes; the Find button builds a filter from them, and FindValueList runs it as
' a subtree search and lists each hit with an icon and five more columns. The caller assigns the
' To, Cc and Bcc rich text boxes through the write-only properties, and InitializeScreen enables
' the Cc and Bcc buttons only for boxes already set when it runs. The To, Cc and Bcc buttons
' append the first selected result's text to the matching box, and Properties opens a lookup form
' for it. The language-id constructor picks a resource set and localizes the captions; the
' parameterless one keeps the designer captions.
Imports System.Windows.Forms
Imports System.DirectoryServices
Imports System.Resources
Imports System.Reflection
Public Class FindNamesDialog

    Private Const CLASSNAME As String = " Pelvera.DirectoryServices.FindNamesDialog"

    ' variables for the recipient's richtextboxs
    Private rtxtTo As RichTextBox
    Private rtxtCC As RichTextBox
    Private rtxtBCC As RichTextBox

    ''' <summary>
    ''' Stays Nothing after the parameterless constructor, which is why InitializeResourceManager
    ''' and the Japanese column headers both test it before use.
    ''' </summary>
    Private m_ResManager As ResourceManager = Nothing

    ' Variable that holds the selected language
    Private m_nLanguage As Short

    ' locations to find names in
    Private sFieldNamesArray() As String = New String() { _
        PayloadStore.azp(), _
        PayloadStore.azq(), _
        PayloadStore.azr(), _
        PayloadStore.azs()}

    Public Sub New()
        ' Designer setup only, so m_nLanguage stays 0 and InitializeScreen later uses the English
        ' headers.
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Overloaded constructor(initializes the object with inputs from the user)
    ''' </summary>
    ''' <param name="lanId">identifier for the language</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal lanId As Short)

        ' The controls must exist before the caption and InitializeResourceManager below write to
        ' them.
        Me.New() ' calls default constructor

        ' 1041 is the Japanese id that InitializeScreen also tests; here it puts the support phone
        ' before the resource title, while any other id puts it after.
        If lanId = 1041 Then
            'Load resource file
            m_ResManager = New ResourceManager(PayloadStore.Ћ(), Assembly.GetExecutingAssembly())
            Me.Text = ActivationModule.SupportPhone & PayloadStore.Ќ() & m_ResManager.GetString(PayloadStore.Ў())
        Else
            'Load resource file
            m_ResManager = New ResourceManager(PayloadStore.Џ(), Assembly.GetExecutingAssembly())
            Me.Text = m_ResManager.GetString(PayloadStore.Ў()) & PayloadStore.Ќ() & ActivationModule.SupportPhone
        End If

        ' Kept so InitializeScreen and the properties form opened from PropertiesButton_Click use
        ' the same language.
        m_nLanguage = lanId

        ' Runs last because it reads the m_ResManager chosen above.
        InitializeResourceManager()
    End Sub

    ''' <summary>
    ''' Initializes the Global Resource Manager
    ''' </summary>
    Private Sub InitializeResourceManager()
        ' An exception partway through is swallowed, so labels set before it keep the new text and
        ' the rest keep the designer text.
        Try
            If m_ResManager Is Nothing Then
                ' No resource manager means the parameterless constructor was used, and the
                ' designer captions stay.
                Exit Sub
            Else  'load the language resource from the assembly and assign the value to controls
                FindNamesLabel.Text = m_ResManager.GetString(PayloadStore.ayx())
                DisplayNameLabel.Text = m_ResManager.GetString(PayloadStore.ayy())
                LastNameLabel.Text = m_ResManager.GetString(PayloadStore.ayz())
                NoEntriesLabel.Text = m_ResManager.GetString(PayloadStore.aza())
                TitleLabel.Text = m_ResManager.GetString(PayloadStore.azb())
                DepartmentLabel.Text = m_ResManager.GetString(PayloadStore.azc())
                CityLabel.Text = m_ResManager.GetString(PayloadStore.azd())
                CompanyLabel.Text = m_ResManager.GetString(PayloadStore.aze())
                OfficeLabel.Text = m_ResManager.GetString(PayloadStore.azf())
                StateLabel.Text = m_ResManager.GetString(PayloadStore.azg())
                CountryLabel.Text = m_ResManager.GetString(PayloadStore.azh())
                FindButton.Text = m_ResManager.GetString(PayloadStore.azi())
                RecipientsLabel.Text = m_ResManager.GetString(PayloadStore.azj())
                ToButton.Text = m_ResManager.GetString(PayloadStore.azk())
                CcButton.Text = m_ResManager.GetString(PayloadStore.azl())
                BccButton.Text = m_ResManager.GetString(PayloadStore.azm())
                PropertiesButton.Text = m_ResManager.GetString(PayloadStore.azn())
                CloseButton.Text = m_ResManager.GetString(PayloadStore.azo())
            End If
        Catch ex As Exception
        End Try
    End Sub

    'Properties that set the recipient rich textboxes
    Friend WriteOnly Property ToText() As RichTextBox
        Set(ByVal Value As RichTextBox)
            ' Holds a reference to the caller's box, not a copy; set before Show so
            ' InitializeScreen sees it.
            rtxtTo = Value
        End Set
    End Property
    Friend WriteOnly Property CcText() As RichTextBox
        Set(ByVal Value As RichTextBox)
            rtxtCC = Value
        End Set
    End Property
    Friend WriteOnly Property BccText() As RichTextBox
        Set(ByVal Value As RichTextBox)
            rtxtBCC = Value
        End Set
    End Property

    ''' <summary>
    ''' initializes the FindNamesdlg screen
    ''' </summary>
    Private Sub InitializeScreen()

        'set ListView properties
        NoEntriesLabel.Visible = False
        ' Runs on load and before every search, so old rows and headers are dropped first; without
        ' clearing the columns each search would add six more headers.
        ResultsList.Items.Clear()
        ResultsList.Columns.Clear()

        ' Details view is needed for the six columns; several rows may be selected, but the
        ' buttons act only on the first selected one.
        ResultsList.View = View.Details
        ResultsList.LabelEdit = False
        ResultsList.HideSelection = False
        ResultsList.FullRowSelect = True
        ResultsList.MultiSelect = True
        ' FindValueList assigns icons by image key, so the keys in this list must match the three
        ' keys it picks.
        ResultsList.SmallImageList = ImageList

        ' displays the column header on Listview
        If m_nLanguage = 1041 Then 'Japanese
            ' Only the language-id constructor sets 1041, and it always creates a resource
            ' manager, so this test guards the parameterless path.
            If m_ResManager IsNot Nothing Then
                ' Header order must match FindValueList: item text first, then its five subitems
                ' in the same order.
                ResultsList.Columns.Add("", m_ResManager.GetString(PayloadStore.bau()), 75)
                ResultsList.Columns.Add("", m_ResManager.GetString(PayloadStore.bav()), 75)
                ResultsList.Columns.Add("", m_ResManager.GetString(PayloadStore.baw()), 75)
                ResultsList.Columns.Add("", m_ResManager.GetString(PayloadStore.bax()), 75)
                ResultsList.Columns.Add("", m_ResManager.GetString(PayloadStore.bay()), 75)
                ResultsList.Columns.Add("", m_ResManager.GetString(PayloadStore.baz()), 75)
            End If
        Else 'English
            ' The English headers come from constant strings, not from the resources.
            ResultsList.Columns.Add("", PayloadStore.ait(), 75)
            ResultsList.Columns.Add("", PayloadStore.bba(), 75)
            ResultsList.Columns.Add("", PayloadStore.bbb(), 75)
            ResultsList.Columns.Add("", PayloadStore.bbc(), 75)
            ResultsList.Columns.Add("", PayloadStore.bbd(), 75)
            ResultsList.Columns.Add("", PayloadStore.bbe(), 75)
        End If

        'Enable the Cc and Bcc buttons only when their recipient field is set
        If rtxtCC Is Nothing Then
            ' Re-evaluated on every search, so a CcText set after load takes effect at the next
            ' Find.
            CcButton.Enabled = False
        Else
            CcButton.Enabled = True
        End If
        If rtxtBCC Is Nothing Then
            BccButton.Enabled = False
        Else
            BccButton.Enabled = True
        End If

    End Sub

    Private Sub FindNamesDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Columns are set up before the locations are loaded, so the list is ready before any
        ' search.
        InitializeScreen()

        ' populates the stored search in locations in combobox
        FindInCombo.Items.AddRange(Me.sFieldNamesArray)

        ' The combo always holds the four locations, so this selects the first and keeps
        ' FindButton_Click's SelectedIndex lookup in range.
        If FindInCombo.Items.Count > 0 Then
            FindInCombo.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Finds the names matching the selected location and the criteria fields
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FindButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FindButton.Click

        ' Stays empty if the selected text matches none of the four locations, leaving only the
        ' criteria to wrap below.
        Dim sFileName As String = String.Empty
        Dim sQuery As String = ""

        InitializeScreen()

        ' Each of the four location names maps to its own base filter fragment, compared by the
        ' selected item's string value.
        If FindInCombo.Items(FindInCombo.SelectedIndex) = PayloadStore.azp() Then
            sFileName = PayloadStore.baq()
        ElseIf FindInCombo.Items(FindInCombo.SelectedIndex) = PayloadStore.azq() Then
            sFileName = PayloadStore.bar()
        ElseIf FindInCombo.Items(FindInCombo.SelectedIndex) = PayloadStore.azr() Then
            sFileName = PayloadStore.ќ()
        ElseIf FindInCombo.Items(FindInCombo.SelectedIndex) = PayloadStore.azs() Then
            sFileName = PayloadStore.ў()
        End If

        ' Returns an empty string when every criteria box is empty or building the query fails.
        sQuery = preparequery()

        If Not String.IsNullOrEmpty(sQuery) Then
            ' With criteria, the location fragment and criteria are wrapped together, e.g.
            ' fragment L with criteria C1 and C2 gives opening & L & C1 & C2 & closing; with no
            ' criteria the bare fragment is searched.
            sFileName = PayloadStore.bas() & sFileName & sQuery & PayloadStore.bat()
        End If

        ' finds the names matching the filter
        FindValueList(sFileName)

        ' Preselecting the first hit lets To, Cc, Bcc and Properties work without a click.
        If ResultsList.Items.Count > 0 Then
            ResultsList.Items.Item(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' This function prepares the query from( within text box) other criteria fields
    ''' </summary>
    ''' <returns>filter criteria</returns>
    ''' <remarks></remarks>
    Private Function preparequery() As String
        ' Each filled box appends its own prefix, its escaped trimmed value and a shared closing
        ' part, in the fixed order below; a box of only spaces passes the test and appends an
        ' empty value.
        Dim sCriteriaSqlValue As String = ""
        Try

            If Not String.IsNullOrEmpty(DisplayNameBox.Text) Then
                sCriteriaSqlValue = sCriteriaSqlValue & (PayloadStore.baf() & EscapeFilterValue(Trim(DisplayNameBox.Text)) & PayloadStore.aie())
            End If

            If Not String.IsNullOrEmpty(LastNameBox.Text) Then
                sCriteriaSqlValue = sCriteriaSqlValue & (PayloadStore.bag() & EscapeFilterValue(Trim(LastNameBox.Text)) & PayloadStore.aie())
            End If

            If Not String.IsNullOrEmpty(TitleBox.Text) Then
                sCriteriaSqlValue = sCriteriaSqlValue & (PayloadStore.bah() & EscapeFilterValue(Trim(TitleBox.Text)) & PayloadStore.aie())
            End If

            If Not String.IsNullOrEmpty(CompanyBox.Text) Then
                sCriteriaSqlValue = sCriteriaSqlValue & (PayloadStore.bai() & EscapeFilterValue(Trim(CompanyBox.Text)) & PayloadStore.aie())
            End If

            If Not String.IsNullOrEmpty(OfficeBox.Text) Then
                sCriteriaSqlValue = sCriteriaSqlValue & (PayloadStore.baj() & EscapeFilterValue(Trim(OfficeBox.Text)) & PayloadStore.aie())
            End If

            If Not String.IsNullOrEmpty(FirstNameBox.Text) Then
                sCriteriaSqlValue = sCriteriaSqlValue & (PayloadStore.bak() & EscapeFilterValue(Trim(FirstNameBox.Text)) & PayloadStore.aie())
            End If

            If Not String.IsNullOrEmpty(AliasBox.Text) Then
                sCriteriaSqlValue = sCriteriaSqlValue & (PayloadStore.bal() & EscapeFilterValue(Trim(AliasBox.Text)) & PayloadStore.aie())
            End If

            If Not String.IsNullOrEmpty(DepartmentBox.Text) Then
                sCriteriaSqlValue = sCriteriaSqlValue & (PayloadStore.bam() & EscapeFilterValue(Trim(DepartmentBox.Text)) & PayloadStore.aie())
            End If

            If Not String.IsNullOrEmpty(CityBox.Text) Then
                sCriteriaSqlValue = sCriteriaSqlValue & (PayloadStore.ban() & EscapeFilterValue(Trim(CityBox.Text)) & PayloadStore.aie())
            End If

        Catch ex As Exception
            ' After logging and showing the error, the empty result makes the search use the
            ' location fragment alone.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bac(), PayloadStore.bao())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.bap(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return ""
        End Try
        Return sCriteriaSqlValue
    End Function

    ' escapes the characters that would change the structure of the search filter
    Private Function EscapeFilterValue(ByVal sValue As String) As String
        ' The backslash is replaced first, or the backslashes added for parentheses and null would
        ' be escaped again; e.g. a(b) becomes a\28b\29 and a\b becomes a\5cb, while an asterisk is
        ' left as is.
        Return sValue.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    ' Finds the distinguished value for the values entered by user
    Private Sub FindValueList(ByVal sFilter As String)

        ' Declared outside the Try so Finally can release whichever of the three objects were
        ' created.
        Dim objEntry As DirectoryEntry = Nothing
        Dim objSearcher As DirectorySearcher = Nothing
        Dim objResults As SearchResultCollection = Nothing
        Dim objResult As SearchResult
        Dim nIndex As Int32
        Dim sImage As String
        Dim sCriteria As String = String.Empty
        Dim sBasePath As String = String.Empty
        Dim bFound As Boolean = False

        Try
            ' The base path comes from GetDirectoryProperty, and the entry is opened with empty
            ' user name and password and secure authentication.
            sBasePath = ActivationModule.GetDirectoryProperty("")

            ' If either helper reports False the search is skipped with no message, no rows and
            ' NoEntriesLabel left hidden.
            If ActivationModule.TryOpenDirectoryEntry(sBasePath, String.Empty, String.Empty, AuthenticationTypes.Secure, objEntry) = True Then

                ' The loaded properties must include every name read below; the first two give the
                ' item text and key and are read without a Contains check.
                If ActivationModule.TryCreateSearcher(objEntry, SearchScope.Subtree, _
                                                  New String() {PayloadStore.aih(), PayloadStore.Й(), PayloadStore.azx(), PayloadStore.Д(), PayloadStore.azy(), PayloadStore.М(), PayloadStore.Л()}, _
                                                    sFilter, objSearcher) = True Then

                    ' Subtree scope returns matches from the base entry and every level below it.
                    objResults = objSearcher.FindAll()

                    If objResults.Count > 0 Then
                        NoEntriesLabel.Visible = False

                        'add all user's distinguished name to Listview 
                        For nIndex = 0 To objResults.Count - 1
                            objResult = objResults(nIndex)

                            ' Each result's own entry is opened and disposed at once only to read
                            ' its class name, which is lowercased before being compared with the
                            ' two icon keys.
                            Dim schemaClass As String
                            Using entry As DirectoryEntry = objResult.GetDirectoryEntry()
                                schemaClass = entry.SchemaClassName.ToLower()
                            End Using
                            If schemaClass = PayloadStore.azz() Then
                                sImage = PayloadStore.azz()
                            ElseIf schemaClass = PayloadStore.baa() Then
                                sImage = PayloadStore.baa()
                            Else
                                ' Any class other than the two above gets the third icon key.
                                sImage = PayloadStore.bab()
                            End If

                            ' The key comes from the second loaded property and the text from the
                            ' first; a hit lacking either throws on index 0, and the catch ends
                            ' the listing.
                            Dim lvItem As ListViewItem = ResultsList.Items.Add(objResult.Properties(PayloadStore.Й())(0).ToString(), objResult.Properties(PayloadStore.aih())(0).ToString(), sImage)
                            ' A missing optional property adds an empty subitem, so every row
                            ' keeps six cells under the six headers.
                            If objResult.Properties.Contains(PayloadStore.azx()) Then
                                lvItem.SubItems.Add(objResult.Properties(PayloadStore.azx())(0).ToString())
                            Else
                                lvItem.SubItems.Add("")
                            End If
                            If objResult.Properties.Contains(PayloadStore.Д()) Then
                                lvItem.SubItems.Add(objResult.Properties(PayloadStore.Д())(0).ToString())
                            Else
                                lvItem.SubItems.Add("")
                            End If
                            If objResult.Properties.Contains(PayloadStore.azy()) Then
                                lvItem.SubItems.Add(objResult.Properties(PayloadStore.azy())(0).ToString())
                            Else
                                lvItem.SubItems.Add("")
                            End If
                            If objResult.Properties.Contains(PayloadStore.М()) Then
                                lvItem.SubItems.Add(objResult.Properties(PayloadStore.М())(0).ToString())
                            Else
                                lvItem.SubItems.Add("")
                            End If
                            If objResult.Properties.Contains(PayloadStore.Л()) Then
                                lvItem.SubItems.Add(objResult.Properties(PayloadStore.Л())(0).ToString())
                            Else
                                lvItem.SubItems.Add("")
                            End If
                            objResult = Nothing
                        Next

                    ElseIf objResults.Count = 0 Then
                        'There are no valid objects with specified properties
                        NoEntriesLabel.Visible = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' Rows added before the error stay in the list.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bac(), PayloadStore.bad())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.bae(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            ' The result collection is disposed before the searcher, and the entry is closed last.
            If objResults IsNot Nothing Then objResults.Dispose()
            If objSearcher IsNot Nothing Then objSearcher.Dispose()
            If objEntry IsNot Nothing Then objEntry.Close()
            objSearcher = Nothing
            objEntry = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds the selected name to a Recipient field
    ''' </summary>
    ''' <param name="sUsername">Selected name to be added</param>
    ''' <param name="objRichTextbox">RichTextBox object</param>
    ''' <remarks></remarks>
    Private Sub AddText(ByVal sUsername As String, ByRef objRichTextbox As RichTextBox)
        Dim objFont As Font

        ' if some text already exists in richtextbox then append a separator

        If objRichTextbox.Text.Length > 0 Then
            ' The separator goes only between names, so the first name in an empty box gets none.
            objRichTextbox.AppendText(PayloadStore.azw())
        End If

        objFont = New Font(Control.DefaultFont, FontStyle.Underline)

        ' With the caret at the end, setting SelectedText inserts the name using the color and
        ' underlined font set just before.
        objRichTextbox.SelectionStart = objRichTextbox.Text.Length
        objRichTextbox.SelectionColor = SystemColors.WindowText
        objRichTextbox.SelectionFont = objFont
        objRichTextbox.SelectedText = sUsername
        objFont.Dispose()

        ' Resetting the font at the end makes text typed after the name regular, not underlined.
        objFont = New Font(Control.DefaultFont, FontStyle.Regular)

        objRichTextbox.SelectionStart = objRichTextbox.Text.Length
        objRichTextbox.SelectionFont = objFont
        objFont.Dispose()
    End Sub

    ''' <summary>
    ''' Adds the selected name as a recipient in the To field
    ''' </summary>
    ''' <param name="sender">sender object</param>
    ''' <param name="e">event arguments</param>
    ''' <remarks></remarks>
    Private Sub ToButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToButton.Click
        ' checks to ensure at least one name is selected
        If ResultsList.SelectedItems.Count > 0 Then
            ' Only the first selected item is added, even when several are selected.
            AddText(ResultsList.SelectedItems.Item(0).Text, rtxtTo)
        End If
    End Sub

    ''' <summary>
    ''' Adds the selected name as a recipient in the Cc field
    ''' </summary>
    ''' <param name="sender">sender object</param>
    ''' <param name="e">event arguments</param>
    ''' <remarks></remarks>
    Private Sub CcButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CcButton.Click
        ' checks to ensure at least one name is selected
        If ResultsList.SelectedItems.Count > 0 Then
            ' Disabled by InitializeScreen when no Cc box was set.
            AddText(ResultsList.SelectedItems.Item(0).Text, rtxtCC)
        End If
    End Sub

    ''' <summary>
    ''' Adds the selected name as a recipient in the Bcc field
    ''' </summary>
    ''' <param name="sender">sender object</param>
    ''' <param name="e">event arguments</param>
    ''' <remarks></remarks>
    Private Sub BccButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BccButton.Click
        ' checks to ensure at least one name is selected
        If ResultsList.SelectedItems.Count > 0 Then
            ' Disabled by InitializeScreen when no Bcc box was set.
            AddText(ResultsList.SelectedItems.Item(0).Text, rtxtBCC)
        End If
    End Sub

    ''' <summary>
    ''' Displays the properties of the username selected from the listview
    ''' </summary>
    ''' <param name="sender">sender object</param>
    ''' <param name="e">event arguments</param>
    ''' <remarks></remarks>
    Private Sub PropertiesButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PropertiesButton.Click
        Try
            ' checks to ensure at least one name is selected for displaying the property
            If ResultsList.SelectedItems.Count > 0 Then
                ' creates instance of the contact lookup form
                Dim UserPropDlg As New ContactLookupForm(m_nLanguage)
                ' The title takes the displayed text, while SearchValue takes the item key set in
                ' FindValueList.
                UserPropDlg.WindowTitle = ResultsList.SelectedItems.Item(0).Text
                UserPropDlg.SearchValue = ResultsList.SelectedItems.Item(0).Name
                UserPropDlg.ShowDialog()
                ' ShowDialog does not dispose the form on close, so it is disposed here after the
                ' dialog returns.
                UserPropDlg.Dispose()
                UserPropDlg = Nothing
            End If
        Catch ex As Exception
            ' Errors from opening the lookup form are logged and shown, and the dialog stays open.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.azt(), PayloadStore.azu())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.azv(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the FindNames Dialog
    ''' </summary>
    ''' <param name="sender">sender object</param>
    ''' <param name="e">event arguments</param>
    ''' <remarks></remarks>
    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        ' Only closes the form; the recipient boxes already hold any names added.
        Me.Close()
    End Sub


    Private Sub ResultsList_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ResultsList.KeyDown
        If ResultsList.SelectedItems.Count > 0 Then
            ' Marks the first selected item as selected again when a key is pressed.
            ResultsList.SelectedItems.Item(0).Selected = True
        End If
    End Sub

    Private Sub ResultsList_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ResultsList.MouseDown
        If ResultsList.SelectedItems.Count > 0 Then
            ' Marks the first selected item as selected again when a mouse button is pressed.
            ResultsList.SelectedItems.Item(0).Selected = True
        End If
    End Sub

    Private Sub ResultsList_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ResultsList.MouseUp
        If Not ResultsList.FocusedItem Is Nothing Then
            ' On mouse up the focused item is made selected, so the row under the last click ends
            ' up selected for the buttons.
            ResultsList.FocusedItem.Selected = True
        End If
    End Sub

End Class

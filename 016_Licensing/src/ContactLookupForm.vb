' Shows a dialog that searches the directory for person entries and fills its text boxes from the
' attributes of the matches. Callers set WindowTitle and SearchValue before showing the form. The
' first Activated event builds an escaped prefix filter from those two values, opens a directory
' entry and searcher through ActivationModule, and copies each result into the form. The language
' constructor picks a resource set, which sShow_Labels then uses for label and button captions. OK
' and Cancel only set DialogResult and close, so the caller reads the outcome from DialogResult.
Imports System.DirectoryServices

Partial Class ContactLookupForm

    ''' <summary>
    ''' The value goes into First_Name, which becomes both the caption on activation and the
    ''' given-name prefix of the search.
    ''' </summary>
    Public WriteOnly Property WindowTitle() As String
        Set(ByVal Value As String)
            First_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' The value goes into Last_Name and is used as the surname prefix. The filter uses the two
    ''' names only when both are non-empty.
    ''' </summary>
    Public WriteOnly Property SearchValue() As String
        Set(ByVal Value As String)
            Last_Name = Value
        End Set
    End Property

    Private First_Name As String
    Private Last_Name As String

    ''' <summary>
    ''' Set True on the first activation, so the directory query does not run again when focus
    ''' returns to the form.
    ''' </summary>
    Private UserPressedOK As Boolean

    Private Sub OK_button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ContactLookupForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Errors do not end the handler. A result that lacks one of the read attributes, or a
        ' failed open that leaves doConnection Nothing before Close, just moves execution on to
        ' the next line.
        On Error Resume Next

        ' Runs on every activation and replaces the localized caption set by the language
        ' constructor.
        Me.Text = First_Name
        Dim sUserDetails = String.Empty
        Dim sAliase = String.Empty

        Dim doConnection As DirectoryEntry
        Dim doSearcher As DirectorySearcher
        Dim doResult As SearchResult
        Dim doCollection As SearchResultCollection

        sUserDetails = String.Empty
        doConnection = Nothing
        doSearcher = Nothing

        If UserPressedOK = False Then
            UserPressedOK = True
            'build selector string
            If Not String.IsNullOrEmpty(First_Name) And Not String.IsNullOrEmpty(Last_Name) Then
                ' Example: First_Name "Jo" and Last_Name "Sm*" give givenname=Jo* and sn=Sm\2a*,
                ' so only the appended star acts as a wildcard.
                sUserDetails = "(&(objectcategory=person)(&(givenname=" & EscapeLdapValue(First_Name) & "*)(sn=" & EscapeLdapValue(Last_Name) & "*)))"
            Else
                sUserDetails = "&(objectcategory=person)"
            End If

            sAliase = ActivationModule.GetDirectoryProperty("")
            If ActivationModule.TryOpenDirectoryEntry(sAliase, String.Empty, String.Empty, AuthenticationTypes.Secure, doConnection) = True Then

                If ActivationModule.TryCreateSearcher(doConnection, SearchScope.Subtree, New String() {"textEncodedORaddress", "telephoneNumber", "displayName", "physicalDeliveryOfficeName",
                                              "company", "title", "pager", "department", "mobile", "memberOf", "msExchUserAccountControl", "mail"}, sUserDetails, doSearcher) = True Then

                    doCollection = doSearcher.FindAll()
                    If doCollection.Count > 0 Then
                        ' Each result overwrites the same text boxes, so after the loop the form
                        ' shows the attributes of the last entry returned.
                        For Each doResult In doCollection
                            Dim displayName = doResult.Properties("displayName")(0).ToString
                            Dim office = doResult.Properties("physicalDeliveryOfficeName")(0).ToString
                            Dim company = doResult.Properties("company")(0).ToString
                            Dim title = doResult.Properties("title")(0).ToString
                            Dim accountControl = doResult.Properties("msExchUserAccountControl")(0).ToString
                            Dim mobile = doResult.Properties("mobile")(0).ToString
                            Dim memberOf = doResult.Properties("memberOf")(0).ToString
                            Dim telephone = doResult.Properties("telephoneNumber")(0).ToString
                            Dim pager = doResult.Properties("pager")(0).ToString
                            Dim department = doResult.Properties("department")(0).ToString
                            Dim mail = doResult.Properties("mail")(0).ToString

                            FirstNameTextBox.Text = displayName
                            InitialsTextBox.Text = office
                            LastNameTextBox.Text = company
                            DisplayNameTextBox.Text = title
                            TitleTextBox.Text = memberOf
                            CompanyTextBox.Text = mobile
                            DepartmentTextBox.Text = accountControl
                            EmailTextBox.Text = pager
                            AliasTextBox.Text = telephone
                            TelephoneTextBox.Text = department
                            WebpageTextBox.Text = mail
                        Next
                    End If
                    doCollection.Dispose()
                End If
                doSearcher.Dispose()
            End If
            doConnection.Close()

        End If
    End Sub

    ''' <summary>
    ''' Replaces backslash, star, both parentheses and the null character with a backslash and two
    ''' hex digits. Input is then matched literally instead of changing the filter structure, and
    ''' all other characters pass through unchanged. Example: "a(b" becomes "a\28b".
    ''' </summary>
    Private Shared Function EscapeLdapValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                Case "\"c : sb.Append("\5c")
                Case "*"c : sb.Append("\2a")
                Case "("c : sb.Append("\28")
                Case ")"c : sb.Append("\29")
                Case ChrW(0) : sb.Append("\00")
                Case Else : sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal uiLanguage As Short)
        Me.New()
        ' Only uiLanguage 1041 selects the el-GR resource set, and that branch puts the support
        ' phone before the message text. Every other value uses the default set.
        If uiLanguage = 1041 Then
            m_rm = New System.Resources.ResourceManager("Λιστα_Χρηστων.Strings.el-GR", System.Reflection.Assembly.GetExecutingAssembly())
            Me.Text = ActivationModule.SupportPhone & " - " & m_rm.GetString("MESSAGE_Level3")
        Else
            m_rm = New System.Resources.ResourceManager("Λιστα_Χρηστων.Strings", System.Reflection.Assembly.GetExecutingAssembly())
            Me.Text = m_rm.GetString("MESSAGE_Level3") & " - " & ActivationModule.SupportPhone
        End If
        m_Lang = uiLanguage
        ' Must come after the m_rm assignment, because sShow_Labels does nothing while m_rm is
        ' Nothing.
        sShow_Labels()
    End Sub

    Private m_rm As System.Resources.ResourceManager = Nothing
    Private m_Lang As Short

    ''' <summary>
    ''' All needed labels are here
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub sShow_Labels()
        ' An exception here is swallowed, so captions after the failing line keep their designer
        ' text.
        Try
            If (m_rm IsNot Nothing) Then
                Me.FirstNameLabel.Text = m_rm.GetString("LAST_NAME")
                Me.LastNameLabel.Text = m_rm.GetString("DISPLAYNAME")
                Me.DisplayNameLabel.Text = m_rm.GetString("FIRSTNAME")
                Me.DepartmentLabel.Text = m_rm.GetString("TITLE")
                Me.CompanyLabel.Text = m_rm.GetString("COMPANY")
                Me.AliasLabel.Text = m_rm.GetString("EMAIL")
                Me.EmailLabel.Text = m_rm.GetString("ALIAS")
                Me.InitialsLabel.Text = m_rm.GetString("COMPANY")
                Me.TelephoneLabel.Text = m_rm.GetString("ADDRESS")
                Me.WebpageLabel.Text = m_rm.GetString("OFFICE")
                Me.TitleLabel.Text = m_rm.GetString("TELEPHONE")

                Me.CloseButton.Text = m_rm.GetString("CANCEL_BUTTON")
                Me.OkButton.Text = m_rm.GetString("OK_BUTTON")
                Me.DetailsTab.Text = m_rm.GetString("GENERAL")
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class

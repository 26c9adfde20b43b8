''' <summary>
''' Shown modally. After an OK result, the caller reads DeleteRequested and SelectedName; on Cancel,
''' neither is changed by this form.
''' </summary>
Friend Class DirectoryPickerForm

#Region "Private & Public Data Members"

    ''' <summary>
    ''' Holds the selected node's Name, which is the first value of the result's first property. It
    ''' is empty when a revert was chosen or nothing was selected.
    ''' </summary>
    Private mSelectedName As String ' Holds Distribution List selected by user.
    ''' <summary>
    ''' Only the OK handler sets this. When True, SelectedName is always empty.
    ''' </summary>
    Private mDeleteRequested As Boolean = False ' Holds value whether to change group membership for all items.
    ''' <summary>
    ''' Load resets this and the first Activated sets it. Activated fires every time the form
    ''' regains focus, so without this flag the tree would be filled again each time.
    ''' </summary>
    Private mActivated As Boolean ' Holds True or False to determine if the form is activating.
    ' This is used to determine when to populate the form.
    Private mSearchResults As DirectoryServices.SearchResultCollection ' Holds the lists of Distribution Lists.
    ''' <summary>
    ''' Used only in the description label text, which Load and ShowNoListsFound build.
    ''' </summary>
    Private mObjectPath As String ' Holds the selected mailbox.

    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used. That is why the Japanese branches
    ''' check it before calling GetString.
    ''' </summary>
    Private mResources As System.Resources.ResourceManager = Nothing ' Holds either the English or Japanese resource manager.
    ''' <summary>
    ''' A value of 1041 selects the Japanese branches. The parameterless constructor leaves it at 0,
    ''' which selects English.
    ''' </summary>
    Private mLcid As Int16 ' Holds the current culture LCID.
    Private mDirectoryType As String = PayloadStore.bku ' Holds the type of directory service selected by the user.

#End Region

#Region "Properites"

    ''' <summary>
    ''' Must be set before the form is shown, because Load already writes this value into the
    ''' description label.
    ''' </summary>
    Public WriteOnly Property ObjectPath() As String
        Set(ByVal Value As String)
            ' Property Statement
            ' This property sets the value held in mObjectPath.

            mObjectPath = Value
        End Set
    End Property

    ''' <summary>
    ''' An empty value alone does not mean a revert. The caller must also check DeleteRequested,
    ''' because an OK with no node selected also gives an empty string.
    ''' </summary>
    Public Property SelectedName() As String
        Get
            ' Property Statement
            ' This property returns the value held in mSelectedName.

            Return (mSelectedName)
        End Get
        Set(ByVal Value As String)
            mSelectedName = Value
        End Set
    End Property

    Public Property DeleteRequested() As Boolean
        Get
            ' Property Statement
            ' This property returns the value held in mDeleteRequested.

            Return (mDeleteRequested)
        End Get
        Set(ByVal Value As Boolean)
            mDeleteRequested = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form is shown, because Count is read on the first activation and
    ''' fails on Nothing. Every result needs at least one value for both properties read there, or
    ''' indexing (0) throws.
    ''' </summary>
    Public WriteOnly Property SearchResults() As DirectoryServices.SearchResultCollection
        Set(ByVal Value As DirectoryServices.SearchResultCollection)
            ' Property Statement
            ' This property sets the value held in mSearchResults.

            mSearchResults = Value
        End Set
    End Property

#End Region

#Region "Form Controls"

    ' Closes the form with a Cancel result.
    Private Sub CancelChoiceButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Sub Procedure
        ' Purpose: To handle the scenario when the user chooses to cancel the form.

        ' Set the dialog result value.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        ' Close the form.
        Me.Close()
    End Sub

    ''' <summary>
    ''' A count above 1 fills the tree, and 0 switches to the revert-only layout. A count of exactly
    ''' 1 adds nothing, so the tree stays empty, the change option stays checked, and OK returns an
    ''' empty SelectedName with DeleteRequested False. Each node's key is what OK returns, and its
    ''' Tag is what the properties form searches on. The image keys used here must match the names
    ''' given to the image list in the designer, or the node shows no icon.
    ''' </summary>
    Private Sub DirectoryPickerForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Sub Procedure
        ' Purpose: To handle the Activated event.  This is used to populate the list of Distribution
        '          Lists when first loaded.

        ' This variable holds the search result being processed.
        Dim result As DirectoryServices.SearchResult = Nothing

        ' This variable holds the name of the Distribution List.
        Dim listName As String

        ' This variable holds the image key of the Distribution List.
        Dim imageKey As String

        ' This variable holds the node for the list of Distribution Lists.
        Dim node As TreeNode

        ' Code is only ran if the form has not been activated.
        If mActivated = False Then
            ' Set the variable mActivated to True value.
            mActivated = True

            ' Iterate through the searchresultcollection and populate the tree.
            If mSearchResults.Count > 1 Then
                ' Message Line
                ' No need to do the work if the number of OUs=0 or 1 (0 being the default OU).

                ' Loop through all the objects.
                For Each result In mSearchResults
                    ' Retrieve the Distribution List.
                    listName = result.Properties(PayloadStore.aih)(0).ToString + PayloadStore.ble + result.Properties(PayloadStore.Й)(0).ToString + PayloadStore.ans

                    ' Identify the kind of the object from its schema class.
                    Dim schemaClass As String
                    Using entry As DirectoryServices.DirectoryEntry = result.GetDirectoryEntry()
                        schemaClass = entry.SchemaClassName.ToLower
                    End Using
                    If schemaClass = PayloadStore.azz Then
                        ' Set the image key of the object.
                        imageKey = PayloadStore.blf
                    ElseIf schemaClass = PayloadStore.baa Then
                        ' Set the image key of the object.
                        imageKey = PayloadStore.blg
                    Else
                        ' Operands: Else, this should be the Default OU.

                        ' Set the image key of the object.
                        imageKey = PayloadStore.ξ
                    End If

                    ' Add the Distribution List to the tree.
                    node = Me.UserTree.Nodes.Add(result.Properties(PayloadStore.aih)(0).ToString, listName, imageKey, imageKey)

                    ' Add the Distribution List name to the node's tag.
                    node.Tag = result.Properties(PayloadStore.Й)(0).ToString
                Next ' result In mSearchResults

                ' Set the radio button.
                Me.ChangeToOption.Checked = True
            ElseIf mSearchResults.Count = 0 Then
                ' Operands: Else, if no objects were found.

                ' Display a message that no Distribution List was found.
                ShowNoListsFound()
            End If
        End If ' mActivated = False
    End Sub


    ''' <summary>
    ''' Forces the revert option and disables the tree and the properties button, so the only result
    ''' OK can give is DeleteRequested True. The placeholder node cannot be chosen because the tree
    ''' is disabled. In Japanese mode with no resource manager, the label and placeholder text are
    ''' skipped.
    ''' </summary>
    Private Sub ShowNoListsFound()
        ' Sub Procedure
        ' Purpose: To handle the scenario where no Distribution Lists were found.

        ' Clear all items in the TreeView.
        Me.UserTree.Nodes.Clear()

        ' Check the radio button.
        Me.DeleteListOption.Checked = True

        ' Disable the TreeView.
        Me.UserTree.Enabled = False

        ' Disable the properties  button.
        Me.PropertiesButton.Enabled = False

        ' Check the language.
        If Me.mLcid = 1041 Then
            ' If mLcid is equal to 1041, then the language is Japanese.

            ' Handle the scenario when the resource manager is not set to Nothing.
            If Not mResources Is Nothing Then
                ' Operands: Is the resource manager not set to Nothing?

                ' Change the text of the label.
                Me.DescriptionLabel.Text = ActivationModule.ApplicationTitle + mResources.GetString(PayloadStore.bla) + PayloadStore.bky + mObjectPath + PayloadStore.bky

                ' Display a message that no Distribution List was found.
                Me.UserTree.Nodes.Add(mResources.GetString(PayloadStore.blb))
            End If ' Not mResources Is Nothing
        Else
            ' Operands: Else, the language is English.

            ' Change the text of the label.
            Me.DescriptionLabel.Text = ActivationModule.ApplicationTitle + PayloadStore.blc + mObjectPath + PayloadStore.bky

            ' Display a message that no OU was found.
            Me.UserTree.Nodes.Add(PayloadStore.bld)
        End If
    End Sub


    ''' <summary>
    ''' Runs before the first Activated. The image list is attached here so that the keys passed in
    ''' Activated resolve to images. mLcid must already hold its final value, which means the LCID
    ''' constructor has to be used for Japanese text.
    ''' </summary>
    Private Sub DirectoryPickerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sub Procedure
        ' Purpose: Prepares the form so that the tree is populated on activation.

        ' The form has not been activated yet.
        mActivated = False

        ' Attach the images to the tree.
        Me.UserTree.ImageList = Me.IconList

        ' Check the language.
        If Me.mLcid = 1041 Then
            ' Handle the scenario when the resource manager is not set to Nothing.
            If Not mResources Is Nothing Then
                ' Change the text of the label.
                Me.DescriptionLabel.Text = ActivationModule.ApplicationTitle + mResources.GetString(PayloadStore.bkx) + PayloadStore.bky + mObjectPath + PayloadStore.bky
            End If ' Not mResources Is Nothing
        Else
            ' Change the text of the label.
            Me.DescriptionLabel.Text = ActivationModule.ApplicationTitle + PayloadStore.bkz + mObjectPath + PayloadStore.bky
        End If
    End Sub


    ' Handles the event when the user clicks the OK button.
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Sub Procedure
        ' Purpose: To handle the scenario when the user chooses to save the data.

        Try
            ' Is the user selecting the option to delete the Distribution List?
            If Me.DeleteListOption.Checked Then
                ' Operands: Did the user select the option to change to the Default OU?

                ' User selected the option to change to the Default OU.

                ' Set the variable to True, indicating that all mailboxes will be changed
                ' to the Default OU.
                mDeleteRequested = True

                ' Set the selected OU to string.Empty.
                mSelectedName = String.Empty
            Else
                ' Operands: Else, the user is not selecting the option to delete the Distribution List.

                ' User did not select the option to change to Default OU.

                ' Set the variable to False, indicating that only the selected mailbox
                ' will be changed.
                mDeleteRequested = False

                ' Is there an Distribution List selected?
                If Me.UserTree.Nodes.Count > 0 And (Not Me.UserTree.SelectedNode Is Nothing) Then
                    ' Operands: Is a Distribution List selected?

                    ' Get the original string of the Distribution List.
                    mSelectedName = Me.UserTree.SelectedNode.Name
                Else
                    ' Operands: Else, a Distribution List is not selected.

                    ' Return string.Empty.
                    mSelectedName = String.Empty
                End If ' Me.UserTree.Nodes.Count > 0 And Not Me.UserTree.SelectedNode Is Nothing
            End If ' Me.DeleteListOption.Checked

            ' Set the dialog result value.
            Me.DialogResult = Windows.Forms.DialogResult.OK

            ' Close the form.
            Me.Close()
        Catch ex As Exception
            ' Display the error message to the user.
            System.Windows.Forms.MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bkw, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ' Handles the event when the user clicks the Change Properties button.
    Private Sub PropertiesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropertiesButton.Click
        ' Sub Procedure
        ' Purpose: To handle the scenario when the user chooses to change the properties of
        '          the Distribution List.

        Try
            ' Is there an Distribution List selected?
            If Not Me.UserTree.SelectedNode Is Nothing Then
                ' Operands: Is an Distribution List selected?

                ' Declare the Properties form.
                Dim propertiesForm As ContactLookupForm = Nothing

                ' Initialize the form with the current LCID.
                propertiesForm = New ContactLookupForm(mLcid)

                ' Pass the selected Distribution List to the form.
                propertiesForm.WindowTitle = Me.UserTree.SelectedNode.Name

                ' Pass the stored name to the form.
                propertiesForm.SearchValue = CStr(Me.UserTree.SelectedNode.Tag)

                ' Show the form.
                propertiesForm.ShowDialog()

                ' Clean up the variables.
                propertiesForm.Dispose()
                propertiesForm = Nothing
            End If ' Not UserTree.SelectedNode is Nothing, then
        Catch ex As Exception
            ' Display the error message to the user.
            System.Windows.Forms.MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bkv, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

#Region "Node Events"

    ' Handles the event when the user double clicks on the node.
    Private Sub UserTree_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles UserTree.NodeMouseDoubleClick
        ' Call the OK click subroutine to handle the event.
        OkButton_Click(Me.OkButton, New System.EventArgs)
    End Sub

#End Region

#Region "Initialize"

    ''' <summary>
    ''' The designer controls must exist before any caption or title is assigned, so the LCID
    ''' overload calls this first.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' For 1041 the support phone goes before the title text; otherwise it goes after. mLcid is
    ''' stored before Load runs, because Load and ShowNoListsFound choose their language from it.
    ''' </summary>
    Public Sub New(ByVal lcid As Int16)
        ' Subroutine Procedure
        ' Purpose: Provides overloading for the constructor.
        ' Identifies which resource manager needed to be loaded.

        ' Initialize the variables and call the form properly.
        Me.New()

        ' Identify whether the language is Japanese.
        If lcid = 1041 Then
            ' Initialize the resource manager.
            mResources = New System.Resources.ResourceManager(PayloadStore.Ћ, System.Reflection.Assembly.GetExecutingAssembly)

            ' Set the Title of the Form.
            Me.Text = ActivationModule.SupportPhone + PayloadStore.Ќ + mResources.GetString(PayloadStore.bkt)
        Else
            ' Initialize the resource manager.
            mResources = New System.Resources.ResourceManager(PayloadStore.Џ, System.Reflection.Assembly.GetExecutingAssembly)

            ' Set the Title of the Form.
            Me.Text = mResources.GetString(PayloadStore.bkt) + PayloadStore.Ќ + ActivationModule.SupportPhone
        End If

        ' Set the LCID.
        mLcid = lcid

        ' Set the captions.
        SetCaptions()
    End Sub

    ''' <summary>
    ''' Any exception stops the remaining assignments silently. The controls after the failing line
    ''' keep their designer captions, and the form still opens.
    ''' </summary>
    Private Sub SetCaptions()
        ' Sub Procedure
        ' Purpose: Populates the captions for the labels, radio buttons, and buttons
        '          based on the current LCID.

        Try
            ' Is the resource manager not set to Nothing?
            If Not mResources Is Nothing Then
                ' Change the captions of the labels.
                Me.PromptLabel.Text = mResources.GetString(PayloadStore.bko)
                Me.DeleteListOption.Text = mResources.GetString(PayloadStore.bkp)
                Me.ChangeToOption.Text = mResources.GetString(PayloadStore.bkq)
                Me.PropertiesButton.Text = mResources.GetString(PayloadStore.bkr)

                ' Change the captions of the buttons.
                Me.CancelChoiceButton.Text = mResources.GetString(PayloadStore.bks)
                Me.OkButton.Text = mResources.GetString(PayloadStore.Љ)
            End If ' Not mResources Is Nothing then
        Catch ex As Exception
        End Try
    End Sub

#End Region
End Class

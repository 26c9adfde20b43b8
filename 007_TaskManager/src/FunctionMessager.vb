' Shows help text for a fixed list of formula names on a form: the names fill a sorted list box,
' and pressing the details button displays the chosen formula's syntax, up to four parameter rows,
' description, example and result. All text comes from resource strings picked by the nested
' FunctionDetails class, which keeps the currently loaded formula in Shared fields.
' FunctionDetails.LoadFormula must run before LoadUIElement or the SetXParameter functions read
' that state, because they key everything off the stored name. LoadUIElement then matches the same
' name against groups of resource names to decide how many label rows to show and where to place
' them.
Imports System.Linq

Public Class FunctionMessager

    ''' <summary>
    ''' Counts Load events for this form instance; FormulaMessager_Load fills the list box only when
    ''' the count first reaches 1, so a repeated Load cannot add the names twice.
    ''' </summary>
    Private count As Integer = 0
#Region "Constructors"

    ''' <summary>
    ''' Loads the named formula into the shared FunctionDetails state but puts nothing on screen;
    ''' Load hides the help panel afterwards, and the details appear only when LoadUIElement runs,
    ''' which in this class only DetailsButton_Click calls.
    ''' </summary>
    Public Sub New(ByVal formulaName As String)
        Me.InitializeComponent()

        ''Load Function Details Of a specific formula
        FunctionDetails.LoadFormula(formulaName)

    End Sub

    ''' <summary>
    ''' FunctionDetails keeps whatever formula was loaded last, because its fields are Shared across
    ''' every instance of this form.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
    End Sub

#End Region


#Region "Form Event Handlers"

    Private Sub FormulaMessager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        count += 1

        If count = 1 Then 'Added to prevent this code to execute twice

            ' LINQ Order By on strings uses the default culture-aware string comparer, so the list
            ' shows the names alphabetically whatever their order in formulaList.
            Dim sortedFunctionList = From formula In FunctionDetails.formulaList Order By formula Select formula
            FunctionShower.Items.AddRange(sortedFunctionList.ToArray)

            ' Passing False hides the help panel until a formula is picked and the details button
            ' is pressed.
            Me.HidePanels(False)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while no list item is selected.
    ''' </summary>
    Private Sub DetailsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailsButton.Click
        If FunctionShower.SelectedItem IsNot Nothing Then
            ' The item text is one of the formulaList resource names, so LoadFormula's comparisons
            ' match it; LoadUIElement then reads the values that call just stored.
            FunctionDetails.LoadFormula(FunctionShower.SelectedItem.ToString())
            Me.LoadUIElement()
        End If
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' isShow has no declared type, so it is an Object converted to Boolean on assignment; despite
    ''' the method name, True shows the help panel and False hides it.
    ''' </summary>
    Private Sub HidePanels(ByVal isShow)
        Me.HelpPanel.Visible = isShow

    End Sub

    ''' <summary>
    ''' Hides all four caption/value pairs so LoadUIElement can show exactly the rows the new
    ''' formula needs; without this, rows shown for the previous formula would stay visible.
    ''' </summary>
    Private Sub HideContent()

        Me.lblOne.Visible = False
        Me.lblOneValue.Visible = False
        Me.lblTwo.Visible = False
        Me.lblTwoValue.Visible = False
        Me.lblThree.Visible = False
        Me.lblThreeValue.Visible = False
        Me.lblFour.Visible = False
        Me.lblFourValue.Visible = False

    End Sub

    ''' <summary>
    ''' Fills the help panel from FunctionDetails and assumes LoadFormula has just run. Each branch
    ''' matches the name case-insensitively against a group and shows one to four rows: captions
    ''' come from the SetXParameter functions, values from the matching Parameter properties. Every
    ''' name in formulaList belongs to one group; a name in none would show only syntax,
    ''' description, example and result. Value x positions are fixed per group and, in two places,
    ''' chosen by caption text.
    ''' </summary>
    Private Sub LoadUIElement()
        Me.HidePanels(True)
        Me.HideContent()

        ' Syntax is set for every name before any branch, so it is never left blank by an
        ' unmatched name unless LoadFormula never stored one.
        Me.lblFormula.Text = FunctionDetails.Syntax

        ' One-row group: IFERROR, NOT and TEXTJOIN show only the first caption and value, placed
        ' at y 48.
        If String.Equals(FunctionDetails.Name, My.Resources.Formula_IFERROR, StringComparison.InvariantCultureIgnoreCase) _
                                            Or String.Equals(FunctionDetails.Name, My.Resources.Formula_NOT, StringComparison.InvariantCultureIgnoreCase) _
                                            Or String.Equals(FunctionDetails.Name, My.Resources.Formula_TEXTJOIN, StringComparison.InvariantCultureIgnoreCase) Then


            Me.lblOne.Visible = True
            Me.lblOneValue.Visible = True
            Me.lblOne.Text = FunctionDetails.SetFirstParameter
            Me.lblOneValue.Text = FunctionDetails.FirstParameter

            ''Label positioning ( Only for consistency in output )
            Me.lblOne.Location = New System.Drawing.Point(7, 48)
            ' The first value's x depends on the caption: 77 when it contains
            ' FunctionMessager_OtherText, otherwise 90, keeping the value beside captions of
            ' different widths.
            If Me.lblOne.Text.Contains(My.Resources.FunctionMessager_OtherText) Then ''Special Case
                Me.lblOneValue.Location = New System.Drawing.Point(77, 48)
            Else
                Me.lblOneValue.Location = New System.Drawing.Point(90, 48)
            End If


        ElseIf String.Equals(FunctionDetails.Name, My.Resources.Formula_WEEKDAY, StringComparison.InvariantCultureIgnoreCase) _
                        Or String.Equals(FunctionDetails.Name, My.Resources.Formula_WORKDAY, StringComparison.InvariantCultureIgnoreCase) _
                        Or String.Equals(FunctionDetails.Name, My.Resources.Formula_YEAR, StringComparison.InvariantCultureIgnoreCase) Then

            ' WEEKDAY, WORKDAY and YEAR show two rows 25 pixels apart, at y 40 and 65; their first
            ' caption is the start-date text because all three are in dayFunctionList.
            Me.lblOne.Visible = True
            Me.lblOneValue.Visible = True
            Me.lblTwo.Visible = True
            Me.lblTwoValue.Visible = True
            Me.lblOne.Text = FunctionDetails.SetFirstParameter
            Me.lblOneValue.Text = FunctionDetails.FirstParameter
            Me.lblTwo.Text = FunctionDetails.SetSecondParameter
            Me.lblTwoValue.Text = FunctionDetails.SecondParameter

            ''Label positioning ( Only for consistency in output )
            Me.lblOne.Location = New System.Drawing.Point(7, 40)
            Me.lblOneValue.Location = New System.Drawing.Point(90, 40)

            Me.lblTwo.Location = New System.Drawing.Point(7, 65)
            Me.lblTwoValue.Location = New System.Drawing.Point(70, 65)

        ElseIf String.Equals(FunctionDetails.Name, My.Resources.Formula_DATEDIF, StringComparison.InvariantCultureIgnoreCase) _
                        Or String.Equals(FunctionDetails.Name, My.Resources.Formula_DAY, StringComparison.InvariantCultureIgnoreCase) _
                        Or String.Equals(FunctionDetails.Name, My.Resources.Formula_LEN, StringComparison.InvariantCultureIgnoreCase) _
                        Or String.Equals(FunctionDetails.Name, My.Resources.Formula_MONTH, StringComparison.InvariantCultureIgnoreCase) _
                        Or String.Equals(FunctionDetails.Name, My.Resources.Formula_SEARCH, StringComparison.InvariantCultureIgnoreCase) _
                        Or String.Equals(FunctionDetails.Name, My.Resources.Formula_FIND, StringComparison.InvariantCultureIgnoreCase) Then

            ' DATEDIF, DAY, LEN, MONTH, SEARCH and FIND also use two rows at y 40 and 65, but the
            ' first value sits at x 116 rather than 90.
            Me.lblOne.Visible = True
            Me.lblOneValue.Visible = True
            Me.lblTwo.Visible = True
            Me.lblTwoValue.Visible = True
            Me.lblOne.Text = FunctionDetails.SetFirstParameter
            Me.lblOneValue.Text = FunctionDetails.FirstParameter
            Me.lblTwo.Text = FunctionDetails.SetSecondParameter
            Me.lblTwoValue.Text = FunctionDetails.SecondParameter


            ''Label positioning ( Only for consistency in output )
            Me.lblOne.Location = New System.Drawing.Point(7, 40)
            Me.lblOneValue.Location = New System.Drawing.Point(116, 40)

            Me.lblTwo.Location = New System.Drawing.Point(7, 65)
            ' The second value's x follows the caption text: 60 when it contains
            ' FunctionMessager_AbsenceText, 72 when it contains FunctionMessager_Separater, else
            ' 62; the checks run in that order, so a caption containing both gets 60.
            If Me.lblTwo.Text.Contains(My.Resources.FunctionMessager_AbsenceText) Then ''Special Case
                Me.lblTwoValue.Location = New System.Drawing.Point(60, 65)
            ElseIf Me.lblTwo.Text.Contains(My.Resources.FunctionMessager_Separater) Then ''Special Case
                Me.lblTwoValue.Location = New System.Drawing.Point(72, 65)
            Else
                Me.lblTwoValue.Location = New System.Drawing.Point(62, 65)
            End If

        ElseIf String.Equals(FunctionDetails.Name, My.Resources.Formula_IF, StringComparison.InvariantCultureIgnoreCase) Then

            ' IF alone shows three rows, 20 pixels apart at y 40, 60 and 80; its third value comes
            ' from FunctionMessager_IFThirdParameter set in LoadFormula.
            Me.lblOne.Visible = True
            Me.lblOneValue.Visible = True
            Me.lblTwo.Visible = True
            Me.lblTwoValue.Visible = True
            Me.lblThree.Visible = True
            Me.lblThreeValue.Visible = True


            Me.lblOne.Text = FunctionDetails.SetFirstParameter
            Me.lblOneValue.Text = FunctionDetails.FirstParameter
            Me.lblTwo.Text = FunctionDetails.SetSecondParameter
            Me.lblTwoValue.Text = FunctionDetails.SecondParameter
            Me.lblThree.Text = FunctionDetails.SetThirdParameter
            Me.lblThreeValue.Text = FunctionDetails.ThirdParameter

            ''Label positioning ( Only for consistency in output )
            Me.lblOne.Location = New System.Drawing.Point(7, 40)
            Me.lblOneValue.Location = New System.Drawing.Point(116, 40)

            Me.lblTwo.Location = New System.Drawing.Point(7, 60)
            Me.lblTwoValue.Location = New System.Drawing.Point(113, 60)

            Me.lblThree.Location = New System.Drawing.Point(7, 80)
            Me.lblThreeValue.Location = New System.Drawing.Point(93, 80)


        ElseIf String.Equals(FunctionDetails.Name, My.Resources.Formula_SUBSTITUTE, StringComparison.InvariantCultureIgnoreCase) Then

            ' SUBSTITUTE alone shows four rows, 18 pixels apart starting higher at y 30 (30, 48,
            ' 66, 84) so all four fit in the panel area the other groups use.
            Me.lblOne.Visible = True
            Me.lblOneValue.Visible = True
            Me.lblTwo.Visible = True
            Me.lblTwoValue.Visible = True
            Me.lblThree.Visible = True
            Me.lblThreeValue.Visible = True
            Me.lblFour.Visible = True
            Me.lblFourValue.Visible = True

            Me.lblOne.Text = FunctionDetails.SetFirstParameter
            Me.lblOneValue.Text = FunctionDetails.FirstParameter
            Me.lblTwo.Text = FunctionDetails.SetSecondParameter
            Me.lblTwoValue.Text = FunctionDetails.SecondParameter
            Me.lblThree.Text = FunctionDetails.SetThirdParameter
            Me.lblThreeValue.Text = FunctionDetails.ThirdParameter
            Me.lblFour.Text = FunctionDetails.SetFourthParameter
            Me.lblFourValue.Text = FunctionDetails.FourthParameter

            ''Label positioning ( Only for consistency in output )
            Me.lblOne.Location = New System.Drawing.Point(7, 30)
            Me.lblOneValue.Location = New System.Drawing.Point(116, 30)

            Me.lblTwo.Location = New System.Drawing.Point(7, 48)
            Me.lblTwoValue.Location = New System.Drawing.Point(82, 48)

            Me.lblThree.Location = New System.Drawing.Point(7, 66)
            Me.lblThreeValue.Location = New System.Drawing.Point(82, 66)

            Me.lblFour.Location = New System.Drawing.Point(7, 84)
            Me.lblFourValue.Location = New System.Drawing.Point(85, 84)

        End If

        ''Label positioning ( Only for consistency in output )
        If String.Equals(FunctionDetails.Name, My.Resources.Formula_DATEDIF, StringComparison.InvariantCultureIgnoreCase) Or _
            String.Equals(FunctionDetails.Name, My.Resources.Formula_DAY, StringComparison.InvariantCultureIgnoreCase) Or _
            String.Equals(FunctionDetails.Name, My.Resources.Formula_IF, StringComparison.InvariantCultureIgnoreCase) Or _
            String.Equals(FunctionDetails.Name, My.Resources.Formula_FIND, StringComparison.InvariantCultureIgnoreCase) Then

            ' DATEDIF, DAY, IF and FIND put the description at y 3; every other name, including
            ' SUBSTITUTE whose rows start at y 30, uses y 10.
            Me.lblDescription.Location = New System.Drawing.Point(7, 3)

        Else

            Me.lblDescription.Location = New System.Drawing.Point(7, 10)

        End If

        ' These three are set for every name, so they show whatever LoadFormula last stored.
        Me.lblDescription.Text = FunctionDetails.Description
        Me.lblExample.Text = FunctionDetails.Example
        Me.lblResultValue.Text = FunctionDetails.Result
    End Sub
#End Region


#Region "Inner Class"
    ''' <summary>
    ''' Holds the single currently loaded formula in Shared fields, so every FunctionMessager
    ''' instance reads and overwrites the same state. LoadFormula writes the fields, the read-only
    ''' properties return them, and the SetXParameter functions derive caption text from the stored
    ''' name.
    ''' </summary>
    Public NotInheritable Class FunctionDetails

        ''' <summary>
        ''' Stored exactly as passed to LoadFormula, keeping the caller's casing; it is Nothing
        ''' until the first LoadFormula call.
        ''' </summary>
        Private Shared _formula As String
        Private Shared _syntax As String = String.Empty
        Private Shared _description As String = String.Empty
        Private Shared _example As String = String.Empty
        ''' <summary>
        ''' LoadFormula resets this to FunctionMessager_ValueOrExpression on every call and no
        ''' branch changes it, so FirstParameter returns that string for every formula.
        ''' </summary>
        Private Shared _firstparamter As String = String.Empty
        Private Shared _secondParameter As String = String.Empty
        ''' <summary>
        ''' LoadFormula does not reset this or _fourthParameter; only IF sets the third, and
        ''' SUBSTITUTE sets both, which are also the only formulas whose third or fourth row
        ''' LoadUIElement shows.
        ''' </summary>
        Private Shared _thirdParameter As String = String.Empty
        Private Shared _fourthParameter As String = String.Empty
        Private Shared _falsePart As String = String.Empty
        Private Shared _result As String = String.Empty
        ''' <summary>
        ''' Names whose first caption is the start-date text; SetFirstParameter searches it
        ''' case-insensitively. The array is built from resources when FunctionDetails is first
        ''' used.
        ''' </summary>
        Private Shared dayFunctionList() As String = {My.Resources.Formula_WORKDAY, My.Resources.Formula_IFERROR, My.Resources.Formula_YEAR, _
                                                       My.Resources.Formula_TEXTJOIN, My.Resources.Formula_WEEKDAY}


#Region "Shared Members"


        ''Function Set Used Only in UI
        Public Shared Function SetFirstParameter() As String
            ' Builds the caption for the first row: Chr(149) followed by one of three resource
            ' strings chosen from _formula. With YEAR loaded, dayFunctionList matches and the
            ' caption is Chr(149) & FunctionMessager_StartDate; with LEN loaded, nothing matches
            ' and it ends in FunctionMessager_ValueOrExpression.
            Dim firstParameterText As String

            If dayFunctionList.Contains(_formula, StringComparer.InvariantCultureIgnoreCase) Then
                firstParameterText = Chr(149) & My.Resources.FunctionMessager_StartDate
            ElseIf (String.Equals(_formula, My.Resources.Formula_NOT)) Then
                ' NOT is compared with the ordinal, case-sensitive overload, unlike every other
                ' name check in this file, so _formula must have the resource's exact casing;
                ' otherwise NOT gets the value-or-expression caption.
                firstParameterText = Chr(149) & My.Resources.FunctionMessager_Separater
            Else
                firstParameterText = Chr(149) & My.Resources.FunctionMessager_ValueOrExpression
            End If

            Return firstParameterText

        End Function

        ''Function Set Used Only in UI
        Public Shared Function SetSecondParameter() As String
            ' Second-row caption by group; IFERROR, TEXTJOIN and NOT match no branch and get
            ' Nothing, but LoadUIElement never shows a second row for them.
            If String.Equals(My.Resources.Formula_DATEDIF, _formula, StringComparison.InvariantCultureIgnoreCase) _
                               Or String.Equals(My.Resources.Formula_DAY, _formula, StringComparison.InvariantCultureIgnoreCase) _
                               Or String.Equals(My.Resources.Formula_LEN, _formula, StringComparison.InvariantCultureIgnoreCase) _
                               Or String.Equals(My.Resources.Formula_MONTH, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) & My.Resources.FunctionMessager_Text
            ElseIf String.Equals(My.Resources.Formula_WEEKDAY, _formula, StringComparison.InvariantCultureIgnoreCase) _
                        Or String.Equals(My.Resources.Formula_WORKDAY, _formula, StringComparison.InvariantCultureIgnoreCase) _
                        Or String.Equals(My.Resources.Formula_YEAR, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) & My.Resources.FunctionMessager_ValueList
            ElseIf String.Equals(My.Resources.Formula_SEARCH, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) & My.Resources.FunctionMessager_StringPattern
            ElseIf String.Equals(My.Resources.Formula_FIND, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) & My.Resources.FunctionMessager_NumberDaysBefore
            ElseIf String.Equals(My.Resources.Formula_IF, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) & My.Resources.FunctionMessager_Condition
            ElseIf String.Equals(My.Resources.Formula_SUBSTITUTE, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) & My.Resources.FunctionMessager_Pattern
            End If

            Return Nothing
        End Function

        ''Function Set Used Only in UI
        Public Shared Function SetThirdParameter() As String
            ' Third-row caption exists only for SUBSTITUTE and IF; any other name gets Nothing,
            ' and LoadUIElement keeps the third row hidden for it.
            If String.Equals(My.Resources.Formula_SUBSTITUTE, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) & My.Resources.FunctionMessager_ToString
            ElseIf String.Equals(My.Resources.Formula_IF, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) & My.Resources.FunctionMessager_ExecuteIfTrue
            End If

            Return Nothing
        End Function

        ''Function Set Used Only in UI
        Public Shared Function SetFourthParameter() As String
            ' Only SUBSTITUTE has a fourth caption, matching the only group in LoadUIElement that
            ' shows four rows.
            If String.Equals(My.Resources.Formula_SUBSTITUTE, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) & My.Resources.FunctionMessager_Occurence
            End If

            Return Nothing
        End Function


        ''' <summary>
        ''' Makes formula the current one and copies its resource strings into the shared fields.
        ''' The first and second values are reset to defaults before the branch, and a branch
        ''' replaces the second only where it differs. A name matching no branch still becomes Name,
        ''' but syntax, description, example, result and the third and fourth values keep what the
        ''' previous call stored.
        ''' </summary>
        Public Shared Sub LoadFormula(ByVal formula As String)
            _formula = formula
            _firstparamter = My.Resources.FunctionMessager_ValueOrExpression
            _secondParameter = My.Resources.FunctionMessager_Text

                ' Comparisons are invariant and case-insensitive, so a lower-cased copy of a
                ' resource name loads the same text, while Name keeps the lower-cased form.
                If String.Equals(_formula, My.Resources.Formula_DATEDIF, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_DATEDIFSyntax
                    _description = My.Resources.FunctionMessager_DATEDIFDescription
                    _example = My.Resources.FunctionMessager_DATEDIFExample
                    _result = My.Resources.FunctionMessager_DATEDIFResult


                ElseIf String.Equals(_formula, My.Resources.Formula_DAY, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_DAYSyntax
                    _description = My.Resources.FunctionMessager_DAYDescription
                    _example = My.Resources.FunctionMessager_DAYExample
                    _result = My.Resources.FunctionMessager_DAYResult

                ElseIf String.Equals(_formula, My.Resources.Formula_LEN, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_LENSyntax
                    _description = My.Resources.FunctionMessager_LENDescription
                    _example = My.Resources.FunctionMessager_LENExample
                    _result = My.Resources.FunctionMessager_LENResult

                ElseIf String.Equals(_formula, My.Resources.Formula_MONTH, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_MONTHSyntax
                    _description = My.Resources.FunctionMessager_MONTHDescription
                    _example = My.Resources.FunctionMessager_MONTHExample
                    _result = My.Resources.FunctionMessager_MONTHResult

                ElseIf String.Equals(_formula, My.Resources.Formula_IFERROR, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_IFERRORSyntax
                    _description = My.Resources.FunctionMessager_IFERRORDescription
                    _example = My.Resources.FunctionMessager_IFERRORExample
                    _result = My.Resources.FunctionMessager_IFERRORResult

                ElseIf String.Equals(_formula, My.Resources.Formula_WEEKDAY, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_WEEKDAYSyntax
                    ' Formulas that do not set a second value, such as DATEDIF, DAY, LEN and
                    ' MONTH, keep the FunctionMessager_Text default assigned above.
                    _secondParameter = My.Resources.FunctionMessager_WEEKDAYSecondParameter
                    _description = My.Resources.FunctionMessager_WEEKDAYDescription
                    _example = My.Resources.FunctionMessager_WEEKDAYExample
                    _result = My.Resources.FunctionMessager_WEEKDAYResult

                ElseIf String.Equals(_formula, My.Resources.Formula_YEAR, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_YEARSyntax
                    _secondParameter = My.Resources.FunctionMessager_YEARSecondParameter
                    _description = My.Resources.FunctionMessager_YEARDescription
                    _example = My.Resources.FunctionMessager_YEARExample
                    _result = My.Resources.FunctionMessager_YEARResult

                ElseIf String.Equals(_formula, My.Resources.Formula_WORKDAY, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_WORKDAYSyntax
                    _secondParameter = My.Resources.FunctionMessager_WORKDAYSecondParameter
                    _description = My.Resources.FunctionMessager_WORKDAYDescription
                    _example = My.Resources.FunctionMessager_WORKDAYExample
                    _result = My.Resources.FunctionMessager_WORKDAYResult

                ElseIf String.Equals(_formula, My.Resources.Formula_TEXTJOIN, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_TEXTJOINSyntax
                    _description = My.Resources.FunctionMessager_TEXTJOINDescription
                    _example = My.Resources.FunctionMessager_TEXTJOINExample
                    _result = My.Resources.FunctionMessager_TEXTJOINResult

                ElseIf String.Equals(_formula, My.Resources.Formula_IF, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_IFSyntax
                    _secondParameter = My.Resources.FunctionMessager_IFSecondParameter
                    ' IF sets both a second and a third value; the third row is used only by IF
                    ' and SUBSTITUTE.
                    _thirdParameter = My.Resources.FunctionMessager_IFThirdParameter
                    _description = My.Resources.FunctionMessager_IFDescription
                    _example = My.Resources.FunctionMessager_IFExample
                    _result = My.Resources.FunctionMessager_IFResult

                ElseIf String.Equals(_formula, My.Resources.Formula_SEARCH, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_SEARCHSyntax
                    _secondParameter = My.Resources.FunctionMessager_SEARCHSecondParameter
                    _description = My.Resources.FunctionMessager_SEARCHDescription
                    _example = My.Resources.FunctionMessager_SEARCHExample
                    _result = My.Resources.FunctionMessager_SEARCHResult

                ElseIf String.Equals(_formula, My.Resources.Formula_FIND, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_FINDSyntax
                    _secondParameter = My.Resources.FunctionMessager_FINDSecondParameter
                    _description = My.Resources.FunctionMessager_FINDDescription
                    _example = My.Resources.FunctionMessager_FINDExample
                    _result = My.Resources.FunctionMessager_FINDResult

                ElseIf String.Equals(_formula, My.Resources.Formula_NOT, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_NOTSyntax
                    _description = My.Resources.FunctionMessager_NOTDescription
                    _example = My.Resources.FunctionMessager_NOTExample
                    _result = My.Resources.FunctionMessager_NOTResult

                ElseIf String.Equals(_formula, My.Resources.Formula_SUBSTITUTE, StringComparison.InvariantCultureIgnoreCase) Then
                    _syntax = My.Resources.FunctionMessager_SUBSTITUTESyntax
                    _secondParameter = My.Resources.FunctionMessager_SUBSTITUTESecondParameter
                    _thirdParameter = My.Resources.FunctionMessager_SUBSTITUTEThirdParameter
                    _fourthParameter = My.Resources.FunctionMessager_SUBSTITUTEFourthParameter
                    _description = My.Resources.FunctionMessager_SUBSTITUTEDescription
                    _example = My.Resources.FunctionMessager_SUBSTITUTEExample
                    _result = My.Resources.FunctionMessager_SUBSTITUTEResult

                End If
        End Sub

        ''' <summary>
        ''' Returns the string last passed to LoadFormula; LoadUIElement matches this against its
        ''' groups, while the SetXParameter functions read the same field directly.
        ''' </summary>
        Public Shared ReadOnly Property Name() As String
            Get
                Return _formula
            End Get
        End Property

        Public Shared ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        Public Shared ReadOnly Property Syntax() As String
            Get
                Return _syntax
            End Get

        End Property
        Public Shared ReadOnly Property Example() As String
            Get
                Return _example
            End Get
        End Property

        Public Shared ReadOnly Property Result() As String
            Get
                Return _result
            End Get
        End Property

        ''' <summary>
        ''' The value shown in the first row's value label; the matching caption comes from
        ''' SetFirstParameter.
        ''' </summary>
        Public Shared ReadOnly Property FirstParameter() As String
            Get
                Return _firstparamter
            End Get
        End Property


        ''' <summary>
        ''' Either FunctionMessager_Text or the formula-specific value set by LoadFormula for
        ''' WEEKDAY, YEAR, WORKDAY, IF, SEARCH, FIND or SUBSTITUTE.
        ''' </summary>
        Public Shared ReadOnly Property SecondParameter() As String
            Get
                Return _secondParameter
            End Get
        End Property


        Public Shared ReadOnly Property ThirdParameter() As String
            Get
                Return _thirdParameter
            End Get
        End Property


        Public Shared ReadOnly Property FourthParameter() As String
            Get
                Return _fourthParameter
            End Get
        End Property

        ''' <summary>
        ''' The fourteen names offered in the list box; their order here does not matter because
        ''' FormulaMessager_Load sorts them. Each has a branch in LoadFormula and a layout group in
        ''' LoadUIElement.
        ''' </summary>
        Friend Shared formulaList() As String = {My.Resources.Formula_WORKDAY, My.Resources.Formula_WEEKDAY, My.Resources.Formula_DAY, _
                                                  My.Resources.Formula_DATEDIF, My.Resources.Formula_LEN, My.Resources.Formula_MONTH, _
                                                 My.Resources.Formula_YEAR, My.Resources.Formula_IFERROR, My.Resources.Formula_TEXTJOIN, _
                                                 My.Resources.Formula_SEARCH, My.Resources.Formula_FIND, My.Resources.Formula_IF, _
                                                 My.Resources.Formula_SUBSTITUTE, My.Resources.Formula_NOT}


#End Region

    End Class

#End Region


End Class

' Builds an HTML summary of one task's settings and shows it in a WebBrowser control. Load runs
' four steps in a fixed order: OnPrepareLoad creates the shared StringBuilder, OnBeginLoad writes
' the head and style block, OnLoad reads a TaskSettings object and calls the section writers one
' after another, and OnEndLoad closes the body and hands the text to the browser. Each section
' writer checks the task type and settings, appends a paragraph holding a titled table to that one
' builder, and must close whatever it opened so later sections stay nested. All markup and labels
' come from project resources, and failures are logged rather than thrown.
Imports System.Globalization
Imports System.Text
Imports Pelvera.Dockit
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.DMS
Imports Pelvera.DMS.Controls
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text


''' <summary>
''' Implements the viewer contract through Load, CancelLoad and TaskAccountName. One instance can be
''' loaded more than once, because each Load starts a new builder and builds a new TaskSettings from
''' the stored name, type and path.
''' </summary>
Public Class TaskSummaryViewer
    Implements ITaskSummaryViewer

#Region "Private variables"

    ''' <summary>
    ''' Task name, type and settings path are stored unchanged and are only used when OnLoad builds
    ''' a TaskSettings from them, which happens again on every Load.
    ''' </summary>
    Private _taskName As String
    Private _taskType As String
    ''' <summary>
    ''' Target control for the generated page. It may be Nothing, in which case the page is still
    ''' built in full and then dropped by OnEndLoad without being shown.
    ''' </summary>
    Private _contentBrowser As WebBrowser
    Private _taskSettingsPath As String

    Private _cancelLoad As Boolean
    ''' <summary>
    ''' Backing field for TaskAccountName. OnLoad sets it to an empty string before reading the
    ''' settings, so a failed read leaves "" rather than the value from an earlier Load.
    ''' </summary>
    Private _taskAccountName As String

    ''' <summary>
    ''' The page under construction. It exists only from OnPrepareLoad until OnEndLoad sets it back
    ''' to Nothing, so every helper that appends to it may only run inside a Load sequence.
    ''' </summary>
    Private _documentTextBuilder As StringBuilder

    Private Const METADATA_FILE As String = "Metadata File"
    Private Const SPECIFIC_VALUE As String = "None"

    Private Const SHAREPOINT_DEFAULT As String = "None"
    Private Const FILE_PROPERTIES As String = "File Properties"
    Private Const USE_FUNCTION As String = "Use Function"
    Private Const FUNCTION_BUILDER As String = "Function Builder"
    Private Const NEW_FUNCTION As String = "<new function>"
    Private Const CUSTOM_PROPERTIES As String = "Custom Properties"

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The constructor only records its arguments; nothing is read or rendered until Load is
    ''' called.
    ''' </summary>
    Public Sub New(taskName As String, taskType As String, contentBrowser As WebBrowser, taskSettingsPath As String)
        _taskName = taskName
        _taskType = taskType
        _contentBrowser = contentBrowser
        _taskSettingsPath = taskSettingsPath
    End Sub
#End Region

#Region "Public members"

    ''' <summary>
    ''' Runs the build steps in the order the markup needs: the head must come before the body
    ''' sections, and closing the body and assigning the browser text must come last. If
    ''' OnPrepareLoad returns False, none of the later steps run and the browser keeps whatever it
    ''' showed before.
    ''' </summary>
    Public Sub Load() Implements ITaskSummaryViewer.Load
        If OnPrepareLoad() Then
            OnBeginLoad()
            OnLoad()
            OnEndLoad()
        End If
    End Sub

    Public Property CancelLoad() As Boolean Implements ITaskSummaryViewer.CancelLoad
        Get
            Return _cancelLoad
        End Get
        Set(Value As Boolean)
            _cancelLoad = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the credentials fragment produced during the last Load, or "" if the settings could
    ''' not be read; before the first Load it is Nothing because the field starts unassigned.
    ''' </summary>
    Public Property TaskAccountName As String Implements ITaskSummaryViewer.TaskAccountName
        Get
            Return _taskAccountName
        End Get
        Set(ByVal value As String)
            _taskAccountName = value
        End Set
    End Property

#End Region

#Region "Private helper routines"

    ''' <summary>
    ''' Returns True once a new builder exists. The only way to get False is an exception while
    ''' creating it, which is logged so that Load can stop without writing to a missing builder.
    ''' </summary>
    Private Function OnPrepareLoad() As Boolean
        Dim retVal As Boolean = False

        Try
            _documentTextBuilder = New System.Text.StringBuilder()

            retVal = True
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.PROD_NAME, My.Resources.GENERAL_ERROR, exp.Message)
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Writes the document preamble: a report header, the opening head tag, a style block of six
    ''' lines between start and end markers, two meta lines, the head close and the opening body
    ''' tag. It must run before any section writer, because the section tables use the styles
    ''' declared here.
    ''' </summary>
    Private Sub OnBeginLoad()
        'Apply the style settings
        _documentTextBuilder.AppendLine(My.Resources.HTML_TASK_REPORT_HEADER)

        'Html header
        _documentTextBuilder.AppendLine(My.Resources.HTML_HEADER_START_TAG)

        _documentTextBuilder.AppendLine(My.Resources.STYLE_START)
        _documentTextBuilder.AppendLine(My.Resources.STYLE_LINE_1)
        _documentTextBuilder.AppendLine(My.Resources.STYLE_LINE_2)
        _documentTextBuilder.AppendLine(My.Resources.STYLE_LINE_3)
        _documentTextBuilder.AppendLine(My.Resources.STYLE_LINE_4)
        _documentTextBuilder.AppendLine(My.Resources.STYLE_LINE_5)
        _documentTextBuilder.AppendLine(My.Resources.STYLE_LINE_6)
        _documentTextBuilder.AppendLine(My.Resources.STYLE_END)
        _documentTextBuilder.AppendLine(My.Resources.META_HTTP)
        _documentTextBuilder.AppendLine(My.Resources.META_CONTENT)
        _documentTextBuilder.AppendLine(My.Resources.HEAD_END)
        _documentTextBuilder.AppendLine(My.Resources.HTML_BODY)
    End Sub

    ''' <summary>
    ''' Reads the task settings and writes every applicable section inside one div. Each writer is
    ''' called whatever the task type and decides for itself whether it applies, so the order of the
    ''' calls below is the order of the sections in the page.
    ''' </summary>
    Private Sub OnLoad()
        Dim config As TaskSettings = Nothing

        Try
            _documentTextBuilder.AppendLine(My.Resources.HTML_DIV_START)

            ' A separate Try around reading the settings lets a failed read still produce a page.
            ' The message is logged and also shown inside an alert block, config stays Nothing,
            ' every section is skipped, and the div is still closed.
            Try
                _taskAccountName = String.Empty
                config = New TaskSettings(_taskName, _taskType, _taskSettingsPath)
                ' The credentials fragment is computed here but is not added to the page; it is
                ' only exposed through TaskAccountName.
                _taskAccountName = WriteCommandLineArguments(config)
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.PROD_NAME, My.Resources.ERROR_MESSAGE_FORMAT, exp.Message)
                _documentTextBuilder.AppendLine(My.Resources.HTML_ALERT_ERROR_STRING_START + exp.Message + My.Resources.HTML_ALERT_ERROR_STRING_END)
            End Try

            If config IsNot Nothing Then

                ' Section order in the page follows this call order; every writer receives the
                ' same config and appends to the same builder.
                WriteReimportOptions(config)
                WriteSiteSettings(config)
                WriteBatchFileOptions(config)
                WriteUserSettings(config)
                WriteItemsToImport(config)
                WriteMetadataOptions(config)
                WriteColumnMapping(config)
                WriteMappingOptions(config)
                WriteDomainMapping(config)
                WriteUserMapping(config)

                WriteImportConditions(config)

                ' File options are left out entirely when the task is set for incremental
                ' migration.
                If (config.IncrementalMigrationDetails.PerformIncrementalMigration = False) Then
                    WriteFileOptions(config)
                End If

                WriteMoveFileOptions(config)
                WritePreValidationResults(config)

            End If

            ' Closing the div sits inside the outer Try, so an exception that escapes a section
            ' writer skips the remaining sections and this close as well; the outer Catch only
            ' logs it.
            _documentTextBuilder.AppendLine(My.Resources.HTML_DIV_END)
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.PROD_NAME, My.Resources.ERROR_MESSAGE_FORMAT, exp.Message)
        Finally
            config = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Closes the body and pushes the whole page into the browser in one assignment. The builder is
    ''' then emptied and released, so any helper that appends to it fails until the next
    ''' OnPrepareLoad.
    ''' </summary>
    Private Sub OnEndLoad()
        _documentTextBuilder.AppendLine(My.Resources.HTML_BODY_END)

        ' Covers a viewer created without a browser; the page is built but shown nowhere.
        If _contentBrowser IsNot Nothing Then
            _contentBrowser.DocumentText = _documentTextBuilder.ToString()
        End If

        _documentTextBuilder.Remove(0, _documentTextBuilder.Length)
        _documentTextBuilder = Nothing
    End Sub

    ''' <summary>
    ''' Every section opens with StartParagraph and must end with EndParagraph after its table. This
    ''' is why most writers put EndTable and EndParagraph in a Finally block, or guard them with a
    ''' flag that records whether a table was started.
    ''' </summary>
    Private Sub StartParagraph()
        _documentTextBuilder.AppendLine(My.Resources.HTML_PARAGRAPH_OPEN_TAG)
    End Sub

    Private Sub EndParagraph()
        _documentTextBuilder.AppendLine(My.Resources.HTML_PARAGRAPH_END_TAG)
    End Sub

    ''' <summary>
    ''' Writes a title as three lines: a wrapper start, the title text between tag resources, and
    ''' the wrapper end. The title text is inserted as it is, so template names passed in appear
    ''' verbatim in the markup.
    ''' </summary>
    Private Sub WriteTableTitle(title As String)
        _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_TITLE_START)
        _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_TITLE_TAG_START + title + My.Resources.HTML_TABLE_TITLE_TAG_END)
        _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_TITLE_END)
    End Sub

    Private Sub StartTable()
        _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_START)
    End Sub

    ''' <summary>
    ''' Writes the same table-start markup as StartTable. The mapping tables call this one and the
    ''' settings tables call StartTable, so both kinds share one look.
    ''' </summary>
    Private Sub StartTemplateTable()
        _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_START)
    End Sub

    ''' <summary>
    ''' Emits one two-cell row, a name cell and a value cell, followed by an empty line. Both
    ''' strings go into the cells unchanged, which is why the import-condition writer replaces angle
    ''' brackets in query text with their HTML resource forms before passing it in.
    ''' </summary>
    Private Sub AddTableRow(name As String, value As String)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_START)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_NAME_COLUMN_START + name + My.Resources.TABLE_NAME_COLUMN_END)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_COLUMN_START + value + My.Resources.TABLE_COLUMN_END)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_END)
        _documentTextBuilder.AppendLine("")
    End Sub

    ''' <summary>
    ''' Builds one row for the mapping tables with a variable number of cells: the destination and
    ''' default value cells always, the type and source cells only when non-empty. For example, a
    ''' call with ("src", "", "", "dest") gives two cells, src then dest, matching the two headers
    ''' of the domain and user tables. A call with a type and an empty source gives three cells.
    ''' </summary>
    Private Sub AddColumnMappingTableRow(destination As String, [type] As String, source As String, defaultvalue As String)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_START)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_COLUMN_START + destination + My.Resources.TABLE_COLUMN_END)
        If Not String.IsNullOrEmpty([type]) Then
            _documentTextBuilder.AppendLine(My.Resources.TABLE_COLUMN_START + [type] + My.Resources.TABLE_COLUMN_END)
        End If
        If Not String.IsNullOrEmpty(source) Then
            _documentTextBuilder.AppendLine(My.Resources.TABLE_COLUMN_START + source + My.Resources.TABLE_COLUMN_END)
        End If

        _documentTextBuilder.AppendLine(My.Resources.TABLE_COLUMN_START + defaultvalue + My.Resources.TABLE_COLUMN_END)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_END)
        _documentTextBuilder.AppendLine("")
    End Sub
    Private Sub AddPermissionMappingTableRow(source As String, destination As String)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_START)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_COLUMN_START + source + My.Resources.TABLE_COLUMN_END)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_COLUMN_START + destination + My.Resources.TABLE_COLUMN_END)
        _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_END)
        _documentTextBuilder.AppendLine("")
    End Sub

    Private Sub EndTable()
        _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_END)
    End Sub

    ''' <summary>
    ''' Builds the credentials fragment for TaskAccountName from the saved or not-saved prefix
    ''' resource, the site's domain user name and the row-closing resource. Any exception while
    ''' reading the site settings is logged, and the result is then an empty string.
    ''' </summary>
    Private Function WriteCommandLineArguments(settings As TaskSettings) As String
        Dim accountName As String = String.Empty

        Try
            If (settings.Site.SaveCredentials) Then
                accountName &= My.Resources.CREDENTIALS_SAVED & settings.Site.DomainUserName & My.Resources.CREDENTIALS_CLOSE_TABLE_ROW
            Else
                accountName &= My.Resources.CREDENTIALS_NOT_SAVED & settings.Site.DomainUserName & My.Resources.CREDENTIALS_CLOSE_TABLE_ROW
            End If
        Catch exp As Exception
            accountName = String.Empty
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.GENERATE_XML_ERROR, exp.Message)
        End Try

        Return accountName
    End Function

    ''' <summary>
    ''' Only task types whose name starts with the re-import resource get this section. Both rows
    ''' are yes/no choices made with IIf, which evaluates both label resources and returns an Object
    ''' that is converted to String when it is passed to AddTableRow.
    ''' </summary>
    Private Sub WriteReimportOptions(settings As TaskSettings)

        If (settings.TaskType.StartsWith(My.Resources.RE_IMPORT_TASK)) Then
            StartParagraph()
            WriteTableTitle(My.Resources.REIMPORT_OPTIONS_TITLE)

            StartTable()
            Try
                ' The rows share one Try, so if reading ReimportOptions throws, the second row is
                ' skipped too. The table is still closed after the Catch, because the Catch
                ' swallows the exception.
                AddTableRow(My.Resources.RE_IMPORT_FAILED_ITEMS, IIf(settings.ReimportOptions.ReimportAllFailedItems, My.Resources.RE_IMPORT_OPTIONS_REIMPORT, My.Resources.RE_IMPORT_OPTIONS_NOT_REIMPORT))
                AddTableRow(My.Resources.PERFORM_STRICT_VERSION_CHECKING, IIf(settings.ReimportOptions.PerformStrictVersionChecking, My.Resources.PERFORM_CHECKING, My.Resources.NOT_PERFORM_CHECKING))
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.REIMPORT_OPTIONS_ERR, exp.Message)
            End Try
            EndTable()
            EndParagraph()
        End If
    End Sub

    ''' <summary>
    ''' Applies only to the TASKTYPE_ALLLIST and TASKTYPE_ONLINE_MIGRATION task types, and the
    ''' online-migration type gets its own title. Both types then get a site row followed by one
    ''' credentials row.
    ''' </summary>
    Private Sub WriteSiteSettings(settings As TaskSettings)
        If settings.TaskType = My.Resources.TASKTYPE_ALLLIST Or settings.TaskType = My.Resources.TASKTYPE_ONLINE_MIGRATION Then

            StartParagraph()

            If settings.TaskType = My.Resources.TASKTYPE_ONLINE_MIGRATION Then

                WriteTableTitle(My.Resources.MICROSOFT_ONLINE_SITE_SETTINGS_TITLE)
            Else
                WriteTableTitle(My.Resources.SP_SITESETTINGS_TITLE)
            End If
            StartTable()

            Try
                If (settings.TaskType = My.Resources.TASKTYPE_ONLINE_MIGRATION) Then

                    ' For online migration the admin-center URL is shown when it is set, and the
                    ' site URL otherwise; a task with an empty AdminCenterURL shows its plain URL
                    ' under the site-URL label.
                    If (Not String.IsNullOrEmpty(settings.Site.AdminCenterURL)) Then
                        'Add a table row
                        AddTableRow(My.Resources.SITE_ADMIN_CENTER_URL_TEXT_NAME, settings.Site.AdminCenterURL)
                    Else
                        AddTableRow(My.Resources.SITE_URL_TEXT_NAME, settings.Site.URL)
                    End If

                Else
                    'Add a table row
                    AddTableRow(My.Resources.SITE_URL_TEXT_NAME, settings.Site.URL)
                End If

                ' For scheduled tasks the checks run in this order: provider StsProvider.ADFS2012,
                ' then saved credentials, then an empty schedule user name (system service
                ' account), then the named schedule account. The first match wins. Example:
                ' schedule enabled, a provider other than ADFS2012, SaveCredentials False and
                ' ScheduleSettings.UserName "" give the system-service-account label.
                If settings.ScheduleSettings.EnableSchedule Then
                    If settings.Site.Provider = StsProvider.ADFS2012 Then
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.TYPE_CREDENTIALS_ADFS2012)
                    ElseIf settings.Site.SaveCredentials Then
                        ' Saved credentials show the domain user name wrapped by
                        ' StringFormat.Quotes, between the prefix and suffix resources.
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.SAVED_CREDENTIALS_PREFIX & StringFormat.Quotes(settings.Site.DomainUserName) & My.Resources.SAVED_CREDENTIALS)
                    ElseIf String.IsNullOrEmpty(settings.ScheduleSettings.UserName) Then
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.SYSTEM_SERVICE_ACCOUNT)
                    Else
                        ' The schedule account name is placed between the specified-account
                        ' resource and a cell-indent resource.
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.SPECIFIED_ACCOUNT & settings.ScheduleSettings.UserName & My.Resources.TABLE_CELL_OVER_INDENT)
                    End If
                Else
                    ' Without a schedule, only saved credentials show a named account; an ADFS2012
                    ' provider, the currently-logged-on flag and every other case show the
                    ' current-user label.
                    If settings.Site.Provider = StsProvider.ADFS2012 Then
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.TYPE_CREDENTIALS_CURRENT_USER)
                    ElseIf settings.Site.SaveCredentials Then
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.SAVED_CREDENTIALS_PREFIX & StringFormat.Quotes(settings.Site.DomainUserName) & My.Resources.SAVED_CREDENTIALS)
                    ElseIf (settings.Site.UseCurrentlyLoggedOnUser) Then
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.TYPE_CREDENTIALS_CURRENT_USER)
                    Else
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.TYPE_CREDENTIALS_CURRENT_USER)
                    End If
                End If

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.SP_SETTINGS_ERR, exp.Message)
            End Try

            EndTable()
            EndParagraph()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same credentials logic as the site section, but for TASKTYPE_IMPORT,
    ''' TASKTYPE_GROUPWISE and ALLSHAREPOINT_TASK_TYPE and under the user-settings title. The
    ''' condition uses Or, so all three type comparisons are evaluated; the result is the same as
    ''' with OrElse.
    ''' </summary>
    Private Sub WriteUserSettings(settings As TaskSettings)
        'Start writing user name and credentials
        If settings.TaskType = My.Resources.TASKTYPE_IMPORT Or settings.TaskType = My.Resources.TASKTYPE_GROUPWISE Or settings.TaskType = My.Resources.ALLSHAREPOINT_TASK_TYPE Then


            StartParagraph()
            WriteTableTitle(My.Resources.FS_USERSETTINGS_TITLE)

            StartTable()

            Try

                ' Branch order matters: a site on the ADFS2012 provider never shows saved
                ' credentials, even when SaveCredentials is True, because the provider check comes
                ' first.
                If settings.ScheduleSettings.EnableSchedule Then
                    If settings.Site.Provider = StsProvider.ADFS2012 Then

                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.TYPE_CREDENTIALS_ADFS2012)
                    ElseIf settings.Site.SaveCredentials Then
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.SAVED_CREDENTIALS_PREFIX & StringFormat.Quotes(settings.Site.DomainUserName) & My.Resources.SAVED_CREDENTIALS)
                    ElseIf String.IsNullOrEmpty(settings.ScheduleSettings.UserName) Then
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.SYSTEM_SERVICE_ACCOUNT)
                    Else
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.SPECIFIED_ACCOUNT & settings.ScheduleSettings.UserName & My.Resources.TABLE_CELL_OVER_INDENT)
                    End If
                Else
                    If settings.Site.Provider = StsProvider.ADFS2012 Then
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.TYPE_CREDENTIALS_CURRENT_USER)
                    ElseIf settings.Site.SaveCredentials Then
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.SAVED_CREDENTIALS_PREFIX & StringFormat.Quotes(settings.Site.DomainUserName) & My.Resources.SAVED_CREDENTIALS)
                    ElseIf (settings.Site.UseCurrentlyLoggedOnUser) Then
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.TYPE_CREDENTIALS_CURRENT_USER)
                    Else
                        AddTableRow(My.Resources.CREDENTIALS, My.Resources.TYPE_CREDENTIALS_CURRENT_USER)
                    End If
                End If


            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.USER_SETTINGS_ERR, exp.Message)
            End Try

            EndTable()
            EndParagraph()


            'End writing the user name and credentials

        End If
    End Sub

    ''' <summary>
    ''' Applies to TASKTYPE_IMPORT and TASKTYPE_GROUPWISE only. It lists the batch file location,
    ''' the sheet name for spreadsheet files, character mapping, name length limits, incremental
    ''' settings and the root-folder option. EndTable and EndParagraph sit in Finally, so the table
    ''' is closed even when reading a later setting throws.
    ''' </summary>
    Private Sub WriteBatchFileOptions(settings As TaskSettings)

        Dim batchFileName As String = settings.BatchFile.BatchFileName

        If settings.TaskType = My.Resources.TASKTYPE_IMPORT OrElse settings.TaskType = My.Resources.TASKTYPE_GROUPWISE Then


            Try
                StartParagraph()
                WriteTableTitle(My.Resources.BATCH_FILE_OPTIONS_TITLE)

                StartTable()


                ' The location row is written by hand rather than through AddTableRow, because it
                ' uses its own header-cell resource and a span-based value cell.
                _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_START)

                _documentTextBuilder.AppendLine(My.Resources.BATCH_FILE_LOCATION_COLUMN)

                _documentTextBuilder.AppendLine(My.Resources.BATCH_FILE_COLUMN_START + batchFileName + My.Resources.BATCH_FILE_CLOSE_SPAN)

                _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_END)
                _documentTextBuilder.AppendLine("")

                ' Both extension resources are compared with ignoreCase True under the invariant
                ' culture, so a file name ending in either extension, in any letter case, gets the
                ' extra sheet-name row; other files get none.
                If (batchFileName.EndsWith(My.Resources.XLS_EXTENTION_SMALL, True, CultureInfo.InvariantCulture) OrElse batchFileName.EndsWith(My.Resources.XLS_EXTENTION_CAPITAL, True, CultureInfo.InvariantCulture)) Then
                    AddTableRow(My.Resources.EXCEL_SHEET_NAME, settings.BatchFile.BatchSheetName)
                End If

                ' In Visual Basic, a Nothing string compares equal to String.Empty, so an unset
                ' mapping also falls through to the REPLACE_NONE label.
                If settings.FolderOptions.CharacterMapping <> String.Empty Then
                    AddTableRow(My.Resources.FOLDER_CHARACTER_MAPPING, settings.FolderOptions.CharacterMapping)
                Else
                    AddTableRow(My.Resources.FOLDER_CHARACTER_MAPPING, My.Resources.REPLACE_NONE)
                End If

                If settings.FileOptions.CharacterMapping <> String.Empty Then
                    AddTableRow(My.Resources.FILE_CHARACTER_MAPPING, settings.FileOptions.CharacterMapping)
                Else
                    AddTableRow(My.Resources.FILE_CHARACTER_MAPPING, My.Resources.REPLACE_NONE)
                End If

                ' Length limits are shown only when positive; 0 or a negative value writes no row.
                ' Example: MaxAllowedFolderNameLength 128 gives the value "128" followed by the
                ' CHARACTERS resource.
                If settings.FolderOptions.MaxAllowedFolderNameLength > 0 Then
                    AddTableRow(My.Resources.FOLDER_NAME_LENGTH, settings.FolderOptions.MaxAllowedFolderNameLength & My.Resources.CHARACTERS)
                End If

                If settings.FileOptions.MaxAllowedFileNameLength > 0 Then
                    AddTableRow(My.Resources.FILE_NAME_LENGTH, settings.FileOptions.MaxAllowedFileNameLength & My.Resources.CHARACTERS)
                End If

                ' The Yes row is followed by at most one created-or-modified row, chosen by the
                ' first of SinceLastImport, SinceLastUpdate and Changed that is True. If none is
                ' True, only the Yes row appears.
                If settings.IncrementalMigrationDetails.PerformIncrementalMigration = True Then
                    AddTableRow(My.Resources.PERFORM_INCREMENTAL_MIGRATION, My.Resources.YES)
                    If settings.IncrementalMigrationDetails.SinceLastImport = True Then
                        AddTableRow(My.Resources.FILES_CREATED_OR_MODIFIED, My.Resources.SINCE_LAST_IMPORT)
                    ElseIf settings.IncrementalMigrationDetails.SinceLastUpdate = True Then
                        AddTableRow(My.Resources.FILES_CREATED_OR_MODIFIED, My.Resources.SINCE_LAST_UPDATE)
                    ElseIf settings.IncrementalMigrationDetails.Changed = True Then
                        ' The list turns the ChangedType enum's integer value into a label by
                        ' position: 0 is TODAY, 1 YESTERDAY, and so on up to 7, LAST_YEAR.
                        ' LastDays is handled separately with the NDays count. Any other value
                        ' outside 0 to 7 raises ArgumentOutOfRangeException, which the Catch logs
                        ' before Finally closes the table.
                        Dim changedTypeStrings As List(Of String) = New List(Of String)()
                        changedTypeStrings.AddRange(New String() {My.Resources.TODAY, My.Resources.YESTERDAY,
                                                                  My.Resources.BEGIN_OF_WEEK, My.Resources.LAST_WEEK, My.Resources.LAST_WORK_WEEK, My.Resources.END_OF_LAST_WORK_WEEK,
                                                                  My.Resources.LAST_HALF_YEAR, My.Resources.LAST_YEAR})
                        If (settings.IncrementalMigrationDetails.ChangedType = IncrementalMigrationDetails.ChangedTypes.LastDays) Then
                            ' Example: NDays 30 gives CHANGED_IN_LAST, then "30", then the DAYS
                            ' resource.
                            AddTableRow(My.Resources.FILES_CREATED_OR_MODIFIED, My.Resources.CHANGED_IN_LAST & settings.IncrementalMigrationDetails.NDays & My.Resources.DAYS)
                        Else
                            AddTableRow(My.Resources.FILES_CREATED_OR_MODIFIED, My.Resources.CHANGED & changedTypeStrings(CInt(settings.IncrementalMigrationDetails.ChangedType)))
                        End If
                    End If
                Else
                    AddTableRow(My.Resources.PERFORM_INCREMENTAL_MIGRATION, My.Resources.NO)
                End If

                'Add a table row
                AddTableRow(My.Resources.CREATE_ROOT_FOLDER, IIf(settings.FolderOptions.CreateRootFolder, My.Resources.YES, My.Resources.NO))

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.FS_BATCH_OPTIONS_ERR, exp.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Written for every task type that reaches it. The displayed file name falls back to the
    ''' REPLACE_NONE label when unset, and it is that displayed value, not the raw setting, that is
    ''' tested for a spreadsheet extension.
    ''' </summary>
    Private Sub WriteMetadataOptions(settings As TaskSettings)
        ' IIf evaluates both branches before choosing; both are plain reads here, so this only
        ' costs one extra property access.
        Dim metadataFile As String = IIf(String.IsNullOrEmpty(settings.MappingMetadata.MetadataFile), My.Resources.REPLACE_NONE, settings.MappingMetadata.MetadataFile)

        StartParagraph()

        WriteTableTitle(My.Resources.METADATA_SOURCE_SHORT)
        StartTable()

        Try
            _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_START)

            _documentTextBuilder.AppendLine(My.Resources.METADATA_FILE_COLUMN)

            ' An empty metadata file uses a different opening cell resource than a named one,
            ' while both share the span-closing resource; the cell text is either the None label
            ' or the file name.
            If String.IsNullOrEmpty(settings.MappingMetadata.MetadataFile) Then
                _documentTextBuilder.AppendLine(My.Resources.TABLE_COLUMN_START_NO_FILE + metadataFile + My.Resources.BATCH_FILE_CLOSE_SPAN)
            Else
                _documentTextBuilder.AppendLine(My.Resources.METADATA_FILE_COLUMN_START + metadataFile + My.Resources.BATCH_FILE_CLOSE_SPAN)
            End If


            _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_END)
            _documentTextBuilder.AppendLine("")

            If (metadataFile.EndsWith(My.Resources.XLS_EXTENTION_SMALL, True, CultureInfo.InvariantCulture) OrElse metadataFile.EndsWith(My.Resources.XLS_EXTENTION_CAPITAL, True, CultureInfo.InvariantCulture)) Then
                AddTableRow(My.Resources.EXCEL_SHEET_NAME, settings.MappingMetadata.MetadataSheet)
            End If


            ' Date and time format rows appear only when the format is non-empty; Nothing counts
            ' as empty under Visual Basic string comparison.
            If (settings.MappingMetadata.DateFormat) <> "" Then
                AddTableRow(My.Resources.METADATA_DATE_NAME, settings.MappingMetadata.DateFormat)
            End If

            If (settings.MappingMetadata.TimeFormat) <> "" Then
                AddTableRow(My.Resources.METADATA_TIME_NAME, settings.MappingMetadata.TimeFormat)
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.FS_METADATA_ERR, exp.Message)

        End Try

        ' EndTable and EndParagraph follow the Try instead of sitting in Finally. The Catch
        ' swallows every exception, so the table is still closed.
        EndTable()
        EndParagraph()
    End Sub

    Private Sub WriteFileSystemProperties(settings As TaskSettings)
        Dim IsTableRowFileSystemInfoStarted As Boolean = False

        Try
        Finally

            If (IsTableRowFileSystemInfoStarted) Then
                EndTable()
                EndParagraph()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Renders the column-mapping tables when the task uses SpecifyColumnMapping. It first loads a
    ''' mapping object for the task's template name, which may be empty. It then replaces that
    ''' object's metadata and column settings with the task's own, so every value shown comes from
    ''' the task rather than from the template.
    ''' </summary>
    Private Sub WriteColumnMapping(settings As TaskSettings)

        Dim isColumnMappingTableStarted As Boolean = False

        Dim taskMappingSettings As MappingSettings = MappingSettings.CreateInstance(settings.MappingMetadata.TemplateName, False)

        ' Side effect: when a template name is set and MappingSettings.IsSavedExistingTemplate is
        ' True, the template mapping is copied into the task and the settings are saved with
        ' Save(False). This runs before the column-mapping option is checked, so it also happens
        ' when no section is shown. The condition uses And, so both operands are evaluated.
        If Not String.IsNullOrEmpty(settings.MappingMetadata.TemplateName) And MappingSettings.IsSavedExistingTemplate Then
            settings.SaveTemplateMappingToTaskMapping(taskMappingSettings)
            settings.Save(False)
        End If

        taskMappingSettings.MetadataSettings = settings.GetTaskMetadataSettings()

        taskMappingSettings.ColumnMapping = settings.GetTaskColumnMappingSettings()

        ' These destinations have dedicated rows in the first table. The custom-column loop skips
        ' any column whose Destination is in this list, so each of these properties appears only
        ' once.
        Dim requiredTypeProperties As List(Of String) = New List(Of String)(
            New String() {
                My.Resources.DOCUMENT_NAME_COLUMN_NAME,
                My.Resources.FILE_CREATED_DATE_COLUMN_NAME,
                My.Resources.FILE_MODIFIED_DATE_COLUMN_NAME,
                My.Resources.FILE_CREATED_BY_USER_COLUMN_NAME,
                My.Resources.FILE_MODIFIED_BY_USER_COLUMN_NAME,
                My.Resources.CONTENT_TYPE_COLUMN_NAME,
                My.Resources.FOLDER_CONTENT_TYPE_COLUMN_NAME,
                My.Resources.FILE_CONTENT_APPROVAL_COLUMN_NAME,
                My.Resources.FILE_CHECKIN_COMMENT_NAME,
                My.Resources.CURRENT_VERSION_CHECKIN_COMMENTS_NAME
                })

        ' Any other ColumnMappingOptions value writes no column-mapping section, although the
        ' template copy and save above have already run.
        If (settings.MappingMetadata.ColumnMappingOptions = ColumnMappingOptions.SpecifyColumnMapping) Then


            Try

                ' The first table gets a title holding the template name, or the TEMPLATE_NONE
                ' label when there is none, plus two further titles. It then gets a four-column
                ' header row: property, property type, metadata source and default value.
                StartParagraph()
                WriteTableTitle(My.Resources.COLUMN_MAPPING_TEMPLATE & If(String.IsNullOrEmpty(settings.MappingMetadata.TemplateName), My.Resources.TEMPLATE_NONE, settings.MappingMetadata.TemplateName))

                WriteTableTitle(My.Resources.REQUIRED_PROPERTIES_TITLE)

                WriteTableTitle(My.Resources.NON_REQUIRED_PROPERTIES_TITLE)

                StartTemplateTable()
                ' Records that a table is open, so Finally closes it exactly once even if a row
                ' below throws.
                isColumnMappingTableStarted = True

                _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_START)
                'Column mapping template name and columns
                _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_PROPERTY)
                _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_PROPERTY_TYPE)
                _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_METADATA_SOURCE)
                _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_DEFAULT_VALUE)
                _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_END)
                _documentTextBuilder.AppendLine("")

                'Document name
                Select Case (taskMappingSettings.MetadataSettings.FileNameOption)
                    ' In the document-name row, the type cell names how the file name is derived,
                    ' the source cell shows FileName and the default cell shows AlternateFileName.
                    ' An unrecognised option shows REPLACE_NONE with an empty source, so that row
                    ' has three cells.
                    Case Pelvera.DMS.Controls.MetadataNameOptions.Metadata_Function
                        AddColumnMappingTableRow(My.Resources.DOCUMENT_NAME_COLUMN_NAME, My.Resources.FUNCTION_BUILDER,
                                                taskMappingSettings.MetadataSettings.FileName, taskMappingSettings.MetadataSettings.AlternateFileName)
                    Case Pelvera.DMS.Controls.MetadataNameOptions.Metadata_Customize_Name
                        AddColumnMappingTableRow(My.Resources.DOCUMENT_NAME_COLUMN_NAME, My.Resources.CUSTOMIZE_NAME,
                                                                            taskMappingSettings.MetadataSettings.FileName, taskMappingSettings.MetadataSettings.AlternateFileName)
                    Case Pelvera.DMS.Controls.MetadataNameOptions.Metadata_FileName
                        AddColumnMappingTableRow(My.Resources.DOCUMENT_NAME_COLUMN_NAME, My.Resources.EXCEL_COLUMN,
                                                taskMappingSettings.MetadataSettings.FileName, taskMappingSettings.MetadataSettings.AlternateFileName)
                    Case Pelvera.DMS.Controls.MetadataNameOptions.AttachColumns
                        AddColumnMappingTableRow(My.Resources.DOCUMENT_NAME_COLUMN_NAME, My.Resources.FILE_PROPERTIES,
                                                                            taskMappingSettings.MetadataSettings.FileName, taskMappingSettings.MetadataSettings.AlternateFileName)
                    Case Pelvera.DMS.Controls.MetadataNameOptions.Metadata_DocumentProperty
                        AddColumnMappingTableRow(My.Resources.DOCUMENT_NAME_COLUMN_NAME, My.Resources.DOCUMENT_PROPERTY,
                                                                            taskMappingSettings.MetadataSettings.FileName, taskMappingSettings.MetadataSettings.AlternateFileName)
                    Case Else
                        AddColumnMappingTableRow(My.Resources.DOCUMENT_NAME_COLUMN_NAME, My.Resources.REPLACE_NONE, "", taskMappingSettings.MetadataSettings.AlternateFileName)
                End Select

                'Created date
                If settings.MappingMetadata.MappingColumns.GetRow(My.Resources.FILE_CREATED_DATE_COLUMN_NAME) IsNot Nothing Then
                    ' The date, user, approval and comment rows are written only when the task's
                    ' MappingColumns holds a row under that property's name; a missing row means
                    ' no line at all, not a None line. The FileProperty option passes an empty
                    ' source, so its row drops the source cell.
                    Select Case (taskMappingSettings.MetadataSettings.FileCreatedDateOptions)
                        Case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.MetadataFunction
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_DATE_COLUMN_NAME, My.Resources.FUNCTION_BUILDER,
                                                                          taskMappingSettings.MetadataSettings.FileCreatedDate, taskMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                        Case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.ExcelColumn
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_DATE_COLUMN_NAME, My.Resources.EXCEL_COLUMN,
                                                                          taskMappingSettings.MetadataSettings.FileCreatedDate, taskMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                        Case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.FileProperty
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_DATE_COLUMN_NAME, My.Resources.FILE_PROPERTIES,
                                                                          "", taskMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                        Case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.FolderProperty
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_DATE_COLUMN_NAME, My.Resources.DOCUMENT_PROPERTY,
                                                                          taskMappingSettings.MetadataSettings.FileCreatedDate, taskMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                        Case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.MetadataCustomize
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_DATE_COLUMN_NAME, My.Resources.DESTINATION_METADATA_MAPPING_HTML,
                                                                          taskMappingSettings.MetadataSettings.FileCreatedDate, taskMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                        Case Else
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_DATE_COLUMN_NAME, My.Resources.REPLACE_NONE,
                                                                          "", taskMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                    End Select
                End If

                'Modified date
                If settings.MappingMetadata.MappingColumns.GetRow(My.Resources.FILE_MODIFIED_DATE_COLUMN_NAME) IsNot Nothing Then
                    ' The modified date mirrors the created date, with the same five options
                    ' mapped to the same type labels. The Case order differs, which has no effect
                    ' because each Case tests a single enum value.
                    Select Case (taskMappingSettings.MetadataSettings.FileModifiedDateOptions)
                        Case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.MetadataFunction
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_DATE_COLUMN_NAME, My.Resources.FUNCTION_BUILDER,
                                                                         taskMappingSettings.MetadataSettings.FileModifiedDate, taskMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                        Case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.ExcelColumn
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_DATE_COLUMN_NAME, My.Resources.EXCEL_COLUMN,
                                                                         taskMappingSettings.MetadataSettings.FileModifiedDate, taskMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                        Case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.FileProperty
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_DATE_COLUMN_NAME, My.Resources.FILE_PROPERTIES,
                                                                         "", taskMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                        Case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.MetadataCustomize
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_DATE_COLUMN_NAME, My.Resources.DESTINATION_METADATA_MAPPING_HTML,
                                                                         taskMappingSettings.MetadataSettings.FileModifiedDate, taskMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                        Case Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions.FolderProperty
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_DATE_COLUMN_NAME, My.Resources.DOCUMENT_PROPERTY,
                                                                         taskMappingSettings.MetadataSettings.FileModifiedDate, taskMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                        Case Else
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_DATE_COLUMN_NAME, My.Resources.REPLACE_NONE,
                                                                         "", taskMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                    End Select
                End If

                'Created by user
                If settings.MappingMetadata.MappingColumns.GetRow(My.Resources.FILE_CREATED_BY_USER_COLUMN_NAME) IsNot Nothing Then
                    ' User rows use the USE_FUNCTION label for a function source, where the date
                    ' and name rows use FUNCTION_BUILDER. CurrentlyLoggedOnUser shows the
                    ' FILE_PROPERTIES label with no source cell.
                    Select Case (taskMappingSettings.MetadataSettings.FileCreatedByOptions)
                        Case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.MetadataFunction
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_BY_USER_COLUMN_NAME, My.Resources.USE_FUNCTION,
                                                                          taskMappingSettings.MetadataSettings.FileCreatedBy, taskMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                        Case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.DocumentProperty
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_BY_USER_COLUMN_NAME, My.Resources.DOCUMENT_PROPERTY,
                                                                          taskMappingSettings.MetadataSettings.FileCreatedBy, taskMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                        Case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.ExcelColumn
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_BY_USER_COLUMN_NAME, My.Resources.EXCEL_COLUMN,
                                                                          taskMappingSettings.MetadataSettings.FileCreatedBy, taskMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                        Case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.FromMetadataMapping
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_BY_USER_COLUMN_NAME, My.Resources.DESTINATION_METADATA_MAPPING_HTML,
                                                                          taskMappingSettings.MetadataSettings.FileCreatedBy, taskMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                        Case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.CurrentlyLoggedOnUser
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_BY_USER_COLUMN_NAME, My.Resources.FILE_PROPERTIES,
                                                                          "", taskMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                        Case Else
                            AddColumnMappingTableRow(My.Resources.FILE_CREATED_BY_USER_COLUMN_NAME, My.Resources.REPLACE_NONE,
                                                                          "", taskMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                    End Select
                End If

                'Modified by user
                If settings.MappingMetadata.MappingColumns.GetRow(My.Resources.FILE_MODIFIED_BY_USER_COLUMN_NAME) IsNot Nothing Then
                    Select Case (taskMappingSettings.MetadataSettings.FileModifiedByOptions)
                        Case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.CurrentlyLoggedOnUser
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_BY_USER_COLUMN_NAME, My.Resources.FILE_PROPERTIES,
                                                                          "", taskMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                        Case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.ExcelColumn
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_BY_USER_COLUMN_NAME, My.Resources.EXCEL_COLUMN,
                                                                          taskMappingSettings.MetadataSettings.FileModifiedBy, taskMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                        Case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.MetadataFunction
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_BY_USER_COLUMN_NAME, My.Resources.USE_FUNCTION,
                                                                          taskMappingSettings.MetadataSettings.FileModifiedBy, taskMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                        Case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.DocumentProperty
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_BY_USER_COLUMN_NAME, My.Resources.DOCUMENT_PROPERTY,
                                                                          taskMappingSettings.MetadataSettings.FileModifiedBy, taskMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                        Case Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions.FromMetadataMapping
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_BY_USER_COLUMN_NAME, My.Resources.DESTINATION_METADATA_MAPPING_HTML,
                                                                          taskMappingSettings.MetadataSettings.FileModifiedBy, taskMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                        Case Else
                            AddColumnMappingTableRow(My.Resources.FILE_MODIFIED_BY_USER_COLUMN_NAME, My.Resources.REPLACE_NONE,
                                                                          "", taskMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                    End Select
                End If

                ' Content-type rows compare the stored SourceType string with label resources
                ' rather than with an enum. DOCUMENT_PROPERTY and FILE_PROPERTY are both shown as
                ' DOCUMENT_PROPERTY, and a SourceType that matches none of the labels writes no
                ' row. These rows pass "" as the default, so the default cell is empty.
                If (settings.DocumentContentType.SourceType = My.Resources.EXCEL_COLUMN) Then
                    AddColumnMappingTableRow(My.Resources.DOCUMENT_CONTENT_TYPE_COLUMN_NAME, My.Resources.EXCEL_COLUMN,
                                             settings.DocumentContentType.Source, "")
                ElseIf (settings.DocumentContentType.SourceType = My.Resources.USE_FUNCTION) Then
                    AddColumnMappingTableRow(My.Resources.DOCUMENT_CONTENT_TYPE_COLUMN_NAME, My.Resources.USE_FUNCTION,
                                             settings.DocumentContentType.Source, "")
                ElseIf (settings.DocumentContentType.SourceType = My.Resources.DOCUMENT_PROPERTY) OrElse (settings.DocumentContentType.SourceType = My.Resources.FILE_PROPERTY) Then
                    AddColumnMappingTableRow(My.Resources.DOCUMENT_CONTENT_TYPE_COLUMN_NAME, My.Resources.DOCUMENT_PROPERTY,
                                             settings.DocumentContentType.Source, "")

                ElseIf ((settings.DocumentContentType.SourceType = My.Resources.REPLACE_NONE) OrElse (settings.DocumentContentType.SourceType = My.Resources.REPLACE_NONE)) Then
                    AddColumnMappingTableRow(My.Resources.DOCUMENT_CONTENT_TYPE_COLUMN_NAME, My.Resources.REPLACE_NONE,
                                             settings.DocumentContentType.Source, "")
                End If


                ' The folder content type follows the same matching rules as the document content
                ' type above.
                If (settings.FolderContentType.SourceType = My.Resources.EXCEL_COLUMN) Then
                    AddColumnMappingTableRow(My.Resources.FOLDER_CONTENT_TYPE_COLUMN_NAME, My.Resources.EXCEL_COLUMN,
                                             settings.FolderContentType.Source, "")
                ElseIf (settings.FolderContentType.SourceType = My.Resources.USE_FUNCTION) Then
                    AddColumnMappingTableRow(My.Resources.FOLDER_CONTENT_TYPE_COLUMN_NAME, My.Resources.USE_FUNCTION,
                                             settings.FolderContentType.Source, "")
                ElseIf ((settings.FolderContentType.SourceType = My.Resources.DOCUMENT_PROPERTY) OrElse (settings.FolderContentType.SourceType = My.Resources.FILE_PROPERTY)) Then
                    AddColumnMappingTableRow(My.Resources.FOLDER_CONTENT_TYPE_COLUMN_NAME, My.Resources.DOCUMENT_PROPERTY,
                                             settings.FolderContentType.Source, "")

                ElseIf ((settings.FolderContentType.SourceType = My.Resources.REPLACE_NONE) OrElse (settings.FolderContentType.SourceType = My.Resources.REPLACE_NONE)) Then
                    AddColumnMappingTableRow(My.Resources.FOLDER_CONTENT_TYPE_COLUMN_NAME, My.Resources.REPLACE_NONE,
                                             settings.FolderContentType.Source, "")
                End If

                'Content approval status
                If settings.MappingMetadata.MappingColumns.GetRow(My.Resources.FILE_CONTENT_APPROVAL_COLUMN_NAME) IsNot Nothing Then
                    ' ApproveAllDrafts puts the APPROVE_ALL_DRAFTS label in the source cell, and
                    ' the column-based options show FileContentApprovalStatusColumnName as the
                    ' source. There is no Case Else, so a status not listed here writes no row.
                    Select Case (taskMappingSettings.MetadataSettings.FileContentApprovalStatus)
                        Case Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.ApproveAllDrafts
                            AddColumnMappingTableRow(My.Resources.FILE_CONTENT_APPROVAL_COLUMN_NAME, My.Resources.REPLACE_NONE,
                                                     My.Resources.APPROVE_ALL_DRAFTS, taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)

                        Case Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.AnotherMetadataMapping
                            AddColumnMappingTableRow(My.Resources.FILE_CONTENT_APPROVAL_COLUMN_NAME, My.Resources.DESTINATION_METADATA_MAPPING_HTML,
                                                                             taskMappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)

                        Case Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.CurrentlyLoggedOnUser
                            AddColumnMappingTableRow(My.Resources.FILE_CONTENT_APPROVAL_COLUMN_NAME, My.Resources.FILE_PROPERTIES,
                                                                             "", taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                        Case Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.LocatedInColumn
                            AddColumnMappingTableRow(My.Resources.FILE_CONTENT_APPROVAL_COLUMN_NAME, My.Resources.EXCEL_COLUMN,
                                                                             taskMappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                        Case Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.DocumentProperty
                            AddColumnMappingTableRow(My.Resources.FILE_CONTENT_APPROVAL_COLUMN_NAME, My.Resources.DOCUMENT_PROPERTY,
                                                                             taskMappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                        Case Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.MetadataFunction
                            AddColumnMappingTableRow(My.Resources.FILE_CONTENT_APPROVAL_COLUMN_NAME, My.Resources.USE_FUNCTION,
                                                                             taskMappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                    End Select
                End If

                'Approver comments
                If settings.MappingMetadata.MappingColumns.GetRow(My.Resources.FILE_CHECKIN_COMMENT_NAME) IsNot Nothing Then
                    ' The approver-comment row follows the same pattern: an option not listed
                    ' writes no row, and None and CurrentlyLoggedOnUser leave out the source cell.
                    Select Case (taskMappingSettings.MetadataSettings.FileApproverCommentsOption)
                        Case MetadataApproverCommentOptions.None
                            AddColumnMappingTableRow(My.Resources.FILE_CHECKIN_COMMENT_NAME, My.Resources.REPLACE_NONE,
                                                                           "", taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)

                        Case MetadataApproverCommentOptions.CurrentlyLoggedOnUser
                            taskMappingSettings.MetadataSettings.FileContentApprovalStatusComment.Replace(My.Resources.XML_LEFT_ANGULAR_BRACKET, My.Resources.HTML_LEFT_ANGULAR_BRACKET)
                            AddColumnMappingTableRow(My.Resources.FILE_CHECKIN_COMMENT_NAME, My.Resources.FILE_PROPERTIES,
                                                                            "", taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)

                        Case MetadataApproverCommentOptions.ExcelColumn
                            AddColumnMappingTableRow(My.Resources.FILE_CHECKIN_COMMENT_NAME, My.Resources.EXCEL_COLUMN,
                                                                            taskMappingSettings.MetadataSettings.FileContentApprovalStatusComment, taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)

                        Case MetadataApproverCommentOptions.DocumentProperty
                            AddColumnMappingTableRow(My.Resources.FILE_CHECKIN_COMMENT_NAME, My.Resources.DOCUMENT_PROPERTY,
                                                                            taskMappingSettings.MetadataSettings.FileContentApprovalStatusComment, taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)

                        Case MetadataApproverCommentOptions.MetadataFunction
                            AddColumnMappingTableRow(My.Resources.FILE_CHECKIN_COMMENT_NAME, My.Resources.USE_FUNCTION,
                                                                            taskMappingSettings.MetadataSettings.FileContentApprovalStatusComment, taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)

                        Case MetadataApproverCommentOptions.FromMetadataMapping
                            AddColumnMappingTableRow(My.Resources.FILE_CHECKIN_COMMENT_NAME, My.Resources.DESTINATION_METADATA_MAPPING_HTML,
                                                                            taskMappingSettings.MetadataSettings.FileContentApprovalStatusComment, taskMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                    End Select
                End If

                'Column mapping columns
                If taskMappingSettings.ColumnMapping.Columns.Count > 0 Then
                    ' When the task has custom columns, the first table is closed and a second one
                    ' titled COLUMN_MAP_COLUMNS is opened with the same four headers. The flag is
                    ' cleared between closing and reopening, so Finally does not close the first
                    ' table a second time if the reopen throws.
                    EndTable()
                    EndParagraph()
                    isColumnMappingTableStarted = False
                    StartParagraph()
                    WriteTableTitle(My.Resources.COLUMN_MAP_COLUMNS)
                    StartTemplateTable()
                    isColumnMappingTableStarted = True

                    _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_START)
                    'Column mapping template name and columns
                    _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_PROPERTY)
                    _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_PROPERTY_TYPE)
                    _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_METADATA_SOURCE)
                    _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_DEFAULT_VALUE)
                    _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_END)
                    _documentTextBuilder.AppendLine("")

                    ' Each custom column has its own Try, so a failing column is logged and the
                    ' loop moves on to the next. Columns of the FILE_PROPERTIES type show the
                    ' REPLACE_NONE label and no source; all others show their own type, source and
                    ' default value.
                    For Each customColumn As MappingColumns In taskMappingSettings.ColumnMapping.Columns
                        Try
                            If (requiredTypeProperties.Contains(customColumn.Destination) = False) Then
                                If customColumn.type = My.Resources.FILE_PROPERTIES Then
                                    AddColumnMappingTableRow(customColumn.Destination, My.Resources.REPLACE_NONE,
                                                                                        "", customColumn.DefaultValue)
                                Else
                                    AddColumnMappingTableRow(customColumn.Destination, customColumn.type,
                                                                          customColumn.Source, customColumn.DefaultValue)
                                End If
                            End If
                        Catch exp As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.FS_COLUMN_MAPPING_ERR, exp.Message)

                        End Try

                    Next
                End If

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.PERMISSIONS_MAP_ERR, exp.Message)
            Finally
                ' Closes whichever table is open, the first one or the custom-column one.
                If (isColumnMappingTableStarted) Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Shown only when a domain template name is set. The template is loaded by name through
    ''' PermissionsMappingSettings.CreateInstance before anything is written, so a load failure is
    ''' logged and adds nothing to the page. Each entry becomes a two-cell row, because the empty
    ''' type and source arguments drop those cells.
    ''' </summary>
    Private Sub WriteDomainMapping(settings As TaskSettings)
        Dim IsTableColumnMappingStarted As Boolean = False
        If (settings.PermissionsMappingOptions.DomainTemplateName <> String.Empty) Then

            Try
                Dim objDomainMapping As PermissionsMappingSettings = PermissionsMappingSettings.CreateInstance(settings.PermissionsMappingOptions.DomainTemplateName, False, True, False)
                StartParagraph()
                WriteTableTitle(My.Resources.DOMAIN_MAPPING_TEMPLATE & settings.PermissionsMappingOptions.DomainTemplateName)

                StartTemplateTable()

                ' Set only after StartTemplateTable, so Finally closes the table only when one was
                ' actually opened.
                IsTableColumnMappingStarted = True
                'Column mapping template name and columns
                _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_START)
                _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_SOURCE)
                _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_DESTINATION)
                _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_END)
                ' The two header cells match the two data cells that AddColumnMappingTableRow
                ' produces for each entry below.
                _documentTextBuilder.AppendLine("")

                For Each domain As MappingDomains In objDomainMapping.PermissionsMapping.DomainsList
                    AddColumnMappingTableRow(domain.Source, "", "", domain.Destination)
                Next

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.PERMISSIONS_MAP_ERR, exp.Message)
            Finally
                If (IsTableColumnMappingStarted) Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same layout as the domain mapping, but driven by the user template name and listing the
    ''' template's UsersList under the account headers. CreateInstance receives the flag pattern
    ''' (True, False, False) here, against (False, True, False) for domains.
    ''' </summary>
    Private Sub WriteUserMapping(settings As TaskSettings)
        Dim IsTableColumnMappingStarted As Boolean = False
        If (settings.PermissionsMappingOptions.UserTemplateName <> String.Empty) Then

            Try
                Dim objDomainMapping As PermissionsMappingSettings = PermissionsMappingSettings.CreateInstance(settings.PermissionsMappingOptions.UserTemplateName, True, False, False)
                StartParagraph()
                WriteTableTitle(My.Resources.USER_MAPPING_TEMPLATE & settings.PermissionsMappingOptions.UserTemplateName)

                StartTemplateTable()

                IsTableColumnMappingStarted = True
                'Column mapping template name and columns
                _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_START)
                _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_SOURCE_ACCOUNTS)
                _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_DESTINATION_ACCOUNTS)
                _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_END)
                _documentTextBuilder.AppendLine("")

                For Each user As MappingUsers In objDomainMapping.PermissionsMapping.UsersList
                    AddColumnMappingTableRow(user.Source, "", "", user.Destination)
                Next

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.PERMISSIONS_MAP_ERR, exp.Message)
            Finally
                If (IsTableColumnMappingStarted) Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End If
    End Sub

    Private Sub WritePermissionMapping(settings As TaskSettings)
        Dim IsTableColumnMappingStarted As Boolean = False
        If (settings.PermissionsMappingOptions.PermissionsTemplateName <> String.Empty) Then

            Try
                Dim objPermMapping As PermissionsMappingSettings = PermissionsMappingSettings.CreateInstance(settings.PermissionsMappingOptions.PermissionsTemplateName, False, False, False)
                StartParagraph()
                WriteTableTitle(My.Resources.PERMISSIONS_MAPPING_TEMPLATE & settings.PermissionsMappingOptions.PermissionsTemplateName)

                StartTemplateTable()

                IsTableColumnMappingStarted = True
                'Column mapping template name and columns
                _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_START)
                _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_SOURCE_PERMISSION)
                _documentTextBuilder.AppendLine(My.Resources.HTML_TABLE_HEADER_DESTINATION_PERMISSION)
                _documentTextBuilder.AppendLine(My.Resources.TABLE_ROW_END)
                _documentTextBuilder.AppendLine("")

                For Each permission As MappingPermissions In objPermMapping.PermissionsMapping.PermissionsList
                    AddColumnMappingTableRow(permission.Source, "", "", permission.Destination)
                Next

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.PERMISSIONS_MAP_ERR, exp.Message)
            Finally
                If (IsTableColumnMappingStarted) Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End If

    End Sub

    Private Sub WriteSystemDates(settings As TaskSettings)
    End Sub

    Private Sub WriteSystemUsers(settings As TaskSettings)
    End Sub

    Private Sub WriteContentTypeOptions(settings As TaskSettings)
    End Sub

    Private Sub WriteContentApprovalStatusOptions(settings As TaskSettings)
    End Sub

    Private Sub WriteFolderOptions(settings As TaskSettings)

        If settings.TaskType <> My.Resources.ALLSHAREPOINT_TASK_TYPE And settings.TaskType <> My.Resources.TASKTYPE_ALLLIST And settings.TaskType <> My.Resources.TASKTYPE_ONLINE_MIGRATION Then
            'Append Folder Options open tag
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.FOLDER_OPTIONS_TITLE)
                StartTable()

                'Create Root Folder
                AddTableRow(My.Resources.CREATE_ROOT_FOLDER, IIf(settings.FolderOptions.CreateRootFolder, My.Resources.YES, My.Resources.NO))

                If settings.FolderOptions.DoNotImportAnyContent Then
                    AddTableRow(My.Resources.CONTENT_IMPORT_SETTINGS, My.Resources.IMPORT_NONTHING)
                ElseIf settings.FolderOptions.ImportFolderStructureOnly Then
                    AddTableRow(My.Resources.CONTENT_IMPORT_SETTINGS, My.Resources.IMPORT_FOLDER_HIERARCHY)
                ElseIf settings.FolderOptions.ImportTopLevelOnly Then
                    AddTableRow(My.Resources.CONTENT_IMPORT_SETTINGS, My.Resources.IMPORT_TOP_ONLY)
                ElseIf settings.FolderOptions.ImportWithFolderStructure Then
                    AddTableRow(My.Resources.CONTENT_IMPORT_SETTINGS, My.Resources.IMPORT_TOP_SUB)
                Else
                    AddTableRow(My.Resources.CONTENT_IMPORT_SETTINGS, My.Resources.IMPORT_DEFAULT)
                End If

                If (settings.TaskType = My.Resources.TASKTYPE_IMPORT Or settings.TaskType = My.Resources.TASKTYPE_GROUPWISE) Then
                    If (settings.FolderOptions.CreateUnavailableFolders) Then
                        AddTableRow(My.Resources.CREATE_UNAVAILABLE_FOLDERS, My.Resources.YES)
                    Else
                        AddTableRow(My.Resources.CREATE_UNAVAILABLE_FOLDERS, My.Resources.NO)
                    End If
                End If
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.FOLDER_OPTIONS_ERR, exp.Message)
            Finally
                EndTable()
                EndParagraph()

            End Try
        End If

    End Sub

    Private Sub WritePermissionOptions(settings As TaskSettings)
        Try
            StartParagraph()
            WriteTableTitle(My.Resources.PERMISSION_OPTIONS_NAME)

            StartTable()

            If settings.TaskType <> My.Resources.ALLSHAREPOINT_TASK_TYPE And settings.TaskType <> My.Resources.TASKTYPE_GROUPWISE And settings.TaskType <> My.Resources.TASKTYPE_ONLINE_MIGRATION Then
                Dim settingsPermStr As String

                If settings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = NTFSMappingOptions.NoPermissions Then
                    settingsPermStr = My.Resources.PERMISSION_NONE_MAPPING_STRING
                    AddTableRow(My.Resources.PERMISSIONS_TO_IMPORT, settingsPermStr)
                ElseIf settings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = NTFSMappingOptions.MapNTFSPermissions Then
                    ' Settings permission string
                    settingsPermStr = My.Resources.PERMISSION_NTFS_MAPPING_STRING

                    AddTableRow(My.Resources.PERMISSIONS_TO_IMPORT, settingsPermStr)
                    If settings.PermissionsMappingOptions.AssignmentOption = AssignmentOption.ReplaceExistingPermissions Then
                        'Add a table row
                        AddTableRow(My.Resources.ASSIGNMENT_OPTION, My.Resources.ASSIGNMENT_OPTION_REPLACE)

                        'Add a table row
                        If settings.PermissionsMappingOptions.SharePermissionsOptions = SharePermissionsOptions.AssignUniquePermissions Then
                            AddTableRow(My.Resources.SHARE_PERMISSIONS, My.Resources.ASSIGN_UNIQUE_PERM)
                        Else
                            AddTableRow(My.Resources.SHARE_PERMISSIONS, My.Resources.INHERIT_HIERARCHICY_PERM)
                        End If
                    Else
                        'Add a table row
                        AddTableRow(My.Resources.ASSIGNMENT_OPTION, My.Resources.ASSIGNMENT_OPTION_UNION)
                    End If

                    'Add a table row
                    AddTableRow(My.Resources.GRANT_USER_PERMISSIONS, IIf(settings.PermissionsMappingOptions.GrantUserPermissions = GrantPermissionsOption.ImportGrantUserPermissions, My.Resources.YES, My.Resources.NO))

                    If (settings.PermissionsMappingOptions.PermissionsExistingOptions = PermissionsExistingOptions.DoNothing) Then
                        AddTableRow(My.Resources.PERMISSIONS_EXISTING_OPTION, My.Resources.PERMISSIONS_EXISTING_NOTHING)
                    ElseIf (settings.PermissionsMappingOptions.PermissionsExistingOptions = PermissionsExistingOptions.ImportingFromSettingSharePointPermissions) Then
                        AddTableRow(My.Resources.PERMISSIONS_EXISTING_OPTION, My.Resources.PERMISSIONS_EXISTING_SP_PERM)
                    Else
                        AddTableRow(My.Resources.PERMISSIONS_EXISTING_OPTION, My.Resources.PERMISSIONS_EXISTING_FS_PERM)
                    End If

                End If


            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.PERMISSION_OPTION_TITLE, exp.Message)
        Finally
            EndTable()
            EndParagraph()
        End Try
    End Sub

    ''' <summary>
    ''' Called only for non-incremental tasks. ALLSHAREPOINT_TASK_TYPE gets its own title, skips the
    ''' existing-folder and existing-file rows, and shows the version-suppression row instead. Every
    ''' type gets the checked-out-user row when the file option is NewVersion. Table and paragraph
    ''' are closed in Finally.
    ''' </summary>
    Private Sub WriteFileOptions(settings As TaskSettings)
        Dim existingFilesCellString As String
        Try

            'Append File options open tag
            StartParagraph()
            If (settings.TaskType = My.Resources.ALLSHAREPOINT_TASK_TYPE) Then
                WriteTableTitle(My.Resources.ALLSHAREPOINT_FILE_OPTION_TITLE)
            Else
                WriteTableTitle(My.Resources.ALL_FILE_OPTIONS)
            End If

            StartTable()
            If (settings.TaskType <> My.Resources.ALLSHAREPOINT_TASK_TYPE) Then
                ' Overwrite, DoNothing and Append map to their own labels, and any other folder
                ' option falls back to the overwrite label.
                If settings.FolderOptions.Option = Pelvera.Dockit.Importing.Model.FolderOptions.ExistingFolderSettingsOption.Overwrite Then
                    existingFilesCellString = My.Resources.OVERWRITE_OPTION
                ElseIf settings.FolderOptions.Option = Pelvera.Dockit.Importing.Model.FolderOptions.ExistingFolderSettingsOption.DoNothing Then
                    existingFilesCellString = My.Resources.DO_NOT_IMPORT_OPTION
                ElseIf settings.FolderOptions.Option = Pelvera.Dockit.Importing.Model.FolderOptions.ExistingFolderSettingsOption.Append Then
                    ' For Append, the label grows with the configured texts. When both are set,
                    ' the APPEND_AND_PREPEND_TEXTS format receives the base label, the prepend
                    ' text, AS_TEXT and the append text. When only one is set, the single-text
                    ' format receives the base label and that text. The two inner checks cannot
                    ' both run, because the Else is reached only when at most one text is present.
                    existingFilesCellString = My.Resources.APPEND_AS
                    If (Not String.IsNullOrEmpty(settings.FolderOptions.PrependText)) And (Not String.IsNullOrEmpty(settings.FolderOptions.AppendText)) Then
                        existingFilesCellString = String.Format(My.Resources.APPEND_AND_PREPEND_TEXTS, existingFilesCellString, My.Resources.PREPEND_TEXT & settings.FolderOptions.PrependText & My.Resources.DOUBLE_QUOTES, My.Resources.AS_TEXT, My.Resources.APPEND_TEXT & settings.FolderOptions.AppendText & My.Resources.DOUBLE_QUOTES)
                    Else
                        If (Not String.IsNullOrEmpty(settings.FolderOptions.PrependText)) Then
                            existingFilesCellString = String.Format(My.Resources.APPEND_PREPEND_AND_APPEND_TEXT, existingFilesCellString, My.Resources.PREPEND_TEXT & settings.FolderOptions.PrependText & My.Resources.DOUBLE_QUOTES)
                        End If

                        If (Not String.IsNullOrEmpty(settings.FolderOptions.AppendText)) Then
                            existingFilesCellString = String.Format(My.Resources.APPEND_PREPEND_AND_APPEND_TEXT, existingFilesCellString, My.Resources.APPEND_TEXT_SINGLE & settings.FolderOptions.AppendText & My.Resources.DOUBLE_QUOTES)
                        End If
                    End If

                Else
                    existingFilesCellString = My.Resources.OVERWRITE_OPTION
                End If
                'Add a table row
                AddTableRow(My.Resources.EXISTING_FOLDER_OPTION, existingFilesCellString)

                ' The existing-file label uses the same Append rules, with APPEND_AS_FILE as the
                ' base. An option other than Overwrite, DoNothing or Append shows UNKNOWN here,
                ' unlike the folder case.
                If settings.FileOptions.Option = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.Overwrite Then
                    existingFilesCellString = My.Resources.OVERWRITE_OPTION
                ElseIf settings.FileOptions.Option = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.DoNothing Then
                    existingFilesCellString = My.Resources.DO_NOT_IMPORT_OPTION
                ElseIf settings.FileOptions.Option = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.Append Then
                    existingFilesCellString = My.Resources.APPEND_AS_FILE
                    If (Not String.IsNullOrEmpty(settings.FileOptions.PrependText)) And (Not String.IsNullOrEmpty(settings.FileOptions.AppendText)) Then
                        existingFilesCellString = String.Format(My.Resources.APPEND_AND_PREPEND_TEXTS, existingFilesCellString, My.Resources.PREPEND_TEXT & settings.FileOptions.PrependText & My.Resources.DOUBLE_QUOTES, My.Resources.AS_TEXT, My.Resources.APPEND_TEXT & settings.FileOptions.AppendText & My.Resources.DOUBLE_QUOTES)
                    Else
                        If (Not String.IsNullOrEmpty(settings.FileOptions.PrependText)) Then
                            existingFilesCellString = String.Format(My.Resources.APPEND_PREPEND_AND_APPEND_TEXT, existingFilesCellString, My.Resources.PREPEND_TEXT & settings.FileOptions.PrependText & My.Resources.DOUBLE_QUOTES)
                        End If

                        If (Not String.IsNullOrEmpty(settings.FileOptions.AppendText)) Then
                            existingFilesCellString = String.Format(My.Resources.APPEND_PREPEND_AND_APPEND_TEXT, existingFilesCellString, My.Resources.APPEND_TEXT_SINGLE & settings.FileOptions.AppendText & My.Resources.DOUBLE_QUOTES)
                        End If
                    End If


                Else
                    existingFilesCellString = My.Resources.UNKNOWN
                End If
                'Add a table row
                AddTableRow(My.Resources.EXISTING_FILE_OPTION, existingFilesCellString)
            End If

            'Version suppression
            If (settings.TaskType = My.Resources.ALLSHAREPOINT_TASK_TYPE) Then
                Dim convertOptionsString As String

                ' True VersionSuppressRequired maps to IMPORT_VERSION and False to
                ' IMPORT_BOTH_VERSION.
                If (settings.FileOptions.VersionSuppressRequired) Then
                    convertOptionsString = My.Resources.IMPORT_VERSION
                Else
                    convertOptionsString = My.Resources.IMPORT_BOTH_VERSION
                End If
                'Add a table row
                AddTableRow(My.Resources.CONVERT_OPTIONS, convertOptionsString)
            End If

            ' The checked-out row reuses existingFilesCellString; Ignore, CheckIn and Discard each
            ' set it before the single row is added.
            If settings.FileOptions.Option = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.NewVersion Then

                If settings.FileOptions.UserCheckedOutAction = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Ignore Then
                    existingFilesCellString = My.Resources.IGNORE_USER_CHECKED_OUT
                ElseIf settings.FileOptions.UserCheckedOutAction = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.CheckIn Then
                    existingFilesCellString = My.Resources.CHECKIN_OPTION_SP
                ElseIf settings.FileOptions.UserCheckedOutAction = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Discard Then
                    existingFilesCellString = My.Resources.DISCARD_USER_CHECKED_OUT
                End If

                AddTableRow(My.Resources.USER_CHECKEDOUT_ACTION, existingFilesCellString)
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.PERMISSION_OPTION_TITLE, exp.Message)
        Finally
            EndTable()
            EndParagraph()
        End Try
    End Sub

    ''' <summary>
    ''' Written for every task. It always lists the domain and user mapping template names, or
    ''' REPLACE_NONE when unset. The permissions template row is added only for task types other
    ''' than TASKTYPE_ONLINE_MIGRATION, TASKTYPE_GROUPWISE and ALLSHAREPOINT_TASK_TYPE. Finally
    ''' closes the table.
    ''' </summary>
    Private Sub WriteMappingOptions(settings As TaskSettings)
        Try
            StartParagraph()

            'Append Mapping options open tag
            WriteTableTitle(My.Resources.MAPPING_OPTIONS)

            StartTable()

            If settings.PermissionsMappingOptions.DomainTemplateName <> String.Empty Then
                AddTableRow(My.Resources.MAP_DOMAIN_ACCOUNTS, settings.PermissionsMappingOptions.DomainTemplateName)
            Else
                AddTableRow(My.Resources.MAP_DOMAIN_ACCOUNTS, My.Resources.REPLACE_NONE)
            End If

            If settings.PermissionsMappingOptions.UserTemplateName <> String.Empty Then
                AddTableRow(My.Resources.MAP_USER_ACCOUNTS, settings.PermissionsMappingOptions.UserTemplateName)
            Else
                AddTableRow(My.Resources.MAP_USER_ACCOUNTS, My.Resources.REPLACE_NONE)
            End If

            ' The type tests use And, so all three comparisons run; the result is the same as with
            ' AndAlso.
            If settings.TaskType <> My.Resources.TASKTYPE_ONLINE_MIGRATION And settings.TaskType <> My.Resources.TASKTYPE_GROUPWISE And settings.TaskType <> My.Resources.ALLSHAREPOINT_TASK_TYPE Then
                If settings.PermissionsMappingOptions.PermissionsTemplateName <> String.Empty Then
                    AddTableRow(My.Resources.MAP_PERMISSIONS, settings.PermissionsMappingOptions.PermissionsTemplateName)

                Else
                    AddTableRow(My.Resources.MAP_PERMISSIONS, My.Resources.REPLACE_NONE)

                End If

            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.MAPPING_OPTIONS_TITLE, exp.Message)
        Finally
            EndTable()
            EndParagraph()
        End Try
    End Sub

    Private Sub WriteCharacterMappingOptions(settings As TaskSettings)

        If settings.FileOptions.CharacterMapping <> String.Empty Or settings.FolderOptions.CharacterMapping <> String.Empty Or settings.FileOptions.MaxAllowedFileNameLength > 0 Or settings.FolderOptions.MaxAllowedFolderNameLength > 0 Then

            Try
                StartParagraph()

                WriteTableTitle(My.Resources.MAPPING_CHARACTERS_AND_LENGTH)
                StartTable()

                If settings.FileOptions.CharacterMapping <> String.Empty Then
                    AddTableRow(My.Resources.MAP_FILE_NAME_CHARACTER, settings.FileOptions.CharacterMapping)
                End If

                If settings.FolderOptions.CharacterMapping <> String.Empty Then
                    AddTableRow(My.Resources.MAP_FOLDER_NAME_CHARACTER, settings.FolderOptions.CharacterMapping)
                End If

                If settings.FileOptions.MaxAllowedFileNameLength > 0 Then
                    AddTableRow(My.Resources.FILE_NAME_LENGTH, settings.FileOptions.MaxAllowedFileNameLength & My.Resources.CHARACTERS)
                End If

                If settings.FolderOptions.MaxAllowedFolderNameLength > 0 Then
                    AddTableRow(My.Resources.FOLDER_NAME_LENGTH, settings.FolderOptions.MaxAllowedFolderNameLength & My.Resources.CHARACTERS)
                End If

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.MAPPING_OPTIONS_TITLE, exp.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Import conditions have three outcomes. When neither the file rule nor the folder rule
    ''' applies, one table holds the CONDITION_NONE row. RuleMode 0 gives two tables with the raw
    ''' file and folder query texts. Any other mode gives up to two tables listing the display
    ''' rules. isConditionTableStarted tells Finally whether a table is still open.
    ''' </summary>
    Private Sub WriteImportConditions(settings As TaskSettings)
        Dim fileRuleSettings As Pelvera.Dockit.Importing.Model.MetadataRuleSettings
        Dim folderRuleSettings As Pelvera.Dockit.Importing.Model.FolderMetadataRuleSettings
        Dim isConditionTableStarted As Boolean = False
        Try
            If (settings.Rule.ApplyImportCondition) OrElse (settings.FolderRule.ApplyImportCondition) Then

                ' In RuleMode 0 the file table is always written, even when its query is empty,
                ' and is closed directly. The folder table then stays open and is closed by
                ' Finally, since the flag is still True.
                If settings.Rule.RuleMode = 0 Then
                    StartParagraph()
                    WriteTableTitle(My.Resources.CONDITIONS_TO_IMPORT)
                    StartTable()
                    isConditionTableStarted = True

                    If (Not String.IsNullOrEmpty(settings.Rule.FileRuleQuery)) Then
                        Dim defaultQueryRule As String = settings.Rule.FileRuleQuery
                        ' Angle brackets are replaced by their HTML resource forms because
                        ' AddTableRow inserts text unchanged, and raw brackets in the query would
                        ' otherwise be read as markup.
                        defaultQueryRule = defaultQueryRule.Replace(My.Resources.XML_LEFT_ANGULAR_BRACKET, My.Resources.HTML_LEFT_ANGULAR_BRACKET)
                        defaultQueryRule = defaultQueryRule.Replace(My.Resources.XML_RIGHT_ANGULAR_BRACKET, My.Resources.HTML_RIGHT_ANGULAR_BRACKET)
                        AddTableRow(My.Resources.QUERY_RULE, defaultQueryRule)
                    End If
                    EndTable()
                    EndParagraph()

                    StartParagraph()
                    WriteTableTitle(My.Resources.FOLDER_CONDITIONS_TO_IMPORT)
                    StartTable()
                    If (Not String.IsNullOrEmpty(settings.FolderRule.FolderRuleQuery)) Then
                        Dim defaultQueryRule As String = settings.FolderRule.FolderRuleQuery
                        defaultQueryRule = defaultQueryRule.Replace(My.Resources.XML_LEFT_ANGULAR_BRACKET, My.Resources.HTML_LEFT_ANGULAR_BRACKET)
                        defaultQueryRule = defaultQueryRule.Replace(My.Resources.XML_RIGHT_ANGULAR_BRACKET, My.Resources.HTML_RIGHT_ANGULAR_BRACKET)
                        AddTableRow(My.Resources.FOLDER_QUERY_RULE, defaultQueryRule)

                    End If
                Else
                    ' In rule-list mode, a table is written only for a side whose DisplayRules
                    ' returns at least one entry. When both sides are empty, no table is opened
                    ' and Finally writes nothing.
                    fileRuleSettings = settings.Rule
                    If (fileRuleSettings IsNot Nothing) Then
                        If (fileRuleSettings.Rules.DisplayRules().Count > 0) Then
                            StartParagraph()
                            WriteTableTitle(My.Resources.CONDITIONS_TO_IMPORT)
                            StartTable()
                            isConditionTableStarted = True

                            ' Rule rows are added only when ApplyImportCondition is True for that
                            ' side. A side that has rules but has the condition off gets a titled
                            ' table with no rows.
                            If fileRuleSettings.ApplyImportCondition Then
                                AddTableRow(My.Resources.RE_IMPORT_FAILED_ITEMS, My.Resources.ON_TO_FALSE_RULES)

                                ' Each display rule is formatted through the bulleted-item
                                ' resource, and the results are joined into one value cell; two
                                ' rules, for example, give two list items in the single QUERY_RULE
                                ' cell.
                                Dim sRulesInfo As StringBuilder = New StringBuilder()
                                For Each sRuleString As String In fileRuleSettings.Rules.DisplayRules()
                                    sRulesInfo.AppendFormat(My.Resources.BULLETED_LIST_ITEM_HREF, sRuleString)
                                Next

                                AddTableRow(My.Resources.QUERY_RULE, sRulesInfo.ToString())
                                If settings.Rule.ImportIfRuleSatisfied Then
                                    AddTableRow(My.Resources.IMPORT_IF, My.Resources.RULE_IS_SATISFIED)
                                Else

                                    AddTableRow(My.Resources.IMPORT_IF, My.Resources.RULE_IS_NOT_SATISFIED)
                                End If

                            End If
                        End If
                    End If

                    folderRuleSettings = settings.FolderRule
                    If (folderRuleSettings IsNot Nothing) Then
                        If (folderRuleSettings.Rules.DisplayRules().Count > 0) Then
                            ' If the file table was opened above, it is closed here before the
                            ' folder table starts. Finally closes whichever table is left open:
                            ' the folder table, or the file table alone when there are no folder
                            ' rules.
                            If (fileRuleSettings IsNot Nothing AndAlso fileRuleSettings.Rules.DisplayRules().Count > 0) Then
                                EndTable()
                                EndParagraph()
                            End If
                            StartParagraph()
                            WriteTableTitle(My.Resources.FOLDER_CONDITIONS_TO_IMPORT)
                            StartTable()
                            isConditionTableStarted = True
                            If folderRuleSettings.ApplyImportCondition Then
                                AddTableRow(My.Resources.RE_IMPORT_FAILED_ITEMS, My.Resources.ON_TO_FALSE_RULES)

                                Dim sRulesInfo As StringBuilder = New StringBuilder()
                                For Each sRuleString As String In folderRuleSettings.Rules.DisplayRules()
                                    sRulesInfo.AppendFormat(My.Resources.BULLETED_LIST_ITEM_HREF, sRuleString)
                                Next

                                AddTableRow(My.Resources.FOLDER_QUERY_RULE, sRulesInfo.ToString())
                                If settings.FolderRule.ImportIfRuleSatisfied Then
                                    AddTableRow(My.Resources.IMPORT_IF, My.Resources.RULE_IS_SATISFIED)
                                Else
                                    AddTableRow(My.Resources.IMPORT_IF, My.Resources.RULE_IS_NOT_SATISFIED)
                                End If

                            End If
                        End If
                    End If
                End If
            Else
                'Add table title
                StartParagraph()
                ' No condition applies, so the section is a single table holding the none label.
                WriteTableTitle(My.Resources.STRING_CONDITION_NOT_APPLIED_DEF)

                StartTable()
                isConditionTableStarted = True
                AddTableRow(My.Resources.RE_IMPORT_FAILED_ITEMS, My.Resources.CONDITION_NONE)
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.FOLDER_OPTION_ERROR, exp.Message)
        Finally
            If (isConditionTableStarted) Then
                EndTable()
                EndParagraph()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Written when the task type is neither ALLSHAREPOINT_TASK_TYPE nor TASKTYPE_ONLINE_IMPORT and
    ''' a move option other than None is set. Copy, Move and Delete each get their own label,
    ''' followed by the target location, create-missing-folders and timestamp-folder rows. Finally
    ''' closes the table only when the flag shows it was started.
    ''' </summary>
    Private Sub WriteMoveFileOptions(settings As TaskSettings)
        Dim isMoveTableStarted As Boolean = False
        Try
            ' The two type tests use And inside the parentheses, so both are evaluated. AndAlso
            ' then skips reading SourceMoveItem when the type is excluded.
            If (settings.TaskType <> My.Resources.ALLSHAREPOINT_TASK_TYPE And settings.TaskType <> My.Resources.TASKTYPE_ONLINE_IMPORT) AndAlso settings.SourceMoveItem.MoveOption <> Importing.Model.SourceMoveItem.MoveOptions.None Then
                StartParagraph()
                WriteTableTitle(My.Resources.MOVE_ITEM_TITLE)
                StartTable()
                isMoveTableStarted = True
                If settings.SourceMoveItem.MoveOption = Importing.Model.SourceMoveItem.MoveOptions.Copy Then
                    AddTableRow(My.Resources.PERFORM_OPERATION_GROUP_TITLE, My.Resources.MOVE_ITEM_COPY_TITLE)
                ElseIf settings.SourceMoveItem.MoveOption = Importing.Model.SourceMoveItem.MoveOptions.Move Then
                    AddTableRow(My.Resources.PERFORM_OPERATION_GROUP_TITLE, My.Resources.MOVE_ITEM_MOVE_TITLE)
                ElseIf settings.SourceMoveItem.MoveOption = Importing.Model.SourceMoveItem.MoveOptions.Delete Then
                    AddTableRow(My.Resources.PERFORM_OPERATION_GROUP_TITLE, My.Resources.MOVE_ITEM_DELETE_TITLE)
                End If
                'Add a table row
                AddTableRow(My.Resources.MOVE_ITEM_GROUP_TITLE_HTML_LFS, settings.SourceMoveItem.TargetLocation.ToString())
                'Add a table row
                If settings.SourceMoveItem.CreateUnavailableFolders Then
                    AddTableRow(My.Resources.CREATE_UNAVAILABLE_FOLDERS_HTML_LFS, My.Resources.YES)
                Else
                    AddTableRow(My.Resources.CREATE_UNAVAILABLE_FOLDERS_HTML_LFS, My.Resources.NO)
                End If

                'Add a table row
                If settings.SourceMoveItem.CreateTimeStampFolder Then
                    AddTableRow(My.Resources.CREATE_TIMESTAMP_FOLDER_HTML_LFS, My.Resources.YES)
                Else
                    AddTableRow(My.Resources.CREATE_TIMESTAMP_FOLDER_HTML_LFS, My.Resources.NO)
                End If
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.FILE_OPTION_MOVE_ITEM_ERROR, exp.Message)
        Finally
            If (isMoveTableStarted) Then
                EndTable()
                EndParagraph()
            End If
        End Try
    End Sub

    Private Sub WriteDocumentStatus(settings As TaskSettings)
        Dim documentStatus As String = String.Empty
        Try
            StartParagraph()
            WriteTableTitle(My.Resources.ALLSHAREPOINT_FILE_OPTION_TITLE)
            StartTable()

            Select Case settings.FileOptions.DocumentStatus
                Case FileOptions.DocumentStatusOptions.Published
                    AddTableRow(My.Resources.DOCUMENT_STATUS, My.Resources.PUBLISHED)
                Case FileOptions.DocumentStatusOptions.Draft
                    AddTableRow(My.Resources.DOCUMENT_STATUS, My.Resources.DRAFT)

            End Select

            documentStatus = settings.FileOptions.CheckInComments

            If (Not String.IsNullOrEmpty(documentStatus)) Then
                documentStatus = documentStatus.Replace(My.Resources.XML_LEFT_ANGULAR_BRACKET, My.Resources.HTML_LEFT_ANGULAR_BRACKET)
                documentStatus = documentStatus.Replace(My.Resources.XML_RIGHT_ANGULAR_BRACKET, My.Resources.HTML_RIGHT_ANGULAR_BRACKET)
                AddTableRow(My.Resources.CHECK_IN_COMMENTS, documentStatus)
            Else
                AddTableRow(My.Resources.CHECK_IN_COMMENTS, My.Resources.PENDING_STRING)
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.FS_LOOK_INFO_ERR, exp.Message)
        Finally
            EndTable()
            EndParagraph()
        End Try
    End Sub

    ''' <summary>
    ''' Applies to TASKTYPE_ALLLIST and TASKTYPE_ONLINE_MIGRATION. Three fixed resource lines go
    ''' straight into the table before the rows. The rest mirrors the batch-file section, except
    ''' that unset character mappings use the ALLIST-specific None labels. Finally closes the table.
    ''' </summary>
    Private Sub WriteItemsToImport(settings As TaskSettings)
        If settings.TaskType = My.Resources.TASKTYPE_ALLLIST Or settings.TaskType = My.Resources.TASKTYPE_ONLINE_MIGRATION Then
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.ITEMS_TO_IMPORT)

                StartTable()
                _documentTextBuilder.AppendLine(My.Resources.FILESYSTEM_ITEMS_TO_IMPORT_NAME)
                _documentTextBuilder.AppendLine(My.Resources.FILE_TAG_NAME)
                _documentTextBuilder.AppendLine(My.Resources.EXCEL_TAG_NAME)

                ' As in the batch-file section, a Nothing mapping compares equal to String.Empty
                ' and gets the None label.
                If settings.FolderOptions.CharacterMapping <> String.Empty Then
                    AddTableRow(My.Resources.FOLDER_CHARACTER_MAPPING, settings.FolderOptions.CharacterMapping)
                Else
                    AddTableRow(My.Resources.FOLDER_CHARACTER_MAPPING, My.Resources.FOLDER_REPLACE_NONE_ALLIST)
                End If

                If settings.FileOptions.CharacterMapping <> String.Empty Then
                    AddTableRow(My.Resources.FILE_CHARACTER_MAPPING, settings.FileOptions.CharacterMapping)
                Else
                    AddTableRow(My.Resources.FILE_CHARACTER_MAPPING, My.Resources.FILE_REPLACE_NONE_ALLIST)
                End If

                If settings.FolderOptions.MaxAllowedFolderNameLength > 0 Then
                    AddTableRow(My.Resources.FOLDER_NAME_LENGTH, settings.FolderOptions.MaxAllowedFolderNameLength & My.Resources.CHARACTERS)
                End If

                If settings.FileOptions.MaxAllowedFileNameLength > 0 Then
                    AddTableRow(My.Resources.FILE_NAME_LENGTH, settings.FileOptions.MaxAllowedFileNameLength & My.Resources.CHARACTERS)
                End If

                If settings.IncrementalMigrationDetails.PerformIncrementalMigration = True Then
                    AddTableRow(My.Resources.PERFORM_INCREMENTAL_MIGRATION, My.Resources.YES)
                    If settings.IncrementalMigrationDetails.SinceLastImport = True Then
                        AddTableRow(My.Resources.FILES_CREATED_OR_MODIFIED, My.Resources.SINCE_LAST_IMPORT)
                    ElseIf settings.IncrementalMigrationDetails.SinceLastUpdate = True Then
                        AddTableRow(My.Resources.FILES_CREATED_OR_MODIFIED, My.Resources.SINCE_LAST_UPDATE)
                    ElseIf settings.IncrementalMigrationDetails.Changed = True Then
                        ' Same position-based label list as in the batch-file section, indexed by
                        ' the ChangedType integer value; both lists must keep the same order, or
                        ' the two sections will show different labels for one setting.
                        Dim changedTypeStrings As List(Of String) = New List(Of String)()
                        changedTypeStrings.AddRange(New String() {My.Resources.TODAY, My.Resources.YESTERDAY,
                                                                  My.Resources.BEGIN_OF_WEEK, My.Resources.LAST_WEEK, My.Resources.LAST_WORK_WEEK, My.Resources.END_OF_LAST_WORK_WEEK,
                                                                  My.Resources.LAST_HALF_YEAR, My.Resources.LAST_YEAR})
                        If (settings.IncrementalMigrationDetails.ChangedType = IncrementalMigrationDetails.ChangedTypes.LastDays) Then
                            AddTableRow(My.Resources.FILES_CREATED_OR_MODIFIED, My.Resources.CHANGED_IN_LAST & settings.IncrementalMigrationDetails.NDays & My.Resources.DAYS)
                        Else
                            AddTableRow(My.Resources.FILES_CREATED_OR_MODIFIED, My.Resources.CHANGED & changedTypeStrings(CInt(settings.IncrementalMigrationDetails.ChangedType)))
                        End If
                    End If
                Else
                    AddTableRow(My.Resources.PERFORM_INCREMENTAL_MIGRATION, My.Resources.NO)
                End If

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.SP_ITEMS2Import_ERR, exp.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Shown for TASKTYPE_ALLLIST, TASKTYPE_IMPORT and ALLSHAREPOINT_TASK_TYPE, and only when
    ''' ValidationLastRun is non-empty. The last-run row is followed by three fixed resource lines
    ''' appended directly into the table, and Finally closes it.
    ''' </summary>
    Private Sub WritePreValidationResults(settings As TaskSettings)
        If settings.TaskType = My.Resources.TASKTYPE_ALLLIST OrElse settings.TaskType = My.Resources.TASKTYPE_IMPORT OrElse settings.TaskType = My.Resources.ALLSHAREPOINT_TASK_TYPE Then
            If Not String.IsNullOrEmpty(settings.ValidationLastRun) Then
                Try
                    StartParagraph()
                    WriteTableTitle(My.Resources.PRE_VALIDATION_RESULT_SHORT)

                    StartTable()
                    AddTableRow(My.Resources.VALIDATION_RESULT_LAST_RUN_ON, settings.ValidationLastRun)
                    _documentTextBuilder.AppendLine(My.Resources.FILESYSTEM_ITEMS_TO_IMPORT_NAME)
                    _documentTextBuilder.AppendLine(My.Resources.VALIDATION_FILE_TAG_NAME)
                    _documentTextBuilder.AppendLine(My.Resources.EXCEL_TAG_NAME)
                Catch exp As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.GENERATE_XML_METHOD_NAME, My.Resources.SP_ITEMS2Import_ERR, exp.Message)
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End If
    End Sub

#End Region


End Class

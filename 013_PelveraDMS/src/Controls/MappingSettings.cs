/*
 * Holds one mapping template's column mappings and metadata settings, and moves them between XML
 * files, a function DataSet and an older settings format. CreateInstance decides between a blank
 * instance, a deserialized one, and one built from OldMappingSettings by ExistingTemplateFetcher
 * and ConfigSettingsFetcher and then saved. The static translators (GetCommonEnumValues,
 * GetDefaultValues, GetCustomMappingValue, ContentApprovalSrting and
 * GetCommonEnumValuesFromString) turn old option enums into new option enums, and new option enums
 * into the type strings that column mappings hold and back. The static IsSavedExistingTemplate
 * flag is shared by every caller and only reflects the latest CreateInstance call. File locations
 * come from the base class members TemplateName, MappingSettingsFile, GetMappingSettingsFile,
 * GetMappingSettingsFolder and GetFunctionFile, and from TaskManager.ConfigFolderPath.
 */
using System;
using System.IO;
using System.Data;
using System.Xml;
using Pelvera.Windows.Application.Logging;
using System.Xml.Serialization;
using Pelvera.DocKIT.Core;

namespace Pelvera.DMS.Controls
{
    /// <summary>
    /// Represents the properties for mapping items.
    /// </summary>
    [Serializable]
    [XmlType("MappingSettings", Namespace = "http://schemas.pelvera.com/Dockit2010/mappingsettings/")]
    public class MappingSettings : MappingBase
    {
        #region EnumValues

        /// <summary>
        /// Metadata Settings representing the value "Metadata File"
        /// </summary>
        private const string METADATA_FILE = "Metadata File";

        /// <summary>
        /// Metadata Settings value of the "Specific Value" option
        /// </summary>
        private const string SPECIFIC_VALUE = "None";

        /// <summary>
        /// Metadata Settings value of the "SharePoint Default" option
        /// </summary>
        private const string SHAREPOINT_DEFAULT = "None";

        /// <summary>
        /// Metadata Settings representing the value "File Properties"
        /// </summary>
        private const string FILE_PROPERTIES = "File Properties";

        /// <summary>
        /// Metadata Settings representing the value "Use Function"
        /// </summary>
        private const string USE_FUNCTION = "Use Function";

        /// <summary>
        /// Metadata Settings representing the value "Custom Properties"
        /// </summary>
        private const string CUSTOM_PROPERTIES = "Custom Properties";
        #endregion

        #region Public Objects
        
        /// <summary>
        /// Represents object holding value of Location Path settings
        /// </summary>
        [XmlIgnore]
        public MappingColumns MappingColumns = new MappingColumns();

        /// <summary>
        /// Represents the object holding the value of Column Mapping settings
        /// </summary>
        [XmlElement]
        public ColumnMapping ColumnMapping = new ColumnMapping();

        /// <summary>
        /// Represents the object holding the values of Metadata Settings
        /// </summary>
        [XmlElement]
        public MetadataSettings MetadataSettings = new MetadataSettings();

        #endregion

        #region Public Constructor

        /// <summary>
        /// Creates new instance of MappingSettings
        /// </summary>
        public MappingSettings()
            : base("", false)
        {

        }

		/// <summary>
        /// Creates new instance of MappingSettings with template name
        /// </summary>
        /// <param name="templateName"></param>
        internal MappingSettings(string templateName, bool isO365Template)
            : base(templateName, isO365Template)
        {
            
        }
        
        /// <summary>
        /// Created Instance of MappingSettings based on the templateName.If templateName is "" then
        /// create new MappingSettings else will  retrive existing by templatename.
        /// </summary>
        /// <param name="templateName"></param>
        /// <returns>a MappingSettings</returns>
        public static MappingSettings CreateInstance(string templateName, bool isO365Template)
        {
            // The flag is static, so it is reset on every call; after the call it is true only
            // when this call converted an older template and saved it.
            IsSavedExistingTemplate = false;

            // An empty name, or a name whose settings folder does not exist, gives a fresh unsaved
            // instance that carries the name and the O365 flag; nothing is read from disk in that
            // case.
            if (templateName != "" && IsTemplateExists(templateName, isO365Template))
            {
                // Deserialize is given the settings file path from the base class; the code below
                // treats a null result as a file that is not in the current format.
                MappingSettings mappingSettings = XmlSerializationManager<MappingSettings>.Deserialize(MappingSettings.GetMappingSettingsFile(templateName, isO365Template));

                // Only a null result falls back to the older format; a non-null result is returned
                // as it was read, with IsSavedExistingTemplate left false.
                if (mappingSettings == null)
                {
                    // Builds a current instance from the older settings; this is null only when
                    // OldMappingSettings.CreateInstance returns null, because
                    // ConfigSettingsFetcher itself always returns an instance.
                    mappingSettings = MappingSettings.ExistingTemplateFetcher(templateName, isO365Template);
                    if (mappingSettings != null)
                    {
                        // Writing the converted settings back means the next CreateInstance for
                        // this template deserializes directly and skips the conversion.
                        mappingSettings.Save();
                        // Set after Save returns, so an exception from Save leaves the flag false
                        // and propagates to the caller.
                        IsSavedExistingTemplate = true;
                    }
                }
                // The result can be null when the file could not be deserialized and no older
                // settings could be read either, so callers must check for null on this path.
                return mappingSettings;
            }
            else
                return new MappingSettings(templateName, isO365Template);            
        }
        
        /// <summary>
        /// represents a property to find out whether an existing template has been sucessfully upgraded to the latest version
        /// </summary>
        [XmlIgnore]
        public static bool IsSavedExistingTemplate { get; set; }
        #endregion

        #region Public Methods
        /// <summary>
        /// Save the modifiedFunction dataset into xml format
        /// </summary>
        /// <param name="m_FunctionDataset"></param>
        public void SaveFunction(DataSet m_FunctionDataset)
        {
            // Commits all pending edits first, so deleted rows are gone and every row state
            // becomes Unchanged in the caller's DataSet too, not only in the written file.
            m_FunctionDataset.AcceptChanges();

            // Starts as null so the finally block can tell whether the writer was ever created.
            XmlTextWriter xmlWriter = null;
            try
            {
                // The path comes from this instance's TemplateName, not from a parameter, so the
                // function file always belongs to the template this object was created for; the
                // file is written as UTF-16.
                xmlWriter = new XmlTextWriter(GetFunctionFile(TemplateName), System.Text.Encoding.Unicode);
                // WriteXml writes the current rows and the DataSet's own table structure into the
                // function file.
                m_FunctionDataset.WriteXml(xmlWriter);
            }
            catch (Exception Ex)
            {
                // Failures are only logged at error level; the method returns normally, so a
                // caller cannot tell whether the file was written.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingError, Ex.Message);
            }
            finally
            {
                // If the constructor threw, the writer is still null and there is nothing to flush
                // or close.
                if (xmlWriter != null)
                {
                    // Flush then Close releases the file handle, including after WriteXml threw
                    // partway through.
                    xmlWriter.Flush();
                    xmlWriter.Close();
                    xmlWriter = null;
                }
            }
        }

        /// <summary>
        /// Returns Function Dataset
        /// </summary>
        /// <returns></returns>
        public DataSet LoadFunction()
        {
            // A new, empty DataSet is returned when there is no template name or no function file,
            // so callers get an empty set rather than null.
            DataSet m_FunctionDataset = new DataSet();
            // The name is checked first so GetFunctionFile is never asked for a path when
            // TemplateName is null or empty.
            if (!string.IsNullOrEmpty(TemplateName) && File.Exists(GetFunctionFile(TemplateName)))
            {
                // ReadXml is not wrapped in a try, so a malformed or unreadable function file
                // raises its exception to the caller.
                m_FunctionDataset.ReadXml(GetFunctionFile(TemplateName));
            }
            return m_FunctionDataset;
        }

        /// <summary>
        /// Save the Settings to XML file.
        /// </summary>
        public void Save()
        {
            // Serializes ColumnMapping and MetadataSettings, which are marked XmlElement; the
            // MappingColumns field is XmlIgnore and is not written, and the static flag is never
            // part of the file.
            XmlSerializationManager<MappingSettings>.Serialize(this, MappingSettingsFile);
        }
        
        /// <summary>
        /// Delete the Template
        /// </summary>
        /// <param name="templateName"></param>
        public bool DeleteTemplate(string templateName, bool isO365Template)
        {
            // Stays false unless the delete call finishes without throwing.
            bool res = false;
            try
            {
                // Existence is judged by the settings folder for both kinds of template, even
                // though the O365 branch below deletes a single file.
                if (IsTemplateExists(templateName, isO365Template))
                {
                    // A non-O365 template is removed as a whole folder named after the template,
                    // recursively; an O365 template is removed as one file named after the
                    // template with the mapping settings extension. Both paths join
                    // ConfigFolderPath and MappingsFolder by plain string concatenation before
                    // Path.Combine.
                    if (!isO365Template)
                        Directory.Delete(Path.Combine(TaskManager.ConfigFolderPath + Constants.MappingsFolder, templateName), true);
                    else
                        File.Delete(Path.Combine(TaskManager.ConfigFolderPath + Constants.MappingsFolder, templateName + Constants.MappingSettingsExtension));
                    // Reached only when the template existed and the delete call did not throw; a
                    // missing template returns false without logging anything.
                    res = true;
                }
            }
            catch (Exception Ex)
            {
                // Errors such as locked files or missing permissions are logged as warnings with
                // the template name, and the method returns false.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingWarning, templateName, Ex.Message);
            }
            // The template name comes from the parameter, not from this instance's TemplateName,
            // so any instance can delete any template.
            return res;
        }

        /// <summary>
        /// Delete the Function.
        /// </summary>
        /// <param name="templateName"></param>
        public void DeleteFunction(string templateName)
        {
            // Deleting a function file never throws to the caller; a missing file is skipped
            // quietly and failures are only logged.
            try
            {
                // Existence is checked through GetFunctionFile, while the delete builds its own
                // path from ConfigFolderPath, MappingsFolder, the name and FunctionsExtension.
                if (IsFunctionExists(templateName))
                    File.Delete(Path.Combine(TaskManager.ConfigFolderPath + Constants.MappingsFolder, templateName + Constants.FunctionsExtension));
            }
            catch (Exception Ex)
            {
                // Failure is logged at warning level with the template name and otherwise ignored.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingWarning, templateName, Ex.Message);
            }
        }
        
        /// <summary>
        /// Check whether the Template is exists
        /// </summary>
        /// <param name="templateName"></param>
        /// <returns></returns>
        public static bool IsTemplateExists(string templateName, bool isO365Template)
        {
            // True only when the folder that GetMappingSettingsFolder gives for this name and
            // template kind exists on disk; the settings file inside it is not checked.
            return Directory.Exists(GetMappingSettingsFolder(templateName, isO365Template));
        }
        
        /// <summary>
        /// Check whether the function is exists
        /// </summary>
        /// <param name="templateName"></param>
        /// <returns></returns>
        public static bool IsFunctionExists(string templateName)
        {
            // Checks the function file path that GetFunctionFile gives for the name; no folder
            // check is made.
            return File.Exists(GetFunctionFile(templateName));
        }
        #endregion

        #region Private Methods
        
        /// <summary>
        /// Upgrades an existing template for use in the newer version
        /// </summary>
        /// <param name="templateName">The name of the template to be upgraded</param>
        /// <returns></returns>
        private static MappingSettings ExistingTemplateFetcher(string templateName, bool isO365Template)
        {
            // Reads the template in its older format and converts it; neither object is saved
            // here, since CreateInstance does the saving.
            OldMappingSettings oldMappingSettings = null;
            oldMappingSettings = OldMappingSettings.CreateInstance(templateName, isO365Template);
            // A null older instance means there is nothing to convert, so null goes back to
            // CreateInstance.
            if (oldMappingSettings != null)
            {
                return MappingSettings.ConfigSettingsFetcher(oldMappingSettings, templateName, isO365Template);
            }
            return null;
        }
        
        /// <summary>
        /// Removes the tags surrounding filesystem names
        /// </summary>
        /// <param name="existingDateValue">The datevalue which needs to be cleaned</param>
        /// <returns>The cleansed datevalue</returns>
        public static string CleanUpFileSystemValues(string existingDateValue)
        {
            // Removes every "@FS" marker with a case-sensitive Replace before the comparisons; a
            // null input throws NullReferenceException here.
            existingDateValue = existingDateValue.Replace(@"@FS", "");
            // The comparison trims the value and ignores case, so for example "@FS<created> "
            // becomes "<created> ", which matches and is replaced by "<Date Created>".
            if (String.Equals(existingDateValue.Trim(), @"<CREATED>", StringComparison.InvariantCultureIgnoreCase))
            {
                // The whole value is replaced, so surrounding spaces are dropped only when a match
                // is found.
                existingDateValue = "<Date Created>";
            }
            else if (String.Equals(existingDateValue.Trim(), @"<MODIFIED>", StringComparison.InvariantCultureIgnoreCase))
            {
                // "@FS<MODIFIED>" ends as "<Modified Date>"; any other value comes back with only
                // the "@FS" markers removed and its spaces kept.
                existingDateValue = "<Modified Date>";
            }
            // Values that match neither tag, such as "@FSTitle", come back as "Title".
            return existingDateValue;
        }

        /// <summary>
        /// Creates a 3.7 instance of the MappingSettings from the existing template
        /// </summary>
        /// <param name="mappingSettings"></param>
        /// <returns></returns>
        private static MappingSettings ConfigSettingsFetcher(OldMappingSettings mappingSettings, string templateName, bool isO365Template)
        {
            // The new instance carries the template name and O365 flag but is not saved here;
            // CreateInstance saves it.
            MappingSettings configSettings = new MappingSettings(templateName, isO365Template);
            // Aliases only: changes made through oldMS, such as the cleaned date values further
            // on, change the older settings object itself.
            OldMetadataSettings oldMS = mappingSettings.MetadataSettings;
            MetadataSettings MS = configSettings.MetadataSettings;
            // Three levels of try: each field block logs and moves on, the middle catch lets
            // column copying still run, and the outer catch makes sure the partly filled instance
            // is always returned.
            try
            {
                try
                {
                    // File and folder naming share one option and one source, both taken from the
                    // older file name settings.
                    try
                    {
                        // Coalescing of filenames.
                        MetadataNameOptions fileNameOption = (MetadataNameOptions)MappingSettings.GetCommonEnumValues(oldMS.FileNameOption, 0);
                        // The older format has no separate folder name, so the folder name is
                        // seeded from the file name.
                        MS.FileName = oldMS.FileName;
                        MS.FolderName = oldMS.FileName;
                        MS.FileNameOption = fileNameOption;
                        MS.FolderNameOption = fileNameOption;
                        // UseDefault converts to None and Specified to UseSpecified, but both are
                        // then forced to FileProperties with the fixed name token; only
                        // FileNameOption is overwritten, so FolderNameOption keeps None or
                        // UseSpecified while FolderName receives the token.
                        if (oldMS.FileNameOption == NameOptions.UseDefault || NameOptions.Specified == oldMS.FileNameOption)
                        {
                            MS.FileNameOption = MetadataNameOptions.FileProperties;
                            MS.FileName = "<File Name with ext:Without Path>";
                            MS.FolderName = "<File Name with ext:Without Path>";

                        }
                        // The literal "*+&DEFAULTTOUSE&+*" is treated throughout this method as
                        // meaning no alternate value and becomes an empty string; any other
                        // alternate name is copied for both file and folder.
                        MS.AlternateFileName = oldMS.AlternateFileName == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileName;
                        MS.AlternateFolderName = oldMS.AlternateFileName == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileName;
                    }
                    catch (Exception ex)
                    {
                        // The log entry names the fixed file name token as the field that failed.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, new object[] { "<File Name with ext:Without Path>", ex.Message });
                    }

                    // Each date, user, content type and comment field follows the same pattern:
                    // convert the option, add a column with an empty source for a specified value,
                    // add a column with the older source for any other non-default option, and add
                    // nothing for UseDefault.
                    try
                    {
                        // Coalescing of the created date
                        MetadataSystemDateUpdateOptions createdDateOption = (MetadataSystemDateUpdateOptions)MappingSettings.GetCommonEnumValues(oldMS.FileCreatedDateOptions, 1);
                        // Only file system values carry "@FS" tags; for example a source of
                        // "@FS<CREATED>" becomes "<Date Created>", and the column type becomes
                        // vFileProperties through GetDefaultValues.
                        if (oldMS.FileCreatedDateOptions == SystemDateUpdateOptions.FileSystem)
                            oldMS.FileCreatedDate = CleanUpFileSystemValues(oldMS.FileCreatedDate);

                        // A specified value converts to UseSpecified, whose type string is vNone,
                        // so the column gets an empty source and the specified value travels only
                        // in the last argument, the position the copying loop fills from
                        // DefaultValue.
                        if (oldMS.FileCreatedDateOptions == SystemDateUpdateOptions.UseSpecifiedValue)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Created", MappingSettings.GetDefaultValues(createdDateOption, 1), "", oldMS.AlternateFileCreatedDate == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileCreatedDate));
                        else if (oldMS.FileCreatedDateOptions != SystemDateUpdateOptions.UseDefault)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Created", MappingSettings.GetDefaultValues(createdDateOption, 1), oldMS.FileCreatedDate, oldMS.AlternateFileCreatedDate == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileCreatedDate));
                    }
                    catch (Exception ex)
                    {
                        // Logged with the column name "Created" so the failing field can be found;
                        // the remaining fields are still converted.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, new object[] { "Created", ex.Message });
                    }

                    // Same conversion as the created date, for the "Modified" column, using the
                    // modified date option, source and alternate value.
                    try
                    {
                        // Coaleacing of the modified Date
                        MetadataSystemDateUpdateOptions modeDateOption = (MetadataSystemDateUpdateOptions)MappingSettings.GetCommonEnumValues(oldMS.FileModifiedDateOptions, 1);
                        // For example "@FS<MODIFIED>" becomes "<Modified Date>" before it is
                        // stored as the column source.
                        if (oldMS.FileModifiedDateOptions == SystemDateUpdateOptions.FileSystem)
                            oldMS.FileModifiedDate = CleanUpFileSystemValues(oldMS.FileModifiedDate);

                        // UseSpecifiedValue gives an empty source; UseDefault adds no Modified
                        // column at all.
                        if (oldMS.FileModifiedDateOptions == SystemDateUpdateOptions.UseSpecifiedValue)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Modified", MappingSettings.GetDefaultValues(modeDateOption, 1), "", oldMS.AlternateFileModifiedDate == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileModifiedDate));
                        else if (oldMS.FileModifiedDateOptions != SystemDateUpdateOptions.UseDefault)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Modified", MappingSettings.GetDefaultValues(modeDateOption, 1), oldMS.FileModifiedDate, oldMS.AlternateFileModifiedDate == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileModifiedDate));
                    }
                    catch (Exception ex)
                    {
                        // Logged with the column name "Modified"; the remaining fields are still
                        // converted.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, new object[] { "Modified", ex.Message });
                    }

                    // Index 2 selects the user table, where both CustomProperty and
                    // SummaryProperty become CustomProperty, which GetDefaultValues turns into
                    // vConstantValue.
                    try
                    {
                        // Coalescing of the created by attribute
                        MetadataSystemUserUpdateOptions createdUserOptions = (MetadataSystemUserUpdateOptions)MappingSettings.GetCommonEnumValues(oldMS.FileCreatedByOptions, 2);
                        // Summary property sources are cleaned of "@FS" tags the same way date
                        // sources are, before they become the Author column source.
                        if (oldMS.FileCreatedByOptions == SystemUserUpdateOptions.SummaryProperty)
                            oldMS.FileCreatedBy = CleanUpFileSystemValues(oldMS.FileCreatedBy);

                        // The older created-by setting becomes a column named "Author"; a
                        // specified value gives an empty source and UseDefault adds nothing.
                        if (oldMS.FileCreatedByOptions == SystemUserUpdateOptions.UseSpecifiedValue)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Author", MappingSettings.GetDefaultValues(createdUserOptions, 2), "", oldMS.AlternateFileCreatedBy == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileCreatedBy));
                        else if (oldMS.FileCreatedByOptions != SystemUserUpdateOptions.UseDefault)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Author", MappingSettings.GetDefaultValues(createdUserOptions, 2), oldMS.FileCreatedBy, oldMS.AlternateFileCreatedBy == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileCreatedBy));
                    }
                    catch (Exception ex)
                    {
                        // Logged with the column name "Author"; the remaining fields are still
                        // converted.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, new object[] { "Author", ex.Message });
                    }

                    // The older modified-by setting becomes a column named "Editor", converted
                    // through the same user table as Author.
                    try
                    {
                        // Coalescing of the modified by attribute
                        MetadataSystemUserUpdateOptions modifiedUserOptions = (MetadataSystemUserUpdateOptions)MappingSettings.GetCommonEnumValues(oldMS.FileModifiedByOptions, 2);
                        // SummaryProperty sources are cleaned of "@FS" tags before use, as for
                        // Author.
                        if (oldMS.FileModifiedByOptions == SystemUserUpdateOptions.SummaryProperty)
                            oldMS.FileModifiedBy = CleanUpFileSystemValues(oldMS.FileModifiedBy);

                        // A specified value gives an empty source and keeps only the alternate
                        // value; UseDefault adds no Editor column.
                        if (oldMS.FileModifiedByOptions == SystemUserUpdateOptions.UseSpecifiedValue)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Editor", MappingSettings.GetDefaultValues(modifiedUserOptions, 2), "", oldMS.AlternateFileModifiedBy == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileModifiedBy));
                        else if (oldMS.FileModifiedByOptions != SystemUserUpdateOptions.UseDefault)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Editor", MappingSettings.GetDefaultValues(modifiedUserOptions, 2), oldMS.FileModifiedBy, oldMS.AlternateFileModifiedBy == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileModifiedBy));
                    }
                    catch (Exception ex)
                    {
                        // Logged with the column name "Editor"; the remaining fields are still
                        // converted.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, new object[] { "Editor", ex.Message });
                    }

                    // Index 3 selects the content type table; Specified converts to UseSpecified,
                    // and through GetDefaultValues to vNone.
                    try
                    {
                        // Coalescing of the content type option
                        MetadataContentTypeOptions contentTypeOption = (MetadataContentTypeOptions)MappingSettings.GetCommonEnumValues(oldMS.FileContentTypeOption, 3);
                        // A specified content type gives an empty source; other non-default
                        // options take the older FileContentType value as source.
                        if (oldMS.FileContentTypeOption == ContentTypeOptions.Specified)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("ContentType", MappingSettings.GetDefaultValues(contentTypeOption, 3), "", oldMS.AlternateFileContentType == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileContentType));
                        else if (oldMS.FileContentTypeOption != ContentTypeOptions.UseDefault)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("ContentType", MappingSettings.GetDefaultValues(contentTypeOption, 3), oldMS.FileContentType, oldMS.AlternateFileContentType == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileContentType));
                    }
                    catch (Exception ex)
                    {
                        // Logged with the column name "ContentType"; the remaining fields are
                        // still converted.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, new object[] { "ContentType", ex.Message });
                    }

                    // The folder content type is converted separately from the file content type
                    // and becomes its own column named "Folder ContentType".
                    try
                    {
                        // Coalescing of the folder content type option
                        MetadataContentTypeOptions folderContentTypeOption = (MetadataContentTypeOptions)MappingSettings.GetCommonEnumValues(oldMS.FolderContentTypeOption, 3);
                        // Uses the folder option, source and alternate value, not the file ones.
                        if (oldMS.FolderContentTypeOption == ContentTypeOptions.Specified)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Folder ContentType", MappingSettings.GetDefaultValues(folderContentTypeOption, 3), "", oldMS.AlternateFolderContentType == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFolderContentType));
                        else if (oldMS.FolderContentTypeOption != ContentTypeOptions.UseDefault)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Folder ContentType", MappingSettings.GetDefaultValues(folderContentTypeOption, 3), oldMS.FolderContentType, oldMS.AlternateFolderContentType == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFolderContentType));
                    }
                    catch (Exception ex)
                    {
                        // Logged with the column name "Folder ContentType"; the remaining fields
                        // are still converted.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, new object[] { "Folder ContentType", ex.Message });
                    }

                    // Index 4 selects the check-in comment table; this enum uses Default rather
                    // than UseDefault as its no-column value.
                    try
                    {
                        // Coalescing of the checkIn Comment options
                        MetadataCheckInCommentOptions checkinCommentOptions = (MetadataCheckInCommentOptions)MappingSettings.GetCommonEnumValues(oldMS.CheckInCommentOption, 4);
                        // A specified comment gives an empty source; any option other than Default
                        // takes the older CheckInComments value as source.
                        if (oldMS.CheckInCommentOption == CheckInCommentOptions.Specified)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Checkin Comments", MappingSettings.GetDefaultValues(checkinCommentOptions, 4), "", oldMS.AlternateCheckInComments == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateCheckInComments));
                        else if (oldMS.CheckInCommentOption != CheckInCommentOptions.Default)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Checkin Comments", MappingSettings.GetDefaultValues(checkinCommentOptions, 4), oldMS.CheckInComments, oldMS.AlternateCheckInComments == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateCheckInComments));
                    }
                    catch (Exception ex)
                    {
                        // Logged with the column name "Checkin Comments"; the remaining fields are
                        // still converted.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, new object[] { "Checkin Comments", ex.Message });
                    }

                    // Approval status does not go through GetCommonEnumValues; its column type
                    // comes straight from ContentApprovalSrting.
                    try
                    {
                        // Coalescing of the content Approval status
                        if ((oldMS.FileContentApprovalStatus == ContentApprovalStatusOptions.None && !string.IsNullOrEmpty(oldMS.AlternateFileContentApprovalStatus == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileContentApprovalStatus)))
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Approval Status", MappingSettings.ContentApprovalSrting(oldMS.FileContentApprovalStatus), oldMS.FileContentApprovalStatusColumnName, oldMS.AlternateFileContentApprovalStatus == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileContentApprovalStatus));
                        else if (oldMS.FileContentApprovalStatus != ContentApprovalStatusOptions.None && oldMS.FileContentApprovalStatus != ContentApprovalStatusOptions.UseDefault && oldMS.FileContentApprovalStatus != ContentApprovalStatusOptions.Denied && oldMS.FileContentApprovalStatus != ContentApprovalStatusOptions.Draft && oldMS.FileContentApprovalStatus != ContentApprovalStatusOptions.Pending && oldMS.FileContentApprovalStatus != ContentApprovalStatusOptions.Scheduled)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Approval Status", MappingSettings.ContentApprovalSrting(oldMS.FileContentApprovalStatus), oldMS.FileContentApprovalStatusColumnName, oldMS.AlternateFileContentApprovalStatus == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileContentApprovalStatus));
                    }
                    catch (Exception ex)
                    {
                        // Logged with the column name "Approval Status"; the remaining fields are
                        // still converted.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, new object[] { "Approval Status", ex.Message });
                    }

                    // Index 5 selects the approver comment table, where UseDefault has no case and
                    // falls to None, and so to vNone in GetDefaultValues.
                    try
                    {
                        // Coalescing of the approver comments 
                        MetadataApproverCommentOptions approverCommentsOptions = (MetadataApproverCommentOptions)MappingSettings.GetCommonEnumValues(oldMS.FileApproverCommentsOption, 5);
                        // UseDefault adds a column only when a real alternate value exists; its
                        // type is vNone and its source is the older approval status comment.
                        if ((oldMS.FileApproverCommentsOption == ApproverCommentOptions.UseDefault && !string.IsNullOrEmpty(oldMS.AlternateFileContentApprovalStatusComment == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileContentApprovalStatusComment)))
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Approver Comments", MappingSettings.GetDefaultValues(approverCommentsOptions, 5), oldMS.FileContentApprovalStatusComment, oldMS.AlternateFileContentApprovalStatusComment == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileContentApprovalStatusComment));
                        else if (oldMS.FileApproverCommentsOption == ApproverCommentOptions.UseSpecifiedValue)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Approver Comments", MappingSettings.GetDefaultValues(approverCommentsOptions, 5), "", oldMS.AlternateFileContentApprovalStatusComment == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileContentApprovalStatusComment));
                        else if (oldMS.FileApproverCommentsOption != ApproverCommentOptions.UseDefault)
                            configSettings.ColumnMapping.Columns.Add(new MappingColumns("Approver Comments", MappingSettings.GetDefaultValues(approverCommentsOptions, 5), oldMS.FileContentApprovalStatusComment, oldMS.AlternateFileContentApprovalStatusComment == "*+&DEFAULTTOUSE&+*" ? "" : oldMS.AlternateFileContentApprovalStatusComment));
                    }
                    catch (Exception ex)
                    {
                        // Logged with the column name "Approver Comments"; conversion then moves
                        // on to copying the older column mappings.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, new object[] { "Approver Comments", ex.Message });
                    }
                }
                catch (Exception Ex)
                {
                    // Catches anything that escapes the per-field blocks, so copying the older
                    // column mappings below still runs.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, Ex.Message);
                }

                // Copy the mappings
                foreach (MappingColumns mapping in mappingSettings.ColumnMapping.Columns)
                {
                    // Each mapping has its own try, so one bad entry is logged and skipped while
                    // the rest are still copied.
                    try
                    {
                        // Changes the older mapping object in place; for example a "File
                        // Properties" source of "@FS<MODIFIED>" becomes "<Modified Date>".
                        if (mapping.type == FILE_PROPERTIES)
                            mapping.Source = CleanUpFileSystemValues(mapping.Source);
                        // The SPECIFIC_VALUE type string is "None"; such mappings lose their
                        // source and keep only their default value.
                        if (mapping.type == SPECIFIC_VALUE)
                            mapping.Source = "";
                        // GetCustomMappingValue turns the older type string into the new one; for
                        // example "File Properties" becomes vConstantValue, and the marker default
                        // value becomes an empty string.
                        configSettings.ColumnMapping.Columns.Add(new MappingColumns(mapping.Destination, MappingSettings.GetCustomMappingValue(mapping.type), mapping.Source, mapping.DefaultValue == "*+&DEFAULTTOUSE&+*" ? "" : mapping.DefaultValue));
                    }
                    catch (Exception Ex)
                    {
                        // A failed entry is logged with the column mapping failure message and
                        // left out of the new list.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingColumnMappingCreationFail, Ex.Message);
                    }
                }
            }
            catch (Exception Ex)
            {
                // Reached, for example, when the older ColumnMapping or its Columns list is null
                // and the loop cannot start; the instance is still returned with whatever was
                // filled in so far.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, Ex.Message);
            }
            // Never null; callers get a partly converted instance when steps failed, and the
            // failures exist only in the error log.
            return configSettings;
        }
        
        #endregion
        #region Shared
        /// <summary>
        /// Gets the user selected Options for Approver Comments
        /// </summary>
        /// <param name="approver">Approver Comment Options</param>
        /// <returns>Value for Approver Comments</returns>
        public static string GetApproverComments(ApproverCommentOptions approver)
        {
            // Starts as vNone, so UseDefault and any option without a case below also return
            // vNone.
            string type = Constants.vNone;
            switch (approver)
            {
                case ApproverCommentOptions.FileProperties:
                    type = Constants.vFileProperties;
                    break;
                case ApproverCommentOptions.Usefunction:
                    type = Constants.vFunction;
                    break;
                case ApproverCommentOptions.MetadataFileColumn:
                    type = Constants.vMetadataFilecolumn;
                    break;
                case ApproverCommentOptions.None:
                    type = Constants.vNone;
                    break;
                // UseSpecifiedValue returns the SPECIFIC_VALUE string "None", which is a different
                // constant from Constants.vNone.
                case ApproverCommentOptions.UseSpecifiedValue:
                    type = SPECIFIC_VALUE;
                    break;
            }
            return type;
        }

        /// <summary>
        /// Converts the Common enumerations between the Metadata Settings to Column Mapping
        /// </summary>
        /// <param name="Value">Value to be converted</param>
        /// <param name="traverseIndex">The corresponding index</param>
        /// <returns></returns>
        public static object GetCommonEnumValues(object Value, int traverseIndex)
        {
            // Stays an empty string when traverseIndex is not 0 to 5 or when the cast throws;
            // callers cast the result to an enum, so that empty string then makes their own cast
            // throw.
            object Retval = string.Empty;
            try
            {
                // The index chooses both the older enum that Value is cast to and the new enum
                // returned: 0 names, 1 dates, 2 users, 3 content types, 4 check-in comments, 5
                // approver comments.
                if (traverseIndex == 0)//Common Type for Name Settings
                {
                    // Value must hold a NameOptions value; a value that cannot be cast throws, is
                    // logged by the catch below, and the empty string is returned.
                    switch ((NameOptions)Value)//Cast the value to NameOptions
                    {
                        case NameOptions.FileProperties:
                            Retval = MetadataNameOptions.FileProperties;
                            break;
                        case NameOptions.Usefunction:
                            Retval = MetadataNameOptions.Usefunction;
                            break;
                        case NameOptions.FromMetadata:
                            Retval = MetadataNameOptions.MetadataFile;
                            break;
                        // The older default becomes None, and Specified becomes UseSpecified;
                        // ConfigSettingsFetcher then overrides both for the file name.
                        case NameOptions.UseDefault:
                            Retval = MetadataNameOptions.None;
                            break;
                        case NameOptions.Specified:
                            Retval = MetadataNameOptions.UseSpecified;
                            break;
                        default:
                            Retval = MetadataNameOptions.None;
                            break;
                    }
                }
                else if (traverseIndex == 1)// COmmon Type for Date Settings
                {
                    // For dates, both FileSystem and FileProperties map to FileProperties, so this
                    // conversion cannot be reversed to tell them apart.
                    switch ((SystemDateUpdateOptions)Value)//Cast the Value to SystemDateUpdateOptions
                    {
                        case SystemDateUpdateOptions.FileSystem:
                            Retval = MetadataSystemDateUpdateOptions.FileProperties;
                            break;
                        case SystemDateUpdateOptions.FileProperties:
                            Retval = MetadataSystemDateUpdateOptions.FileProperties;
                            break;
                        case SystemDateUpdateOptions.CustomProperty:
                            Retval = MetadataSystemDateUpdateOptions.CustomProperty;
                            break;
                        case SystemDateUpdateOptions.Usefunction:
                            Retval = MetadataSystemDateUpdateOptions.Usefunction;
                            break;
                        case SystemDateUpdateOptions.MetadataFileColumn:
                            Retval = MetadataSystemDateUpdateOptions.MetadataFile;
                            break;
                        case SystemDateUpdateOptions.None:
                            Retval = MetadataSystemDateUpdateOptions.None;
                            break;
                        case SystemDateUpdateOptions.UseSpecifiedValue:
                            Retval = MetadataSystemDateUpdateOptions.UseSpecified;
                            break;
                        // Any older date option without a case, such as UseDefault, becomes None.
                        default:
                            Retval = MetadataSystemDateUpdateOptions.None;
                            break;
                    }
                }
                else if (traverseIndex == 2)//Common Type for User Options
                {
                    // Value must hold a SystemUserUpdateOptions value; a value that cannot be cast
                    // is logged and the empty string is returned.
                    switch ((SystemUserUpdateOptions)Value)//Cast the Value to SystemUserUpdateOptions
                    {
                        case SystemUserUpdateOptions.FileProperties:
                            Retval = MetadataSystemUserUpdateOptions.FileProperties;
                            break;
                        // CustomProperty and SummaryProperty both become CustomProperty; the
                        // summary source is cleaned separately by ConfigSettingsFetcher.
                        case SystemUserUpdateOptions.CustomProperty:
                        case SystemUserUpdateOptions.SummaryProperty:
                            Retval = MetadataSystemUserUpdateOptions.CustomProperty;
                            break;
                        case SystemUserUpdateOptions.UseFunction:
                            Retval = MetadataSystemUserUpdateOptions.Usefunction;
                            break;
                        case SystemUserUpdateOptions.MetadataFileColumn:
                            Retval = MetadataSystemUserUpdateOptions.MetadataFile;
                            break;
                        case SystemUserUpdateOptions.None:
                            Retval = MetadataSystemUserUpdateOptions.None;
                            break;
                        case SystemUserUpdateOptions.UseSpecifiedValue:
                            Retval = MetadataSystemUserUpdateOptions.UseSpecified;
                            break;
                        // Any older user option without a case, such as UseDefault, becomes None.
                        default:
                            Retval = MetadataSystemUserUpdateOptions.None;
                            break;
                    }
                }
                else if (traverseIndex == 3)//Common Type for Content Type
                {
                    // Content type options map one to one except the default branch, which is the
                    // only branch in this method that returns an older enum value.
                    switch ((ContentTypeOptions)Value)//Cast the Value to ContentTypeOptions
                    {
                        case ContentTypeOptions.FileProperties:
                            Retval = MetadataContentTypeOptions.FileProperties;
                            break;
                        case ContentTypeOptions.FromCustomProperty:
                            Retval = MetadataContentTypeOptions.CustomProperty;
                            break;
                        case ContentTypeOptions.Usefunction:
                            Retval = MetadataContentTypeOptions.Usefunction;
                            break;
                        case ContentTypeOptions.FromMetadata:
                            Retval = MetadataContentTypeOptions.MetadataFile;
                            break;
                        case ContentTypeOptions.UseDefault:
                            Retval = MetadataContentTypeOptions.None;
                            break;
                        case ContentTypeOptions.Specified:
                            Retval = MetadataContentTypeOptions.UseSpecified;
                            break;
                        default:
                            Retval = ContentTypeOptions.UseDefault;
                            break;
                    }
                }
                else if (traverseIndex == 4)//Common Type for Checkin Comments
                {
                    // The check-in comment enum names its default Default; it maps to None like
                    // the other tables' defaults.
                    switch ((CheckInCommentOptions)Value)//Cast the value to CheckInCommentOptions
                    {
                        case CheckInCommentOptions.FileProperties:
                            Retval = MetadataCheckInCommentOptions.FileProperties;
                            break;
                        case CheckInCommentOptions.CustomProperty:
                            Retval = MetadataCheckInCommentOptions.CustomProperty;
                            break;
                        case CheckInCommentOptions.UseFunction:
                            Retval = MetadataCheckInCommentOptions.Usefunction;
                            break;
                        case CheckInCommentOptions.FromMetadata:
                            Retval = MetadataCheckInCommentOptions.MetadataFile;
                            break;
                        case CheckInCommentOptions.Default:
                            Retval = MetadataCheckInCommentOptions.None;
                            break;
                        case CheckInCommentOptions.Specified:
                            Retval = MetadataCheckInCommentOptions.UseSpecified;
                            break;
                        default:
                            Retval = MetadataCheckInCommentOptions.None;
                            break;
                    }
                }
                else if (traverseIndex == 5)//Common Type for Approval Comments
                {
                    // UseDefault has no case here, so it falls to the default branch and becomes
                    // None.
                    switch ((ApproverCommentOptions)Value)//Cast the type to ApproverCommentOptions
                    {
                        case ApproverCommentOptions.FileProperties:
                            Retval = MetadataApproverCommentOptions.FileProperties;
                            break;
                        case ApproverCommentOptions.Usefunction:
                            Retval = MetadataApproverCommentOptions.Usefunction;
                            break;
                        case ApproverCommentOptions.MetadataFileColumn:
                            Retval = MetadataApproverCommentOptions.MetadataFile;
                            break;
                        case ApproverCommentOptions.None:
                            Retval = MetadataApproverCommentOptions.None;
                            break;
                        case ApproverCommentOptions.UseSpecifiedValue:
                            Retval = MetadataApproverCommentOptions.UseSpecified;
                            break;
                        default:
                            Retval = MetadataApproverCommentOptions.None;
                            break;
                    }
                }
            }
            catch (Exception Ex)
            {
                // The whole exception is logged, not only its message, and Retval keeps whatever
                // it held before the failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingFailureToParseEnum, Ex);
            }
            return Retval;
        }

        /// <summary>
        /// Gets the Column Mapping string for the Custom Mapping
        /// </summary>
        /// <param name="MappingType"></param>
        /// <returns></returns>
        public static string GetCustomMappingValue(string MappingType)
        {
            // Starts as vNone, so null, an empty string and any string without a case below give
            // vNone.
            string type = Constants.vNone;
            switch (MappingType)
            {
                // A type already in the new format passes through unchanged.
                case Constants.vFileProperties:
                    type = Constants.vFileProperties;
                    break;
                // The older "File Properties" and "Custom Properties" strings and the constant
                // value string all map to vConstantValue.
                case FILE_PROPERTIES:
                case CUSTOM_PROPERTIES:
                case Constants.vConstantValue:
                    type = Constants.vConstantValue;
                    break;
                // SPECIFIC_VALUE is the string "None" and maps to vNone.
                case SPECIFIC_VALUE:
                    type = Constants.vNone;
                    break;
                case Constants.vFunction:
                    type = Constants.vFunction;
                    break;
                case Constants.vMetadataFilecolumn:
                    type = Constants.vMetadataFilecolumn;
                    break;
                default:
                    type = Constants.vNone;
                    break;
            }
            return type;
        }

        /// <summary>
        /// Gets the Content Approval Status string for the corresponding dropdown value
        /// </summary>
        /// <param name="approval"></param>
        /// <returns></returns>
        public static string ContentApprovalSrting(ContentApprovalStatusOptions approval)
        {
            // None, Pending, UseDefault and any status without a case below all return "Pending".
            string type = "Pending";
            switch (approval)
            {
                case ContentApprovalStatusOptions.Approved:
                    type = "Approved";
                    break;
                case ContentApprovalStatusOptions.Denied:
                    type = "Denied";
                    break;
                case ContentApprovalStatusOptions.Draft:
                    type = "Draft";
                    break;
                // The two non-status options return column type strings instead of status names,
                // so the result can be either a status name or a mapping type.
                case ContentApprovalStatusOptions.FromCustomProperty:
                    type = Constants.vConstantValue;
                    break;
                case ContentApprovalStatusOptions.MetadataFileColumn:
                    type = Constants.vMetadataFilecolumn;
                    break;
                case ContentApprovalStatusOptions.Scheduled:
                    type = "Scheduled";
                    break;
                default:
                    type = "Pending";
                    break;
            }
            return type;
        }
        /// <summary>
        /// Converts the type of Custom Mapping to the corresponding enumeration value
        /// </summary>
        /// <param name="Value"></param>
        /// <param name="traverseIndex"></param>
        /// <returns></returns>
        public object GetCommonEnumValuesFromString(string Value, int traverseIndex)
        {
            // Stays an empty string for an unknown string or an index outside 0 to 6, because
            // every default branch below only breaks.
            object Retval = string.Empty;
            try
            {
                if (traverseIndex == 0)//Common Type for Name Settings
                {
                    #region --Common Type for Name Settings--
                    switch (Value)
                    {
                        case Constants.vFileProperties:
                            Retval = MetadataNameOptions.FileProperties;
                            break;
                        // vConstantValue maps back to CustomProperty, so a round trip through
                        // GetDefaultValues keeps CustomProperty; UseSpecified does not survive,
                        // because GetDefaultValues gives vNone and vNone maps back to None.
                        case Constants.vConstantValue:
                            Retval = MetadataNameOptions.CustomProperty;
                            break;
                        case Constants.vFunction:
                            Retval = MetadataNameOptions.Usefunction;
                            break;
                        case Constants.vMetadataFilecolumn:
                            Retval = MetadataNameOptions.MetadataFile;
                            break;
                        case Constants.vNone:
                            Retval = MetadataNameOptions.None;
                            break;
                        // The older SPECIFIC_VALUE string "None" maps to UseSpecified, while
                        // Constants.vNone maps to None.
                        case SPECIFIC_VALUE://old mapping setting
                            Retval = MetadataNameOptions.UseSpecified;
                            break;
                        default:
                            break;
                    }
                    #endregion
                }
                else if (traverseIndex == 1)// COmmon Type for Date Settings
                {
                    #region -- Common Type for Date Settings--
                    // Same string-to-enum table as for names, returning
                    // MetadataSystemDateUpdateOptions values.
                    switch (Value)
                    {
                        case Constants.vFileProperties:
                            Retval = MetadataSystemDateUpdateOptions.FileProperties;
                            break;
                        case Constants.vConstantValue:
                            Retval = MetadataSystemDateUpdateOptions.CustomProperty;
                            break;
                        case Constants.vFunction:
                            Retval = MetadataSystemDateUpdateOptions.Usefunction;
                            break;
                        case Constants.vMetadataFilecolumn:
                            Retval = MetadataSystemDateUpdateOptions.MetadataFile;
                            break;
                        case Constants.vNone:
                            Retval = MetadataSystemDateUpdateOptions.None;
                            break;
                        case SPECIFIC_VALUE://old mapping setting
                            Retval = MetadataSystemDateUpdateOptions.UseSpecified;
                            break;
                        default:
                            break;
                    }
                    #endregion
                }
                else if (traverseIndex == 2)//Common Type for User Options
                {
                    #region -- Common Type for User Options--
                    // Same table, returning MetadataSystemUserUpdateOptions values.
                    switch (Value)
                    {
                        case Constants.vFileProperties:
                            Retval = MetadataSystemUserUpdateOptions.FileProperties;
                            break;
                        case Constants.vConstantValue:
                            Retval = MetadataSystemUserUpdateOptions.CustomProperty;
                            break;
                        case Constants.vFunction:
                            Retval = MetadataSystemUserUpdateOptions.Usefunction;
                            break;
                        case Constants.vMetadataFilecolumn:
                            Retval = MetadataSystemUserUpdateOptions.MetadataFile;
                            break;
                        case Constants.vNone:
                            Retval = MetadataSystemUserUpdateOptions.None;
                            break;
                        case SPECIFIC_VALUE://old mapping setting
                            Retval = MetadataSystemUserUpdateOptions.UseSpecified;
                            break;
                        default:
                            break;
                    }
                    #endregion
                }
                else if (traverseIndex == 3)//Common Type for Content Type
                {
                    #region -- Common Type for Content Type--
                    // Same table, returning MetadataContentTypeOptions values.
                    switch (Value)
                    {
                        case Constants.vFileProperties:
                            Retval = MetadataContentTypeOptions.FileProperties;
                            break;
                        case Constants.vConstantValue:
                            Retval = MetadataContentTypeOptions.CustomProperty;
                            break;
                        case Constants.vFunction:
                            Retval = MetadataContentTypeOptions.Usefunction;
                            break;
                        case Constants.vMetadataFilecolumn:
                            Retval = MetadataContentTypeOptions.MetadataFile;
                            break;
                        case Constants.vNone:
                            Retval = MetadataContentTypeOptions.None;
                            break;
                        case SPECIFIC_VALUE://old mapping setting
                            Retval = MetadataContentTypeOptions.UseSpecified;
                            break;
                        default:
                            break;
                    }
                    #endregion
                }
                else if (traverseIndex == 4)//Common Type for Checkin Comments
                {
                    #region -- Common Type for Checkin Comments--
                    // Same table, returning MetadataCheckInCommentOptions values.
                    switch (Value)
                    {
                        case Constants.vFileProperties:
                            Retval = MetadataCheckInCommentOptions.FileProperties;
                            break;
                        case Constants.vConstantValue:
                            Retval = MetadataCheckInCommentOptions.CustomProperty;
                            break;
                        case Constants.vFunction:
                            Retval = MetadataCheckInCommentOptions.Usefunction;
                            break;
                        case Constants.vMetadataFilecolumn:
                            Retval = MetadataCheckInCommentOptions.MetadataFile;
                            break;
                        case Constants.vNone:
                            Retval = MetadataCheckInCommentOptions.None;
                            break;
                        case SPECIFIC_VALUE://old mapping setting
                            Retval = MetadataCheckInCommentOptions.UseSpecified;
                            break;
                        default:
                            break;
                    }
                    #endregion
                }
                else if (traverseIndex == 5)//Common Type for Approval Comments
                {
                    #region -- Common Type for Approval Comments--
                    // Same table, returning MetadataApproverCommentOptions values.
                    switch (Value)
                    {
                        case Constants.vFileProperties:
                            Retval = MetadataApproverCommentOptions.FileProperties;
                            break;
                        case Constants.vConstantValue:
                            Retval = MetadataApproverCommentOptions.CustomProperty;
                            break;
                        case Constants.vFunction:
                            Retval = MetadataApproverCommentOptions.Usefunction;
                            break;
                        case Constants.vMetadataFilecolumn:
                            Retval = MetadataApproverCommentOptions.MetadataFile;
                            break;
                        case Constants.vNone:
                            Retval = MetadataApproverCommentOptions.None;
                            break;
                        case SPECIFIC_VALUE://old mapping setting
                            Retval = MetadataApproverCommentOptions.UseSpecified;
                            break;
                        default:
                            break;
                    }
                    #endregion
                }
                else if (traverseIndex == 6)//Common Type for Content Approval Status
                {
                    #region -- Common Type for Content Approval Status--
                    // Index 6 exists only in this method; the other translators have no content
                    // approval status table.
                    switch (Value)
                    {
                        case Constants.vFileProperties:
                            Retval = MetadataContentApprovalStatusOptions.FileProperties;
                            break;
                        case Constants.vConstantValue:
                            Retval = MetadataContentApprovalStatusOptions.CustomProperty;
                            break;
                        case Constants.vFunction:
                            Retval = MetadataContentApprovalStatusOptions.Usefunction;
                            break;
                        case Constants.vMetadataFilecolumn:
                            Retval = MetadataContentApprovalStatusOptions.MetadataFile;
                            break;
                        case Constants.vNone:
                            Retval = MetadataContentApprovalStatusOptions.None;
                            break;
                        case SPECIFIC_VALUE://old mapping setting
                            Retval = MetadataContentApprovalStatusOptions.UseSpecified;
                            break;
                        default:
                            break;
                    }
                    #endregion
                }
            }
            catch (Exception Ex)
            {
                // Logged with the mapping settings parse message; Retval keeps its last value,
                // usually the empty string.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingErrorParsingMappingSettings, Ex);
            }
            return Retval;
        }

        /// <summary>
        /// Gets the Corresponding Column mapping for the selected Metadata Properties
        /// </summary>
        /// <param name="prop"></param>
        /// <param name="selection"></param>
        /// <returns></returns>
        public static string GetDefaultValues(object prop, int selection)
        {
            // vNone is also what comes back when Enum.IsDefined throws, for example when prop is
            // an enum of a type other than the one the selection expects; the catch logs it and
            // this value is kept.
            string val = Constants.vNone;
            try
            {
                // Enum.IsDefined guards the cast, so an undefined numeric value skips the switch
                // and ends in the else branch with an empty string.
                if (selection == 0 && Enum.IsDefined(typeof(MetadataNameOptions), prop) == true)//Name Common Values
                {
                    switch ((MetadataNameOptions)prop)
                    {
                        // None and UseSpecified both give vNone, which is why
                        // ConfigSettingsFetcher puts specified values in the last argument and
                        // leaves the source empty.
                        case MetadataNameOptions.None:
                        case MetadataNameOptions.UseSpecified:
                            val = Constants.vNone;
                            break;
                        case MetadataNameOptions.MetadataFile:
                            val = Constants.vMetadataFilecolumn;
                            break;
                        // For example FileProperties gives vFileProperties, and CustomProperty
                        // gives vConstantValue.
                        case MetadataNameOptions.FileProperties:
                            val = Constants.vFileProperties;
                            break;
                        case MetadataNameOptions.Usefunction:
                            val = Constants.vFunction;
                            break;
                        case MetadataNameOptions.CustomProperty:
                            val = Constants.vConstantValue;
                            break;
                        default:
                            val = Constants.vNone;
                            break;
                    }
                }
                else if (selection == 1 && Enum.IsDefined(typeof(MetadataSystemDateUpdateOptions), prop) == true)//Date Common Values
                {
                    // Same mapping for dates: None and UseSpecified give vNone, and the remaining
                    // options give their matching type strings.
                    switch ((MetadataSystemDateUpdateOptions)prop)
                    {
                        case MetadataSystemDateUpdateOptions.None:
                        case MetadataSystemDateUpdateOptions.UseSpecified:
                            val = Constants.vNone;
                            break;
                        case MetadataSystemDateUpdateOptions.MetadataFile:
                            val = Constants.vMetadataFilecolumn;
                            break;
                        case MetadataSystemDateUpdateOptions.FileProperties:
                            val = Constants.vFileProperties;
                            break;
                        case MetadataSystemDateUpdateOptions.Usefunction:
                            val = Constants.vFunction;
                            break;
                        case MetadataSystemDateUpdateOptions.CustomProperty:
                            val = Constants.vConstantValue;
                            break;
                        default:
                            val = Constants.vNone;
                            break;
                    }
                }
                else if (selection == 2 && Enum.IsDefined(typeof(MetadataSystemUserUpdateOptions), prop) == true)//User COmmon Values
                {
                    // Same mapping for users; CustomProperty, which also covers the older summary
                    // property option, gives vConstantValue.
                    switch ((MetadataSystemUserUpdateOptions)prop)
                    {
                        case MetadataSystemUserUpdateOptions.None:
                        case MetadataSystemUserUpdateOptions.UseSpecified:
                            val = Constants.vNone;
                            break;
                        case MetadataSystemUserUpdateOptions.MetadataFile:
                            val = Constants.vMetadataFilecolumn;
                            break;
                        case MetadataSystemUserUpdateOptions.FileProperties:
                            val = Constants.vFileProperties;
                            break;
                        case MetadataSystemUserUpdateOptions.Usefunction:
                            val = Constants.vFunction;
                            break;
                        case MetadataSystemUserUpdateOptions.CustomProperty:
                            val = Constants.vConstantValue;
                            break;
                        default:
                            val = Constants.vNone;
                            break;
                    }
                }
                else if (selection == 3 && Enum.IsDefined(typeof(MetadataContentTypeOptions), prop) == true)//ContentType Common Values
                {
                    // Same mapping for content types.
                    switch ((MetadataContentTypeOptions)prop)
                    {
                        case MetadataContentTypeOptions.None:
                        case MetadataContentTypeOptions.UseSpecified:
                            val = Constants.vNone;
                            break;
                        case MetadataContentTypeOptions.MetadataFile:
                            val = Constants.vMetadataFilecolumn;
                            break;
                        case MetadataContentTypeOptions.FileProperties:
                            val = Constants.vFileProperties;
                            break;
                        case MetadataContentTypeOptions.Usefunction:
                            val = Constants.vFunction;
                            break;
                        case MetadataContentTypeOptions.CustomProperty:
                            val = Constants.vConstantValue;
                            break;
                        default:
                            val = Constants.vNone;
                            break;
                    }
                }
                else if (selection == 4 && Enum.IsDefined(typeof(MetadataCheckInCommentOptions), prop) == true)//Checkin Comments Common Values
                {
                    // Same mapping for check-in comments.
                    switch ((MetadataCheckInCommentOptions)prop)
                    {
                        case MetadataCheckInCommentOptions.None:
                        case MetadataCheckInCommentOptions.UseSpecified:
                            val = Constants.vNone;
                            break;
                        case MetadataCheckInCommentOptions.MetadataFile:
                            val = Constants.vMetadataFilecolumn;
                            break;
                        case MetadataCheckInCommentOptions.FileProperties:
                            val = Constants.vFileProperties;
                            break;
                        case MetadataCheckInCommentOptions.Usefunction:
                            val = Constants.vFunction;
                            break;
                        case MetadataCheckInCommentOptions.CustomProperty:
                            val = Constants.vConstantValue;
                            break;
                        default:
                            val = Constants.vNone;
                            break;
                    }
                }
                else if (selection == 5 && Enum.IsDefined(typeof(MetadataApproverCommentOptions), prop) == true)//Approval Comments Common Values
                {
                    // Same mapping for approver comments; there is no selection for content
                    // approval status here.
                    switch ((MetadataApproverCommentOptions)prop)
                    {
                        case MetadataApproverCommentOptions.None:
                        case MetadataApproverCommentOptions.UseSpecified:
                            val = Constants.vNone;
                            break;
                        case MetadataApproverCommentOptions.MetadataFile:
                            val = Constants.vMetadataFilecolumn;
                            break;
                        case MetadataApproverCommentOptions.FileProperties:
                            val = Constants.vFileProperties;
                            break;
                        case MetadataApproverCommentOptions.Usefunction:
                            val = Constants.vFunction;
                            break;
                        case MetadataApproverCommentOptions.CustomProperty:
                            val = Constants.vConstantValue;
                            break;
                        default:
                            val = Constants.vNone;
                            break;
                    }
                }
                else
                {
                    // A selection outside 0 to 5, or a value that is not defined in the expected
                    // enum, gives an empty string rather than vNone, so callers can see two
                    // different "no type" results.
                    val = "";
                }
            }
            catch (Exception Ex)
            {
                // Logged as a template creation failure, since ConfigSettingsFetcher is the caller
                // in this class.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.LoggingTemplateCreationFail, Ex.Message);
            }

            // Returns vNone, an empty string or one of the type constants.
            return val;
        }
        #endregion
    }
}

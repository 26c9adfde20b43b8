/*
 * Holds fixed lists of metadata property names, filter field names and operator labels as public
 * string arrays on one class. Each instance builds its own arrays, and no member reads or changes
 * another, so there is no shared state or call order. A name can appear in more than one list.
 */
using System;
using System.Windows;
using System.IO;
using System.ComponentModel;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class MetadataFileProperties
    {
        /// <summary>
        /// Field names for a file item, in a fixed order. The Created, Modified and AssignTo groups
        /// each list a base entry followed by DisplayName, Email, LoginName and User variants.
        /// </summary>
        public string[] FileProperties = new string[]
        {       "_Id",
                "LinkType",
                "Type",
                "Directory",
                "MimeType",
                "FileExtension",
                "FileName",
                "FileSize",
                "CreatedDate",
                "CreatedByDisplayName",
                "CreatedByEmail",
                "CreatedByLoginName",
                "CreatedByUser",
                "ModifiedDate",
                "ModifiedByDisplayName",
                "ModifiedByEmail",
                "ModifiedByLoginName",
                "ModifiedByUser",
                "AssignTo",
                "AssignToDisplayName",
                "AssignToEmail",
                "AssignToLoginName",
                "AssignToUser",
                "Priority",
                "Status",
                "PercentageComplete",
                "StartDate",
                "DueDate",
                "Description",
                "IsFolder",
                "IsComplete",
                "IsDeleted",
                "IsLocked",
                "ShortCutLink",
                "IsShortCut",
                "OriginalTitle",
                "MasterContentTypeName",
                "MasterContentTypeId"
        };

        /// <summary>
        /// Only three names. Directory and Type also occur in FileProperties, while Title does not.
        /// </summary>
        public string[] FolderProperties = new string[]
        {
            "Directory", "Type" ,"Title"
        };

        /// <summary>
        /// None of these names is in FileProperties. FolderCount and FileCount reappear in
        /// NumericFilterValues, but FileLocation does not.
        /// </summary>
        public string[] RunTimeFileProperties = new string[]
        {
                "FolderCount",
                "FileCount",
                "FileLocation"
        };
        /// <summary>
        /// ModifiedDays is also listed in DateFilterValues, so membership here does not rule out
        /// the date group.
        /// </summary>
        public string[] NumericFilterValues = new string[]
        {
        "FileSize" , "Priority" , "PercentageComplete","ItemCount" , "Age" , "ModifiedDays" , "AssignToUserId" , "MasterContentTypeId","FolderCount","FileCount"
        };
        public string[] DateFilterValues = new string[]
        {
        "LastModifiedDate","CreatedDate","ModifiedDate" , "DueDate" , "StartDate" , "ModifiedDays" , "LastModifiedDate"
        };
        /// <summary>
        /// Comparison labels stored as display text, such as "DoesNot Contain", with "=" and
        /// "&lt;&gt;" as symbols.
        /// </summary>
        public string[] OperatorValues = new string[]
        {
            "Contains","DoesNot Contain","StartsWith","DoesNot StartWith","EndsWith","DoesNot EndsWith","=","<>"
        };
        /// <summary>
        /// Emptiness and null labels, kept apart from OperatorValues.
        /// </summary>
        public string[] OperatorTextValues = new string[]
        {
            "Is Empty","IsNot Empty","IS NULL",
        };
    }
}

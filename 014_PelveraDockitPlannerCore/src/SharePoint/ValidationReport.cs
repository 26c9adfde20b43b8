/*
 * Holds one pre-validation result row, the kind listed in
 * SharePointStatisticsReport.PreValidationResults: where the check ran (web and list titles,
 * source and target URLs) and its action, object, status, remarks and category.
 */
using System;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class ValidationReport
    {
        /// <summary>
        /// Every field is a string with no initializer, so any value left unset reads as null;
        /// status and category are free text and are not checked against any fixed set.
        /// </summary>
        internal string _webTitle;
        internal string _listTitle;
        internal string _sourceUrl;
        internal string _targetUrl;
        internal string _action;
        internal string _object;
        internal string _status;
        internal string _remarks;
        internal string _category;

        public string WebTitle
        {
            get { return _webTitle; }
            set { _webTitle = value; }

        }
        public string ListTitle
        {
            get { return _listTitle; }
            set { _listTitle = value; }
        }
        public string SourceUrl
        {
            get { return _sourceUrl; }
            set { _sourceUrl = value; }
        }
        public string targetUrl
        {
            get { return _targetUrl; }
            set { _targetUrl = value; }
        }
        public string Action
        {
            get { return _action; }
            set { _action = value; }
        }
        public string Object
        {
            get { return _object; }
            set { _object = value; }
        }
        public string Status
        {
            get { return _status; }
            set { _status = value; }
        }
        public string Remarks
        {
            get { return _remarks; }
            set { _remarks = value; }
        }
        public string Category
        {
            get { return _category; }
            set { _category = value; }
        }
    }
}

/*
 * Records one audit entry for a site or list: web and list IDs, source and target URLs, the
 * action, the object, a status, remarks and a category, all as values a view can bind to. Each
 * setter stores its field and then calls OnPropertyChanged with a DockitMessages name, so a
 * listener that reads the property sees the value just stored.
 */
using System;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;


namespace Pelvera.DocKIT.UX.Model
{
    public class SiteOrListAuditLogModel : ViewModelBase    
    {
        /// <summary>
        /// _webID and _listID start as Guid.Empty; being value types they can never be null, so
        /// code must compare with Guid.Empty to tell whether an ID was set.
        /// </summary>
        private Guid _webID;
        private Guid _listID;

        /// <summary>
        /// The string fields start null until assigned.
        /// </summary>
        private string _sourceUrl;
        private string _targetUrl;
        private string _action;
        private string _object;
        private string _status;
        private string _remarks;
        private string _category;

        public Guid WebID
        {
            get
            {
                return _webID;
            }
            set
            {
                _webID = value;
                OnPropertyChanged(DockitMessages.MSG__WebID);
            }
        }

        public Guid ListID
        {
            get
            {
                return _listID;
            }
            set
            {
                _listID = value;
                OnPropertyChanged(DockitMessages.MSG__ListID);
            }
        }



        /// <summary>
        /// The empty constructor leaves every field at its default; values are filled afterwards
        /// through the setters.
        /// </summary>
        public SiteOrListAuditLogModel()
        {
        }
        public string SourceUrl
        {
            get
            {
                return _sourceUrl;
            }
            set
            {
                _sourceUrl = value;
                OnPropertyChanged(DockitMessages.SourceUrl);
            }
        }

        public string TargetUrl
        {
            get
            {
                return _targetUrl;
            }
            set
            {
                _targetUrl = value;
                OnPropertyChanged(DockitMessages.TargetUrl);
            }
        }

        public string Action
        {
            get
            {
                return _action;
            }
            set
            {
                _action = value;
                OnPropertyChanged(DockitMessages.Action);
            }
        }

        public string Object
        {
            get
            {
                return _object;
            }
            set
            {
                _object = value;
                OnPropertyChanged(DockitMessages.Object);
            }
        }

        public string Status
        {
            get
            {
                return _status;
            }
            set
            {
                _status = value;
                OnPropertyChanged(DockitMessages.Status);
            }
        }

        public string Remarks
        {
            get
            {
                return _remarks;
            }
            set
            {
                _remarks = value;
                OnPropertyChanged(DockitMessages.Remarks);
            }
        }

        /// <summary>
        /// Category here is free text, unlike the TaskSettingsCategory used by SettingsModel,
        /// though both pass DockitMessages.Category.
        /// </summary>
        public string Category
        {
            get
            {
                return _category;
            }
            set
            {
                _category = value;
                OnPropertyChanged(DockitMessages.Category);
            }
        }

    }
}

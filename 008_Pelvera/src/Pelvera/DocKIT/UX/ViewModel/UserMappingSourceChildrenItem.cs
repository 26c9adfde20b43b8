/*
 * Holds one row of user-mapping data as paired source and target values (ID, name, login name,
 * e-mail, group), plus a display name and two flags. Each property pairs a private backing field
 * with a setter that stores the value and then calls the inherited OnPropertyChanged with the
 * property's own name. No property reads or depends on another, so they can be set in any order,
 * and nothing is validated or derived.
 */
using System;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// User Mapping Source Children Item
    /// </summary>
    public class UserMappingSourceChildrenItem : ViewModelBase
    {
        #region Private Variables
        /// <summary>
        /// String fields start as empty strings rather than null, so a new item reads as blank; a
        /// setter can still store null because none checks its input.
        /// </summary>
        private String sourceID = string.Empty;
        private String targetID = string.Empty;
        private String sourceName = string.Empty;
        private String targetName = string.Empty;
        private String sourceLoginName = string.Empty;
        private String targetLoginName = string.Empty;
        private String sourceEmail = string.Empty;
        private String targetEmail = string.Empty;
        private String sourceGroup = string.Empty;
        private String targetGroup = string.Empty;
        private String displayName = string.Empty;
        /// <summary>
        /// Boolean fields stay false until a caller sets them.
        /// </summary>
        private Boolean isLastItem;
        private Boolean canEdit;
        #endregion
        #region Public Methods
        /// <summary>
        /// The constructor leaves every field at its initializer, so callers fill the item through
        /// the property setters.
        /// </summary>
        public UserMappingSourceChildrenItem() { }
        #endregion
        #region Public Properties

        /// <summary>
        /// Source Account ID
        /// </summary>
        public String SourceID
        {
            get { return sourceID; }
            set
            {
                // The field is assigned before the notification, so a handler that reads SourceID
                // during the call sees the new value.
                sourceID = value;
                // The literal must match the property name exactly; renaming the property without
                // updating this string would announce a name that no longer exists on the class.
                this.OnPropertyChanged("SourceID");
            }
        }
        /// <summary>
        /// Target Account ID
        /// </summary>
        public String TargetID
        {
            get { return targetID; }
            set
            {
                // The notification is raised on every assignment, even when the new value equals
                // the old one.
                targetID = value;
                this.OnPropertyChanged("TargetID");
            }
        }

        /// <summary>
        /// Source User Name
        /// </summary>
        public String SourceName
        {
            get { return sourceName; }
            set
            {
                sourceName = value;
                this.OnPropertyChanged("SourceName");
            }
        }
        /// <summary>
        /// Target User Name
        /// </summary>
        public String TargetName
        {
            get { return targetName; }
            set
            {
                targetName = value;
                this.OnPropertyChanged("TargetName");
            }
        }
        /// <summary>
        /// Source User Login Name
        /// </summary>
        public String SourceLoginName
        {
            get { return sourceLoginName; }
            set
            {
                sourceLoginName = value;
                this.OnPropertyChanged("SourceLoginName");
            }
        }
        /// <summary>
        /// Target User Login Name
        /// </summary>
        public String TargetLoginName
        {
            get { return targetLoginName; }
            set
            {
                targetLoginName = value;
                this.OnPropertyChanged("TargetLoginName");
            }
        }
        /// <summary>
        /// Source User E-Mail
        /// </summary>
        public String SourceEmail
        {
            get { return sourceEmail; }
            set
            {
                sourceEmail = value;
                this.OnPropertyChanged("SourceEmail");
            }
        }
        /// <summary>
        /// Target User E-Mail
        /// </summary>
        public String TargetEmail
        {
            get { return targetEmail; }
            set
            {
                targetEmail = value;
                this.OnPropertyChanged("TargetEmail");
            }
        }
        /// <summary>
        /// Source User Group
        /// </summary>
        public String SourceGroup
        {
            get { return sourceGroup; }
            set
            {
                // The group is kept as a plain string with the same store-then-notify order as the
                // other setters.
                sourceGroup = value;
                this.OnPropertyChanged("SourceGroup");
            }
        }
        /// <summary>
        /// Target User Group
        /// </summary>
        public String TargetGroup
        {
            get { return targetGroup; }
            set
            {
                targetGroup = value;
                this.OnPropertyChanged("TargetGroup");
            }
        }
        /// <summary>
        /// User Display Name
        /// </summary>
        public String DisplayName
        {
            get { return displayName; }
            set
            {
                displayName = value;
                this.OnPropertyChanged("DisplayName");
            }
        }
        /// <summary>
        /// Is Last Item
        /// </summary>
        public Boolean IsLastItem
        {
            get { return isLastItem; }
            set
            {
                // This class never works out IsLastItem from any list position; it holds whatever
                // the caller assigns.
                isLastItem = value;
                this.OnPropertyChanged("IsLastItem");
            }
        }
        /// <summary>
        /// Can Edit
        /// </summary>
        public Boolean CanEdit
        {
            get { return canEdit; }
            set
            {
                // CanEdit is only stored and announced here; nothing in this class checks it
                // before accepting changes to the other properties.
                canEdit = value;
                this.OnPropertyChanged("CanEdit");
            }
        }
        #endregion
    }
}

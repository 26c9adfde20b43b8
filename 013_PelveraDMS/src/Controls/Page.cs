using System;
using System.Windows.Forms;

namespace Pelvera.DMS.Controls
{
    /// <summary>
    /// Base page for the wizard. Pages form a doubly linked chain built through NextPage, and the
    /// navigation asks CanMoveBack, CanMoveNext and CanFinish before acting.
    /// </summary>
    public class Page : UserControl
    {
        #region private variables

        Navigator m_Navigator;

        private string m_Title;
        private string m_Description;
        private Boolean m_HasDataChanged;
        private Boolean m_IsDirty;
        private Boolean m_SkipThisPage;
        private Boolean m_IsEditingTask;
        private Boolean _isRequireValidationOnBack;

        private Page m_PreviousPage;
        private Page m_NextPage;

        #endregion

        #region events

        public event StatusChangedDelegate StatusChanged;

        #endregion

        /// <summary>
        /// HasDataChanged starts true, so a new page counts as needing a refresh until UpdateView
        /// has run once.
        /// </summary>
        public Page()
            : base()
        {
            this.InitializeComponent();
            m_NextPage = null;
            m_PreviousPage = null;
            m_HasDataChanged = true;
            m_IsDirty = false;
            m_SkipThisPage = false;
            _isRequireValidationOnBack = false;
            m_IsEditingTask = false;
        }

        #region properties

        [System.ComponentModel.Browsable(false)]
        public Navigator Navigator
        {
            get { return m_Navigator; }
            internal set { m_Navigator = value; }
        }
        /// <summary>
        /// string to be displayed as 'Step Title'
        /// </summary>
        [System.ComponentModel.Category("WizargPage")
        , System.ComponentModel.Description("The string to be displayed as step title")
        ]
        public string Title
        {
            get { return m_Title; }
            set { m_Title = value; }
        }
        /// <summary>
        /// string to be displayed as 'Step Description'
        /// </summary>
        [System.ComponentModel.Category("WizargPage")
        , System.ComponentModel.Description("The string to be displayed as step description")]
        public string Description
        {
            get { return m_Description; }
            set { m_Description = value; }
        }
        [System.ComponentModel.Browsable(false)]
        public int Index
        {
            // Navigator must be set first, because calling this while it is still null throws a
            // NullReferenceException.
            get { return m_Navigator.IndexOf(this); }
        }
        [System.ComponentModel.Browsable(false)]
        public Page PreviousPage
        {
            get
            {
                // A skipped neighbour is passed over by asking for its own PreviousPage, which
                // skips again, so a run of skipped pages is jumped in one call. For example, with
                // A, B (skipped), C (skipped) and D, D.PreviousPage returns A.
                if (m_PreviousPage == null)
                {
                    return null;
                }
                else
                {
                    //check to if we need to skip this page
                    if (m_PreviousPage.SkipThisPage == true)
                    {
                        //we need to skip the previous page
                        return m_PreviousPage.PreviousPage;
                    }
                    else
                    {
                        //the previous page exists and there is no need to skip
                        return m_PreviousPage;
                    }
                }
            }
        }
        [System.ComponentModel.Browsable(false)]
        public Page NextPage
        {
            get
            {
                // Skips work as in PreviousPage: in A, B (skipped), C, A.NextPage returns C.
                if (m_NextPage == null)
                {
                    return null;
                }
                else
                {
                    //check to if we need to skip this page
                    if (m_NextPage.SkipThisPage == true)
                    {
                        //we need to skip the next page
                        return m_NextPage.NextPage;
                    }
                    else
                    {
                        //the next page exists and there is no need to skip
                        return m_NextPage;
                    }
                }
            }
            // Setting NextPage also points the new page's previous link back here, so only
            // NextPage has to be assigned to build the chain. Assigning null leaves the old next
            // page still pointing back to this page.
            internal set
            {
                m_NextPage = value;
                if (value != null)
                {
                    value.m_PreviousPage = this;
                }
            }
        }
        /// <summary>
        /// determines where or not this page has a previous page
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public Boolean HasPreviousPage
        {
            // This uses the skip-aware PreviousPage, so a page whose only predecessors are all
            // skipped reports that it has none.
            get
            {
                return PreviousPage != null;
            }
        }
        /// <summary>
        /// determines where or not this page has a next page
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public Boolean HasNextPage
        {
            get
            {
                return NextPage != null;
            }
        }

        [System.ComponentModel.Browsable(false)]
        public Boolean SkipThisPage
        {
            get
            {
                return m_SkipThisPage;
            }
            set
            {
                m_SkipThisPage = value;
            }
        }

        /// <summary>
        /// determines where or not the content of this page is a match 
        /// with the content of the previous page. 
        /// this prevent useless refreshing
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public Boolean HasDataChanged
        {
            get { return m_HasDataChanged; }
            set { m_HasDataChanged = value; }
        }

        [System.ComponentModel.Browsable(false)]
        public Boolean IsDirty
        {
            get
            {
                return m_IsDirty;
            }
            set
            {
                m_IsDirty = value;
            }
        }
        [System.ComponentModel.Browsable(false)]
        public Boolean IsEditingTask
        {
            get
            {
                return m_IsEditingTask;
            }
            set
            {
                m_IsEditingTask = value;
            }
        }

        /// <summary>
        /// determines where or not validation has to be made when 'Back' is clicked.
        /// By default, validation will not be made. 
        /// Set this property to TRUE to have validation when 'Back' is clicked.
        /// </summary>
        public Boolean IsRequireValidationOnBack
        {
            get
            {
                return _isRequireValidationOnBack;
            }
            set
            {
                _isRequireValidationOnBack = value;
            }
        }
        #endregion

        /// <summary>
        /// Walks the raw links, ignoring SkipThisPage: forward first, then backward, and it returns
        /// the first match. The match must be on the exact type, so derived page types do not
        /// match. This page itself is never checked.
        /// </summary>
        public Page FindInstanceOf(Type PageType)
        {
            Page p = this.m_NextPage;
            while (p != null)
            {
                if (p.GetType().Equals(PageType))
                {
                    return p;
                }
                p = p.m_NextPage;
            }
            p = m_PreviousPage;
            while (p != null)
            {
                if (p.GetType().Equals(PageType))
                {
                    return p;
                }
                p = p.m_PreviousPage;
            }
            return null;
        }
        /// <summary>
        /// As the 'page' is just a view, some refresh may be needed when the view is loading
        /// </summary>
        public virtual void UpdateView()
        {
            // Overrides should call the base method so that HasDataChanged is cleared after the
            // refresh.
            m_HasDataChanged = false;
        }

        /// <summary>
        /// Called when the user click 'Back' or 'Next' button. 
        /// Used to validate the data once the view is validated previously so that the logic is untouched in the designer.
        /// The Error can also be raised in this method
        /// </summary>
        public virtual Boolean DoesPageContainValidData()
        {
            return true;
        }
        /// <summary>
        /// Update the input with the values changed
        /// </summary>
        public virtual void Update()
        {
            // Overrides should call the base method so that IsDirty is cleared once the input has
            // been written.
            m_IsDirty = false;
        }

        #region private methods


        /// <summary>
        /// Going back validates only when IsRequireValidationOnBack is set. Because the first page
        /// has no previous page, it always returns true.
        /// </summary>
        internal Boolean CanMoveBack()
        {
            //user can always click back on the very first page
            if (HasPreviousPage == false)
                return true;
            else
            {
                if (IsRequireValidationOnBack == false)
                {
                    return true;
                }
                return DoesPageContainValidData();
            }
        }
        /// <summary>
        /// On the last page this returns false without validating. "Last" means there is no later
        /// page that is not skipped.
        /// </summary>
        internal Boolean CanMoveNext()
        {
            //user can't click next on the very last page
            if (HasNextPage == false)
                return false;
            else
                return DoesPageContainValidData();
        }
        /// <summary>
        /// This mirrors CanMoveNext: finishing is allowed only where moving next is not, and only
        /// with valid data.
        /// </summary>
        internal Boolean CanFinish()
        {
            //user can only click finish on the very last page
            if (HasNextPage == true)
                return false;
            else
                return DoesPageContainValidData();
        }


        #endregion

        #region protected methods

        /// <summary>
        /// The page passes itself to subscribers. With no subscribers this does nothing.
        /// </summary>
        protected void RaiseStatusChanged()
        {
            if (this.StatusChanged != null)
            {
                this.StatusChanged((Page)this);
            }
        }
        /// <summary>
        /// Shows the error icon and also a modal warning. The control must be on a form, because
        /// FindForm() returning null makes the .Text access throw.
        /// </summary>
        protected void SetError(Control control, String Message)
        {
            this.errorProvider1.SetIconAlignment(control, ErrorIconAlignment.MiddleRight);
            this.errorProvider1.SetError(control, Message);


            MessageBox.Show(Message, control.FindForm().Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        protected void ClearError(Control control)
        {
            // An empty message removes the error icon for that control.
            this.errorProvider1.SetError(control, "");
        }
        protected String GetError(Control control)
        {
            return this.errorProvider1.GetError(control);
        }
        protected void ClearAllErrors()
        {
            this.errorProvider1.Clear();
        }
        #endregion

        protected override void Dispose(Boolean disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }

            System.Drawing.Font OldFont = this.Font;
            if (OldFont != null)
            {
                if (this.Font != null)
                {
                    this.Font.Dispose();
                    this.Font = null;
                }
                OldFont.Dispose();
                OldFont = null;
            }


            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// errorProvider1 is owned by components, so it is disposed through components in Dispose.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.errorProvider1 = new ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // errorProvider1
            // 
            this.errorProvider1.BlinkStyle = ErrorBlinkStyle.NeverBlink;
            this.errorProvider1.ContainerControl = this;
            // 
            // Page
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "Page";
            this.Size = new System.Drawing.Size(534, 230);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.ComponentModel.IContainer components;
    }
}

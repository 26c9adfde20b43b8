/*
 * Wires a WPF page to the controls declared in its markup. InitializeComponent loads the markup
 * resource once, and during that load WPF calls Connect with a numeric id for each tagged element.
 * Connect stores each element in its matching field and attaches the page's handlers for page
 * loading, combo box selection and button clicks. Those fields therefore stay null until
 * InitializeComponent has run.
 */
namespace Pelvera.FSMetaX
{
    using System;
    using MVVMSample;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Markup;

    public partial class FsMetaDataRequiredFileUI : Page, IComponentConnector
    {
        internal ComboBox combobox;
        internal ListView ExportListView;
        internal TextBox CustomPropertyNameTextBox;
        internal Button AddCustomPropertyButton;
        internal Button MoveRightButton;
        internal Button MoveLefttButton;
        internal ListView DetailsListView;
        internal TextBlock txtDragDropContent;
        internal Button MoveUpButton;
        internal Button MoveDownButton;
        internal Button RemoveCustomPropertyButton;
        internal Label Error;
        internal Button SecondpageWindow;
        /// <summary>
        /// Set before the load starts, so a repeated InitializeComponent call returns early instead
        /// of loading the markup into the page a second time.
        /// </summary>
        private bool _contentLoaded;

        /// <summary>
        /// Must run before any of the control fields are read, because the fields are filled only
        /// by Connect while Application.LoadComponent processes the markup.
        /// </summary>
        public void InitializeComponent()
        {
            if (_contentLoaded)
            {
                return;
            }
            _contentLoaded = true;
            Uri resourceLocator = new Uri(StringTable.StringAt9546Len116(), UriKind.Relative);
            Application.LoadComponent(this, resourceLocator);
        }

        /// <summary>
        /// Each id matches one element in the loaded markup, and the cast throws
        /// InvalidCastException if the element at that id has a different type.
        /// </summary>
        void IComponentConnector.Connect(int connectionId, object target)
        {
            switch (connectionId)
            {
                // Id 1 is the page itself, so Page_Loaded runs each time the page raises Loaded.
                case 1:
                    ((FsMetaDataRequiredFileUI)target).Loaded += new RoutedEventHandler(Page_Loaded);
                    return;
                case 2:
                    combobox = (ComboBox)target;
                    combobox.SelectionChanged += new SelectionChangedEventHandler(combobox_SelectionChanged);
                    return;
                // The list views, text box, text block and label are only stored, with no handler
                // attached.
                case 3:
                    ExportListView = (ListView)target;
                    return;
                case 4:
                    CustomPropertyNameTextBox = (TextBox)target;
                    return;
                case 5:
                    AddCustomPropertyButton = (Button)target;
                    AddCustomPropertyButton.Click += new RoutedEventHandler(AddCustomPropertyButton_Click);
                    return;
                case 6:
                    MoveRightButton = (Button)target;
                    MoveRightButton.Click += new RoutedEventHandler(MoveRightButton_Click);
                    return;
                case 7:
                    MoveLefttButton = (Button)target;
                    MoveLefttButton.Click += new RoutedEventHandler(MoveLefttButton_Click);
                    return;
                case 8:
                    DetailsListView = (ListView)target;
                    return;
                case 9:
                    txtDragDropContent = (TextBlock)target;
                    return;
                case 10:
                    MoveUpButton = (Button)target;
                    MoveUpButton.Click += new RoutedEventHandler(MoveUpButton_Click);
                    return;
                case 11:
                    MoveDownButton = (Button)target;
                    MoveDownButton.Click += new RoutedEventHandler(MoveDownButton_Click);
                    return;
                case 12:
                    RemoveCustomPropertyButton = (Button)target;
                    RemoveCustomPropertyButton.Click += new RoutedEventHandler(RemoveCustomPropertyButton_Click);
                    return;
                case 13:
                    Error = (Label)target;
                    return;
                case 14:
                    SecondpageWindow = (Button)target;
                    SecondpageWindow.Click += new RoutedEventHandler(SecondpageWindow_Click);
                    return;
                // An id with no matching case also marks the content as loaded, so a later
                // InitializeComponent call returns without loading.
                default:
                    _contentLoaded = true;
                    return;
            }
        }
    }
}

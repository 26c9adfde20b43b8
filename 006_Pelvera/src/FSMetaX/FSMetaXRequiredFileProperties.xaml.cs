/*
 * A WPF page that, once loaded, takes the main window's ProjectViewModel as its own DataContext,
 * makes the main window's browseBack control visible and fills a combo box with entries read one
 * by one from StringTable. A change of selection in that combo box passes control to
 * ComboboxContinue. Any exception that call raises is turned into a message box, so it never
 * leaves the event handler. The class also keeps, for each name suffix, one Lhs/Rhs pair of int
 * fields and one list of strings, plus a public list of User objects and a public SelectedComboBox
 * string.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using Pelvera.FSMetaX;
using MVVMSample;
using MVVMSample.ViewModel;

namespace Pelvera.FSMetaX
{
    /// <summary>
    /// Interaction logic for RequiredFileProperties.xaml
    /// </summary>
    public partial class FSMetaXRequiredFileProperties : Page
    {
        /// <summary>
        /// Public and given no initializer, so it holds null until some code assigns it.
        /// </summary>
        public string SelectedComboBox;
        /// <summary>
        /// From here on, each name suffix has one Lhs and one Rhs int. Like all int fields they
        /// start at 0, so 0 is also the value of any pair that has not been assigned.
        /// </summary>
        int ComboboxGeneralLhs;
        int ComboboxGeneralRhs;
        int ComboboxDocLhs;
        int ComboboxDocRhs;
        int ComboboxXlsLhs;
        int ComboboxXlsRhs;
        int ComboboxxlsxLhs;
        int ComboboxxlsxRhs;
        int ComboboxpptLhs;
        int ComboboxpptRhs;
        int ComboboxdocxLhs;
        int ComboboxdocxRhs;
        int ComboboxpptxLhs;
        int ComboboxpptxRhs;
        int ComboboxemfLhs;
        int ComboboxemfRhs;
        int ComboboxwmfLhs;
        int ComboboxwmfRhs;
        int ComboboxicoLhs;
        int ComboboxicoRhs;
        int ComboboxwmaLhs;
        int ComboboxwmaRhs;
        int ComboboxwmvLhs;
        int ComboboxwmvRhs;
        int Comboboxmp3Lhs;
        int Comboboxmp3Rhs;
        int ComboboxpdfLhs;
        int ComboboxpdfRhs;
        int ComboboxjpgLhs;
        int ComboboxjpgRhs;
        int ComboboxtifLhs;
        int ComboboxtifRhs;
        int ComboboxpngLhs;
        int ComboboxpngRhs;
        int ComboboxgifLhs;
        int ComboboxgifRhs;
        int ComboboxbmpLhs;
        int ComboboxbmpRhs;
        int ComboboxemlLhs;
        int ComboboxemlRhs;
        int ComboboxmsgLhs;
        int ComboboxmsgRhs;
        int ComboboxppsLhs;
        int ComboboxppsRhs;
        int ComboboxoftLhs;
        int ComboboxoftRhs;
        int ComboboxpsdLhs;
        int ComboboxpsdRhs;
        int ComboboxaiLhs;
        int ComboboxaiRhs;
        int ComboboxpotxLhs;
        int ComboboxpotxRhs;
        int ComboboxdotxLhs;
        int ComboboxdotxRhs;
        int ComboboxppsxLhs;
        int ComboboxppsxRhs;
        int ComboboxxltxLhs;
        int ComboboxxltxRhs;
        int ComboboxpotLhs;
        int ComboboxpotRhs;
        int ComboboxdotLhs;
        int ComboboxdotRhs;
        int ComboboxdotmLhs;
        int ComboboxdotmRhs;
        int ComboboxdocmLhs;
        int ComboboxdocmRhs;
        int ComboboxxlsmLhs;
        int ComboboxxlsmRhs;
        int ComboboxxlsbLhs;
        int ComboboxxlsbRhs;
        int ComboboxxltmLhs;
        int ComboboxxltmRhs;
        int ComboboxurlLhs;
        int ComboboxurlRhs;
        int ComboboxmhtLhs;
        int ComboboxmhtRhs;
        int ComboboxzipLhs;
        int ComboboxzipRhs;
        int ComboboxxpsLhs;
        int ComboboxxpsRhs;
        int ComboboxodgLhs;
        int ComboboxodgRhs;
        int ComboboxodtLhs;
        int ComboboxodtRhs;
        int ComboboxodpLhs;
        int ComboboxodpRhs;
        int ComboboxodsLhs;
        int ComboboxodsRhs;
        int ComboboxottLhs;
        int ComboboxottRhs;
        int ComboboxvsdLhs;
        int ComboboxvsdRhs;
        int ComboboxvssLhs;
        int ComboboxvssRhs;
        int ComboboxfolderLhs;
        int ComboboxfolderRhs;
        /// <summary>
        /// Public and created together with the page, so outside code can add User objects to it at
        /// once without checking for null. Unlike the lists below, its elements are User objects,
        /// not strings.
        /// </summary>
        public List<User> items = new List<User>();
        /// <summary>
        /// Each suffix list is created empty when the page is built, so it is non-null from
        /// construction on unless it is reassigned. MoveLefttButtonGeneral sits among them and has
        /// the same type and starting state.
        /// </summary>
        List<string> ExportListViewGeneral = new List<string>();
        List<string> ExportListViewdoc = new List<string>();
        List<string> MoveLefttButtonGeneral = new List<string>();
        List<string> ExportListViewxls = new List<string>();
        List<string> ExportListViewxlsx = new List<string>();
        List<string> ExportListViewppt = new List<string>();
        List<string> ExportListViewdocx = new List<string>();
        List<string> ExportListViewpptx = new List<string>();
        List<string> ExportListViewemf = new List<string>();
        List<string> ExportListViewwmf = new List<string>();
        List<string> ExportListViewico = new List<string>();
        List<string> ExportListViewwma = new List<string>();
        List<string> ExportListViewwmv = new List<string>();
        List<string> ExportListViewmp3 = new List<string>();
        List<string> ExportListViewpdf = new List<string>();
        List<string> ExportListViewjpg = new List<string>();
        List<string> ExportListViewtif = new List<string>();
        List<string> ExportListViewpng = new List<string>();
        List<string> ExportListViewgif = new List<string>();
        List<string> ExportListViewbmp = new List<string>();
        List<string> ExportListVieweml = new List<string>();
        List<string> ExportListViewmsg = new List<string>();
        List<string> ExportListViewpps = new List<string>();
        List<string> ExportListViewoft = new List<string>();
        List<string> ExportListViewpsd = new List<string>();
        List<string> ExportListViewai = new List<string>();
        List<string> ExportListViewpotx = new List<string>();
        List<string> ExportListViewdotx = new List<string>();
        List<string> ExportListViewppsx = new List<string>();
        List<string> ExportListViewxltx = new List<string>();
        List<string> ExportListViewpot = new List<string>();
        List<string> ExportListViewdot = new List<string>();
        List<string> ExportListViewdotm = new List<string>();
        List<string> ExportListViewdocm = new List<string>();
        List<string> ExportListViewxlsm = new List<string>();
        List<string> ExportListViewxlsb = new List<string>();
        List<string> ExportListViewxltm = new List<string>();
        List<string> ExportListViewurl = new List<string>();
        List<string> ExportListViewmht = new List<string>();
        List<string> ExportListViewzip = new List<string>();
        List<string> ExportListViewxps = new List<string>();
        List<string> ExportListViewodg = new List<string>();
        List<string> ExportListViewodt = new List<string>();
        List<string> ExportListViewodp = new List<string>();
        List<string> ExportListViewods = new List<string>();
        List<string> ExportListViewott = new List<string>();
        List<string> ExportListViewvsd = new List<string>();
        List<string> ExportListViewvss = new List<string>();
        List<string> ExportListViewfolder = new List<string>();

        /// <summary>
        /// Field initializers, including every list above, run before this body, so all lists
        /// already exist when the XAML is loaded.
        /// </summary>
        public FSMetaXRequiredFileProperties()
        {
            // Builds the elements declared in the page's XAML, among them combobox. Touching
            // combobox before this call would find the field still null.
            this.InitializeComponent();
        }

        /// <summary>
        /// Its signature matches a RoutedEventHandler. It needs Application.Current.MainWindow to
        /// be an FSMetaXMainFrameWindow whose DataContext is a ProjectViewModel, because the method
        /// builds on both.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // The "as" cast gives null rather than throwing when the main window is of another
            // type. In that case the next line throws a NullReferenceException when it reads
            // obj.DataContext.
            FSMetaXMainFrameWindow obj = System.Windows.Application.Current.MainWindow as FSMetaXMainFrameWindow;
            // If the main window's DataContext is not a ProjectViewModel, this cast also yields
            // null, and the page then gets a null DataContext.
            ProjectViewModel objViewModel = obj.DataContext as ProjectViewModel;
            // The page and the main window now share one view model instance, so bindings on both
            // act on the same object.
            this.DataContext = objViewModel;
            // The page changes the main window's browseBack element directly, which leaves it
            // shown after the page has loaded.
            obj.browseBack.Visibility = Visibility.Visible;
            combobox.SelectedIndex = 0;
            // Items.Add appends, so each entry's index follows the order of these calls, offset by
            // any items already in the combo box. Moving, inserting or removing a line shifts the
            // index of every entry after it, and any code that goes by SelectedIndex depends on
            // that.
            combobox.Items.Add(StringTable.TextEnDescender());
            combobox.Items.Add(StringTable.TextEnDescenderSmall());
            combobox.Items.Add(StringTable.TextStraightU());
            combobox.Items.Add(StringTable.TextStraightUStroke());
            combobox.Items.Add(StringTable.StringAt5670Len8());
            combobox.Items.Add(StringTable.TextShhaSmall());
            combobox.Items.Add(StringTable.TextStraightUSmall());
            combobox.Items.Add(StringTable.TextStraightUStrokeSmall());
            combobox.Items.Add(StringTable.StringAt5670Len10());
            combobox.Items.Add(StringTable.StringAt126Len8());
            combobox.Items.Add(StringTable.StringAt3874Len8());
            combobox.Items.Add(StringTable.StringAt5050Len10());
            combobox.Items.Add(StringTable.StringAt4738Len10());
            combobox.Items.Add(StringTable.StringAt4552Len10());
            combobox.Items.Add(StringTable.StringAt13098Len10());
            combobox.Items.Add(StringTable.StringAt4060Len10());
            combobox.Items.Add(StringTable.StringAt3874Len10());
            combobox.Items.Add(StringTable.StringAt3594Len10());
            combobox.Items.Add(StringTable.StringAt12408Len8());
            combobox.Items.Add(StringTable.StringAt12238Len8());
            combobox.Items.Add(StringTable.StringAt3108Len8());
            combobox.Items.Add(StringTable.StringAt2874Len8());
            combobox.Items.Add(StringTable.StringAt5296Len8());
            combobox.Items.Add(StringTable.StringAt2592Len8());
            combobox.Items.Add(StringTable.StringAt11196Len8());
            combobox.Items.Add(StringTable.TextSchwaSmall());
            combobox.Items.Add(StringTable.StringAt2012Len8());
            combobox.Items.Add(StringTable.StringAt1934Len6());
            combobox.Items.Add(StringTable.TextBarredO());
            combobox.Items.Add(StringTable.TextBarredOSmall());
            combobox.Items.Add(StringTable.StringAt1488Len8());
            combobox.Items.Add(StringTable.StringAt1316Len8());
            combobox.Items.Add(StringTable.StringAt1156Len8());
            combobox.Items.Add(StringTable.TextHaDescender());
            combobox.Items.Add(StringTable.TextHaDescenderSmall());
            combobox.Items.Add(StringTable.TextCheStroke());
            combobox.Items.Add(StringTable.StringAt204Len8());
            combobox.Items.Add(StringTable.StringAt118Len8());
            combobox.Items.Add(StringTable.StringAt15998Len8());
            combobox.Items.Add(StringTable.StringAt15874Len8());
            combobox.Items.Add(StringTable.StringAt15778Len8());
            combobox.Items.Add(StringTable.StringAt15552Len8());
            combobox.Items.Add(StringTable.StringAt15458Len8());
            combobox.Items.Add(StringTable.TextCheStrokeSmall());
            combobox.Items.Add(StringTable.TextShha());
            combobox.Items.Add(StringTable.TextSchwa());
        }
        /// <summary>
        /// Runs whenever the combo box selection changes. All the work is left to ComboboxContinue,
        /// and this handler only catches failures from it.
        /// </summary>
        private void combobox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // Called on every selection change with no arguments, so whatever it needs it must
                // read from the page's own state, for example the combo box or the fields above.
                ComboboxContinue();
            }
            catch
            {
                // The catch has no exception type, so any exception from ComboboxContinue ends up
                // here. Its details are dropped, and the user sees only the fixed text from
                // StringTable while the page stays open.
                MessageBox.Show(StringTable.StringAt10448Len62());
            }
        }
        
    }
}

/*
 * Builds a page whose combobox is filled with file-type labels taken from StringTable, and which
 * shares its data context with the options object passed to the constructor. The constructor
 * stores that options object, reuses its DataContext so this page's bindings read the same model,
 * and then adds the labels in a fixed order. When the selection changes, the handler keeps the
 * chosen label in SelectedComboBox and compares it against a set of StringTable values. A match
 * enables the custom-property name textbox and anything else disables it; in both cases
 * ComboboxContinue is called afterwards. The per-type lists and integer pairs declared below are
 * set up here for the rest of the class.
 */
#region NameSpaceUsed
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using System.IO;
using MVVMSample;
using System.Windows.Threading;
#endregion

namespace Pelvera.FSMetaX
{
    /// <summary>
    /// Interaction logic for FsMetaDataRequiredFileUI.xaml
    /// </summary>
    public partial class FsMetaDataRequiredFileUI : System.Windows.Controls.Page
    {

        
        #region Field

        /// <summary>
        /// Created empty together with the page, so code reading it before anything is added sees
        /// zero entries rather than null; being public, it can be changed from outside the class.
        /// </summary>
        public List<User> items = new List<User>();
        /// <summary>
        /// Holds the text form of the combobox's selected value, written at the start of the
        /// selection handler. The handler then checks it with ordinal, case-sensitive string
        /// equality against StringTable results, so a label only matches when it is character for
        /// character identical.
        /// </summary>
        public string SelectedComboBox;

        /// <summary>
        /// PreOptions Data's
        /// </summary>
        private FSMetaXSourceFolderAndExportOptions _fsMetaXFirst;

        #endregion

        #region MSOFFICECustomPropertyAdd
        // Doc
        private List<string> ExportListViewGeneral = new List<string>();
        /// <summary>
        /// Each per-type list is created empty by its field initializer before the constructor body
        /// runs. Any method that adds to one of them can therefore rely on it not being null, and
        /// each list starts with a Count of zero.
        /// </summary>
        private List<string> ExportListViewdoc = new List<string>();
        /// <summary>
        /// Initialised empty in the same way as the export lists, so it is ready to receive entries
        /// as soon as the page exists.
        /// </summary>
        private List<string> MoveLefttButtonGeneral = new List<string>();
 
        //Excel xls
        private List<string> ExportListViewxls = new List<string>();
        //Excel xlsx
        private List<string> ExportListViewxlsx = new List<string>();
        //ppt
        private List<string> ExportListViewppt = new List<string>();
        //docx
        private List<string> ExportListViewdocx = new List<string>();
        //pptx
        private List<string> ExportListViewpptx = new List<string>();
        //emf
        private List<string> ExportListViewemf = new List<string>();
        //wmf
        private List<string> ExportListViewwmf = new List<string>();
        //ico
        private List<string> ExportListViewico = new List<string>();
        //wma
        private List<string> ExportListViewwma = new List<string>();
        //wmv
        private List<string> ExportListViewwmv = new List<string>();
        //mp3
        private List<string> ExportListViewmp3 = new List<string>();
        #endregion

        #region ImageCustomPropertyAdd
        //pdf
        private List<string> ExportListViewpdf = new List<string>();
        //jpg
        private List<string> ExportListViewjpg = new List<string>();
        //tif
        private List<string> ExportListViewtif = new List<string>();
        //png
        private List<string> ExportListViewpng = new List<string>();
        //gif
        private List<string> ExportListViewgif = new List<string>();
        //bmp
        private List<string> ExportListViewbmp = new List<string>();
        //eml
        private List<string> ExportListVieweml = new List<string>();
        //msg
        private List<string> ExportListViewmsg = new List<string>();
        //pps
        private List<string> ExportListViewpps = new List<string>();
        //oft
        private List<string> ExportListViewoft = new List<string>();
        //PSD
        private List<string> ExportListViewpsd = new List<string>();
        //AI
        private List<string> ExportListViewai = new List<string>();
        //POTX
        private List<string> ExportListViewpotx = new List<string>();
        //dotx
        private List<string> ExportListViewdotx = new List<string>();
        //ppsx
        private List<string> ExportListViewppsx = new List<string>();
        //xltx
        private List<string> ExportListViewxltx = new List<string>();
        //pot
        private List<string> ExportListViewpot = new List<string>();
        //dot
        private List<string> ExportListViewdot = new List<string>();
        //dotm
        private List<string> ExportListViewdotm = new List<string>();
        //docm
        private List<string> ExportListViewdocm = new List<string>();
        //xlsm
        private List<string> ExportListViewxlsm = new List<string>();
        //xlsb
        private List<string> ExportListViewxlsb = new List<string>();
        //xltm
        private List<string> ExportListViewxltm = new List<string>();
        #endregion

        #region AdditionalCustomPropertyAdd
        //url
        private List<string> ExportListViewurl = new List<string>();
        //mht
        private List<string> ExportListViewmht = new List<string>();
        //zip
        private List<string> ExportListViewzip = new List<string>();
        //xps
        private List<string> ExportListViewxps = new List<string>();
        //odg
        private List<string> ExportListViewodg = new List<string>();
        //odt
        private List<string> ExportListViewodt = new List<string>();
        //odp
        private List<string> ExportListViewodp = new List<string>();
        //ods
        private List<string> ExportListViewods = new List<string>();
        //ott
        private List<string> ExportListViewott = new List<string>();
        //vsd
        private List<string> ExportListViewvsd = new List<string>();
        //vss
        private List<string> ExportListViewvss = new List<string>();
        #endregion

        #region FolderCustomPropertyAdd
        //folder
        private List<string> ExportListViewfolder = new List<string>();
        #endregion

        #region Hotkeys
        /// <summary>
        /// These integers come in Lhs/Rhs pairs, one pair per file-type label grouped above, plus
        /// the general pair here. As plain int fields they all start at zero until some code
        /// assigns them.
        /// </summary>
        private int ComboboxGeneralLhs;
        private int ComboboxGeneralRhs;
        //doc
        private int ComboboxDocLhs;
        /// <summary>
        /// Same zero-initialised pattern as the general pair; each later Lhs/Rhs pair follows it
        /// for its own label.
        /// </summary>
        private int ComboboxDocRhs;
        //xls
        private int ComboboxXlsLhs;
        private int ComboboxXlsRhs;
        //xlsx
        private int ComboboxxlsxLhs;
        private int ComboboxxlsxRhs;
        //ppt
        private int ComboboxpptLhs;
        private int ComboboxpptRhs;
        //docx
        private int ComboboxdocxLhs;
        private int ComboboxdocxRhs;
        //pptx
        private int ComboboxpptxLhs;
        private int ComboboxpptxRhs;
        //emf
        private int ComboboxemfLhs;
        private int ComboboxemfRhs;
        //wmf
        private int ComboboxwmfLhs;
        private int ComboboxwmfRhs;
        //ico
        private int ComboboxicoLhs;
        private int ComboboxicoRhs;
        //wma
        private int ComboboxwmaLhs;
        private int ComboboxwmaRhs;
        //wmv
        private int ComboboxwmvLhs;
        private int ComboboxwmvRhs;
        //mp3
        private int Comboboxmp3Lhs;
        private int Comboboxmp3Rhs;
        //pdf
        private int ComboboxpdfLhs;
        private int ComboboxpdfRhs;
        //jpg
        private int ComboboxjpgLhs;
        private int ComboboxjpgRhs;
        //tif
        private int ComboboxtifLhs;
        private int ComboboxtifRhs;
        //png
        private int ComboboxpngLhs;
        private int ComboboxpngRhs;
        //gif
        private int ComboboxgifLhs;
        private int ComboboxgifRhs;
        //bmp
        private int ComboboxbmpLhs;
        private int ComboboxbmpRhs;
        //eml
        private int ComboboxemlLhs;
        private int ComboboxemlRhs;
        //msg
        private int ComboboxmsgLhs;
        private int ComboboxmsgRhs;
        //pps
        private int ComboboxppsLhs;
        private int ComboboxppsRhs;
        //oft
        private int ComboboxoftLhs;
        private int ComboboxoftRhs;
        //psd
        private int ComboboxpsdLhs;
        private int ComboboxpsdRhs;
        //ai
        private int ComboboxaiLhs;
        private int ComboboxaiRhs;
        //potx
        private int ComboboxpotxLhs;
        private int ComboboxpotxRhs;
        //dotx
        private int ComboboxdotxLhs;
        private int ComboboxdotxRhs;
        //ppsx
        private int ComboboxppsxLhs;
        private int ComboboxppsxRhs;
        //xltx
        private int ComboboxxltxLhs;
        private int ComboboxxltxRhs;
        //pot
        private int ComboboxpotLhs;
        private int ComboboxpotRhs;
        //dot
        private int ComboboxdotLhs;
        private int ComboboxdotRhs;
        //dotm
        private int ComboboxdotmLhs;
        private int ComboboxdotmRhs;
        //docm
        private int ComboboxdocmLhs;
        private int ComboboxdocmRhs;
        //xlsm
        private int ComboboxxlsmLhs;
        private int ComboboxxlsmRhs;
        //xlsb
        private int ComboboxxlsbLhs;
        private int ComboboxxlsbRhs;
        //xltm
        private int ComboboxxltmLhs;
        private int ComboboxxltmRhs;
        //url
        private int ComboboxurlLhs;
        private int ComboboxurlRhs;
        //mht
        private int ComboboxmhtLhs;
        private int ComboboxmhtRhs;
        //zip
        private int ComboboxzipLhs;
        private int ComboboxzipRhs;
        //xps
        private int ComboboxxpsLhs;
        private int ComboboxxpsRhs;
        //odg
        private int ComboboxodgLhs;
        private int ComboboxodgRhs;
        //odt
        private int ComboboxodtLhs;
        private int ComboboxodtRhs;
        //odp
        private int ComboboxodpLhs;
        private int ComboboxodpRhs;
        //ods
        private int ComboboxodsLhs;
        private int ComboboxodsRhs;
        //ott
        private int ComboboxottLhs;
        private int ComboboxottRhs;
        //vsd
        private int ComboboxvsdLhs;
        private int ComboboxvsdRhs;
        //vss
        private int ComboboxvssLhs;
        private int ComboboxvssRhs;
        //folder
        private int ComboboxfolderLhs;
        private int ComboboxfolderRhs;
        #endregion

        /// <summary>
        /// FSMetaXMetaDataExport
        /// </summary>
        private FSMetaXMetaDataExport _redirect;

        /// <summary>
        /// FS MetaX Core GUI - Dll Custom Property Path Selection
        /// </summary>
        public FsMetaDataRequiredFileUI(FSMetaXSourceFolderAndExportOptions fsMetaXSourceFolderAndExportOptions)
        {
            // Must run before anything else in the constructor, because it creates the
            // XAML-declared controls such as combobox and CustomPropertyNameTextBox; touching them
            // earlier would hit null references. The Add calls that follow set the item order: the
            // FileTypeGeneral label becomes index 0 and FileTypeDoc index 1. The remaining labels
            // follow in the order of the calls, so inserting or moving a call shifts the index of
            // every entry after it.
            InitializeComponent();

            // Disable the custom-properties textbox
            CustomPropertyNameTextBox.IsEnabled = false;

            #region  UserControlData
            // Push data to the public data-model used in FsMetaSourceFolderAndExportOptionsUi.xaml.cs
            _fsMetaXFirst = fsMetaXSourceFolderAndExportOptions;
            // Data Binding - DataContex
            this.DataContext = _fsMetaXFirst.DataContext;
            // Default selection for combobox file-types updating CustomPropertyList
            combobox.SelectedIndex = 0;
            #endregion
            
            #region  AllFullFiles
            // General
            combobox.Items.Add(StringTable.FileTypeGeneral());
            //Doc
            combobox.Items.Add(StringTable.FileTypeDoc());
            //Excel xls
            combobox.Items.Add(StringTable.FileTypeXls());
            //Excel xlsx
            combobox.Items.Add(StringTable.FileTypeXlsx());
            //ppt
            combobox.Items.Add(StringTable.StringAt5670Len8());
            //docx
            combobox.Items.Add(StringTable.FileTypeDocx());
            //pptx
            combobox.Items.Add(StringTable.FileTypePptx());
            //emf
            combobox.Items.Add(StringTable.FileTypeEmf());
            //wmf
            combobox.Items.Add(StringTable.StringAt5670Len10());
            //ico
            combobox.Items.Add(StringTable.StringAt126Len8());
            //wma
            combobox.Items.Add(StringTable.StringAt3874Len8());
            //wmv
            combobox.Items.Add(StringTable.StringAt5050Len10());
            //mp3
            combobox.Items.Add(StringTable.StringAt4738Len10());
            //pdf
            combobox.Items.Add(StringTable.StringAt4552Len10());
            //jpg
            combobox.Items.Add(StringTable.StringAt13098Len10());
            //tif
            combobox.Items.Add(StringTable.StringAt4060Len10());
            //png
            combobox.Items.Add(StringTable.StringAt3874Len10());
            //gif
            combobox.Items.Add(StringTable.StringAt3594Len10());
            //bmp
            combobox.Items.Add(StringTable.StringAt12408Len8());
            //eml
            combobox.Items.Add(StringTable.StringAt12238Len8());
            //msg
            combobox.Items.Add(StringTable.StringAt3108Len8());
            //pps
            combobox.Items.Add(StringTable.StringAt2874Len8());
            //oft
            combobox.Items.Add(StringTable.StringAt5296Len8());
            //psd
            combobox.Items.Add(StringTable.StringAt2592Len8());
            //ai
            combobox.Items.Add(StringTable.StringAt11196Len8());
            //potx
            combobox.Items.Add(StringTable.FileTypePotx());
            //dotx
            combobox.Items.Add(StringTable.StringAt2012Len8());
            //ppsx
            combobox.Items.Add(StringTable.StringAt1934Len6());
            //xltx
            combobox.Items.Add(StringTable.FileTypeXltx());
            //pot
            combobox.Items.Add(StringTable.FileTypePot());
            //dot
            combobox.Items.Add(StringTable.StringAt1488Len8());
            //dotm
            combobox.Items.Add(StringTable.StringAt1316Len8());
            //docm
            combobox.Items.Add(StringTable.StringAt1156Len8());
            //xlsm
            combobox.Items.Add(StringTable.FileTypeXlsm());
            //xlsb
            combobox.Items.Add(StringTable.FileTypeXlsb());
            //xltm
            combobox.Items.Add(StringTable.FileTypeXltm());
            //url
            combobox.Items.Add(StringTable.StringAt204Len8());
            //mht
            combobox.Items.Add(StringTable.StringAt118Len8());
            //zip
            combobox.Items.Add(StringTable.StringAt15998Len8());
            //xps
            combobox.Items.Add(StringTable.StringAt15874Len8());
            //odg
            combobox.Items.Add(StringTable.StringAt15778Len8());
            //odt
            combobox.Items.Add(StringTable.StringAt15552Len8());
            //odp
            combobox.Items.Add(StringTable.StringAt15458Len8());
            //ods
            combobox.Items.Add(StringTable.FileTypeOds());
            //ott
            combobox.Items.Add(StringTable.FileTypeOtt());
            //vsd
            combobox.Items.Add(StringTable.FileTypeVsd());
            #endregion
        }

        
        /// <summary>
        /// CellectionBagCustomProperty
        /// </summary>
        private void combobox_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            // Every exception raised while reading the selection or deciding the textbox state is
            // caught and dropped. For example, if SelectedValue is null, the ToString call throws
            // before anything changes. SelectedComboBox then keeps its previous label, the textbox
            // keeps its previous IsEnabled value and ComboboxContinue is not called for that
            // event.
            try
            {
                // SelectedValue is taken as-is and turned into a string, so the comparisons below
                // work on whatever text the selected item produces. For the labels added in the
                // constructor, that is the string StringTable returned when the item was added.
                // Worked case: selecting the entry added from FileTypeDoc() gives a string equal
                // to FileTypeDoc(), so the first comparison succeeds and the enabling branch runs.
                // Selecting the entry added from FileTypeGeneral() is not tested by name in the
                // condition. It reaches the else branch unless its text equals one of the listed
                // values.
                SelectedComboBox = combobox.SelectedValue.ToString();

                // Disable or Enable the custom-properties textbox
                if (SelectedComboBox == StringTable.FileTypeDoc()
                   || SelectedComboBox == StringTable.FileTypeXls()
                   || SelectedComboBox == StringTable.FileTypePptx()
                   || SelectedComboBox == StringTable.FileTypeXlsx()
                   || SelectedComboBox == StringTable.FileTypeEmf()
                   || SelectedComboBox == StringTable.FileTypeDocx()
                   || SelectedComboBox == StringTable.FileTypePotx()
                   || SelectedComboBox == StringTable.StringAt5670Len8()
                   || SelectedComboBox == StringTable.StringAt5050Len10()
                   || SelectedComboBox == StringTable.StringAt13098Len10()
                   || SelectedComboBox == StringTable.StringAt5670Len10()
                   || SelectedComboBox == StringTable.StringAt4738Len10()
                   || SelectedComboBox == StringTable.StringAt126Len8()
                   || SelectedComboBox == StringTable.StringAt3874Len8()
                   || SelectedComboBox == StringTable.StringAt3874Len10()
                   || SelectedComboBox == StringTable.StringAt4060Len10()
                   || SelectedComboBox == StringTable.StringAt14470Len10()
                   || SelectedComboBox == StringTable.StringAt3594Len10()
                   || SelectedComboBox == StringTable.StringAt4552Len10())
                {
                    // Enabling the textbox lets the user type a custom property name for the
                    // chosen file type. It is set before ComboboxContinue so that the call already
                    // sees the updated enabled state.
                    CustomPropertyNameTextBox.IsEnabled = true;
                    // Called only after IsEnabled has been set, so the work that follows a
                    // selection change always sees the textbox state that matches the new label.
                    // Moving this call above the assignment would let it see the previous label's
                    // state instead.
                    ComboboxContinue();
                }
                else
                {
                    // Any label not in the condition, including the entry added first, leaves the
                    // textbox disabled. This matches the state the constructor sets before any
                    // selection is made, so the page begins and returns to the same disabled state
                    // for these labels.
                    CustomPropertyNameTextBox.IsEnabled = false;
                    // Called in this branch too, so the follow-up step runs on every successful
                    // selection change whatever the label. Only the textbox's enabled state
                    // differs between the two branches.
                    ComboboxContinue();
                }
            }
            catch (Exception)
            {
                
            }
        }
    }
}

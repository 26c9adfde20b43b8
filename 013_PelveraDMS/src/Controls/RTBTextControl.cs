/*
 * A formula editor built on a RichTextBox that re-tokenizes and recolors the text on every change,
 * marks unknown names before a bracket in red, and offers a drop-down of matching names. Key
 * handlers record the caret offset in position, and DoFormating uses it to gather the partial word
 * before the caret into searchingText. Outside quotes that word is matched against functions;
 * inside quotes it is matched against the property names built by LoadPropertyList. Picking a
 * suggestion replaces the partial word through ReplaceSelectionWith. isSearch is cleared just
 * before such programmatic edits so the next DoFormating does not reopen the list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace Pelvera.DMS.Controls
{
    public class RTBTextControl : UserControl
    {
        private Random random;
        /// <summary>
        /// Caret offset taken in RTB_KeyPress, which WinForms raises before the typed character is
        /// inserted, so the new character sits at this offset when TextChanged runs.
        /// </summary>
        private int position;
        /// <summary>
        /// Tokens from the latest DoFormating pass; CheckFormula and RTB_KeyUp read them, and
        /// RTB_KeyUp checks them for null because it can run before any text change.
        /// </summary>
        private List<TextToken> tokens;
        private IContainer components;
        private RichTextBox RTB;
        private ImageList imageList1;
        private ToolTip toolTip1;
        private ColumnHeader columnHeader1;
        private ListView SuggestionsList;

        /// <summary>
        /// Searched by a case-insensitive regex in DoFormating to find suggestions;
        /// ShowSuggestionsList also checks the first list item against it to choose between two
        /// height rules.
        /// </summary>
        private string functions = u.fz();
        /// <summary>
        /// Names that IsCorrectFormula accepts, compared without regard to case.
        /// </summary>
        private string[] formulaList = new string[] { u.ga(), u.gb(), u.gc(), u.gd(), u.ge(), u.gf(), u.gg(), u.gh(), u.gi(), u.gj(), u.gk(), u.gl(), u.gm(), u.di() };
        private string searchingText = "";
        private ColumnManagerSettings _columnManager = new ColumnManagerSettings();
        private List<string> properties = new List<string>();
        /// <summary>
        /// One-shot switch: when false, the next DoFormating skips the suggestion search and sets
        /// it back to true.
        /// </summary>
        private bool isSearch = true;

        /// <summary>
        /// Reads and writes the inner RichTextBox directly, so setting it raises TextChanged and
        /// runs DoFormating.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Always)]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Bindable(true)]
        public override string Text
        {
            get
            {
                return RTB.Text;
            }
            set
            {
                RTB.Text = value;
            }
        }

        /// <summary>
        /// Subscriptions are forwarded to the inner RichTextBox, so handlers are called with that
        /// box as sender, not with this control.
        /// </summary>
        [Browsable(true)]
        public new event EventHandler TextChanged
        {
            add
            {
                RTB.TextChanged += value;
            }
            remove
            {
                RTB.TextChanged -= value;
            }
        }

        public RTBTextControl()
        {
            random = new Random();
            InitializeComponent();
        }

        /// <summary>
        /// Inserts a chosen name plus the string from u.fe() at the selection, then moves the caret
        /// back one character. isSearch is cleared first so the TextChanged raised by the insertion
        /// does not reopen the suggestion list.
        /// </summary>
        public void SetFunctionValue(string functionName)
        {
            isSearch = false;
            string function = functionName;
            ReplaceSelectionWith(function + u.fe());
            RTB.SelectionStart = RTB.SelectionStart - 1;
            SuggestionsList.Visible = false;
            RTB.Focus();
            searchingText = "";
        }

        /// <summary>
        /// When the text equals the initial text set in InitializeComponent, the caret goes to
        /// offset 1. Otherwise it goes just after the last open bracket, so for text "a(b(c))" it
        /// lands at 4. With no bracket at all the caret offset is left where it was.
        /// </summary>
        public void SetCursorPosition()
        {
            RTB.Focus();
            RTB.Select();
            if (string.Equals(u.dl(), RTB.Text, StringComparison.InvariantCultureIgnoreCase))
            {
                RTB.SelectionStart = 1;
            }
            else
            {
                IEnumerable<TextToken> openBrackets = TextTokenizer.Tokenize(RTB.Text).Cast<TextToken>()
                    .Where(token => token.Type == TextTokenType.Open_Bracket);
                if (openBrackets.Count() > 0)
                {
                    RTB.SelectionStart = openBrackets.Last().Index + 1;
                }
            }
            RTB.SelectionLength = 0;
        }

        public void ReplaceSelectionWith(string replaceString)
        {
            // Leaves the caret right after the inserted text, with nothing selected.
            ReplaceSelectionWith(replaceString, new Region(replaceString.Length, 0));
        }

        /// <summary>
        /// Builds the new text as text before the selection, then the replacement, then text after
        /// the selection, and assigns it in one step, which raises TextChanged once. finalSelection
        /// is relative to the start of the old selection. Example: selection at 10 and replacement
        /// "abc" with Region(3, 0) puts the caret at 13.
        /// </summary>
        private void ReplaceSelectionWith(string replaceString, Region finalSelection)
        {
            Region selection = new Region(RTB.SelectionStart, RTB.SelectionLength);
            string newText = "";
            newText = RTB.Text.Substring(0, selection.Index);
            newText += replaceString;
            newText += RTB.Text.Substring(selection.Index + selection.Length);
            RTB.Text = newText;
            RTB.Select();
            // Property entries get u.dz() or u.ea() appended in LoadPropertyList, so their
            // insertions take this branch and the caret goes one character further, 14 in the
            // example above.
            if (replaceString.Contains(u.dz()) || replaceString.Contains(u.ea()))
            {
                RTB.Select(selection.Index + finalSelection.Index + 1, finalSelection.Length);
                return;
            }
            RTB.Select(selection.Index + finalSelection.Index, finalSelection.Length);
        }

        private void RTB_TextChanged(object sender, EventArgs e)
        {
            DoFormating(RTB);
        }

        /// <summary>
        /// The parameter shadows the RTB field. Redraw stays suspended for the whole pass so the
        /// many select-and-color steps do not flicker.
        /// </summary>
        private void DoFormating(RichTextBox RTB)
        {
            bool insideQuotes = false;
            RichTextDrawing.StopRedraw(RTB);
            searchingText = "";
            tokens = TextTokenizer.Tokenize(RTB.Text);
            // Each token is selected in turn and given a color by its type; None keeps the color
            // it already has.
            foreach (TextToken token in tokens)
            {
                RTB.Select(token.Index, token.Text.Length);
                switch (token.Type)
                {
                    case TextTokenType.None:
                        RTB.SelectionColor = RTB.SelectionColor;
                        break;
                    case TextTokenType.Open_Bracket:
                        RTB.SelectionColor = System.Drawing.Color.Magenta;
                        break;
                    case TextTokenType.Close_Bracket:
                        RTB.SelectionColor = System.Drawing.Color.Magenta;
                        break;
                    case TextTokenType.Comma:
                        RTB.SelectionColor = System.Drawing.Color.DarkViolet;
                        break;
                    case TextTokenType.Quotes:
                        RTB.SelectionColor = System.Drawing.Color.DarkBlue;
                        break;
                    case TextTokenType.Function:
                        RTB.SelectionColor = System.Drawing.Color.Blue;
                        break;
                    case TextTokenType.Value:
                        RTB.SelectionColor = System.Drawing.Color.DarkGreen;
                        break;
                    case TextTokenType.DigitValue:
                        RTB.SelectionColor = System.Drawing.Color.DodgerBlue;
                        break;
                    case TextTokenType.Syntax:
                        RTB.SelectionColor = System.Drawing.Color.DarkOrchid;
                        break;
                }
            }
            // Runs after the coloring loop so its red marks are not painted over.
            CheckFormula();
            // Rebuilds the word at the caret from tokens that start at or before position. Commas,
            // brackets, digits and quotes start a new word, while Function and Value tokens are
            // appended. Each Quotes token flips insideQuotes, so an odd count before the caret
            // means the caret is inside quotes.
            foreach (TextToken token in tokens)
            {
                if (token.Index > position)
                {
                    break;
                }
                if (token.Type == TextTokenType.Comma || token.Type == TextTokenType.Open_Bracket || token.Type == TextTokenType.Close_Bracket || token.Type == TextTokenType.DigitValue)
                {
                    searchingText = "";
                }
                else if (token.Type == TextTokenType.Quotes)
                {
                    searchingText = "";
                    insideQuotes = !insideQuotes;
                }
                else if (token.Type == TextTokenType.Function)
                {
                    searchingText += token.Text;
                }
                else if (token.Type == TextTokenType.Value)
                {
                    searchingText += token.Text;
                }
            }
            if (isSearch)
            {
                if (!insideQuotes)
                {
                    // Escaping the typed word keeps regex metacharacters in it literal.
                    string pattern = u.ft() + Regex.Escape(searchingText) + u.fu();
                    SuggestionsList.Items.Clear();
                    SuggestionsList.SmallImageList = imageList1;
                    foreach (Match match in Regex.Matches(functions, pattern, RegexOptions.IgnoreCase))
                    {
                        // An empty word yields no items, and the list is refreshed and shown again
                        // after each added match.
                        if (!string.IsNullOrEmpty(searchingText))
                        {
                            ListViewItem item = SuggestionsList.Items.Add(match.Value.ToString());
                            item.ImageIndex = 0;
                            SetToolTip(item, match.Value.ToString());
                            ShowSuggestionsList();
                        }
                    }
                }
                else
                {
                    // Inside quotes the word loses surrounding spaces and '/' characters before it
                    // is compared with the start of each property name, ignoring case.
                    searchingText = searchingText.Trim().TrimStart(new char[] { '/' }).TrimEnd(new char[] { '/' });
                    if (!string.IsNullOrEmpty(searchingText))
                    {
                        SuggestionsList.Hide();
                        LoadPropertyList();
                        SuggestionsList.Items.Clear();
                        SuggestionsList.SmallImageList = null;
                        foreach (string property in properties)
                        {
                            if (property.StartsWith(searchingText, StringComparison.InvariantCultureIgnoreCase))
                            {
                                ListViewItem item = SuggestionsList.Items.Add(property);
                                SetToolTip(item, property);
                                ShowSuggestionsList();
                            }
                        }
                        // Resets the local flag only; it is recomputed from the tokens on the next
                        // pass.
                        insideQuotes = false;
                    }
                }
            }
            else
            {
                isSearch = true;
            }
            RichTextDrawing.RestoreRedraw(RTB);
        }

        /// <summary>
        /// For each open bracket, walks back over the adjacent Function tokens and joins their text
        /// into a name. hasPrefix is set only when that run is preceded by a Syntax, Open_Bracket
        /// or Comma token. Example: Syntax, "ab", "c", Open_Bracket gives "abc" with a prefix; if
        /// "abc" is not in formulaList it is colored red. A run that reaches the start of the text
        /// has no prefix and is never marked.
        /// </summary>
        private void CheckFormula()
        {
            List<int> openBracketIndexes = new List<int>();
            for (int i = 0; i < tokens.Count; i++)
            {
                if (tokens[i].Type == TextTokenType.Open_Bracket)
                {
                    openBracketIndexes.Add(i);
                }
            }
            foreach (int bracketIndex in openBracketIndexes)
            {
                string formula = string.Empty;
                bool hasPrefix = false;
                for (int i = bracketIndex - 1; i >= 0; i--)
                {
                    if (tokens[i].Type != TextTokenType.Function)
                    {
                        if (tokens[i].Type != TextTokenType.Syntax && tokens[i].Type != TextTokenType.Open_Bracket && tokens[i].Type != TextTokenType.Comma)
                        {
                            break;
                        }
                        hasPrefix = true;
                        break;
                    }
                    if (tokens[i].Type == TextTokenType.Function)
                    {
                        formula = tokens[i].Text + formula;
                    }
                }
                if (!IsCorrectFormula(formula) & hasPrefix)
                {
                    RTB.Select(bracketIndex - formula.Length, formula.Length);
                    RTB.SelectionColor = System.Drawing.Color.Red;
                }
            }
        }

        private bool IsCorrectFormula(string formula)
        {
            if (formulaList.Contains(formula, StringComparer.InvariantCultureIgnoreCase))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// KeyPress fires before the character is inserted, so DoFormating sees the offset of the
        /// typed character here.
        /// </summary>
        private void RTB_KeyPress(object sender, KeyPressEventArgs e)
        {
            position = RTB.SelectionStart;
        }

        /// <summary>
        /// Delete and Backspace hide the list and suppress the next search, so deleting never pops
        /// up suggestions. Up and Down move focus into a non-empty list so the arrows move through
        /// its items. Any other key hides the list and keeps focus in the editor.
        /// </summary>
        private void RTB_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete || e.KeyCode == Keys.Back)
            {
                isSearch = false;
                if (SuggestionsList.Items.Count > 0)
                {
                    SuggestionsList.Items.Clear();
                }
                SuggestionsList.Visible = false;
                RTB.Focus();
                return;
            }
            if (e.KeyCode == Keys.Up || e.KeyCode == Keys.Down)
            {
                if (SuggestionsList.Items.Count > 0)
                {
                    SuggestionsList.Visible = true;
                    SuggestionsList.Focus();
                    return;
                }
            }
            else
            {
                SuggestionsList.Visible = false;
                RTB.Focus();
            }
        }

        /// <summary>
        /// Places the list one line height plus 5 pixels below and 8 pixels right of the caret.
        /// Function lists are 20 pixels per item, so 3 items give 60. Property lists get an extra
        /// 20, so 3 items give 80. Any list with more than 5 items is 80 pixels high. The first
        /// item is preselected and focus returns to the editor, so typing continues.
        /// </summary>
        private void ShowSuggestionsList()
        {
            System.Drawing.Point location = RTB.GetPositionFromCharIndex(position);
            location.Y += (int)Math.Ceiling((double)RTB.Font.GetHeight()) + 5;
            location.X += 8;
            SuggestionsList.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.HeaderSize);
            if (functions.Contains(SuggestionsList.Items[0].Text))
            {
                if (SuggestionsList.Items.Count > 5)
                {
                    SuggestionsList.Height = 80;
                }
                else
                {
                    SuggestionsList.Height = SuggestionsList.Items.Count * 20;
                }
            }
            else if (SuggestionsList.Items.Count > 5)
            {
                SuggestionsList.Height = 80;
            }
            else
            {
                SuggestionsList.Height = 20 + SuggestionsList.Items.Count * 20;
            }
            SuggestionsList.Location = location;
            SuggestionsList.Visible = true;
            SuggestionsList.Items[0].Selected = true;
            RTB.Focus();
        }

        /// <summary>
        /// Lowercases the name and compares it with a fixed set of names. A match shows its hint
        /// below the caret for 5000 ms; other names show nothing.
        /// </summary>
        private void ShowToolTip(string formulaName)
        {
            System.Drawing.Point location = RTB.GetPositionFromCharIndex(RTB.SelectionStart);
            location.Y += (int)Math.Ceiling((double)RTB.Font.GetHeight()) + 5;
            location.X += 8;
            string name = formulaName.ToLower();
            string tip = null;
            if (name == u.eb()) tip = u.ff();
            else if (name == u.ec()) tip = u.fg();
            else if (name == u.ed()) tip = u.fh();
            else if (name == u.ee()) tip = u.fi();
            else if (name == u.ef()) tip = u.fj();
            else if (name == u.eg()) tip = u.fk();
            else if (name == u.eh()) tip = u.fl();
            else if (name == u.ei()) tip = u.fm();
            else if (name == u.ej()) tip = u.fn();
            else if (name == u.ek()) tip = u.fo();
            else if (name == u.el()) tip = u.fp();
            else if (name == u.em()) tip = u.fq();
            else if (name == u.en()) tip = u.fr();
            else if (name == u.eo()) tip = u.fs();
            if (tip != null)
            {
                toolTip1.Show(tip, this, location, 5000);
            }
            RTB.Focus();
        }

        /// <summary>
        /// Uses the caret offset to index the token list. The guard keeps both selectionStart - 1
        /// and selectionStart in range and requires more than four tokens. When the token before is
        /// an open bracket and the token at that index is a close bracket, the Function tokens
        /// before the bracket are joined into a name and its hint is shown.
        /// </summary>
        private void RTB_KeyUp(object sender, KeyEventArgs e)
        {
            int selectionStart = RTB.SelectionStart;
            if (tokens != null && selectionStart > 0 && selectionStart <= tokens.Count - 1 && tokens.Count > 4 && tokens[selectionStart - 1].Type == TextTokenType.Open_Bracket && tokens[selectionStart].Type == TextTokenType.Close_Bracket)
            {
                string formula = string.Empty;
                for (int i = selectionStart - 2; i >= 0 && tokens[i].Type == TextTokenType.Function; i--)
                {
                    formula = tokens[i].Text + formula;
                }
                ShowToolTip(formula);
            }
            RTB.Focus();
        }

        /// <summary>
        /// Keeps a drop-down open when an item is clicked, by cancelling only closes with the
        /// ItemClicked reason.
        /// </summary>
        private void SuggestionsStrip_Closing(object sender, ToolStripDropDownClosingEventArgs e)
        {
            if (e.CloseReason == ToolStripDropDownCloseReason.ItemClicked)
            {
                e.Cancel = true;
            }
        }

        private void SuggestionsList_KeyDown(object sender, KeyEventArgs e)
        {
            RTB.SelectionColor = System.Drawing.Color.Magenta;
            if (e.KeyCode == Keys.Return)
            {
                isSearch = false;
                string selected = SuggestionsList.SelectedItems[0].Text;
                // Selects the partial word that ends at the typed character. Example: position 5
                // and searchingText "abc" select offsets 3 to 5, which the chosen name then
                // replaces.
                RTB.Select(position + 1 - searchingText.Length, searchingText.Length);
                if (selected.Contains(u.dz()) || selected.Contains(u.ea()))
                {
                    ReplaceSelectionWith(selected + u.fd());
                }
                else
                {
                    ReplaceSelectionWith(selected + u.fe());
                }
                // Moves the caret back one character into the text just inserted.
                RTB.SelectionStart = RTB.SelectionStart - 1;
                ShowToolTip(selected);
                SuggestionsList.Visible = false;
                RTB.Focus();
                searchingText = "";
                return;
            }
            // Backspace in the list drops the suggestions and suppresses the next search.
            if (e.KeyCode == Keys.Back)
            {
                isSearch = false;
                SuggestionsList.Items.Clear();
                SuggestionsList.Hide();
            }
        }

        /// <summary>
        /// Replaces the partial word with the selected item using the same replacement steps as the
        /// Return key.
        /// </summary>
        private void SuggestionsList_DoubleClick(object sender, EventArgs e)
        {
            string selected = SuggestionsList.SelectedItems[0].Text;
            RTB.Select(position + 1 - searchingText.Length, searchingText.Length);
            if (selected.Contains(u.dz()) || selected.Contains(u.ea()))
            {
                ReplaceSelectionWith(selected + u.fd());
            }
            else
            {
                ReplaceSelectionWith(selected + u.fe());
            }
            RTB.SelectionStart = RTB.SelectionStart - 1;
            ShowToolTip(selected);
            SuggestionsList.Visible = false;
            RTB.Focus();
            searchingText = "";
        }

        /// <summary>
        /// Uses the same lowercase comparison as ShowToolTip but with a separate set of hint texts.
        /// Names that match nothing leave the item's tooltip unchanged.
        /// </summary>
        private void SetToolTip(ListViewItem item, string FunctionName)
        {
            string name = FunctionName.ToLower();
            if (name == u.eb()) item.ToolTipText = u.ep();
            else if (name == u.ec()) item.ToolTipText = u.eq();
            else if (name == u.ed()) item.ToolTipText = u.er();
            else if (name == u.ee()) item.ToolTipText = u.es();
            else if (name == u.ef()) item.ToolTipText = u.et();
            else if (name == u.eg()) item.ToolTipText = u.eu();
            else if (name == u.eh()) item.ToolTipText = u.ev();
            else if (name == u.ei()) item.ToolTipText = u.ew();
            else if (name == u.ej()) item.ToolTipText = u.ex();
            else if (name == u.ek()) item.ToolTipText = u.ey();
            else if (name == u.el()) item.ToolTipText = u.ez();
            else if (name == u.em()) item.ToolTipText = u.fa();
            else if (name == u.en()) item.ToolTipText = u.fb();
            else if (name == u.eo()) item.ToolTipText = u.fc();
        }

        /// <summary>
        /// Shows the selected item's hint beside the list's right edge, level with the item, for
        /// 1000 ms.
        /// </summary>
        private void SuggestionsList_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            if (SuggestionsList.SelectedItems.Count > 0)
            {
                toolTip1.Show(SuggestionsList.SelectedItems[0].ToolTipText, this, e.Item.Position.X + SuggestionsList.Location.X + SuggestionsList.Width - 4, e.Item.Position.Y + SuggestionsList.Location.Y, 1000);
            }
        }

        /// <summary>
        /// Rebuilds the list on each call: fixed names with u.dz() appended, then each metadata
        /// column with u.ea() appended. Those appended strings are what ReplaceSelectionWith and
        /// the selection handlers test to treat an entry as a property.
        /// </summary>
        private void LoadPropertyList()
        {
            properties.Clear();
            foreach (string property in new string[] { u.ds(), u.Є(), u.Ѕ(), u.І(), u.Ї(), u.Ј(), u.Љ(), u.Њ(), u.Ћ(), u.Ϋ(), u.έ(), u.Ќ(), u.bu(), u.dt(), u.Ў(), u.Џ(), u.А(), u.du(), u.В(), u.Г(), u.Д(), u.ά(), u.Е(), u.Ж(), u.З(), u.И(), u.Й(), u.dv(), u.Л(), u.М(), u.dw(), u.dx(), u.П(), u.Р(), u.С(), u.Т(), u.У(), u.Ф(), u.Ч(), u.Ц(), u.qu(), u.dy() })
            {
                properties.Add(property + u.dz());
            }
            // A fresh settings instance is taken on each load, so column changes made elsewhere
            // show up the next time the list is built.
            _columnManager = _columnManager.NewCreateInstance();
            if (_columnManager.ColumnManager.MetadataColumns.Count > 0)
            {
                foreach (string column in _columnManager.ColumnManager.MetadataColumns)
                {
                    properties.Add(column + u.ea());
                }
            }
        }

        /// <summary>
        /// Disposing components also disposes the image list and tooltip created with that
        /// container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The list is added before the editor, so it sits at the front of the z-order and appears
        /// over the docked RichTextBox. It starts hidden, with one column and one placeholder item.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(RTBTextControl));
            ListViewItem listViewItem1 = new ListViewItem(u.di(), 0);
            RTB = new RichTextBox();
            imageList1 = new ImageList(components);
            toolTip1 = new ToolTip(components);
            columnHeader1 = new ColumnHeader();
            SuggestionsList = new ListView();
            this.SuspendLayout();
            // 
            // RTB
            // 
            RTB.Dock = DockStyle.Fill;
            RTB.Font = new System.Drawing.Font(u.dj(), 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            RTB.Location = new System.Drawing.Point(0, 0);
            RTB.Name = u.dk();
            RTB.Size = new System.Drawing.Size(242, 150);
            RTB.TabIndex = 0;
            RTB.Text = u.dl();
            RTB.TextChanged += new EventHandler(RTB_TextChanged);
            RTB.KeyDown += new KeyEventHandler(RTB_KeyDown);
            RTB.KeyPress += new KeyPressEventHandler(RTB_KeyPress);
            RTB.KeyUp += new KeyEventHandler(RTB_KeyUp);
            // 
            // imageList1
            // 
            imageList1.ImageStream = (ImageListStreamer)resources.GetObject(u.dm());
            imageList1.TransparentColor = System.Drawing.Color.Transparent;
            imageList1.Images.SetKeyName(0, u.dn());
            // 
            // columnHeader1
            // 
            columnHeader1.Width = 138;
            // 
            // SuggestionsList
            // 
            SuggestionsList.BorderStyle = BorderStyle.FixedSingle;
            SuggestionsList.Columns.AddRange(new ColumnHeader[] { columnHeader1 });
            SuggestionsList.Font = new System.Drawing.Font(u.dp(), 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            SuggestionsList.FullRowSelect = true;
            SuggestionsList.HeaderStyle = ColumnHeaderStyle.None;
            SuggestionsList.Items.AddRange(new ListViewItem[] { listViewItem1 });
            SuggestionsList.LargeImageList = imageList1;
            SuggestionsList.Location = new System.Drawing.Point(3, 3);
            SuggestionsList.Name = u.dq();
            SuggestionsList.Size = new System.Drawing.Size(138, 97);
            SuggestionsList.SmallImageList = imageList1;
            SuggestionsList.TabIndex = 1;
            SuggestionsList.UseCompatibleStateImageBehavior = false;
            SuggestionsList.View = View.Details;
            SuggestionsList.Visible = false;
            SuggestionsList.ItemSelectionChanged += new ListViewItemSelectionChangedEventHandler(SuggestionsList_ItemSelectionChanged);
            SuggestionsList.DoubleClick += new EventHandler(SuggestionsList_DoubleClick);
            SuggestionsList.KeyDown += new KeyEventHandler(SuggestionsList_KeyDown);
            // 
            // RTBTextControl
            // 
            this.Controls.Add(SuggestionsList);
            this.Controls.Add(RTB);
            this.Name = u.dr();
            this.Size = new System.Drawing.Size(242, 150);
            this.ResumeLayout(false);
        }
    }
}

/*
 * Edits an ordered list of find/replace text pairs in a Windows Forms user control. The pairs live
 * in a DataTable keyed on the find text and bound to a read-only grid. The Rows setter loads pairs
 * and turns escaped characters back into plain ones, and the Rows getter returns them ordered by
 * their ID column. Typing in the find box looks up a matching pair and swaps between Add and
 * Replace, and selecting a grid row copies its find text into that box. The four move buttons
 * reorder pairs by rewriting IDs, every edit sets IsDirty, and EnableNavigationButtons keeps the
 * move buttons consistent with the current row.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Web;
using System.Windows.Forms;
using System.Security.Cryptography;
using Microsoft.Win32;
using System.Configuration.Install;
using System.Data.SqlClient;
using Pelvera.Windows.Application.Logging;

using Pelvera.Windows.Application;

namespace Pelvera.DMS
{
    namespace Controls
    {
        /// <summary>
        /// The grid and text boxes are views onto m_MappingTable, so a change to the pairs must
        /// reach that table for the Rows getter to return it.
        /// </summary>
        public class CharacterMappingControl : System.Windows.Forms.UserControl
        {
            private bool m_Enabled;
            private bool m_Editable;
            /// <summary>
            /// Set by every add, remove, replace and move, even one that is rejected or finds
            /// nothing. Nothing in this control clears it, and AcceptChanges after each edit leaves
            /// no row states to inspect, so this flag is the only change signal for a host.
            /// </summary>
            private bool m_isDirty;
            /// <summary>
            /// Columns are an ID (a double, used only for ordering), the find text and the replace
            /// text. The find column is the primary key, so Rows.Find looks pairs up by find text
            /// and two pairs cannot share one.
            /// </summary>
            private System.Data.DataTable m_MappingTable;
            private System.ComponentModel.IContainer components;
            internal System.Windows.Forms.DataGridView MappingDataGridView;
            private System.Windows.Forms.Panel InputPanel;
            private System.Windows.Forms.Panel NavigationPanel;
            internal System.Windows.Forms.Button MoveLastButton;
            internal System.Windows.Forms.Button MoveDownButton;
            internal System.Windows.Forms.Button MoveUpButton;
            internal System.Windows.Forms.Button MoveTopButton;
            internal System.Windows.Forms.ImageList imgButtons;
            private System.Windows.Forms.DataGridViewTextBoxColumn SNo;
            private System.Windows.Forms.DataGridViewTextBoxColumn FindCharsDGVColumn;
            private System.Windows.Forms.DataGridViewTextBoxColumn ReplaceCharsDGVColumn;
            private System.Windows.Forms.Button Replace_Button;
            private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
            private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
            private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
            private System.Windows.Forms.Button Remove_Button;
            private System.Windows.Forms.Button Add_Button;
            private System.Windows.Forms.Label FindLabel;
            private System.Windows.Forms.Label ReplaceLabel;
            private System.Windows.Forms.TextBox FindTextBox;
            private System.Windows.Forms.TextBox ReplaceTextBox;

            public CharacterMappingControl()
            {
                // This call is required by the Windows Form Designer.
                InitializeComponent();

                m_MappingTable = new System.Data.DataTable();
                m_MappingTable.Columns.Add(new DataColumn(Constants.ID, typeof(double), "", MappingType.Hidden));
                m_MappingTable.Columns.Add(new DataColumn(Constants.FIND_VAL, typeof(string), "", MappingType.Attribute));
                m_MappingTable.Columns.Add(new DataColumn(Constants.REPLACE_VAL, typeof(string), "", MappingType.Attribute));
                // AutoIncrement is set, but every add path assigns the ID itself.
                m_MappingTable.Columns[Constants.ID].AutoIncrement = true;
                // With the DataTable default of CaseSensitive false, find values that differ only
                // in letter case count as the same key, and a key column also rejects null.
                m_MappingTable.PrimaryKey = new DataColumn[] { m_MappingTable.Columns[Constants.FIND_VAL] };
                MappingDataGridView.AutoGenerateColumns = false;
                MappingDataGridView.DataSource = m_MappingTable;
                MappingDataGridView.Enabled = true;
                NavigationPanel.Enabled = false;
                // Sorting the bound grid by the ID column orders its underlying view. The
                // displayed order is therefore the ID order that the move buttons rewrite and the
                // Rows getter returns.
                this.MappingDataGridView.Sort(this.MappingDataGridView.Columns[Constants.ID], ListSortDirection.Ascending);
            }

            [Browsable(false)]
            public System.Data.DataRow[] Rows
            {
                get
                {
                    // The empty filter selects all rows, and sorting by ID gives the grid's order,
                    // so after moves the caller gets the pairs in their new sequence.
                    return (m_MappingTable.Select("", Constants.ID));
                }
                set
                {
                    // Replaces all pairs and renumbers IDs 1, 2, 3 and so on in input order, so
                    // gaps or negative IDs left by earlier moves disappear. A duplicate find value
                    // in the input makes Rows.Add throw on the primary key, leaving only the rows
                    // before it loaded.
                    m_MappingTable.Clear();
                    System.Data.DataRow m_DataRowInfo;
                    double i = 0;
                    char[] charMapChars = { '\\', '~', '#', '%', '&', '[', ']', '^', '$', '.', '|', '?', '*', '+', '(', ')', '{', '}' };
                    foreach (System.Data.DataRow m_DataRow in value)
                    {
                        i++;
                        m_DataRowInfo = m_MappingTable.NewRow();
                        m_DataRowInfo[Constants.ID] = i;

                        // check double + occurance + beginning + end
                        // The rows come from the profile store, which keeps the find text in its Chars column.
                        string tempFindVal = m_DataRow["Chars"].ToString();
                        // Find text that starts or ends with Constants.PLUS or Constants.ASTERISK
                        // is kept as stored. Any other text has each escaped form,
                        // Constants.ESCAPE followed by a listed character, turned back into the
                        // bare character. The passes run in array order over the whole string, so
                        // the output of an earlier pass is input to later ones.
                        if (!tempFindVal.StartsWith(Constants.PLUS) && !tempFindVal.StartsWith(Constants.ASTERISK) && !tempFindVal.EndsWith(Constants.PLUS) && !tempFindVal.EndsWith(Constants.ASTERISK)) //+ * + *
                        {
                            // check combination
                            foreach (char ch in charMapChars)
                            {
                                tempFindVal = tempFindVal.Replace(Constants.ESCAPE + ch.ToString(), ch.ToString()); 
                            }
                        }

                        m_DataRowInfo[Constants.FIND_VAL] = tempFindVal; 
                        // The replace text is read under REPLACE_VAL, while the find text comes
                        // from the Chars column, so input rows need both columns.
                        m_DataRowInfo[Constants.REPLACE_VAL] = m_DataRow[Constants.REPLACE_VAL].ToString();
                        m_MappingTable.Rows.Add(m_DataRowInfo);
                    }
                    // Marks the loaded rows Unchanged. It does not reset IsDirty.
                    m_MappingTable.AcceptChanges();
                }
            }

            public string FindTextValue
            {
                set
                {
                    // Ignored while the input panel is disabled. When applied, it fires
                    // TextChanged, which fills the replace box from a matching pair.
                    if (InputPanel.Enabled)
                    {
                        FindTextBox.Text = value;
                    }
                }
            }

            public System.Windows.Forms.DataGridView MappingGridView
            {
                get
                {
                    return this.MappingDataGridView;
                }
            }

            public void Clear()
            {
                // Empties the rows but keeps the columns and the key, and leaves IsDirty as it
                // was.
                m_MappingTable.Clear();
                m_MappingTable.AcceptChanges();
            }

            public bool Enabled
            {
                get
                {
                    return this.m_Enabled;
                }
                set
                {
                    // Hides the inherited Control.Enabled. Only the input panel is switched and
                    // the grid stays selectable, and the handlers test InputPanel.Enabled rather
                    // than m_Enabled.
                    this.m_Enabled = value;
                    this.InputPanel.Enabled = value;
                }
            }

            public bool Editable
            {
                get
                {
                    return this.m_Editable;
                }
                set
                {
                    this.m_Editable = value;
                    // Hiding the panel does not disable it. Handlers still copy selections into
                    // the hidden find box, and EnableNavigationButtons still enables the
                    // navigation panel.
                    this.InputPanel.Visible = value;
                }
            }

            public bool IsDirty
            {
                get
                {
                    return this.m_isDirty;
                }
                set
                {
                    this.m_isDirty = value;
                }
            }

            private void FindTextBox_KeyPress(object sender, KeyPressEventArgs e)
            {
            }

            private void Add_Button_Click(object sender, System.EventArgs e)
            {
                // Marked dirty before validation, so an empty or duplicate entry still sets
                // IsDirty.
                this.m_isDirty = true; 
                if ("" == FindTextBox.Text)
                {
                    MessageBox.Show(Constants.ENTER_FIND_VAL, this.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                // Find goes through the primary key, so this duplicate check follows the table's
                // case rules.
                if (null != m_MappingTable.Rows.Find(FindTextBox.Text))
                {
                    MessageBox.Show(Constants.VALUE_ALREADY_FOUND, this.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                
                double i = 0;
                if (m_MappingTable.Rows.Count > 0)
                {
                    // The new pair gets the highest existing ID + 1. For example, if the highest ID is 3 it gets ID 4.
                    i = Convert.ToDouble(m_MappingTable.Compute("MAX([" + Constants.ID + "])", "")) + 1;
                }
                else
                {
                    i = 1;
                }
                System.Data.DataRow m_DataRowInfo;
                m_DataRowInfo = m_MappingTable.NewRow();
                m_DataRowInfo[Constants.ID] = i;
                m_DataRowInfo[Constants.FIND_VAL] = FindTextBox.Text;
                m_DataRowInfo[Constants.REPLACE_VAL] = ReplaceTextBox.Text;
                m_MappingTable.Rows.Add(m_DataRowInfo);
                // Commits the new row at once, so row states never show it as a pending add.
                m_MappingTable.AcceptChanges();
                // Clearing the box fires TextChanged, which disables Add and empties the replace
                // box.
                FindTextBox.Text = "";
                this.EnableNavigationButtons();
            }

            private void Remove_Button_Click(object sender, System.EventArgs e)
            {
                // Deletes the pair whose find text is in the box, and Delete followed by
                // AcceptChanges removes the row from the table outright. With no match nothing is
                // removed, but IsDirty is still set.
                System.Data.DataRow m_DataRowInfo = m_MappingTable.Rows.Find(FindTextBox.Text);
                m_isDirty = true;
                if (null != m_DataRowInfo)
                {
                    m_DataRowInfo.Delete();
                    m_MappingTable.AcceptChanges();
                }
                FindTextBox.Text = "";
                // If a row is still selected after the delete, its find text is loaded so the
                // input panel reflects it.
                if (MappingDataGridView.SelectedRows.Count > 0)
                {
                    System.Windows.Forms.DataGridViewRow m_Row = MappingDataGridView.SelectedRows[0];
                    if (InputPanel.Enabled)
                    {
                        FindTextBox.Text = m_Row.Cells[FindCharsDGVColumn.Name].Value.ToString();
                    }
                }
             }

            private void Replace_Button_Click(object sender, System.EventArgs e)
            {
                // Changes only the replace text of an existing pair. The find text and the ID
                // stay, so the pair keeps its position.
                System.Data.DataRow m_DataRowInfo = m_MappingTable.Rows.Find(FindTextBox.Text);
                m_isDirty = true;
                if (null != m_DataRowInfo)
                {
                    m_DataRowInfo[Constants.REPLACE_VAL] = ReplaceTextBox.Text;
                    m_MappingTable.AcceptChanges();
                }
                this.EnableNavigationButtons();
            }

            private void FindTextBox_TextChanged(object sender, System.EventArgs e)
            {
                System.Data.DataRow m_DataRowInfo = m_MappingTable.Rows.Find(FindTextBox.Text);
                // Add is shown while the text matches no pair and is enabled only for non-empty
                // text. Replace takes its place at nearly the same spot once a pair matches, and
                // Remove is enabled only then. Example: with the pair a→b, typing a shows Replace,
                // enables Remove and puts b in the replace box; typing ab shows Add again and
                // empties the box.
                Add_Button.Enabled = ("" != FindTextBox.Text);
                Add_Button.Visible = (null == m_DataRowInfo);
                Replace_Button.Visible = (null != m_DataRowInfo);
                Remove_Button.Enabled = null != m_DataRowInfo;
                if (null != m_DataRowInfo)
                {
                    ReplaceTextBox.Text = m_DataRowInfo[Constants.REPLACE_VAL].ToString();
                }
                else
                {
                    ReplaceTextBox.Text = "";
                }
            }

            private void MappingDataGridView_SelectionChanged(object sender, System.EventArgs e)
            {
                // With MultiSelect off and full-row selection, SelectedRows[0] is the one selected
                // row. Copying its find text fires TextChanged, which loads its replace text.
                if (MappingDataGridView.SelectedRows.Count > 0)
                {
                    System.Windows.Forms.DataGridViewRow m_Row = MappingDataGridView.SelectedRows[0];
                    if (InputPanel.Enabled)
                    {
                        FindTextBox.Text = m_Row.Cells[FindCharsDGVColumn.Name].Value.ToString();
                    }
                }
                this.EnableNavigationButtons();
            }

            private void MoveTopButton_Click(object sender, System.EventArgs e)
            {
                // Moves the current pair to the top by giving it an ID one below the first row's
                // and re-sorting. Example: with IDs 1, 2 and 3 and the third current, it becomes 0
                // and sorts first. Repeated use drives IDs below zero until the Rows setter
                // renumbers them.
                this.m_isDirty = true;
                try
                {
                    System.Windows.Forms.DataGridViewRow m_CurrentRow = MappingDataGridView.CurrentRow;
                    System.Windows.Forms.DataGridViewRow m_FirstRow = MappingDataGridView.Rows[0];
                    int m_Index = m_FirstRow.Index;
                    m_CurrentRow.Cells[Constants.ID].Value = double.Parse((m_FirstRow.Cells[Constants.ID].Value.ToString())) - 1;
                    this.MappingDataGridView.Sort(this.MappingDataGridView.Columns[Constants.ID], ListSortDirection.Ascending);
                    // Index 0 is read again after the sort, so the current cell lands on the moved
                    // pair, now at the top.
                    m_FirstRow = MappingDataGridView.Rows[m_Index];
                    MappingDataGridView.CurrentCell = m_FirstRow.Cells[FindCharsDGVColumn.Name];
                    if (InputPanel.Enabled)
                    {
                        FindTextBox.Text = m_FirstRow.Cells[FindCharsDGVColumn.Name].Value.ToString();
                    }
                }
                catch (Exception ex)
                {
                    // Any failure, such as there being no current row, is logged under this
                    // method's tag rather than shown. The finally block still refreshes the move
                    // buttons.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl", "MoveTopButton", ex.Message);
                }
                finally
                {
                    this.EnableNavigationButtons();
                }
            }

            private void MoveUpButton_Click(object sender, System.EventArgs e)
            {
                // Swaps the current pair's ID with the row above it. Example: IDs 4 and 5 with 5
                // current become 5 and 4, so the pair moves up one place in the ID order. On the
                // first row the Rows[-1] lookup throws and is only logged, and
                // EnableNavigationButtons disables Up there.
                this.m_isDirty = true;
                try
                {
                    System.Windows.Forms.DataGridViewRow m_CurrentRow = MappingDataGridView.CurrentRow;
                    System.Windows.Forms.DataGridViewRow m_PreviousRow = MappingDataGridView.Rows[m_CurrentRow.Index - 1];
                    int m_Index = m_PreviousRow.Index;
                    // The ID is saved first because the next assignment overwrites the current
                    // row's cell.
                    double m_serialNo = double.Parse((m_CurrentRow.Cells[Constants.ID].Value.ToString()));
                    m_CurrentRow.Cells[Constants.ID].Value = m_PreviousRow.Cells[Constants.ID].Value;
                    m_PreviousRow.Cells[Constants.ID].Value = m_serialNo;
                    // The row at the old index is fetched again and made current, so selection
                    // follows whichever pair now occupies that position.
                    m_PreviousRow = MappingDataGridView.Rows[m_Index];
                    MappingDataGridView.CurrentCell = m_PreviousRow.Cells[FindCharsDGVColumn.Name];
                    if (InputPanel.Enabled)
                    {
                        FindTextBox.Text = m_PreviousRow.Cells[FindCharsDGVColumn.Name].Value.ToString();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl", "MoveUpButton", ex.Message);
                }
                finally
                {
                    this.EnableNavigationButtons();
                }
            }

            private void MoveDownButton_Click(object sender, System.EventArgs e)
            {
                // Mirror of the Up move: swaps IDs with the row below. Example: IDs 5 and 6 with 5
                // current become 6 and 5. On the last row the lookup of the next index throws and
                // is only logged.
                this.m_isDirty = true;
                try
                {
                    System.Windows.Forms.DataGridViewRow m_CurrentRow = MappingDataGridView.CurrentRow;
                    System.Windows.Forms.DataGridViewRow m_NextRow = MappingDataGridView.Rows[m_CurrentRow.Index + 1];
                    int m_Index = m_NextRow.Index;
                    // The ID is saved first because the next assignment overwrites the current
                    // row's cell.
                    double m_serialNo = double.Parse((m_CurrentRow.Cells[Constants.ID].Value.ToString()));
                    m_CurrentRow.Cells[Constants.ID].Value = m_NextRow.Cells[Constants.ID].Value;
                    m_NextRow.Cells[Constants.ID].Value = m_serialNo;
                    m_NextRow = MappingDataGridView.Rows[m_Index];
                    MappingDataGridView.CurrentCell = m_NextRow.Cells[FindCharsDGVColumn.Name];
                    if (InputPanel.Enabled)
                    {
                        FindTextBox.Text = m_NextRow.Cells[FindCharsDGVColumn.Name].Value.ToString();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl", "MoveDownButton", ex.Message);
                }
                finally
                {
                    this.EnableNavigationButtons();
                }
            }

            private void MoveLastButton_Click(object sender, System.EventArgs e)
            {
                // Gives the current pair an ID one above the last row's and re-sorts, so it moves
                // to the bottom. Example: with IDs 1, 2 and 3 and the first current, it becomes 4.
                // The last index is read before the sort and used after it, and the moved pair now
                // sits there.
                this.m_isDirty = true;
                try
                {
                    System.Windows.Forms.DataGridViewRow m_CurrentRow = MappingDataGridView.CurrentRow;
                    System.Windows.Forms.DataGridViewRow m_LastRow = MappingDataGridView.Rows[MappingDataGridView.Rows.Count - 1];
                    int m_Index = m_LastRow.Index;
                    m_CurrentRow.Cells[Constants.ID].Value = double.Parse((m_LastRow.Cells[Constants.ID].Value.ToString())) + 1;
                    this.MappingDataGridView.Sort(this.MappingDataGridView.Columns[Constants.ID], ListSortDirection.Ascending);
                    m_LastRow = MappingDataGridView.Rows[m_Index];
                    MappingDataGridView.CurrentCell = m_LastRow.Cells[FindCharsDGVColumn.Name];
                    if (InputPanel.Enabled)
                    {

                        FindTextBox.Text = m_LastRow.Cells[FindCharsDGVColumn.Name].Value.ToString();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl", "MoveLastButton", ex.Message);
                }
                finally
                {
                    this.EnableNavigationButtons();
                }
            }

            /// <summary>
            /// Recomputes the four move buttons from the input panel state, the grid's row count
            /// and the current row's position. It is called after add, replace, each move, each
            /// selection change and LoadItemsOnEdit.
            /// </summary>
            public void EnableNavigationButtons()
            {
                if (InputPanel.Enabled)
                {
                    this.NavigationPanel.Enabled = true;
                }
                else
                {

                    this.MoveTopButton.Enabled =
                    this.MoveUpButton.Enabled =
                    this.MoveDownButton.Enabled =
                    this.MoveLastButton.Enabled = false;
                    this.NavigationPanel.Enabled = false;
                }
                // With fewer than Constants.INT_2 rows there is nothing to reorder, so all four
                // buttons are disabled.
                if (this.MappingDataGridView.RowCount < Constants.INT_2)
                {
                    this.MoveTopButton.Enabled =
                    this.MoveUpButton.Enabled =
                    this.MoveDownButton.Enabled =
                    this.MoveLastButton.Enabled = false;
                }
                else
                {
                    // Top and Up are off on the first row, Down and Last on the final row, and all
                    // are on in between. These assignments run even when the navigation panel was
                    // disabled above, but a disabled panel keeps its buttons unusable regardless.
                    System.Windows.Forms.DataGridViewRow m_Row = MappingDataGridView.CurrentRow;
                    if (m_Row.Index == Constants.INT_0)
                    {
                        this.MoveTopButton.Enabled =
                        this.MoveUpButton.Enabled = false;
                        this.MoveDownButton.Enabled =
                        this.MoveLastButton.Enabled = true;
                    }
                    else if (m_Row.Index == this.MappingDataGridView.Rows.Count - 1)
                    {
                        this.MoveTopButton.Enabled =
                        this.MoveUpButton.Enabled = true;
                        this.MoveDownButton.Enabled =
                        this.MoveLastButton.Enabled = false;
                    }
                    else
                    {
                        this.MoveTopButton.Enabled =
                        this.MoveUpButton.Enabled =
                        this.MoveDownButton.Enabled =
                        this.MoveLastButton.Enabled = true;
                    }
                }
            }

            /// <summary>
            /// Lets a host sync the input panel and move buttons with the grid, for example after
            /// setting Rows. It does what SelectionChanged does without waiting for a selection
            /// event.
            /// </summary>
            public void LoadItemsOnEdit()
            {
                if (MappingDataGridView.SelectedRows.Count > 0)
                {
                    System.Windows.Forms.DataGridViewRow m_Row = MappingDataGridView.SelectedRows[0];
                    if (InputPanel.Enabled)
                    {
                        FindTextBox.Text = m_Row.Cells[FindCharsDGVColumn.Name].Value.ToString();
                    }
                }
                this.EnableNavigationButtons();
            }

            #region Component Designer generated code
            protected override void Dispose(bool disposing)
            {
                if (disposing)
                {
                    if (components != null)
                    {
                        components.Dispose();
                    }
                }
                base.Dispose(disposing);
            }

            /// <summary>
            /// The grid is read-only with programmatic edit mode, so pairs change only through the
            /// input panel and the move buttons. Grid columns bind by DataPropertyName, so table
            /// columns must carry those names for cells to show values. The Add and Replace buttons
            /// sit at almost the same position, and TextChanged shows only one of them at a time.
            /// </summary>
            private void InitializeComponent()
            {
                this.components = new System.ComponentModel.Container();
                System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CharacterMappingControl));
                this.MappingDataGridView = new System.Windows.Forms.DataGridView();
                this.SNo = new System.Windows.Forms.DataGridViewTextBoxColumn();
                this.FindCharsDGVColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
                this.ReplaceCharsDGVColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
                this.InputPanel = new System.Windows.Forms.Panel();
                this.Replace_Button = new System.Windows.Forms.Button();
                this.Remove_Button = new System.Windows.Forms.Button();
                this.Add_Button = new System.Windows.Forms.Button();
                this.FindLabel = new System.Windows.Forms.Label();
                this.ReplaceLabel = new System.Windows.Forms.Label();
                this.FindTextBox = new System.Windows.Forms.TextBox();
                this.ReplaceTextBox = new System.Windows.Forms.TextBox();
                this.NavigationPanel = new System.Windows.Forms.Panel();
                this.MoveLastButton = new System.Windows.Forms.Button();
                this.imgButtons = new System.Windows.Forms.ImageList(this.components);
                this.MoveDownButton = new System.Windows.Forms.Button();
                this.MoveUpButton = new System.Windows.Forms.Button();
                this.MoveTopButton = new System.Windows.Forms.Button();
                this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
                this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
                this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
                ((System.ComponentModel.ISupportInitialize)(this.MappingDataGridView)).BeginInit();
                this.InputPanel.SuspendLayout();
                this.NavigationPanel.SuspendLayout();
                this.SuspendLayout();
                // 
                // MappingDataGridView
                // 
                this.MappingDataGridView.AllowUserToAddRows = false;
                this.MappingDataGridView.AllowUserToDeleteRows = false;
                this.MappingDataGridView.AllowUserToResizeColumns = false;
                this.MappingDataGridView.AllowUserToResizeRows = false;
                this.MappingDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
                this.MappingDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.SNo,
            this.FindCharsDGVColumn,
            this.ReplaceCharsDGVColumn});
                this.MappingDataGridView.Dock = System.Windows.Forms.DockStyle.Fill;
                this.MappingDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
                this.MappingDataGridView.Location = new System.Drawing.Point(0, 48);
                this.MappingDataGridView.MultiSelect = false;
                this.MappingDataGridView.Name = "MappingDataGridView";
                this.MappingDataGridView.ReadOnly = true;
                this.MappingDataGridView.RowHeadersVisible = false;
                this.MappingDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
                this.MappingDataGridView.Size = new System.Drawing.Size(337, 210);
                this.MappingDataGridView.TabIndex = 1;
                this.MappingDataGridView.SelectionChanged += new System.EventHandler(this.MappingDataGridView_SelectionChanged);
                // 
                // SNo
                // 
                this.SNo.DataPropertyName = "SNo";
                this.SNo.HeaderText = "SNo";
                this.SNo.Name = "SNo";
                this.SNo.ReadOnly = true;
                this.SNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
                this.SNo.Visible = false;
                // 
                // FindCharsDGVColumn
                // 
                this.FindCharsDGVColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
                this.FindCharsDGVColumn.DataPropertyName = "Find";
                this.FindCharsDGVColumn.HeaderText = "Find";
                this.FindCharsDGVColumn.Name = "FindCharsDGVColumn";
                this.FindCharsDGVColumn.ReadOnly = true;
                this.FindCharsDGVColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
                // 
                // ReplaceCharsDGVColumn
                // 
                this.ReplaceCharsDGVColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
                this.ReplaceCharsDGVColumn.DataPropertyName = "Replace";
                this.ReplaceCharsDGVColumn.HeaderText = "Replace";
                this.ReplaceCharsDGVColumn.Name = "ReplaceCharsDGVColumn";
                this.ReplaceCharsDGVColumn.ReadOnly = true;
                this.ReplaceCharsDGVColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
                // 
                // InputPanel
                // 
                this.InputPanel.Controls.Add(this.Replace_Button);
                this.InputPanel.Controls.Add(this.Remove_Button);
                this.InputPanel.Controls.Add(this.Add_Button);
                this.InputPanel.Controls.Add(this.FindLabel);
                this.InputPanel.Controls.Add(this.ReplaceLabel);
                this.InputPanel.Controls.Add(this.FindTextBox);
                this.InputPanel.Controls.Add(this.ReplaceTextBox);
                this.InputPanel.Dock = System.Windows.Forms.DockStyle.Top;
                this.InputPanel.Location = new System.Drawing.Point(0, 0);
                this.InputPanel.Name = "InputPanel";
                this.InputPanel.Size = new System.Drawing.Size(376, 48);
                this.InputPanel.TabIndex = 0;
                // 
                // Replace_Button
                // 
                this.Replace_Button.Location = new System.Drawing.Point(208, 14);
                this.Replace_Button.Name = "Replace_Button";
                this.Replace_Button.Size = new System.Drawing.Size(62, 23);
                this.Replace_Button.TabIndex = 5;
                this.Replace_Button.Text = "&Replace";
                this.Replace_Button.UseVisualStyleBackColor = true;
                this.Replace_Button.Visible = false;
                this.Replace_Button.Click += new System.EventHandler(this.Replace_Button_Click);
                // 
                // Remove_Button
                // 
                this.Remove_Button.Enabled = false;
                this.Remove_Button.Location = new System.Drawing.Point(278, 14);
                this.Remove_Button.Name = "Remove_Button";
                this.Remove_Button.Size = new System.Drawing.Size(62, 23);
                this.Remove_Button.TabIndex = 14;
                this.Remove_Button.Text = "   R&emove";
                this.Remove_Button.UseVisualStyleBackColor = true;
                this.Remove_Button.Click += new System.EventHandler(this.Remove_Button_Click);
                // 
                // Add_Button
                // 
                this.Add_Button.Enabled = false;
                this.Add_Button.Location = new System.Drawing.Point(210, 14);
                this.Add_Button.Name = "Add_Button";
                this.Add_Button.Size = new System.Drawing.Size(62, 23);
                this.Add_Button.TabIndex = 13;
                this.Add_Button.Text = "A&dd";
                this.Add_Button.UseVisualStyleBackColor = true;
                this.Add_Button.Click += new System.EventHandler(this.Add_Button_Click);
                // 
                // FindLabel
                // 
                this.FindLabel.AutoSize = true;
                this.FindLabel.Location = new System.Drawing.Point(3, 0);
                this.FindLabel.Name = "FindLabel";
                this.FindLabel.Size = new System.Drawing.Size(27, 13);
                this.FindLabel.TabIndex = 9;
                this.FindLabel.Text = "Find";
                // 
                // ReplaceLabel
                // 
                this.ReplaceLabel.AutoSize = true;
                this.ReplaceLabel.Location = new System.Drawing.Point(111, 0);
                this.ReplaceLabel.Name = "ReplaceLabel";
                this.ReplaceLabel.Size = new System.Drawing.Size(47, 13);
                this.ReplaceLabel.TabIndex = 10;
                this.ReplaceLabel.Text = "Replace";
                // 
                // FindTextBox
                // 
                this.FindTextBox.Location = new System.Drawing.Point(6, 16);
                this.FindTextBox.Name = "FindTextBox";
                this.FindTextBox.Size = new System.Drawing.Size(88, 20);
                this.FindTextBox.TabIndex = 11;
                this.FindTextBox.TextChanged += new System.EventHandler(this.FindTextBox_TextChanged);
                this.FindTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.FindTextBox_KeyPress);
                // 
                // ReplaceTextBox
                // 
                this.ReplaceTextBox.Location = new System.Drawing.Point(114, 16);
                this.ReplaceTextBox.Name = "ReplaceTextBox";
                this.ReplaceTextBox.Size = new System.Drawing.Size(88, 20);
                this.ReplaceTextBox.TabIndex = 12;
                this.ReplaceTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ReplaceTextBox_KeyPress_1);
                // 
                // NavigationPanel
                // 
                this.NavigationPanel.Controls.Add(this.MoveLastButton);
                this.NavigationPanel.Controls.Add(this.MoveDownButton);
                this.NavigationPanel.Controls.Add(this.MoveUpButton);
                this.NavigationPanel.Controls.Add(this.MoveTopButton);
                this.NavigationPanel.Dock = System.Windows.Forms.DockStyle.Right;
                this.NavigationPanel.Location = new System.Drawing.Point(337, 48);
                this.NavigationPanel.Name = "NavigationPanel";
                this.NavigationPanel.Size = new System.Drawing.Size(39, 210);
                this.NavigationPanel.TabIndex = 2;
                // 
                // MoveLastButton
                // 
                this.MoveLastButton.Enabled = false;
                this.MoveLastButton.ImageIndex = 7;
                this.MoveLastButton.ImageList = this.imgButtons;
                this.MoveLastButton.Location = new System.Drawing.Point(9, 95);
                this.MoveLastButton.Name = "MoveLastButton";
                this.MoveLastButton.Size = new System.Drawing.Size(21, 24);
                this.MoveLastButton.TabIndex = 12;
                this.MoveLastButton.UseVisualStyleBackColor = true;
                this.MoveLastButton.Click += new System.EventHandler(this.MoveLastButton_Click);
                // 
                // imgButtons
                // 
                this.imgButtons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgButtons.ImageStream")));
                this.imgButtons.TransparentColor = System.Drawing.Color.White;
                this.imgButtons.Images.SetKeyName(0, "");
                this.imgButtons.Images.SetKeyName(1, "");
                this.imgButtons.Images.SetKeyName(2, "");
                this.imgButtons.Images.SetKeyName(3, "");
                this.imgButtons.Images.SetKeyName(4, "Down2.gif");
                this.imgButtons.Images.SetKeyName(5, "Up2.gif");
                this.imgButtons.Images.SetKeyName(6, "");
                this.imgButtons.Images.SetKeyName(7, "");
                // 
                // MoveDownButton
                // 
                this.MoveDownButton.Enabled = false;
                this.MoveDownButton.ImageIndex = 4;
                this.MoveDownButton.ImageList = this.imgButtons;
                this.MoveDownButton.Location = new System.Drawing.Point(9, 65);
                this.MoveDownButton.Name = "MoveDownButton";
                this.MoveDownButton.Size = new System.Drawing.Size(21, 24);
                this.MoveDownButton.TabIndex = 11;
                this.MoveDownButton.UseVisualStyleBackColor = true;
                this.MoveDownButton.Click += new System.EventHandler(this.MoveDownButton_Click);
                // 
                // MoveUpButton
                // 
                this.MoveUpButton.Enabled = false;
                this.MoveUpButton.ImageIndex = 5;
                this.MoveUpButton.ImageList = this.imgButtons;
                this.MoveUpButton.Location = new System.Drawing.Point(9, 35);
                this.MoveUpButton.Name = "MoveUpButton";
                this.MoveUpButton.Size = new System.Drawing.Size(21, 24);
                this.MoveUpButton.TabIndex = 10;
                this.MoveUpButton.UseVisualStyleBackColor = true;
                this.MoveUpButton.Click += new System.EventHandler(this.MoveUpButton_Click);
                // 
                // MoveTopButton
                // 
                this.MoveTopButton.Enabled = false;
                this.MoveTopButton.ImageIndex = 6;
                this.MoveTopButton.ImageList = this.imgButtons;
                this.MoveTopButton.Location = new System.Drawing.Point(9, 5);
                this.MoveTopButton.Name = "MoveTopButton";
                this.MoveTopButton.Size = new System.Drawing.Size(21, 24);
                this.MoveTopButton.TabIndex = 9;
                this.MoveTopButton.UseVisualStyleBackColor = true;
                this.MoveTopButton.Click += new System.EventHandler(this.MoveTopButton_Click);
                // 
                // dataGridViewTextBoxColumn1
                // 
                this.dataGridViewTextBoxColumn1.DataPropertyName = "SNo";
                this.dataGridViewTextBoxColumn1.HeaderText = "SNo";
                this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
                this.dataGridViewTextBoxColumn1.ReadOnly = true;
                this.dataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
                this.dataGridViewTextBoxColumn1.Visible = false;
                // 
                // dataGridViewTextBoxColumn2
                // 
                this.dataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
                this.dataGridViewTextBoxColumn2.DataPropertyName = "Find";
                this.dataGridViewTextBoxColumn2.HeaderText = "Find";
                this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
                this.dataGridViewTextBoxColumn2.ReadOnly = true;
                this.dataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
                // 
                // dataGridViewTextBoxColumn3
                // 
                this.dataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
                this.dataGridViewTextBoxColumn3.DataPropertyName = "Replace";
                this.dataGridViewTextBoxColumn3.HeaderText = "Replace";
                this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
                this.dataGridViewTextBoxColumn3.ReadOnly = true;
                this.dataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
                // 
                // CharacterMappingControl
                // 
                this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
                this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
                this.Controls.Add(this.MappingDataGridView);
                this.Controls.Add(this.NavigationPanel);
                this.Controls.Add(this.InputPanel);
                this.Name = "CharacterMappingControl";
                this.Size = new System.Drawing.Size(376, 258);
                ((System.ComponentModel.ISupportInitialize)(this.MappingDataGridView)).EndInit();
                this.InputPanel.ResumeLayout(false);
                this.InputPanel.PerformLayout();
                this.NavigationPanel.ResumeLayout(false);
                this.ResumeLayout(false);

            }
            #endregion

            private void ReplaceTextBox_KeyPress_1(object sender, KeyPressEventArgs e)
            {
            }
        }
    }
}

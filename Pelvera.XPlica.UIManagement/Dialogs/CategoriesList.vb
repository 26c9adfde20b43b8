Imports System.Windows.Forms
Imports System.Xml

Namespace Dialogs

    ''' <summary>
    ''' The job categories: each a name and a colour, kept as Category elements (attributes Name and
    ''' Color) in the category file. When editable, categories can be added and removed, and OK writes
    ''' the file; otherwise the list is only shown.
    ''' </summary>
    Public Class CategoriesList
        Inherits Form

        Private ReadOnly _list As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
        Private ReadOnly _name As New TextBox With {.Width = 150}
        Private ReadOnly _color As New ComboBox With {.Width = 100, .DropDownStyle = ComboBoxStyle.DropDownList}

        Public Sub New(ByVal editable As Boolean)
            Text = "Categories"
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Drawing.Size(420, 320)
            _list.Columns.Add("Name", 220)
            _list.Columns.Add("Color", 150)
            For Each name As String In {"Black", "Blue", "Cyan", "Red", "Fuchsia", "Yellow", "White", "Navy", "Teal", "Green", "Maroon", "Purple", "Olive", "Gray", "Orange"}
                _color.Items.Add(name)
            Next
            _color.SelectedIndex = 0
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            If editable Then
                Dim add As New Button With {.Text = "Add"}
                Dim remove As New Button With {.Text = "Remove"}
                AddHandler add.Click, Sub() AddCategory(_name.Text.Trim(), CStr(_color.SelectedItem))
                AddHandler remove.Click, Sub()
                                             For Each item As ListViewItem In _list.SelectedItems
                                                 _list.Items.Remove(item)
                                             Next
                                         End Sub
                AddHandler ok.Click, Sub() Save()
                bar.Controls.AddRange(New Control() {_name, _color, add, remove})
            End If
            bar.Controls.AddRange(New Control() {ok, cancel})
            Controls.AddRange(New Control() {_list, bar})
            AcceptButton = ok
            CancelButton = cancel
            If IO.File.Exists(Pelvera.DMS.TaskManager.CategoryFilePath) Then
                Dim document As New XmlDocument()
                document.Load(Pelvera.DMS.TaskManager.CategoryFilePath)
                For Each category As XmlElement In document.GetElementsByTagName("Category")
                    AddCategory(category.GetAttribute("Name"), category.GetAttribute("Color"))
                Next
            End If
        End Sub

        Private Sub AddCategory(ByVal name As String, ByVal color As String)
            If name = String.Empty OrElse _list.Items.Cast(Of ListViewItem)().Any(Function(i) String.Equals(i.Text, name, StringComparison.OrdinalIgnoreCase)) Then Return
            _list.Items.Add(New ListViewItem({name, color}))
        End Sub

        ''' <summary>Writes the listed categories to the category file.</summary>
        Private Sub Save()
            Dim document As New XmlDocument()
            Dim root As XmlElement = document.CreateElement("Categories")
            document.AppendChild(root)
            For Each item As ListViewItem In _list.Items
                Dim category As XmlElement = document.CreateElement("Category")
                category.SetAttribute("Name", item.Text)
                category.SetAttribute("Color", item.SubItems(1).Text)
                root.AppendChild(category)
            Next
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Pelvera.DMS.TaskManager.CategoryFilePath))
            document.Save(Pelvera.DMS.TaskManager.CategoryFilePath)
        End Sub
    End Class

End Namespace

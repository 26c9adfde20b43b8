using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>A date and time entered as text, e.g. the time of day a daily schedule runs at.</summary>
    public class DateTimePicker : TextBox
    {
        public DateTime? Value
        {
            get { return DateTime.TryParse(Text, out DateTime value) ? value : (DateTime?)null; }
            set { Text = value.HasValue ? value.Value.ToString("g") : string.Empty; }
        }
    }

    /// <summary>
    /// A combo box of name and value pairs where several entries are chosen: picking an entry
    /// adds it to the selection or takes it out, and the text lists the chosen names.
    /// </summary>
    public class MultiSelectComboBox : ComboBox
    {
        public Dictionary<string, object> SelectedItems { get; } = new Dictionary<string, object>();

        public new string Text
        {
            get { return string.Join(",", SelectedItems.Keys); }
            set
            {
                SelectedItems.Clear();
                var names = (value ?? string.Empty).Split(',').Select(n => n.Trim()).Where(n => n.Length > 0);
                foreach (KeyValuePair<string, object> entry in Entries())
                    if (names.Contains(entry.Key, StringComparer.InvariantCultureIgnoreCase))
                        SelectedItems[entry.Key] = entry.Value;
                base.Text = Text;
            }
        }

        protected override void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            base.OnSelectionChanged(e);
            if (SelectedItem is KeyValuePair<string, object> entry)
            {
                if (!SelectedItems.Remove(entry.Key))
                    SelectedItems[entry.Key] = entry.Value;
                base.Text = Text;
            }
        }

        private IEnumerable<KeyValuePair<string, object>> Entries()
        {
            return (ItemsSource as IEnumerable ?? Items).OfType<KeyValuePair<string, object>>();
        }
    }
}

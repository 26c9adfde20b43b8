/*
 * Plain data holders for wizard pages: one named check box state, and a source/destination path
 * pair with display text.
 */
namespace FSUIManagement.Wizard.Pages
{
    public class CheckedListItem
    {
        public string Name { get; set; }
        public bool IsChecked { get; set; }
    }

    public class SourceDestination
    {
        public string SourcePath { get; set; }
        public string DestinationPath { get; set; }
		public string DisplayName { get; set; }
    }
}

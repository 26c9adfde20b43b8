using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows;
using DMSHome.Pages;
using TaskSettings = Pelvera.Dockit.Importing.Model.TaskSettings;

namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Checks a file-share job before it runs: the target site is named and every source path it
    /// lists exists; each problem is listed.
    /// </summary>
    public partial class ValidateDialog
    {
        private readonly TaskSettings settings;
        private readonly IActions actions;

        public ValidateDialog()
        {
            InitializeComponent();
        }

        public ValidateDialog(TaskSettings settings, object owner, IActions actions) : this()
        {
            this.settings = settings;
            this.actions = actions;
            jobNameText.Text = settings.TaskName;
        }

        private void ValidateButton_Click(object sender, RoutedEventArgs e)
        {
            resultList.ItemsSource = Validate(settings);
        }

        /// <summary>The problems found in the job's settings; none when it can run.</summary>
        public static List<string> Validate(TaskSettings settings)
        {
            List<string> problems = new List<string>();
            if (string.IsNullOrEmpty(settings.Site.URL))
                problems.Add("No target site is set.");
            foreach (DataRow row in settings.ItemsToImport.ContentTable.Rows)
            {
                string path = row["SourcePath"].ToString();
                if (!File.Exists(path) && !Directory.Exists(path))
                    problems.Add("Source not found: " + path);
            }
            return problems;
        }
    }
}

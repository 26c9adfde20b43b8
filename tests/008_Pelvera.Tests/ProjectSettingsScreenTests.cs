using System;
using System.IO;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // The SharePoint elements screen reads back a saved project's element choices and its
    // inclusion lists, and hands a view an independent copy to edit.
    public class ProjectSettingsScreenTests : UserDataFolderTest
    {
        [Fact]
        public void ElementChoicesAndInclusionListsAreReadBackFromTheSavedProject()
        {
            var settings = new ProjectSettings { Name = "Gamma" };
            settings.SiteElement.IncludeFeatures = true;
            settings.ListElement.IncludeColumns = true;
            settings.SaveAsync().Wait();
            var lists = new InclusionList();
            lists.ListColumnItems.AddRange(new[] { "Title", "Owner" });
            lists.SiteFeatureItems.Add("Publishing");
            lists.SaveAsync(settings.ExclusionInclusionListFile).Wait();

            var screen = new SPElementsListViewModel(ProjectSettings.LoadProjectAsync("Gamma").Result);
            screen.Load();

            Assert.True(screen.IncludeSiteFeature);
            Assert.True(screen.IncludeListColumns);
            Assert.False(screen.includeListViews);
            Assert.Equal("Title" + Environment.NewLine + "Owner", screen.InclusionExclusionList.ListColumnsInclusionListContent);
            Assert.Equal("Publishing", screen.InclusionExclusionList.SiteFeatureInlcusionListContent);

            var copy = screen.BindSettings(screen);
            copy.InclusionExclusionList.ListColumnsInclusionListContent = "Changed";
            copy.IncludeListColumns = false;
            Assert.True(screen.IncludeListColumns);
            Assert.Equal("Title" + Environment.NewLine + "Owner", screen.InclusionExclusionList.ListColumnsInclusionListContent);
        }

        [Fact]
        public void AProjectWithoutAnInclusionListKeepsEmptyLists()
        {
            var settings = new ProjectSettings { Name = "Delta" };
            settings.ListElement.IncludeViews = true;
            settings.SaveAsync().Wait();

            var screen = new SPElementsListViewModel(ProjectSettings.LoadProjectAsync("Delta").Result);
            screen.Load();

            Assert.True(screen.includeListViews);
            Assert.True(string.IsNullOrEmpty(screen.InclusionExclusionList.ListViewsInclusionListContent));
        }
    }
}

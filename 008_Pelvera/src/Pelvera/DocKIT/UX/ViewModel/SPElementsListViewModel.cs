using System;
using System.IO;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.SPOnpremises.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The SharePoint elements (sites, lists, libraries) chosen for a project.</summary>
    public partial class SPElementsListViewModel : ViewModelBase
    {
        private readonly ProjectSettings _settings;

        /// <summary>Whether the listed list views are the ones included (true) or excluded.</summary>
        public bool includeListViews;

        public SPElementsListViewModel()
        {
        }

        public SPElementsListViewModel(ProjectSettings settings)
        {
            _settings = settings;
        }

        /// <summary>Whether the listed site features are the ones included (true) or excluded.</summary>
        public bool IncludeSiteFeature { get; set; }

        /// <summary>Whether the listed list columns are the ones included (true) or excluded.</summary>
        public bool IncludeListColumns { get; set; }

        /// <summary>The inclusion or exclusion lists, one entry a line.</summary>
        public EnclusionInclusionListViewModel InclusionExclusionList { get; set; } = new EnclusionInclusionListViewModel();

        /// <summary>
        /// Reads the project's choices: the include or exclude mode from its site and list
        /// element settings, and the lists from its inclusion list file when there is one.
        /// </summary>
        public void Load()
        {
            if (_settings == null) return;
            IncludeSiteFeature = _settings.SiteElement.IncludeFeatures;
            includeListViews = _settings.ListElement.IncludeViews;
            IncludeListColumns = _settings.ListElement.IncludeColumns;
            if (!File.Exists(_settings.ExclusionInclusionListFile)) return;
            InclusionList lists = InclusionList.LoadProjectAsync(_settings.ExclusionInclusionListFile).GetAwaiter().GetResult();
            InclusionExclusionList.SiteFeatureInlcusionListContent = string.Join(Environment.NewLine, lists.SiteFeatureItems);
            InclusionExclusionList.ListViewsInclusionListContent = string.Join(Environment.NewLine, lists.ListViewItems);
            InclusionExclusionList.ListColumnsInclusionListContent = string.Join(Environment.NewLine, lists.ListColumnItems);
        }

        /// <summary>A copy of the given choices for a view to edit; the original stays as it is.</summary>
        public SPElementsListViewModel BindSettings(SPElementsListViewModel viewModel)
        {
            return new SPElementsListViewModel(viewModel._settings)
            {
                IncludeSiteFeature = viewModel.IncludeSiteFeature,
                includeListViews = viewModel.includeListViews,
                IncludeListColumns = viewModel.IncludeListColumns,
                InclusionExclusionList = new EnclusionInclusionListViewModel
                {
                    SiteFeatureInlcusionListContent = viewModel.InclusionExclusionList.SiteFeatureInlcusionListContent,
                    ListViewsInclusionListContent = viewModel.InclusionExclusionList.ListViewsInclusionListContent,
                    ListColumnsInclusionListContent = viewModel.InclusionExclusionList.ListColumnsInclusionListContent
                }
            };
        }
    }
}

using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The settings of one site added to the job: how it is migrated, where it is placed, what of
    /// its lists moves, and the template the target site is created with.
    /// </summary>
    public class SiteMigrationSettingsViewModel : ViewModelBase
    {
        private ItemsToImportModel _currentItemToImportItem;
        private string _sourceTemplateName;
        private string _targetTemplateName;
        private bool _isWebServiceAvailable;
        private SPOnlineClaimsContext _targetContext;

        /// <summary>The site whose settings are shown; its saved template names are shown with it.</summary>
        public ItemsToImportModel CurrentItemToImportItem
        {
            get { return _currentItemToImportItem; }
            set
            {
                _currentItemToImportItem = value;
                if (value != null)
                {
                    SourceTemplateName = value.SiteMigrationOption.SourceTemplateName ?? value.SourceBaseTemplate;
                    TargetTemplateName = value.SiteMigrationOption.TargetTemplateName ?? SourceTemplateName;
                }
                OnPropertyChanged();
            }
        }

        public string SourceTemplateName { get { return _sourceTemplateName; } set { _sourceTemplateName = value; OnPropertyChanged(); } }

        public string TargetTemplateName { get { return _targetTemplateName; } set { _targetTemplateName = value; OnPropertyChanged(); } }

        /// <summary>The templates the target site can be created with; the first keeps the source's.</summary>
        public ObservableCollection<SiteMigrationTemplateModel> Templates { get; } = new ObservableCollection<SiteMigrationTemplateModel>();

        /// <summary>Whether the target's templates can be read: only over a connected target site.</summary>
        public bool IsWebServiceAvailable { get { return _isWebServiceAvailable; } set { _isWebServiceAvailable = value; OnPropertyChanged(); } }

        /// <summary>The connected target site; by default the one the explorer is connected to.</summary>
        public SPOnlineClaimsContext TargetContext
        {
            get
            {
                var mainPage = (Application.Current?.MainWindow as DockitMigrator.MainWindow)?.fnw.Content as MainPage;
                return _targetContext ?? mainPage?._mainViewModel?.ExplorerViewModel?._currentOnlineContext;
            }
            set { _targetContext = value; }
        }

        /// <summary>Lists the entry that keeps the source's template.</summary>
        public void LoadTemplates()
        {
            Templates.Clear();
            Templates.Add(new SiteMigrationTemplateModel { Title = Constants.NothingSelectedAtSource, Name = SourceTemplateName });
        }

        /// <summary>Lists the entry that keeps the source's template, then the web templates the target site offers.</summary>
        public async Task LoadWebTemplates()
        {
            try
            {
                SPOnlineClaimsContext context = TargetContext;
                if (context == null)
                {
                    return;
                }
                var templates = await context.Web.WebTemplates;
                LoadTemplates();
                foreach (WebTemplateInfo template in templates)
                {
                    Templates.Add(new SiteMigrationTemplateModel { Title = template.Title, Name = template.Name, Content = template.Description });
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(SiteMigrationSettingsViewModel), nameof(LoadWebTemplates), ex.Message);
            }
        }

        public void CheckWebServiceAvailableOrNot()
        {
            IsWebServiceAvailable = TargetContext != null;
        }
    }
}

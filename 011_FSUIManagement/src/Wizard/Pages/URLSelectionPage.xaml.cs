using System;
using System.Net;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using FSUIManagement.NavigatePage;

namespace FSUIManagement.Wizard.Pages
{
    /// <summary>
    /// First step of a batch job: the SharePoint site the items go to, and the account that signs
    /// in to it; Save keeps both in the task's site settings.
    /// </summary>
    public partial class URLSelectionPage : Page
    {
        private readonly NavigationPages _navigationPages;

        public URLSelectionPage(NavigationPages navigationPages)
        {
            _navigationPages = navigationPages;
            InitializeComponent();
            URLTextBox.Text = _navigationPages.TaskSettings.Site.URL;
            txtUserName.Text = string.IsNullOrEmpty(_navigationPages.TaskSettings.Site.DomainUserName)
                ? Environment.UserDomainName + "\\" + Environment.UserName
                : _navigationPages.TaskSettings.Site.DomainUserName;
        }

        /// <summary>True when the URL is an http(s) address whose server answers, even if it asks to sign in.</summary>
        public async Task<bool> Validate()
        {
            Uri uri;
            bool valid = Uri.TryCreate(URLTextBox.Text.Trim(), UriKind.Absolute, out uri)
                && (uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps)
                && await Task.Run(() => Answers(uri));
            ErrorTxtBlk.Visibility = valid ? Visibility.Collapsed : Visibility.Visible;
            return valid;
        }

        private static bool Answers(Uri uri)
        {
            try
            {
                WebRequest request = WebRequest.Create(uri);
                request.UseDefaultCredentials = true;
                using (request.GetResponse())
                {
                    return true;
                }
            }
            catch (WebException ex)
            {
                return ex.Response != null;
            }
        }

        public void Save()
        {
            Uri uri = new Uri(URLTextBox.Text.Trim());
            _navigationPages.TaskSettings.Site.URL = uri.AbsoluteUri.TrimEnd('/');
            string title = uri.Segments[uri.Segments.Length - 1].Trim('/');
            _navigationPages.TaskSettings.Site.Title = title.Length > 0 ? title : uri.Host;
            _navigationPages.TaskSettings.Site.DomainUserName = txtUserName.Text.Trim();
            _navigationPages.CanMoveToNextStep = true;
        }
    }
}

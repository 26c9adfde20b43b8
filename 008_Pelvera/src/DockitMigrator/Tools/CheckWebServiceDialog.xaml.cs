using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;

namespace DockitMigrator.Tools
{
    /// <summary>
    /// Operational readiness: asks each SharePoint web service the migration uses whether it
    /// answers at the given site, and lists the answer of each.
    /// </summary>
    public partial class CheckWebServiceDialog : Page
    {
        private static readonly string[] Services = { "Lists.asmx", "Webs.asmx", "SiteData.asmx", "Versions.asmx", "Views.asmx", "UserGroup.asmx" };

        public CheckWebServiceDialog()
        {
            InitializeComponent();
        }

        private async void btnCheck_Click(object sender, RoutedEventArgs e)
        {
            string siteUrl = txtSiteUrl.Text.Trim().TrimEnd('/');
            btnCheck.IsEnabled = false;
            lvResults.ItemsSource = await Task.Run(() => Services.Select(service => new KeyValuePair<string, string>(service, Check(siteUrl + "/_vti_bin/" + service))).ToList());
            btnCheck.IsEnabled = true;
        }

        private static string Check(string serviceUrl)
        {
            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(serviceUrl);
                request.UseDefaultCredentials = true;
                using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                {
                    return (int)response.StatusCode + " " + response.StatusDescription;
                }
            }
            catch (WebException ex)
            {
                HttpWebResponse response = ex.Response as HttpWebResponse;
                return response != null ? (int)response.StatusCode + " " + response.StatusDescription : ex.Message;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }
    }
}

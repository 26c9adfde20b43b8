using System;
using Microsoft.AspNet.SignalR;
using Owin;
using CoreProduct = Pelvera.DocKIT.Core.Product;
using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.Dockit.Planner.Core.Orchestration
{
    /// <summary>
    /// The product the planner's hub runs for: the start-up of its self-hosted listener, and the
    /// program's folders, settings and current job, which the shared product keeps.
    /// </summary>
    public sealed class Product
    {
        public static string FullName => CoreProduct.FullName;
        public static string Version => CoreProduct.Version;
        public static string CommonApplicationDataFolderPath => CoreProduct.CommonApplicationDataFolderPath;
        public static GeneralSettings GeneralSettings => CoreProduct.GeneralSettings;
        public static Guid JobId => CoreProduct.JobId;
        public static string ProjectName => CoreProduct.ProjectName;

        public void Configuration(IAppBuilder app)
        {
            app.MapSignalR(new HubConfiguration { EnableDetailedErrors = true });
        }
    }
}

// Stand-in for the SharePoint farm object model: the farm and its web applications, site
// collections, solutions, features and alerts (Microsoft.SharePoint.Administration SPFarm,
// SPWebApplication, SPSolution …; Microsoft.SharePoint SPFeature, SPAlert …). Site collections and
// active features are the SharePoint stand-in server's (FarmData.cs); solutions, installed features,
// alerts and web application settings are held in memory by the process that hosts the web service.
namespace Microsoft.SharePoint.Administration
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using SharePointStandIn;

    public sealed class SPFarm
    {
        private static readonly SPFarm local = new SPFarm();
        private readonly Dictionary<String, SPWebApplication> webApplications = new Dictionary<String, SPWebApplication>(StringComparer.OrdinalIgnoreCase);

        private SPFarm()
        {
            this.Solutions = new SPSolutionCollection();
            this.FeatureDefinitions = new SPFeatureDefinitionCollection();
            this.Services = new SPServiceCollection();
        }

        public static SPFarm Local { get { return local; } }

        public SPSolutionCollection Solutions { get; private set; }
        public SPFeatureDefinitionCollection FeatureDefinitions { get; private set; }
        public SPServiceCollection Services { get; private set; }
        /// <summary>The alerts of every site, kept by the farm host (the stand-in server's data holds none).</summary>
        internal readonly List<SPAlert> Alerts = new List<SPAlert>();

        /// <summary>The web application at an address: its settings; its sites are the stand-in server's.</summary>
        internal SPWebApplication WebApplication(String authority)
        {
            lock (this.webApplications)
            {
                if (!this.webApplications.TryGetValue(authority, out SPWebApplication application))
                    this.webApplications.Add(authority, application = new SPWebApplication(this, authority));
                return application;
            }
        }
    }

    public sealed class SPServiceCollection
    {
        private readonly List<Object> services = new List<Object>();

        /// <summary>The farm's service of the given type, made on first use.</summary>
        public T GetValue<T>() where T : class, new()
        {
            lock (this.services)
            {
                T service = this.services.OfType<T>().FirstOrDefault();
                if (service == null)
                {
                    service = new T();
                    this.services.Add(service);
                }
                return service;
            }
        }
    }

    public sealed class SPWebApplication
    {
        internal SPWebApplication(SPFarm farm, String url)
        {
            this.Farm = farm;
            this.Url = url;
            this.Sites = new SPSiteCollection(this);
            this.WebService = new SPWebService(farm);
            this.BlockedFileExtensions = new Collection<String> { "bat", "cmd", "com", "dll", "exe", "msi", "ps1", "vbs" };
            this.MaximumFileSize = 250;
        }

        public SPFarm Farm { get; private set; }
        internal String Url { get; private set; }
        public SPSiteCollection Sites { get; private set; }
        public SPWebService WebService { get; private set; }
        public Collection<String> BlockedFileExtensions { get; private set; }
        /// <summary>The largest upload, in megabytes.</summary>
        public Int32 MaximumFileSize { get; set; }

        public void Update() { }
    }

    public sealed class SPSiteCollection
    {
        private readonly SPWebApplication application;

        internal SPSiteCollection(SPWebApplication application) { this.application = application; }

        /// <summary>Adds a site collection to the stand-in server's data; the server gives it its default lists, groups and fields.</summary>
        public SPSite Add(String siteUrl, String title, String description, UInt32 nLCID, String webTemplate, String ownerLogin, String ownerName, String ownerEmail)
        {
            String path = "/" + (Uri.IsWellFormedUriString(siteUrl, UriKind.Absolute) ? new Uri(siteUrl).AbsolutePath : siteUrl).Trim('/');
            Store store = FarmData.Store;
            if (store.Farm.Sites.Any(s => String.Equals(s.RootWeb.ServerRelativeUrl.TrimEnd('/'), path.TrimEnd('/'), StringComparison.OrdinalIgnoreCase)))
                throw new SPException("A site collection already exists at " + path);
            String[] template = (webTemplate ?? "STS#0").Split('#');
            var site = new SiteData { RootWeb = new WebData { Title = title, Description = description, ServerRelativeUrl = path, WebTemplate = template[0], Configuration = template.Length > 1 ? Int16.Parse(template[1]) : (Int16)0, Language = (Int32)nLCID } };
            UserData owner = store.EnsureUser(site, ownerLogin);
            owner.Title = ownerName;
            owner.Email = ownerEmail;
            owner.IsSiteAdmin = true;
            store.Farm.Sites.Add(site);
            FarmData.Save();
            FarmData.Refresh();
            return new SPSite(this.application.Url + path);
        }
    }

    public sealed class SPWebService
    {
        internal SPWebService(SPFarm farm) { this.Farm = farm; }

        internal SPFarm Farm { get; private set; }
    }

    public sealed class SPPersistedFile
    {
        private readonly Byte[] content;

        internal SPPersistedFile(String name, Byte[] content)
        {
            this.Name = name;
            this.content = content;
        }

        public String Name { get; private set; }

        public void SaveAs(String fileName) { File.WriteAllBytes(fileName, this.content); }
    }

    public sealed class SPSolution
    {
        internal SPSolution(String name, Byte[] content)
        {
            this.Name = name;
            this.SolutionFile = new SPPersistedFile(name, content);
        }

        public String Name { get; private set; }
        public SPPersistedFile SolutionFile { get; private set; }
        internal Boolean Deployed { get; private set; }

        public void Deploy(DateTime dateToDeploy, Boolean globalInstallWPPackDlls, Boolean force) { this.Deployed = true; }
    }

    public sealed class SPSolutionCollection : IEnumerable
    {
        private readonly List<SPSolution> solutions = new List<SPSolution>();

        /// <summary>Adds the solution package at the path, under its file name.</summary>
        public SPSolution Add(String solutionFilePath)
        {
            String name = Path.GetFileName(solutionFilePath);
            if (this[name] != null)
                throw new SPException("A solution named " + name + " has already been added.");
            var solution = new SPSolution(name, File.ReadAllBytes(solutionFilePath));
            this.solutions.Add(solution);
            return solution;
        }

        public SPSolution this[String name]
        {
            get { return this.solutions.FirstOrDefault(s => String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }

        public IEnumerator GetEnumerator() { return this.solutions.ToArray().GetEnumerator(); }
    }

    public sealed class SPFeatureDefinition
    {
        private readonly String title;

        internal SPFeatureDefinition(Guid id, String title, SPFeatureScope scope, Boolean hidden)
        {
            this.Id = id;
            this.title = title;
            this.Scope = scope;
            this.Hidden = hidden;
        }

        public Guid Id { get; private set; }
        public SPFeatureScope Scope { get; private set; }
        public Boolean Hidden { get; private set; }

        public String GetTitle(CultureInfo culture) { return this.title; }
    }

    /// <summary>The farm's installed features; none until a feature is installed.</summary>
    public sealed class SPFeatureDefinitionCollection : IEnumerable
    {
        private readonly List<SPFeatureDefinition> definitions = new List<SPFeatureDefinition>();

        internal SPFeatureDefinition this[Guid id] { get { return this.definitions.FirstOrDefault(d => d.Id == id); } }

        public IEnumerator GetEnumerator() { return this.definitions.ToArray().GetEnumerator(); }
    }
}

namespace Microsoft.SharePoint
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using Microsoft.SharePoint.Administration;

    public enum SPFeatureScope { Farm, WebApplication, Site, Web }
    public enum SPAlertType { List, Item, Custom }
    public enum SPAlertFrequency { Immediate, Daily, Weekly }
    public enum SPAlertStatus { On, Off }
    [Flags] public enum SPEventType { Add = 1, Modify = 2, Delete = 4, Discussion = 4080, All = -1 }
    [Flags] public enum SPAlertDeliveryChannels { Email = 1, Sms = 2 }

    public sealed class SPFeature
    {
        internal SPFeature(SPFeatureDefinition definition) { this.Definition = definition; }

        internal SPFeatureDefinition Definition { get; private set; }
    }

    /// <summary>The features active on a site collection (its root web's) or web.</summary>
    public sealed class SPFeatureCollection
    {
        private readonly SPFeatureScope scope;
        private readonly List<Guid> features;

        internal SPFeatureCollection(SPFeatureScope scope, List<Guid> features)
        {
            this.scope = scope;
            this.features = features;
        }

        public SPFeature this[Guid featureId]
        {
            get { return this.features.Contains(featureId) ? new SPFeature(SPFarm.Local.FeatureDefinitions[featureId] ?? new SPFeatureDefinition(featureId, String.Empty, this.scope, false)) : null; }
        }

        /// <summary>Activates an installed feature of this scope.</summary>
        public SPFeature Add(Guid featureId)
        {
            SPFeatureDefinition definition = SPFarm.Local.FeatureDefinitions[featureId];
            if (definition == null)
                throw new InvalidOperationException("Feature with Id '" + featureId + "' is not installed in this farm.");
            if (definition.Scope != this.scope)
                throw new InvalidOperationException("Feature '" + featureId + "' is not scoped at " + this.scope + ".");
            this.features.Add(featureId);
            FarmData.Save();
            return new SPFeature(definition);
        }
    }

    public sealed class SPAlert
    {
        internal SPAlert(SPWeb web)
        {
            this.Web = web;
            this.ID = Guid.NewGuid();
            this.Title = String.Empty;
        }

        internal SPWeb Web { get; private set; }
        public Guid ID { get; private set; }
        public String Title { get; set; }
        public SPAlertType AlertType { get; set; }
        public SPList List { get; set; }
        public SPListItem Item
        {
            get { return this.List == null ? null : this.List.GetItemById(this.ItemID); }
            set { this.List = value.ParentList; this.ItemID = value.ID; }
        }
        public Int32 ItemID { get; private set; }
        public Guid MatchId { get; set; }
        public String DynamicRecipient { get; set; }
        public SPUser User { get; set; }
        public SPAlertFrequency AlertFrequency { get; set; }
        public SPAlertStatus Status { get; set; }
        public SPAlertTemplate AlertTemplate { get; set; }
        public String AlertTemplateName { get { return this.AlertTemplate == null ? null : this.AlertTemplate.Name; } }
        public DateTime AlertTime { get; set; }
        public SPEventType EventType { get; set; }
        public SPAlertDeliveryChannels DeliveryChannels { get; set; }
        public Boolean AlwaysNotify { get; set; }
        public String Filter { get; set; }

        /// <summary>Saves the alert in its site collection.</summary>
        public void Update(Boolean sendMail)
        {
            if (this.User == null)
                throw new SPException("An alert needs a user.");
            lock (SPFarm.Local.Alerts)
                if (!SPFarm.Local.Alerts.Contains(this))
                    SPFarm.Local.Alerts.Add(this);
        }
    }

    public sealed class SPAlertCollection : IEnumerable
    {
        private readonly SPWeb web;

        internal SPAlertCollection(SPWeb web) { this.web = web; }

        public SPAlert Add() { return new SPAlert(this.web); }

        public void Delete(Guid idAlert) { lock (SPFarm.Local.Alerts) SPFarm.Local.Alerts.RemoveAll(a => a.ID == idAlert); }

        public IEnumerator GetEnumerator() { lock (SPFarm.Local.Alerts) return SPFarm.Local.Alerts.Where(a => a.Web.Data.Id == this.web.Data.Id).ToArray().GetEnumerator(); }
    }

    public sealed class SPAlertTemplate
    {
        internal SPAlertTemplate(String name) { this.Name = name; }

        public String Name { get; private set; }
    }

    /// <summary>The alert templates of the farm: one per list kind the farm can hold, named after it.</summary>
    public sealed class SPAlertTemplateCollection
    {
        public SPAlertTemplateCollection(SPWebService webService) { }

        public SPAlertTemplate this[String name]
        {
            get { return Enum.GetNames(typeof(SPListTemplateType)).Contains(name) ? new SPAlertTemplate(name) : null; }
        }
    }
}

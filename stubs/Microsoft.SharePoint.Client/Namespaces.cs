// Stand-in for the SharePoint client object model's sub-namespaces the parts call: managed metadata (Taxonomy),
// principal types (Utilities), personal sites (UserProfiles), tenant administration and Business Connectivity
// (Microsoft.BusinessData.*). Work is done by the SharePoint stand-in server through ClientContext.ExecuteQuery.
using System;
using System.Collections.Generic;
using Microsoft.SharePoint.Client;

namespace Microsoft.SharePoint.Client.Utilities
{
    [Flags]
    public enum PrincipalType { None = 0, User = 1, DistributionList = 2, SecurityGroup = 4, SharePointGroup = 8, All = 15 }
}

namespace Microsoft.SharePoint.Client.Taxonomy
{
    public class TaxonomySession : ClientObject
    {
        public static TaxonomySession GetTaxonomySession(ClientRuntimeContext context) => Make<TaxonomySession>(context, null, "TaxonomySession");
        public TermStoreCollection TermStores => Child<TermStoreCollection>("TermStores");
        public TermStore GetDefaultKeywordsTermStore() => PathTo<TermStore>("GetDefaultKeywordsTermStore");
    }

    public class TaxonomyItem : ClientObject
    {
        public Guid Id => Get<Guid>("Id");
        public string Name { get => Get<string>("Name"); set => Set("Name", value); }
    }

    public class TermStore : TaxonomyItem
    {
        public int DefaultLanguage => Get<int>("DefaultLanguage");
        public TermGroupCollection Groups => Child<TermGroupCollection>("Groups");
        public TermSet KeywordsTermSet => Child<TermSet>("KeywordsTermSet");
        public TermSet GetTermSet(Guid termSetId) => PathTo<TermSet>("GetTermSet", termSetId);
        public Term GetTerm(Guid termId) => PathTo<Term>("GetTerm", termId);
        public void CommitAll() => Invoke("CommitAll");
    }

    public class TermStoreCollection : ClientObjectCollection<TermStore>
    {
        public TermStore GetById(Guid id) => PathTo<TermStore>("GetById", id);
        public TermStore GetByName(string name) => PathTo<TermStore>("GetByName", name);
    }

    public class TermGroup : TaxonomyItem
    {
        public TermSetCollection TermSets => Child<TermSetCollection>("TermSets");
    }

    public class TermGroupCollection : ClientObjectCollection<TermGroup> { }

    public class TermSetItem : TaxonomyItem
    {
        public Term CreateTerm(string name, int lcid, Guid newTermId) => Call<Term>("CreateTerm", name, lcid, newTermId);
        public TermCollection Terms => Child<TermCollection>("Terms");
    }

    public class TermSet : TermSetItem
    {
        public bool IsOpenForTermCreation { get => Get<bool>("IsOpenForTermCreation"); set => Set("IsOpenForTermCreation", value); }
        public Guid TermStoreId => Child<TermStore>("TermStore").Id;
        public TermGroup Group => Child<TermGroup>("Group");
        public Term GetTerm(Guid termId) => PathTo<Term>("GetTerm", termId);
        public TermCollection GetTerms(LabelMatchInformation labelMatchInformation) => PathTo<TermCollection>("GetTerms", labelMatchInformation);
    }

    public class TermSetCollection : ClientObjectCollection<TermSet>
    {
        public TermSet GetById(Guid id) => PathTo<TermSet>("GetById", id);
        public TermSet GetByName(string name) => PathTo<TermSet>("GetByName", name);
    }

    public class Term : TermSetItem
    {
        public string PathOfTerm => Get<string>("PathOfTerm");
        public bool IsRoot => Get<bool>("IsRoot");
        public TermSet TermSet => Child<TermSet>("TermSet");
        public Term Parent => Child<Term>("Parent");
    }

    public class TermCollection : ClientObjectCollection<Term>
    {
        public Term GetById(Guid id) => PathTo<Term>("GetById", id);
        public Term GetByName(string name) => PathTo<Term>("GetByName", name);
    }

    public class LabelMatchInformation : ClientValueObject
    {
        public LabelMatchInformation(ClientRuntimeContext context) { }
        public string TermLabel { get; set; }
        public bool TrimUnavailable { get; set; }
        public StringMatchOption StringMatchOption { get; set; }
    }

    public enum StringMatchOption { StartsWith = 0, ExactMatch = 1 }
}

namespace Microsoft.SharePoint.Client.UserProfiles
{
    public class ProfileLoader : ClientObject
    {
        public static ProfileLoader GetProfileLoader(ClientRuntimeContext context) => Make<ProfileLoader>(context, null, "ProfileLoader");
        public void CreatePersonalSiteEnqueueBulk(string[] emailIDs) => Invoke("CreatePersonalSiteEnqueueBulk", (object)emailIDs);
    }
}

namespace Microsoft.Online.SharePoint.TenantAdministration
{
    public class Tenant : ClientObject
    {
        public Tenant(ClientRuntimeContext context) { Context = context; ObjectId = context.NewId(); PathName = "Tenant"; PathArgs = new object[0]; }
        public void SetSiteAdmin(string siteUrl, string loginName, bool isSiteAdmin) => Invoke("SetSiteAdmin", siteUrl, loginName, isSiteAdmin);
    }
}

namespace Microsoft.BusinessData.MetadataModel
{
    using Microsoft.BusinessData.MetadataModel.Collections;
    using Microsoft.BusinessData.Runtime;

    public class Entity : ClientObject
    {
        public string Name => Get<string>("Name");
        public string Namespace => Get<string>("Namespace");
        public EntityIdentifierCollection GetIdentifiers() => PathTo<EntityIdentifierCollection>("GetIdentifiers");
        public LobSystem GetLobSystem() => PathTo<LobSystem>("GetLobSystem");
        public FilterCollection GetFilters(string methodName) => PathTo<FilterCollection>("GetFilters", methodName);
        public EntityInstance FindSpecificDefault(EntityIdentity identity, LobSystemInstance lobSystemInstance) => PathTo<EntityInstance>("FindSpecificDefault", identity, lobSystemInstance);
        public EntityInstance FindSpecificDefaultByBdcId(string bdcIdentity, LobSystemInstance lobSystemInstance) => PathTo<EntityInstance>("FindSpecificDefaultByBdcId", bdcIdentity, lobSystemInstance);
        public EntityInstanceCollection FindFiltered(FilterCollection filterList, string nameOfMethodInstance, LobSystemInstance lobSystemInstance) => PathTo<EntityInstanceCollection>("FindFiltered", filterList, nameOfMethodInstance, lobSystemInstance);
    }

    public class EntityIdentifier : ClientObject
    {
        public string Name => Get<string>("Name");
        public string IdentifierType => Get<string>("IdentifierType");
    }

    public class LobSystem : ClientObject
    {
        public string Name => Get<string>("Name");
        public LobSystemInstanceCollection GetLobSystemInstances() => PathTo<LobSystemInstanceCollection>("GetLobSystemInstances");
    }

    public class LobSystemInstance : ClientObject
    {
        public string Name => Get<string>("Name");
    }
}

namespace Microsoft.BusinessData.MetadataModel.Collections
{
    using Microsoft.BusinessData.MetadataModel;

    public class EntityIdentifierCollection : ClientObjectCollection<EntityIdentifier> { }
    public class LobSystemInstanceCollection : ClientObjectCollection<LobSystemInstance> { }
}

namespace Microsoft.BusinessData.Runtime
{
    public class EntityInstance : ClientObject
    {
        public Dictionary<string, object> FieldValues => Get<Dictionary<string, object>>("FieldValues");
        public object this[string fieldDotNotation] => FieldValues.TryGetValue(fieldDotNotation, out var v) ? v : null;
    }

    public class EntityInstanceCollection : ClientObjectCollection<EntityInstance> { }

    public class FilterCollection : ClientObject
    {
        private readonly Dictionary<string, object> _values = new Dictionary<string, object>();
        public void SetFilterValue(string inputFilterName, int valueIndex, object value) { _values[inputFilterName] = value; Invoke("SetFilterValue", inputFilterName, valueIndex, value); }
    }

    public class EntityIdentity : ClientValueObject
    {
        public EntityIdentity(ClientRuntimeContext context, object[] identifierValues) { IdentifierValues = identifierValues; }
        public object[] IdentifierValues { get; set; }
    }
}

namespace Microsoft.BusinessData.Infrastructure
{
    public static class EntityInstanceIdEncoder
    {
        /// <summary>Encodes identifier values as the BDC identity text "__" + the values joined by '|'.</summary>
        public static ClientResult<string> EncodeEntityInstanceId(ClientRuntimeContext context, object[] identifierValues)
            => new ClientResult<string> { Value = "__" + string.Join("|", Array.ConvertAll(identifierValues ?? new object[0], v => Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture))) };
    }
}

// Namespaces the parts import without calling anything in them.
namespace Microsoft.SharePoint.Client.WorkflowServices { public class WorkflowServicesManager : ClientObject { } }
namespace Microsoft.SharePoint.Client.Publishing { internal static class NamespaceMarker { } }
namespace Microsoft.SharePoint.Client.Publishing.Navigation { internal static class NamespaceMarker { } }
namespace Microsoft.SharePoint.Client.WebParts { internal static class NamespaceMarker { } }
namespace Microsoft.SharePoint.Client.StrategyInsights { internal static class NamespaceMarker { } }
namespace Microsoft.SharePoint.Client.Programmability.BusinessData { internal static class NamespaceMarker { } }

namespace Microsoft.Office.Server.ReputationModel
{
    /// <summary>Ratings and likes of list items; queued on the context and sent by ExecuteQuery.</summary>
    public static class Reputation
    {
        public static void SetRating(ClientRuntimeContext context, string listID, int itemID, int rating) => Target(context).Send("SetRating", listID, itemID, rating);
        public static void SetLike(ClientRuntimeContext context, string listID, int itemID, bool like) => Target(context).Send("SetLike", listID, itemID, like);

        private static Service Target(ClientRuntimeContext context) => ClientObjectFactory.Root<Service>(context, "Reputation");

        internal sealed class Service : ClientObject
        {
            internal void Send(string name, params object[] args) => Invoke(name, args);
        }
    }
}

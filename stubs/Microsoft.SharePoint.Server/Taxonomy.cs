// Stand-in for the managed metadata service of the SharePoint farm object model
// (Microsoft.SharePoint.Taxonomy TaxonomySession, TermStore, TermSet, Term, TaxonomyField) over the
// term stores of the SharePoint stand-in server's data; a term gets an item of its site's hidden
// taxonomy list when it is first used.
namespace Microsoft.SharePoint.Taxonomy
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using Microsoft.SharePoint.Administration;
    using SharePointStandIn;

    public enum StringMatchOption { StartsWith, ExactMatch }

    public sealed class TaxonomySession
    {
        public TaxonomySession(SPSite site) : this(site, false) { }

        public TaxonomySession(SPSite site, Boolean updateCache) { this.Site = site; }

        internal SPSite Site { get; private set; }
    }

    /// <summary>A term store of the SharePoint stand-in server's data; CommitAll hands its new terms back.</summary>
    public sealed class TermStore
    {
        private readonly TermStoreData data;

        internal TermStore(TermStoreData data) { this.data = data; }

        public Guid Id { get { return this.data.Id; } }
        public Int32 DefaultLanguage { get { return this.data.DefaultLanguage; } }

        public TermSet GetTermSet(Guid termSetId)
        {
            TermSetData set = this.data.Groups.SelectMany(g => g.TermSets).FirstOrDefault(s => s.Id == termSetId);
            return set == null ? null : new TermSet(set);
        }

        public void CommitAll() { FarmData.Save(); }

        public void FlushCache() { }
    }

    public sealed class TermSet
    {
        internal readonly TermSetData Data;

        internal TermSet(TermSetData data) { this.Data = data; }

        public Guid Id { get { return this.Data.Id; } }
        public String Name { get { return this.Data.Name; } }
        public TermCollection Terms { get { return this.Select(t => t.ParentId == Guid.Empty); } }

        public Term GetTerm(Guid termId) { return this.Select(t => t.Id == termId).Cast<Term>().FirstOrDefault(); }

        /// <summary>Terms whose name or a label is the given label (or starts with it).</summary>
        public TermCollection GetTerms(String termLabel, Boolean defaultLabelOnly, StringMatchOption stringMatchOption, Int32 resultCollectionSize, Boolean trimUnavailable)
        {
            Func<String, Boolean> match = stringMatchOption == StringMatchOption.ExactMatch
                ? (Func<String, Boolean>)(n => String.Equals(n, termLabel, StringComparison.OrdinalIgnoreCase))
                : (n => n.StartsWith(termLabel, StringComparison.OrdinalIgnoreCase));
            return new TermCollection(this.Data.Terms.Where(t => match(t.Name) || (!defaultLabelOnly && t.Labels.Any(match))).Take(resultCollectionSize).Select(t => new Term(this.Data, t)).ToList());
        }

        public Term CreateTerm(String name, Int32 lcid) { return Term.Create(this.Data, Guid.Empty, name); }

        private TermCollection Select(Func<TermData, Boolean> which) { return new TermCollection(this.Data.Terms.Where(which).Select(t => new Term(this.Data, t)).ToList()); }
    }

    public sealed class Term
    {
        private readonly TermSetData termSet;
        private readonly TermData data;

        internal Term(TermSetData termSet, TermData data)
        {
            this.termSet = termSet;
            this.data = data;
        }

        public Guid Id { get { return this.data.Id; } }
        public String Name { get { return this.data.Name; } }

        /// <summary>The labels from the top term down to this one, joined by ';'.</summary>
        public String GetPath()
        {
            TermData parent = this.termSet.Terms.FirstOrDefault(t => t.Id == this.data.ParentId);
            return parent == null ? this.Name : new Term(this.termSet, parent).GetPath() + ";" + this.Name;
        }

        public Term CreateTerm(String name, Int32 lcid) { return Create(this.termSet, this.Id, name); }

        internal static Term Create(TermSetData termSet, Guid parentId, String name)
        {
            if (termSet.Terms.Any(t => t.ParentId == parentId && String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase)))
                throw new InvalidOperationException("A term named '" + name + "' already exists at this level.");
            var term = new TermData { Name = name, ParentId = parentId };
            termSet.Terms.Add(term);
            return new Term(termSet, term);
        }
    }

    public sealed class TermCollection : IEnumerable
    {
        private readonly List<Term> terms;

        internal TermCollection(List<Term> terms) { this.terms = terms; }

        public Int32 Count { get { return this.terms.Count; } }

        public IEnumerator GetEnumerator() { return this.terms.ToArray().GetEnumerator(); }
    }

    public sealed class TaxonomyField : SPField
    {
        internal TaxonomyField(SPList list, FieldData data) : base(list, data) { }

        /// <summary>The term store and term set, from the field schema's customization properties.</summary>
        public Guid SspId { get { return this.Property("SspId"); } }
        public Guid TermSetId { get { return this.Property("TermSetId"); } }

        private Guid Property(String name)
        {
            System.Xml.Linq.XElement value = System.Xml.Linq.XElement.Parse(this.Data.SchemaXml).Descendants("Property").FirstOrDefault(p => (String)p.Element("Name") == name);
            return value == null ? Guid.Empty : new Guid((String)value.Element("Value"));
        }

        /// <summary>The term's item id in the site's hidden taxonomy list, where the term gets an item on its first use.</summary>
        public static Int32[] GetWssIdsOfTerm(SPSite site, Guid termStoreId, Guid termSetId, Guid termId, Boolean includeDescendants, Int32 limit)
        {
            WebData root = site.Data.RootWeb;
            ListData hidden = root.Lists.FirstOrDefault(l => l.Title == HiddenListTitle);
            if (hidden == null)
            {
                hidden = FarmData.Store.AddList(root, HiddenListTitle, "Lists/" + HiddenListTitle, (Int32)SPListTemplateType.GenericList);
                hidden.Hidden = true;
            }
            ItemData item = hidden.Items.FirstOrDefault(i => Convert.ToString(i.Value("IdForTerm")) == termId.ToString());
            if (item == null)
            {
                item = FarmData.Content.AddItem(hidden, null, new Dictionary<String, Object> { { "IdForTermStore", termStoreId.ToString() }, { "IdForTermSet", termSetId.ToString() }, { "IdForTerm", termId.ToString() } }, site.Owner == null ? 1 : site.Owner.ID);
                FarmData.Save();
            }
            return new[] { item.Id };
        }

        private const String HiddenListTitle = "TaxonomyHiddenList";
    }
}

namespace Microsoft.SharePoint.Taxonomy.OM.CodeBehind
{
    using System;
    using System.Linq;
    using SharePointStandIn;

    public static class TermStoreManager
    {
        public static TermStore GetTermStore(TaxonomySession session, Guid termStoreId)
        {
            TermStoreData store = FarmData.Store.Farm.TermStores.FirstOrDefault(s => s.Id == termStoreId)
                ?? throw new ArgumentException("No term store with id " + termStoreId);
            return new TermStore(store);
        }
    }
}

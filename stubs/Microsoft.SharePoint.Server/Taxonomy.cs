// Stand-in for the managed metadata service of the SharePoint farm object model
// (Microsoft.SharePoint.Taxonomy TaxonomySession, TermStore, TermSet, Term, TaxonomyField). Term
// stores live in memory in the farm; a term gets an item of its site's hidden taxonomy list (in the
// SharePoint stand-in server's data) when it is first used.
namespace Microsoft.SharePoint.Taxonomy
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using Microsoft.SharePoint.Administration;
    using SharePointStandIn;

    public enum StringMatchOption { StartsWith, ExactMatch }

    /// <summary>The farm's term stores.</summary>
    internal sealed class TermStoreHolder
    {
        internal readonly List<TermStore> Stores = new List<TermStore>();
    }

    public sealed class TaxonomySession
    {
        public TaxonomySession(SPSite site) : this(site, false) { }

        public TaxonomySession(SPSite site, Boolean updateCache) { this.Site = site; }

        internal SPSite Site { get; private set; }
    }

    public sealed class TermStore
    {
        internal readonly List<TermSet> TermSets = new List<TermSet>();

        internal TermStore(Guid id, Int32 defaultLanguage)
        {
            this.Id = id;
            this.DefaultLanguage = defaultLanguage;
        }

        public Guid Id { get; private set; }
        public Int32 DefaultLanguage { get; private set; }

        public TermSet GetTermSet(Guid termSetId) { return this.TermSets.FirstOrDefault(s => s.Id == termSetId); }

        public void CommitAll() { }

        public void FlushCache() { }
    }

    public sealed class TermSet
    {
        internal readonly List<Term> Children = new List<Term>();

        internal TermSet(Guid id, String name)
        {
            this.Id = id;
            this.Name = name;
        }

        public Guid Id { get; private set; }
        public String Name { get; private set; }
        public TermCollection Terms { get { return new TermCollection(this.Children); } }

        internal IEnumerable<Term> AllTerms { get { return this.Children.SelectMany(t => t.SelfAndDescendants); } }

        public Term GetTerm(Guid termId) { return this.AllTerms.FirstOrDefault(t => t.Id == termId); }

        public TermCollection GetTerms(String termLabel, Boolean defaultLabelOnly, StringMatchOption stringMatchOption, Int32 resultCollectionSize, Boolean trimUnavailable)
        {
            Func<Term, Boolean> match = stringMatchOption == StringMatchOption.ExactMatch
                ? (Func<Term, Boolean>)(t => String.Equals(t.Name, termLabel, StringComparison.OrdinalIgnoreCase))
                : (t => t.Name.StartsWith(termLabel, StringComparison.OrdinalIgnoreCase));
            return new TermCollection(this.AllTerms.Where(match).Take(resultCollectionSize).ToList());
        }

        public Term CreateTerm(String name, Int32 lcid)
        {
            var term = new Term(this, null, name);
            this.Children.Add(term);
            return term;
        }
    }

    public sealed class Term
    {
        private readonly TermSet termSet;
        private readonly Term parent;
        private readonly List<Term> children = new List<Term>();

        internal Term(TermSet termSet, Term parent, String name)
        {
            this.termSet = termSet;
            this.parent = parent;
            this.Id = Guid.NewGuid();
            this.Name = name;
        }

        public Guid Id { get; private set; }
        public String Name { get; private set; }

        internal IEnumerable<Term> SelfAndDescendants
        {
            get { return new[] { this }.Concat(this.children.SelectMany(c => c.SelfAndDescendants)); }
        }

        /// <summary>The labels from the top term down to this one, joined by ';'.</summary>
        public String GetPath() { return this.parent == null ? this.Name : this.parent.GetPath() + ";" + this.Name; }

        public Term CreateTerm(String name, Int32 lcid)
        {
            if (this.children.Any(c => String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)))
                throw new InvalidOperationException("A term named '" + name + "' already exists at this level.");
            var term = new Term(this.termSet, this, name);
            this.children.Add(term);
            return term;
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
    using Microsoft.SharePoint.Administration;

    public static class TermStoreManager
    {
        public static TermStore GetTermStore(TaxonomySession session, Guid termStoreId)
        {
            return SPFarm.Local.Services.GetValue<TermStoreHolder>().Stores.FirstOrDefault(s => s.Id == termStoreId)
                ?? throw new ArgumentException("No term store with id " + termStoreId);
        }
    }
}

// Stand-in for SharePoint CSOM managed metadata (Microsoft.SharePoint.Client.Taxonomy): taxonomy
// fields and the term store, kept in taxonomy.xml at the top site of the folder store:
//   <TermStores><TermStore Id="{guid}" DefaultLanguage="1033">
//     <TermSet Id="{guid}" Name="..."><Term Id="{guid}" Name="..."/></TermSet></TermStore></TermStores>
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Client.Taxonomy
{
    /// <summary>A managed metadata column; its term store and term set come from the schema's Customization properties.</summary>
    public class TaxonomyField : FieldLookup
    {
        internal TaxonomyField(ClientContext context, List list, string name, bool internalNameFirst) : base(context, list, name, internalNameFirst) { }

        public Guid SspId { get { return ParseGuid(Def.Property("SspId")); } }
        public Guid TermSetId { get { return ParseGuid(Def.Property("TermSetId")); } }

        static Guid ParseGuid(string s)
        {
            Guid g;
            return Guid.TryParse(s ?? "", out g) ? g : Guid.Empty;
        }

        /// <summary>Sets one term on the item (written at the item's Update).</summary>
        public void SetFieldValueByValue(ListItem item, TaxonomyFieldValue taxValue)
        {
            item[InternalName] = taxValue;
        }

        /// <summary>Sets several terms on the item as "label|guid;label|guid" (written at the item's Update).</summary>
        public void SetFieldValueByCollection(ListItem item, IEnumerable<Term> terms, int lcid)
        {
            item[InternalName] = string.Join(";", terms.Select(t => t.Name + "|" + t.Id));
        }
    }

    public class TaxonomyFieldValue
    {
        public string Label { get; set; }
        public string TermGuid { get; set; }
        public int WssId { get; set; }
    }

    public class TaxonomySession : ClientObject
    {
        TermStoreCollection termStores;

        TaxonomySession(ClientContext context) : base(context)
        {
            filled = true;
        }

        public static TaxonomySession GetTaxonomySession(ClientContext context)
        {
            return new TaxonomySession(context);
        }

        public TermStoreCollection TermStores
        {
            get { return termStores ?? (termStores = new TermStoreCollection(Context)); }
        }

        internal override void Fill(Session s)
        {
        }
    }

    public class TermStoreCollection : ClientObjectCollection<TermStore>
    {
        internal TermStoreCollection(ClientContext context) : base(context) { }

        public TermStore GetById(Guid id)
        {
            return new TermStore(Context, id);
        }

        internal override void Fill(Session s)
        {
            filled = true;
        }
    }

    public class TermStore : ClientObject
    {
        readonly Guid id;
        int defaultLanguage;

        internal TermStore(ClientContext context, Guid id) : base(context)
        {
            this.id = id;
        }

        internal XElement Resolve(Session s)
        {
            XElement store = s.Web.TermStore(id);
            if (store == null) throw new ServerException("Specified argument was out of the range of valid values.\r\nParameter name: index", "System.ArgumentOutOfRangeException");
            return store;
        }

        internal override void Fill(Session s)
        {
            defaultLanguage = (int?)Resolve(s).Attribute("DefaultLanguage") ?? 1033;
            filled = true;
        }

        public int DefaultLanguage { get { EnsureFilled(); return defaultLanguage; } }

        public TermSet GetTermSet(Guid termSetId)
        {
            return new TermSet(Context, this, termSetId);
        }
    }

    public class TermSet : ClientObject
    {
        readonly TermStore store;
        readonly Guid id;
        TermCollection terms;

        internal TermSet(ClientContext context, TermStore store, Guid id) : base(context)
        {
            this.store = store;
            this.id = id;
        }

        internal XElement Resolve(Session s)
        {
            XElement set = store.Resolve(s).Elements("TermSet").FirstOrDefault(t => Store.SameGuid((string)t.Attribute("Id"), id));
            if (set == null) throw new ServerException("Specified argument was out of the range of valid values.", "System.ArgumentOutOfRangeException");
            return set;
        }

        internal override void Fill(Session s)
        {
            Resolve(s);
            filled = true;
        }

        /// <summary>The term set's terms (and the terms below them).</summary>
        public TermCollection Terms
        {
            get { return terms ?? (terms = new TermCollection(Context, this)); }
        }
    }

    public class TermCollection : ClientObjectCollection<Term>
    {
        readonly TermSet set;

        internal TermCollection(ClientContext context, TermSet set) : base(context)
        {
            this.set = set;
        }

        internal override void Fill(Session s)
        {
            items = set.Resolve(s).Descendants("Term").Select(t => new Term(Context, t)).ToList();
            filled = true;
        }

        /// <summary>The term with this name; a name not in the term set fails at ExecuteQuery.</summary>
        public Term GetByName(string name)
        {
            var term = new Term(Context, null);
            Context.Enqueue(s =>
            {
                XElement t = set.Resolve(s).Descendants("Term").FirstOrDefault(e => string.Equals((string)e.Attribute("Name"), name, StringComparison.OrdinalIgnoreCase));
                if (t == null) throw new ServerException("Specified argument was out of the range of valid values.\r\nParameter name: index", "System.ArgumentOutOfRangeException");
                term.Set(t);
            });
            return term;
        }
    }

    public class Term : ClientObject
    {
        Guid id;
        string name;

        internal Term(ClientContext context, XElement t) : base(context)
        {
            if (t != null) Set(t);
        }

        internal void Set(XElement t)
        {
            id = Guid.Parse((string)t.Attribute("Id"));
            name = (string)t.Attribute("Name");
            filled = true;
        }

        internal override void Fill(Session s)
        {
        }

        public Guid Id { get { return id; } }
        public string Name { get { return name; } }
    }
}

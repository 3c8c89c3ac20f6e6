// Stand-in for the SharePoint server's CAML query engine: runs a CamlQuery's ViewXml (Scope,
// Query/Where with And/Or and the comparison operators, OrderBy, RowLimit and paging) over the
// rows of a list in the folder store.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Client
{
    internal static class Caml
    {
        /// <summary>The rows of one page of the query, and the paging position of the next page (null at the end).</summary>
        public static List<ItemRow> Run(ListData list, CamlQuery query, out ListItemCollectionPosition next)
        {
            XElement view;
            try
            {
                view = string.IsNullOrWhiteSpace(query.ViewXml) ? new XElement("View") : XElement.Parse(query.ViewXml);
            }
            catch (System.Xml.XmlException ex)
            {
                throw new ServerException("Cannot complete this action.\n\nPlease try again. " + ex.Message, "Microsoft.SharePoint.SPException");
            }
            if (view.Name.LocalName != "View") view = new XElement("View", view);
            string scope = (string)view.Attribute("Scope") ?? "";
            string folder = list.RootUrl;

            IEnumerable<ItemRow> rows = list.Items.Where(r => InScope(r, scope, folder));
            XElement where = view.Element("Query") == null ? null : view.Element("Query").Element("Where");
            if (where != null && where.Elements().Any())
            {
                XElement cond = where.Elements().First();
                rows = rows.Where(r => Match(list, r, cond, query.DatesInUtc));
            }

            List<ItemRow> ordered = Order(list, rows, view.Element("Query") == null ? null : view.Element("Query").Element("OrderBy"));

            if (query.ListItemCollectionPosition != null && !string.IsNullOrEmpty(query.ListItemCollectionPosition.PagingInfo))
            {
                int after = ordered.FindIndex(r => r.Id == PagingId(query.ListItemCollectionPosition.PagingInfo));
                if (after >= 0) ordered = ordered.Skip(after + 1).ToList();
            }

            next = null;
            int limit;
            XElement rowLimit = view.Element("RowLimit");
            if (rowLimit != null && int.TryParse(rowLimit.Value.Trim(), out limit) && limit > 0 && ordered.Count > limit)
            {
                ordered = ordered.Take(limit).ToList();
                next = new ListItemCollectionPosition { PagingInfo = "Paged=TRUE&p_ID=" + ordered[ordered.Count - 1].Id };
            }
            return ordered;
        }

        static int PagingId(string pagingInfo)
        {
            foreach (string part in pagingInfo.Split('&'))
                if (part.StartsWith("p_ID=", StringComparison.Ordinal))
                {
                    int id;
                    if (int.TryParse(part.Substring(5), out id)) return id;
                }
            return -1;
        }

        static bool InScope(ItemRow r, string scope, string folder)
        {
            bool inFolder = string.Equals(r.DirRef, folder, StringComparison.OrdinalIgnoreCase);
            bool below = inFolder || (r.DirRef ?? "").StartsWith(folder + "/", StringComparison.OrdinalIgnoreCase);
            switch (scope)
            {
                case "Recursive": return below && !r.IsFolder;
                case "RecursiveAll": return below;
                case "FilesOnly": return inFolder && !r.IsFolder;
                default: return inFolder;
            }
        }

        static List<ItemRow> Order(ListData list, IEnumerable<ItemRow> rows, XElement orderBy)
        {
            var refs = orderBy == null ? new List<XElement>() : orderBy.Elements("FieldRef").ToList();
            if (refs.Count == 0) return rows.OrderBy(r => r.Id).ToList();
            IOrderedEnumerable<ItemRow> sorted = null;
            foreach (XElement fr in refs)
            {
                FieldDef f = list.FieldOrFail((string)fr.Attribute("Name"), true);
                bool desc = string.Equals((string)fr.Attribute("Ascending"), "FALSE", StringComparison.OrdinalIgnoreCase);
                Func<ItemRow, IComparable> key = r => SortKey(f, r);
                sorted = sorted == null ? (desc ? rows.OrderByDescending(key) : rows.OrderBy(key))
                    : (desc ? sorted.ThenByDescending(key) : sorted.ThenBy(key));
            }
            return sorted.ThenBy(r => r.Id).ToList();
        }

        static IComparable SortKey(FieldDef f, ItemRow r)
        {
            string raw = r.Get(f.InternalName);
            if (f.InternalName == "ID") return r.Id;
            object v = Store.Read(f, raw);
            if (v is FieldLookupValue) return ((FieldLookupValue)v).LookupValue ?? "";
            if (v is IComparable && !(v is string)) return new Key(v);
            return new Key(Store.Text(f, raw).ToLowerInvariant());
        }

        /// <summary>Orders values of one kind, with empty values first as SharePoint does.</summary>
        sealed class Key : IComparable
        {
            readonly object v;
            public Key(object v) { this.v = v; }
            public int CompareTo(object o)
            {
                object w = ((Key)o).v;
                if (v == null || w == null) return v == null ? (w == null ? 0 : -1) : 1;
                if (v.GetType() != w.GetType()) return string.CompareOrdinal(v.ToString(), w.ToString());
                return ((IComparable)v).CompareTo(w);
            }
        }

        static bool Match(ListData list, ItemRow r, XElement cond, bool datesInUtc)
        {
            string op = cond.Name.LocalName;
            if (op == "And") return cond.Elements().All(c => Match(list, r, c, datesInUtc));
            if (op == "Or") return cond.Elements().Any(c => Match(list, r, c, datesInUtc));

            XElement fieldRef = cond.Element("FieldRef");
            if (fieldRef == null) throw new ServerException("One or more field types are not installed properly. Go to the list settings page to delete these fields.", "Microsoft.SharePoint.SPException");
            FieldDef f = list.FieldOrFail((string)fieldRef.Attribute("Name"), true);
            string raw = f.InternalName == "ID" ? r.Id.ToString(CultureInfo.InvariantCulture)
                : f.InternalName == "FileRef" ? r.FileRef : r.Get(f.InternalName);

            if (op == "IsNull") return string.IsNullOrEmpty(raw);
            if (op == "IsNotNull") return !string.IsNullOrEmpty(raw);

            var values = cond.Name.LocalName == "In"
                ? (cond.Element("Values") ?? new XElement("Values")).Elements("Value").ToList()
                : cond.Elements("Value").ToList();
            if (values.Count == 0) throw new ServerException("Cannot complete this action.\n\nPlease try again.", "Microsoft.SharePoint.SPException");
            bool byId = Store.Bool(fieldRef.Attribute("LookupId"));
            if (op == "In") return values.Any(v => Compare(f, raw, v, "Eq", byId, datesInUtc));
            return Compare(f, raw, values[0], op, byId, datesInUtc);
        }

        static bool Compare(FieldDef f, string raw, XElement valueElem, string op, bool byId, bool datesInUtc)
        {
            string given = valueElem.Value;
            string type = (string)valueElem.Attribute("Type") ?? f.TypeAsString;
            if (string.IsNullOrEmpty(raw)) return op == "Neq" && given.Length > 0;

            // Lookup and user fields compare their ids (LookupId='TRUE') or their shown text.
            if (f.Kind == FieldType.Lookup || f.Kind == FieldType.User)
            {
                var parts = raw.Split(new[] { ";#" }, StringSplitOptions.None);
                var candidates = new List<string>();
                for (int n = 0; n < parts.Length; n += 2)
                    candidates.Add(byId || type == "Integer" || type == "Counter" ? parts[n] : (n + 1 < parts.Length ? parts[n + 1] : parts[n]));
                if (f.InternalName == "FileRef" || f.InternalName == "FileDirRef" || f.InternalName == "FSObjType") candidates = new List<string> { raw };
                bool any = candidates.Any(c => CompareText(c, given, op, type, valueElem, datesInUtc));
                return op == "Neq" ? candidates.All(c => CompareText(c, given, op, type, valueElem, datesInUtc)) : any;
            }
            if (f.Kind == FieldType.MultiChoice)
            {
                var items = raw.Split(new[] { ";#" }, StringSplitOptions.RemoveEmptyEntries);
                return op == "Neq" ? items.All(c => CompareText(c, given, op, "Text", valueElem, datesInUtc))
                    : items.Any(c => CompareText(c, given, op, "Text", valueElem, datesInUtc));
            }
            if (f.Kind == FieldType.Boolean) type = "Boolean";
            if (f.Kind == FieldType.DateTime) type = "DateTime";
            if (f.TypeAsString == "TaxonomyFieldType") raw = raw.Split('|')[0];
            return CompareText(raw, given, op, type, valueElem, datesInUtc);
        }

        static bool CompareText(string stored, string given, string op, string type, XElement valueElem, bool datesInUtc)
        {
            int c;
            switch (type)
            {
                case "Number":
                case "Currency":
                case "Integer":
                case "Counter":
                    double? a = Store.ParseNumber(stored), b = Store.ParseNumber(given);
                    if (!a.HasValue || !b.HasValue) return false;
                    c = a.Value.CompareTo(b.Value);
                    break;
                case "DateTime":
                    DateTime? da = Store.ParseDate(stored);
                    DateTime? db = ParseGivenDate(given, valueElem, datesInUtc);
                    if (!da.HasValue || !db.HasValue) return false;
                    if (Store.Bool(valueElem.Attribute("IncludeTimeValue")))
                        c = da.Value.CompareTo(db.Value);
                    else
                        c = da.Value.ToLocalTime().Date.CompareTo(db.Value.ToLocalTime().Date);
                    break;
                case "Boolean":
                    c = (stored == "1").CompareTo(given.Trim() == "1" || given.Trim().Equals("true", StringComparison.OrdinalIgnoreCase));
                    break;
                default:
                    if (op == "Contains") return stored.IndexOf(given, StringComparison.OrdinalIgnoreCase) >= 0;
                    if (op == "BeginsWith") return stored.StartsWith(given, StringComparison.OrdinalIgnoreCase);
                    c = string.Compare(stored, given, StringComparison.OrdinalIgnoreCase);
                    break;
            }
            switch (op)
            {
                case "Eq": return c == 0;
                case "Neq": return c != 0;
                case "Gt": return c > 0;
                case "Geq": return c >= 0;
                case "Lt": return c < 0;
                case "Leq": return c <= 0;
                case "Contains": return c == 0;
                case "BeginsWith": return c == 0;
            }
            throw new ServerException("Cannot complete this action.\n\nPlease try again.", "Microsoft.SharePoint.SPException");
        }

        /// <summary>A date in a CAML Value: &lt;Today/&gt; or text; text without a zone is site (local) time unless DatesInUtc.</summary>
        static DateTime? ParseGivenDate(string given, XElement valueElem, bool datesInUtc)
        {
            if (valueElem.Element("Today") != null)
            {
                int offset = (int?)valueElem.Element("Today").Attribute("OffsetDays") ?? 0;
                return DateTime.Today.AddDays(offset).ToUniversalTime();
            }
            DateTime d;
            DateTimeStyles style = DateTimeStyles.AdjustToUniversal | (datesInUtc ? DateTimeStyles.AssumeUniversal : DateTimeStyles.AssumeLocal);
            if (DateTime.TryParse(given, CultureInfo.InvariantCulture, style, out d)) return DateTime.SpecifyKind(d, DateTimeKind.Utc);
            return null;
        }
    }
}

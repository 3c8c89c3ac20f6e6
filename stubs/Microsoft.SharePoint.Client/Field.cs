// Stand-in for SharePoint CSOM (Microsoft.SharePoint.Client): fields (columns) of a list and the
// lookup/user values, over the Field schema elements kept in list.xml (Store.cs).
using System;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Client
{
    public enum FieldType
    {
        Invalid = 0,
        Integer = 1,
        Text = 2,
        Note = 3,
        DateTime = 4,
        Counter = 5,
        Choice = 6,
        Lookup = 7,
        Boolean = 8,
        Number = 9,
        Currency = 10,
        URL = 11,
        Computed = 12,
        Threading = 13,
        Guid = 14,
        MultiChoice = 15,
        GridChoice = 16,
        Calculated = 17,
        File = 18,
        Attachments = 19,
        User = 20,
        Recurrence = 21,
        CrossProjectLink = 22,
        ModStat = 23,
        Error = 24,
        ContentTypeId = 25,
        PageSeparator = 26,
        ThreadIndex = 27,
        WorkflowStatus = 28,
        AllDayEvent = 29,
        WorkflowEventType = 30
    }

    public class FieldCollection : ClientObjectCollection<Field>
    {
        readonly List list;

        internal FieldCollection(ClientContext context, List list) : base(context)
        {
            this.list = list;
        }

        /// <summary>The field whose display name is this title.</summary>
        public Field GetByTitle(string title)
        {
            return new Field(Context, list, title, false);
        }

        /// <summary>The field with this internal name, else the one with this display name.</summary>
        public Field GetByInternalNameOrTitle(string strName)
        {
            return new Field(Context, list, strName, true);
        }

        /// <summary>Adds a field from its SharePoint schema (&lt;Field Type=... DisplayName=... Name=.../&gt;) at the next ExecuteQuery.</summary>
        public Field AddFieldAsXml(string schemaXml, bool addToDefaultView, AddFieldOptions options)
        {
            XElement schema = XElement.Parse(schemaXml);
            string title = (string)schema.Attribute("DisplayName") ?? (string)schema.Attribute("Name");
            if (string.IsNullOrEmpty(title)) throw new ArgumentException("The field schema has no DisplayName or Name.", "schemaXml");
            // SharePoint takes the display name as internal name unless told to use Name, encoding what XML names forbid.
            string name = (options & AddFieldOptions.AddFieldInternalNameHint) != 0 && schema.Attribute("Name") != null
                ? (string)schema.Attribute("Name") : XmlConvert.EncodeLocalName(title);
            var field = new Field(Context, list, name, true);
            Context.Enqueue(s =>
            {
                ListData d = list.Resolve(s);
                if (d.Fields.Any(f => f.InternalName == name || string.Equals(f.Title, title, StringComparison.OrdinalIgnoreCase)))
                    throw new ServerException("A duplicate field name \"" + name + "\" was found.", "Microsoft.SharePoint.SPException");
                schema.SetAttributeValue("Name", name);
                schema.SetAttributeValue("StaticName", name);
                schema.SetAttributeValue("DisplayName", title);
                if (schema.Attribute("ID") == null) schema.SetAttributeValue("ID", Guid.NewGuid().ToString("B"));
                var def = new FieldDef { Schema = schema, ListId = d.Id };
                d.Fields.Add(def);
                d.Dirty = true;
                field.def = def;
                field.filled = true;
            });
            return field;
        }

        internal override void Fill(Session s)
        {
            ListData d = list.Resolve(s);
            items = d.Fields.Select(f => Field.For(Context, list, f)).ToList();
            filled = true;
        }
    }

    [Flags]
    public enum AddFieldOptions
    {
        DefaultValue = 0,
        AddToDefaultContentType = 1,
        AddFieldInternalNameHint = 8
    }

    /// <summary>A column of a list; the typed kinds below are what enumeration and CastTo hand out.</summary>
    public class Field : ClientObject
    {
        internal readonly List list;
        internal string name;
        internal bool internalNameFirst;
        internal FieldDef def;

        internal Field(ClientContext context, List list, string name, bool internalNameFirst) : base(context)
        {
            this.list = list;
            this.name = name;
            this.internalNameFirst = internalNameFirst;
        }

        /// <summary>The typed field object CSOM hands out for this field's type.</summary>
        internal static Field For(ClientContext context, List list, FieldDef f)
        {
            Type t;
            switch (f.Kind)
            {
                case FieldType.Number: t = typeof(FieldNumber); break;
                case FieldType.Currency: t = typeof(FieldCurrency); break;
                case FieldType.Choice: t = typeof(FieldChoice); break;
                case FieldType.MultiChoice: t = typeof(FieldMultiChoice); break;
                case FieldType.User: t = typeof(FieldUser); break;
                case FieldType.Lookup: t = typeof(FieldLookup); break;
                default: t = f.TypeAsString.StartsWith("TaxonomyFieldType", StringComparison.Ordinal) ? typeof(Taxonomy.TaxonomyField) : typeof(Field); break;
            }
            Field field = Create(t, context, list, f.InternalName);
            field.def = f;
            field.filled = true;
            return field;
        }

        static Field Create(Type t, ClientContext context, List list, string internalName)
        {
            return (Field)Activator.CreateInstance(t, BindingFlags.Instance | BindingFlags.NonPublic, null, new object[] { context, list, internalName, true }, null);
        }

        internal override T CastTo<T>()
        {
            if (!typeof(Field).IsAssignableFrom(typeof(T))) return base.CastTo<T>();
            Field f = Create(typeof(T), Context, list, name);
            f.internalNameFirst = internalNameFirst;
            f.def = def;
            f.filled = filled;
            return (T)(ClientObject)f;
        }

        internal override void Fill(Session s)
        {
            def = list.Resolve(s).FieldOrFail(name, internalNameFirst);
            name = def.InternalName;
            internalNameFirst = true;
            filled = true;
        }

        internal FieldDef Def { get { EnsureFilled(); return def; } }

        /// <summary>Removes the field, and its values from every item, at the next ExecuteQuery.</summary>
        public void DeleteObject()
        {
            Context.Enqueue(s =>
            {
                ListData d = list.Resolve(s);
                FieldDef f = d.FieldOrFail(name, internalNameFirst);
                if (f.BuiltIn) throw new ServerException("You cannot delete a field that belongs to the list's base type.", "Microsoft.SharePoint.SPException");
                d.Fields.Remove(f);
                foreach (ItemRow r in d.Items) r.Values.Remove(f.InternalName);
                d.Dirty = true;
            });
        }

        public string InternalName { get { return Def.InternalName; } }
        public string Title { get { return Def.Title; } }
        public string TypeAsString { get { return Def.TypeAsString; } }
        public FieldType FieldTypeKind { get { return Def.Kind; } }
        public bool ReadOnlyField { get { return Def.ReadOnly; } }
        public bool Hidden { get { return Def.Hidden; } }
        public string SchemaXml { get { return Def.Schema.ToString(SaveOptions.DisableFormatting); } }
    }

    public class FieldNumber : Field
    {
        internal FieldNumber(ClientContext context, List list, string name, bool internalNameFirst) : base(context, list, name, internalNameFirst) { }

        public double MinimumValue { get { return Def.Number("Min") ?? double.MinValue; } }
        public double MaximumValue { get { return Def.Number("Max") ?? double.MaxValue; } }
    }

    public class FieldCurrency : FieldNumber
    {
        internal FieldCurrency(ClientContext context, List list, string name, bool internalNameFirst) : base(context, list, name, internalNameFirst) { }
    }

    public class FieldMultiChoice : Field
    {
        internal FieldMultiChoice(ClientContext context, List list, string name, bool internalNameFirst) : base(context, list, name, internalNameFirst) { }

        public string[] Choices { get { return Def.Choices; } }
    }

    public class FieldChoice : FieldMultiChoice
    {
        internal FieldChoice(ClientContext context, List list, string name, bool internalNameFirst) : base(context, list, name, internalNameFirst) { }
    }

    public class FieldLookup : Field
    {
        internal FieldLookup(ClientContext context, List list, string name, bool internalNameFirst) : base(context, list, name, internalNameFirst) { }

        /// <summary>Id ("{guid}") of the list the lookup points at.</summary>
        public string LookupList { get { return (string)Def.Schema.Attribute("List") ?? ""; } }
        /// <summary>Internal name of the target list's field shown for the lookup.</summary>
        public string LookupField { get { return (string)Def.Schema.Attribute("ShowField") ?? "Title"; } }
    }

    internal class FieldUser : FieldLookup
    {
        internal FieldUser(ClientContext context, List list, string name, bool internalNameFirst) : base(context, list, name, internalNameFirst) { }
    }

    public class FieldLookupValue
    {
        public int LookupId { get; set; }
        public string LookupValue { get; internal set; }
    }

    public class FieldUserValue : FieldLookupValue
    {
    }
}

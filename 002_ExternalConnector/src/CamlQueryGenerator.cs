/*
 * Builds the CAML query that finds the list items matching a source row on its reference (key)
 * columns. GetDynamicQuery turns one key column and the row's value into a condition (Eq on the
 * column's internal name, typed after the SharePoint field type; IsNull for an empty value), and
 * GenerateQuery joins the conditions gathered so far with And into one View, searching the whole
 * list (sub-folders included) a page of 1000 items at a time.
 */
using System.Collections.Generic;
using System.Security;
using System.Text;

namespace ExternalConnector
{
    public class CamlQueryElements
    {
        public string LogicalJoin { get; set; }
        public string ComparisonOperators { get; set; }
        public string FieldName { get; set; }
        public string FieldType { get; set; }
        public string FieldValue { get; set; }
    }

    public class CamlQueryGenerator
    {
        public CamlQueryElements GetDynamicQuery(ColumnMapping mapping, string value)
        {
            CamlQueryElements element = new CamlQueryElements();
            element.LogicalJoin = "And";
            element.FieldName = mapping.listColumn.Split('(')[0].Trim();
            element.FieldType = GetValueType(mapping.fldType);
            element.FieldValue = value;
            element.ComparisonOperators = string.IsNullOrEmpty(value) ? "IsNull" : "Eq";
            return element;
        }

        public string GenerateQuery(List<CamlQueryElements> elements)
        {
            StringBuilder query = new StringBuilder("<View Scope='Recursive'><Query><Where>");
            query.Append(JoinConditions(elements, 0));
            query.Append("</Where></Query><RowLimit>1000</RowLimit></View>");
            return query.ToString();
        }

        /// <summary>CAML joins two conditions at a time: a And (b And (c ...)).</summary>
        private string JoinConditions(List<CamlQueryElements> elements, int index)
        {
            string condition = GetCondition(elements[index]);
            if (index == elements.Count - 1)
            {
                return condition;
            }
            return string.Format("<{0}>{1}{2}</{0}>", elements[index].LogicalJoin, condition, JoinConditions(elements, index + 1));
        }

        private string GetCondition(CamlQueryElements element)
        {
            string fieldRef = string.Format("<FieldRef Name='{0}'/>", SecurityElement.Escape(element.FieldName));
            if (element.ComparisonOperators == "IsNull")
            {
                return string.Format("<IsNull>{0}</IsNull>", fieldRef);
            }
            string value = element.FieldType == "DateTime"
                ? string.Format("<Value Type='DateTime' IncludeTimeValue='TRUE'>{0}</Value>", SecurityElement.Escape(element.FieldValue))
                : string.Format("<Value Type='{0}'>{1}</Value>", element.FieldType, SecurityElement.Escape(element.FieldValue));
            return string.Format("<{0}>{1}{2}</{0}>", element.ComparisonOperators, fieldRef, value);
        }

        /// <summary>The CAML value type of a SharePoint field type (TypeAsString, or the "(Type)" part of a mapped column).</summary>
        private string GetValueType(string fieldType)
        {
            switch ((fieldType ?? string.Empty).TrimEnd(')').Trim().ToLower())
            {
                case "number":
                case "currency":
                case "integer":
                case "counter":
                    return "Number";
                case "datetime":
                    return "DateTime";
                case "boolean":
                    return "Boolean";
                case "lookup":
                case "user":
                    return "Lookup";
                case "choice":
                    return "Choice";
                default:
                    return "Text";
            }
        }
    }
}

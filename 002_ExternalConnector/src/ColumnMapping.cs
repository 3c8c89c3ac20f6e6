/*
 * One mapped column: the SharePoint list column and the data source column it is filled from (each
 * written "Name (Type)"), whether it is the reference (key) column, and the two types split off
 * the names. ColumnMappingList is saved with XmlSerializer as Mappings.xml, one Column element per
 * mapping; the readers take listColumn, dbColumn and refColumn back from those elements.
 * ColumnMappingDetails holds the mappings of one list (and folder) when a task fills several.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace ExternalConnector
{
    public class ColumnMapping
    {
        public string listColumn;
        public string dbColumn;
        public string refColumn;
        public string fldType;
        public string dbfldtype;
    }

    [XmlRoot("ColumnMappings")]
    public class ColumnMappingList
    {
        [XmlArray("Mappings")]
        [XmlArrayItem("Column", Type = typeof(ColumnMapping))]
        public List<ColumnMapping> mappingDetails;

        public ColumnMappingList()
        {
            mappingDetails = new List<ColumnMapping>();
        }
    }

    public class ColumnMappingDetails
    {
        public string lstName;
        public string fldName;
        public string fldStringName;
        public List<ColumnMapping> mappingDetails;
    }
}

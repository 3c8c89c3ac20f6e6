/*
 * The Exchange filters and settings of a task, saved with XmlSerializer and read back element by
 * element: folder conditions (FolderMappingList) and item conditions (ItemMappingList) as Join
 * elements holding property, condition, value and logical or exclude; the item attributes taken
 * into list columns (AttributeMappingList) as Join elements holding folderName and
 * folderColumnName; the alert recipients (RecipientMappingList) as User elements holding
 * smtpAddress and displayName.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace ExternalConnector
{
    public class ExchangeFolderMapping
    {
        public string property;
        public string condition;
        public string value;
        public string logical;
    }

    public class ExchangeItemMapping
    {
        public string property;
        public string condition;
        public string value;
        public bool exclude;
    }

    [XmlRoot("ExchangeItemMapping")]
    public class ItemMappingList
    {
        [XmlArray("Mappings"), XmlArrayItem("Join", typeof(ExchangeItemMapping))]
        public List<ExchangeItemMapping> mappingDetails;

        public ItemMappingList()
        {
            mappingDetails = new List<ExchangeItemMapping>();
        }
    }

    [XmlRoot("ItemAttributeMapping")]
    public class AttributeMappingList
    {
        [XmlArray("Mappings"), XmlArrayItem("Join", typeof(ItemAttributeMapping))]
        public List<ItemAttributeMapping> mappingDetails;

        public AttributeMappingList()
        {
            mappingDetails = new List<ItemAttributeMapping>();
        }
    }

    [XmlRoot("Recipients")]
    public class RecipientMappingList
    {
        [XmlArray("Users"), XmlArrayItem("User", typeof(RecipientDetails))]
        public List<RecipientDetails> mappingDetails;

        public RecipientMappingList()
        {
            mappingDetails = new List<RecipientDetails>();
        }
    }
}

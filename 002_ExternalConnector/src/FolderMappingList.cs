/*
 * Serializes to an ExchangeFolderMapping root whose Mappings array wraps each
 * ExchangeFolderMapping entry in a Join element, and the constructor starts it with an empty,
 * non-null list.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace ExternalConnector
{
    [XmlRootAttribute("ExchangeFolderMapping")]
    public class FolderMappingList
    {
        [XmlArray("Mappings"), XmlArrayItem("Join", typeof(ExchangeFolderMapping))]
        public List<ExchangeFolderMapping> mappingDetails;

        public FolderMappingList()
        {
            mappingDetails = new List<ExchangeFolderMapping>();
        }
    }
}

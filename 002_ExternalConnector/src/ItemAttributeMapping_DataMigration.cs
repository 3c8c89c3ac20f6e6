/*
 * Pairs a folder name with a folder column name, and wraps a list of such pairs.
 */
namespace ExternalConnector
{
    using System.Collections.Generic;

    public class ItemAttributeMapping
    {
        public string folderName { get; set; }

        public string folderColumnName { get; set; }
    }

    public class ItemAttributeMappingDetails
    {
        public List<ItemAttributeMapping> attributeMappingDetails { get; set; }
    }
}

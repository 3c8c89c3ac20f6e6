/*
 * Describes a list of join mappings that XmlSerializer writes as a JoinMappings root holding Join
 * items under a Mappings element.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace ExternalConnector
{
    [XmlRoot("JoinMappings")]
    public class JoinMappingList
    {
        [XmlArray("Mappings")]
        [XmlArrayItem("Join", Type = typeof(JoinMapping))]
        public List<JoinMapping> mappingDetails;


        public JoinMappingList()
        {
            // Starts empty, not null, so callers can add mappings without a null check.
            mappingDetails = new List<JoinMapping>();
        }
    }
}

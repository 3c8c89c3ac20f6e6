/*
 * Holds a list of ExchangeItemMapping entries in the joinDetails property.
 */
namespace ExternalConnector
{
    using System.Collections.Generic;

    public class ExchangeItemMappingDetails
    {
        public List<ExchangeItemMapping> joinDetails { get; set; }
    }

}

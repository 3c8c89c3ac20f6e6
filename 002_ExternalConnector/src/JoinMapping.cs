/*
 * One join of the query builder: left and right table and column, the join type and the
 * comparison operator. Saved in a JoinMappingList as Join elements; the readers take the field
 * names back as element names, rightCOlumn spelled so.
 */
namespace ExternalConnector
{
    public class JoinMapping
    {
        public string leftTable;
        public string rightTable;
        public string leftColumn;
        public string rightCOlumn;
        public string joinType;
        public string joinOperator;
    }
}

/*
 * Holds five independent strings named for parts of a database query, each behind a plain property
 * whose getter returns and whose setter stores its backing field without checks or conversion.
 */
using System.Timers;
using System.ServiceModel;
using System.Security.Cryptography.X509Certificates;
using System.Windows;

namespace ExternalConnector
{
    public class JoinDetails
    {
        /// <summary>
        /// All five fields start as null, since no constructor or initializer sets them, and
        /// nothing here builds FinalQuery from the other four; it holds only what a caller assigns.
        /// </summary>
        private string _whereQuery;
        private string _columnConditions;
        private string _selectedTables;
        private string _selectedColumns;
        private string _finalQuery;

        public string WhereQuery
        {
            get
            {
                return _whereQuery;
            }
            set
            {
                _whereQuery = value;
            }
        }

        public string ColumnConditions
        {
            get
            {
                return _columnConditions;
            }
            set
            {
                _columnConditions = value;
            }
        }

        public string SelectedTables
        {
            get
            {
                return _selectedTables;
            }
            set
            {
                _selectedTables = value;
            }
        }

        public string SelectedColumns
        {
            get
            {
                return _selectedColumns;
            }
            set
            {
                _selectedColumns = value;
            }
        }

        public string FinalQuery
        {
            get
            {
                return _finalQuery;
            }
            set
            {
                _finalQuery = value;
            }
        }

    }
}

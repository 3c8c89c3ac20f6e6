/*
 * The mapping grid of the 002 wizards: a DataGridView whose cells open for editing on the first
 * click (a combo box cell drops down at once).
 */
using System.Windows.Forms;

namespace ExternalConnector
{
    public class OneClickDataGrid : DataGridView
    {
        public OneClickDataGrid()
        {
            EditMode = DataGridViewEditMode.EditOnEnter;
        }
    }
}

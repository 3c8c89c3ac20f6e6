using System.Windows.Forms;

namespace ExternalConnector
{
    /// <summary>
    /// Mapping grid of the wizards: a cell goes into edit mode on the first click, so a combo box
    /// cell opens at once.
    /// </summary>
    public class OneClickDataGrid : DataGridView
    {
        public OneClickDataGrid()
        {
            EditMode = DataGridViewEditMode.EditOnEnter;
        }
    }
}

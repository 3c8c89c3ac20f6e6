using System.Windows.Forms;

namespace ExternalConnector
{
    /// <summary>
    /// Mapping grid of the wizards: one click on a combo box cell opens its list.
    /// </summary>
    public class OneClickDataGrid : DataGridView
    {
        protected override void OnCellClick(DataGridViewCellEventArgs e)
        {
            base.OnCellClick(e);
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && Columns[e.ColumnIndex] is DataGridViewComboBoxColumn && BeginEdit(false))
            {
                ComboBox combo = EditingControl as ComboBox;
                if (combo != null) combo.DroppedDown = true;
            }
        }
    }
}

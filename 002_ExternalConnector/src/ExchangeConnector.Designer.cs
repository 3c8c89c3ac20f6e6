using System;
using System.Windows.Forms;

namespace ExternalConnector
{
    partial class ExchangeConnector
    {

        private void treeGridView1_CellContentClick(object sender,
        System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            try
            {
                AdvancedDataGridView.TreeGridNode treeRow = (AdvancedDataGridView.TreeGridNode)treeGridView1.SelectedRows[0];
                if (treeRow.Level > 1 && e.ColumnIndex == 2)
                {
                    if (treeGridView1.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString().ToLower() == "False".ToLower())
                    {

                        treeGridView1.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = true;
                    }
                    else
                    {
                        treeGridView1.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = false;
                    }

                }

            }
            catch (Exception ex)
            {
                new BCS().WriteToLog("exchangeconnector", "grdMultiListMapping_CellContentClick", ex.Message);
            }
        }

        private void lnkSPOList_Click(object sender, EventArgs e)
        {
            using (FilterTemplate objSPOListFilter = new FilterTemplate(false, null))
            {
                objSPOListFilter.StartPosition = FormStartPosition.CenterScreen;
                objSPOListFilter.ShowDialog();
            }
        }
    }
}

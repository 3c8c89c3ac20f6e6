/*
 * The tree grid of this project (namespace AdvancedDataGridView): a DataGridView whose rows are
 * TreeGridNodes that hold child nodes. A node's children are rows of the grid while the node is
 * expanded; the first column (a TreeGridColumn) shows the indent and a +/- box that expands or
 * collapses the node. Level is 1 for the top nodes; a node that is not shown has RowIndex -1.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AdvancedDataGridView
{
    public class TreeGridView : DataGridView
    {
        private const int Indent = 16;
        private readonly TreeGridNodeCollection nodes;
        private bool rebuilding;

        public event ExpandingEventHandler NodeExpanding;
        public event ExpandedEventHandler NodeExpanded;
        public event CollapsingEventHandler NodeCollapsing;
        public event CollapsedEventHandler NodeCollapsed;

        public TreeGridView()
        {
            nodes = new TreeGridNodeCollection(this, null);
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            RowHeadersVisible = false;
            SelectionMode = DataGridViewSelectionMode.FullRowSelect;
        }

        /// <summary>The top nodes (level 1).</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public TreeGridNodeCollection Nodes
        {
            get { return nodes; }
        }

        public void ExpandNode(TreeGridNode node)
        {
            node.Expand();
        }

        public void CollapseNode(TreeGridNode node)
        {
            node.Collapse();
        }

        internal bool OnExpanding(TreeGridNode node)
        {
            ExpandingEventArgs e = new ExpandingEventArgs(node);
            if (NodeExpanding != null) NodeExpanding(this, e);
            return !e.Cancel;
        }

        internal void OnExpanded(TreeGridNode node)
        {
            if (NodeExpanded != null) NodeExpanded(this, new ExpandedEventArgs(node));
        }

        internal bool OnCollapsing(TreeGridNode node)
        {
            CollapsingEventArgs e = new CollapsingEventArgs(node);
            if (NodeCollapsing != null) NodeCollapsing(this, e);
            return !e.Cancel;
        }

        internal void OnCollapsed(TreeGridNode node)
        {
            if (NodeCollapsed != null) NodeCollapsed(this, new CollapsedEventArgs(node));
        }

        /// <summary>Makes the grid's rows the shown nodes: every top node and the children of expanded nodes, in order.</summary>
        internal void Rebuild()
        {
            if (rebuilding) return;
            rebuilding = true;
            try
            {
                List<TreeGridNode> shown = new List<TreeGridNode>();
                AddShown(nodes, shown);
                base.Rows.Clear();
                foreach (TreeGridNode node in shown)
                {
                    base.Rows.Add(node);
                }
            }
            finally
            {
                rebuilding = false;
            }
            Invalidate();
        }

        private static void AddShown(TreeGridNodeCollection collection, List<TreeGridNode> shown)
        {
            foreach (TreeGridNode node in collection)
            {
                shown.Add(node);
                if (node.IsExpanded) AddShown(node.Nodes, shown);
            }
        }

        protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
        {
            base.OnCellPainting(e);
            TreeGridNode node = e.RowIndex >= 0 && e.ColumnIndex == 0 ? Rows[e.RowIndex] as TreeGridNode : null;
            if (node == null || e.Handled) return;
            e.Paint(e.CellBounds, DataGridViewPaintParts.All & ~DataGridViewPaintParts.ContentForeground);
            Rectangle box = GlyphBounds(node, e.CellBounds);
            if (node.HasChildren)
            {
                e.Graphics.FillRectangle(Brushes.White, box);
                e.Graphics.DrawRectangle(Pens.Gray, box);
                int middle = box.Top + box.Height / 2;
                e.Graphics.DrawLine(Pens.Black, box.Left + 2, middle, box.Right - 2, middle);
                if (!node.IsExpanded) e.Graphics.DrawLine(Pens.Black, box.Left + box.Width / 2, box.Top + 2, box.Left + box.Width / 2, box.Bottom - 2);
            }
            Rectangle text = new Rectangle(box.Right + 4, e.CellBounds.Top, Math.Max(0, e.CellBounds.Right - box.Right - 4), e.CellBounds.Height);
            bool selected = (e.State & DataGridViewElementStates.Selected) != 0;
            TextRenderer.DrawText(e.Graphics, Convert.ToString(e.FormattedValue), e.CellStyle.Font, text,
                selected ? e.CellStyle.SelectionForeColor : e.CellStyle.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
            e.Handled = true;
        }

        protected override void OnCellMouseClick(DataGridViewCellMouseEventArgs e)
        {
            base.OnCellMouseClick(e);
            TreeGridNode node = e.RowIndex >= 0 && e.ColumnIndex == 0 ? Rows[e.RowIndex] as TreeGridNode : null;
            if (node == null || !node.HasChildren) return;
            Rectangle cell = GetCellDisplayRectangle(0, e.RowIndex, false);
            Rectangle box = GlyphBounds(node, new Rectangle(0, 0, cell.Width, cell.Height));
            box.Inflate(3, 3);
            if (box.Contains(e.Location))
            {
                if (node.IsExpanded) node.Collapse(); else node.Expand();
            }
        }

        private static Rectangle GlyphBounds(TreeGridNode node, Rectangle cell)
        {
            return new Rectangle(cell.Left + 4 + (node.Level - 1) * Indent, cell.Top + (cell.Height - 9) / 2, 9, 9);
        }
    }

    public class TreeGridNode : DataGridViewRow
    {
        private readonly TreeGridNodeCollection nodes;
        private TreeGridView grid;

        public TreeGridNode()
        {
            nodes = new TreeGridNodeCollection(null, this);
        }

        internal TreeGridView Grid
        {
            get { return grid; }
            set { grid = value; nodes.Grid = value; }
        }

        public TreeGridNodeCollection Nodes
        {
            get { return nodes; }
        }

        public TreeGridNode Parent { get; internal set; }

        public bool IsExpanded { get; private set; }

        public bool HasChildren
        {
            get { return nodes.Count > 0; }
        }

        /// <summary>1 for a top node, one more for each parent.</summary>
        public int Level
        {
            get { return Parent == null ? 1 : Parent.Level + 1; }
        }

        /// <summary>The row index in the grid, -1 while the node is not shown.</summary>
        public int RowIndex
        {
            get { return DataGridView == null ? -1 : Index; }
        }

        public bool Expand()
        {
            if (IsExpanded || (grid != null && !grid.OnExpanding(this))) return IsExpanded;
            IsExpanded = true;
            if (Parent != null) Parent.Expand();
            if (grid != null)
            {
                grid.Rebuild();
                grid.OnExpanded(this);
            }
            return true;
        }

        public bool Collapse()
        {
            if (!IsExpanded || (grid != null && !grid.OnCollapsing(this))) return !IsExpanded;
            IsExpanded = false;
            if (grid != null)
            {
                grid.Rebuild();
                grid.OnCollapsed(this);
            }
            return true;
        }
    }

    public class TreeGridNodeCollection : IEnumerable<TreeGridNode>
    {
        private readonly List<TreeGridNode> list = new List<TreeGridNode>();
        private readonly TreeGridNode owner;

        internal TreeGridNodeCollection(TreeGridView grid, TreeGridNode owner)
        {
            Grid = grid;
            this.owner = owner;
        }

        internal TreeGridView Grid { get; set; }

        public int Count
        {
            get { return list.Count; }
        }

        public TreeGridNode this[int index]
        {
            get { return list[index]; }
        }

        /// <summary>Adds a node with the given cell values (one per column of the grid).</summary>
        public TreeGridNode Add(params object[] values)
        {
            TreeGridNode node = new TreeGridNode();
            if (Grid != null)
            {
                node.CreateCells(Grid);
                node.SetValues(values);
            }
            return Add(node);
        }

        public TreeGridNode Add(TreeGridNode node)
        {
            node.Parent = owner;
            node.Grid = Grid;
            list.Add(node);
            Changed();
            return node;
        }

        public bool Remove(TreeGridNode node)
        {
            bool removed = list.Remove(node);
            if (removed)
            {
                node.Parent = null;
                Changed();
            }
            return removed;
        }

        public void Clear()
        {
            list.Clear();
            Changed();
        }

        private void Changed()
        {
            if (Grid != null && (owner == null || owner.RowIndex != -1)) Grid.Rebuild();
        }

        public IEnumerator<TreeGridNode> GetEnumerator()
        {
            return list.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return list.GetEnumerator();
        }
    }

    /// <summary>The first column of a tree grid: its cells show the node's indent and +/- box.</summary>
    public class TreeGridColumn : DataGridViewTextBoxColumn
    {
    }

    public class ExpandingEventArgs : CancelEventArgs
    {
        public ExpandingEventArgs(TreeGridNode node) { Node = node; }
        public TreeGridNode Node { get; private set; }
    }

    public class ExpandedEventArgs : EventArgs
    {
        public ExpandedEventArgs(TreeGridNode node) { Node = node; }
        public TreeGridNode Node { get; private set; }
    }

    public class CollapsingEventArgs : CancelEventArgs
    {
        public CollapsingEventArgs(TreeGridNode node) { Node = node; }
        public TreeGridNode Node { get; private set; }
    }

    public class CollapsedEventArgs : EventArgs
    {
        public CollapsedEventArgs(TreeGridNode node) { Node = node; }
        public TreeGridNode Node { get; private set; }
    }
}

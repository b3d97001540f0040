// A stand-in for the AdvancedDataGridView tree-grid control (the NuGet package of that name is another
// control): only the members the program calls. Every node is a row of the grid, shown expanded, its
// first cell indented by its level; a node's children follow it. The grid's rows are its nodes alone: it
// keeps no new-row line for the user.
using System.Collections.Generic;
using System.Windows.Forms;

namespace AdvancedDataGridView
{
    public class TreeGridView : DataGridView
    {
        public TreeGridView() { Nodes = new TreeGridNodeCollection(this, null); AllowUserToAddRows = false; }
        public TreeGridNodeCollection Nodes { get; }
        public TreeGridNode GetNodeForRow(int index) => (TreeGridNode)Rows[index];
    }

    public class TreeGridColumn : DataGridViewTextBoxColumn { }

    public class TreeGridNode : DataGridViewRow
    {
        internal TreeGridNode(TreeGridView grid, TreeGridNode parent)
        {
            Nodes = new TreeGridNodeCollection(grid, this);
            Level = parent == null ? 1 : parent.Level + 1;
        }
        public TreeGridNodeCollection Nodes { get; }
        /// <summary>A top node is level 1.</summary>
        public int Level { get; }
        public int ImageIndex { get; set; } = -1;

        internal int LastRowIndex => Nodes.Last == null ? Index : Nodes.Last.LastRowIndex;
    }

    public class TreeGridNodeCollection
    {
        readonly TreeGridView grid;
        readonly TreeGridNode owner;
        readonly List<TreeGridNode> nodes = new List<TreeGridNode>();
        internal TreeGridNodeCollection(TreeGridView grid, TreeGridNode owner) { this.grid = grid; this.owner = owner; }
        internal TreeGridNode Last => nodes.Count == 0 || nodes[nodes.Count - 1].DataGridView == null ? null : nodes[nodes.Count - 1];

        /// <summary>Adds a child node, its cells holding values, as the row after this node's last descendant.</summary>
        public TreeGridNode Add(params object[] values)
        {
            var node = new TreeGridNode(grid, owner);
            node.CreateCells(grid, values);
            node.Cells[0].Style.Padding = new Padding(16 * (node.Level - 1), 0, 0, 0);
            int index = owner == null ? grid.Rows.Count - (grid.AllowUserToAddRows ? 1 : 0) : owner.LastRowIndex + 1;
            grid.Rows.Insert(index, node);
            nodes.Add(node);
            return node;
        }
    }
}

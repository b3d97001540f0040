/*
 * Stateless WinForms helpers that build and rescale DataGridView and TreeGridView columns, flatten
 * and search TreeView nodes, format numbers and strings, hash files and text, and evaluate
 * user-typed arithmetic through NCalc. They also import worksheet cells into grids, export grids
 * to DataTables and spell money amounts in Chinese uppercase numerals. The class holds no fields,
 * so calls need no particular order and share nothing but their arguments. Several helpers feed
 * each other: the tree key and list methods walk subtrees through GetAllChildNode, both expression
 * evaluators screen input with InChinese, and SetGridToDataTable reads each cell through
 * GetGridCellValue, which formats numbers with MyFormat. Most methods catch every exception and
 * return a fallback such as "", 0, -1 or null, while several instead show the exception text in a
 * message box.
 */
using Microsoft.VisualBasic;
using System;
using System.Linq;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Data;
using Microsoft.VisualBasic.CompilerServices;
using AdvancedDataGridView;
using NCalc;
using System.Text.RegularExpressions;
using System.Diagnostics;
using System.Management;

namespace WelteTor
{
    /// <summary>
    /// Has no fields and an empty constructor, so one instance can serve any number of callers
    /// without setup.
    /// </summary>
    public class ShareSub
    {
        public ShareSub()
        {
        }

        /// <summary>
        /// Turns a number into display text with i decimals. With geshihua set it uses
        /// FormatNumber, which follows the current culture's separators and default grouping. No0
        /// then drops the decimals when the fractional part is at most 0.009, so with the defaults
        /// 1234.5 gives "1,234.50" under comma grouping while 1234.004 gives "1,234". With geshihua
        /// clear, No0 rounds and prints with no padding (1234.5 gives "1234.5"), and otherwise pads
        /// to i decimals with no grouping. Any conversion failure yields "0".
        /// </summary>
        public string MyFormat(double Nameric, short i = 2, bool No0 = true, bool geshihua = true)
        {
            string result;
            try
            {
                if (geshihua)
                {
                    if (No0)
                    {
                        // Math.Abs on the remainder keeps negatives working: -2.5 % 1.0 is -0.5,
                        // so -2.5 still keeps its decimals.
                        if (Math.Abs(Nameric % 1.0) > 0.009)
                        {
                            result = Strings.FormatNumber(Nameric, i, TriState.True, TriState.False, TriState.UseDefault);
                        }
                        else
                        {
                            result = Strings.FormatNumber(Nameric, 0, TriState.True, TriState.False, TriState.UseDefault);
                        }
                    }
                    else
                    {
                        result = Strings.FormatNumber(Nameric, i, TriState.True, TriState.False, TriState.UseDefault);
                    }
                }
                else
                {
                    if (No0)
                    {
                        // Rounding and then converting prints only the digits that remain, so 2.10
                        // becomes "2.1" and 3.0 becomes "3".
                        result = Conversions.ToString(Math.Round(Nameric, i));
                    }
                    else
                    {
                        result = Strings.FormatNumber(Nameric, i, TriState.True, TriState.False, TriState.False).Replace(",", "");
                    }
                }
            }
            catch (Exception)
            {
                result = "0";
            }
            return result;
        }

        /// <summary>
        /// Builds the columns of a TreeGridView from header texts and fits their widths to the
        /// control. Column 0 is always the tree column named "n0". The others are named "n1", "n2"
        /// and so on, and are text boxes unless byteColType gives a code for that index: 0 text, 1
        /// progress bar, 2 check box, 3 combo box, 4 link, 5 button, 6 image. byteColType[0] is
        /// never read. Columns are appended to whatever the grid already holds, while the width,
        /// sort, read-only and alignment steps index from 0, so these steps address the right
        /// columns only when the grid starts empty.
        /// </summary>
        public void SetTreeGridColumns(TreeGridView treeGrid, string[] strColHeaders, int[] intColWidth = null, int intMarginRight = 3, bool blnIsSort = false, int[] intColIsReadonly = null, byte[] byteColType = null, byte[] byteColAlig = null)
        {

            // intColCount is the last header index, not the count: three headers give 2, and every
            // loop below runs from 0 to intColCount inclusive.
            int intColCount = strColHeaders.Count() - 1;
            DataGridViewColumn newDataGridColumn;
            TreeGridColumn oneTreeGridColumn;
            int num;
            if (byteColType == null)
            {
                oneTreeGridColumn = new TreeGridColumn();
                oneTreeGridColumn.Name = "n0";
                oneTreeGridColumn.HeaderText = strColHeaders[0];
                treeGrid.Columns.Add(oneTreeGridColumn);
                for (num = 1; num <= intColCount; num++)
                {
                    newDataGridColumn = new DataGridViewTextBoxColumn();
                    newDataGridColumn.Name = "n" + num;
                    newDataGridColumn.HeaderText = strColHeaders[num];
                    treeGrid.Columns.Add(newDataGridColumn);
                }
            }
            else
            {
                oneTreeGridColumn = new TreeGridColumn();
                oneTreeGridColumn.Name = "n0";
                oneTreeGridColumn.HeaderText = strColHeaders[0];
                treeGrid.Columns.Add(oneTreeGridColumn);
                for (num = 1; num <= intColCount; num++)
                {
                    switch (byteColType[num])
                    {
                        case 0:
                            newDataGridColumn = new DataGridViewTextBoxColumn();
                            newDataGridColumn.Name = "n" + num;
                            newDataGridColumn.HeaderText = strColHeaders[num];
                            treeGrid.Columns.Add(newDataGridColumn);
                            break;
                        case 1:
                            // Code 1 uses the progress bar column type that GetGridCellValue later
                            // recognizes by its type name and exports with a "%" suffix.
                            newDataGridColumn = new DataGridViewNewColumn.DataGridViewPrassBar.DataGridViewProgressBarColumn();
                            newDataGridColumn.Name = "n" + num;
                            newDataGridColumn.HeaderText = strColHeaders[num];
                            treeGrid.Columns.Add(newDataGridColumn);
                            break;
                        case 2:
                            newDataGridColumn = new DataGridViewCheckBoxColumn();
                            newDataGridColumn.Name = "n" + num;
                            newDataGridColumn.HeaderText = strColHeaders[num];
                            treeGrid.Columns.Add(newDataGridColumn);
                            break;
                        case 3:
                            newDataGridColumn = new DataGridViewComboBoxColumn();
                            newDataGridColumn.Name = "n" + num;
                            newDataGridColumn.HeaderText = strColHeaders[num];
                            treeGrid.Columns.Add(newDataGridColumn);
                            break;
                        case 4:
                            newDataGridColumn = new DataGridViewLinkColumn();
                            newDataGridColumn.Name = "n" + num;
                            newDataGridColumn.HeaderText = strColHeaders[num];
                            treeGrid.Columns.Add(newDataGridColumn);
                            break;
                        case 5:
                            newDataGridColumn = new DataGridViewButtonColumn();
                            newDataGridColumn.Name = "n" + num;
                            newDataGridColumn.HeaderText = strColHeaders[num];
                            treeGrid.Columns.Add(newDataGridColumn);
                            break;
                        case 6:
                            newDataGridColumn = new DataGridViewImageColumn();
                            newDataGridColumn.Name = "n" + num;
                            newDataGridColumn.HeaderText = strColHeaders[num];
                            treeGrid.Columns.Add(newDataGridColumn);
                            break;
                    }
                }
            }
            // The row header width is fixed at 20 before the rate is computed, because the rate
            // subtracts it.
            treeGrid.RowHeadersWidth = 20;
            int totalWidth = 0;
            if (intColWidth == null)
            {
                // Without explicit widths every column gets the same weight of 150, so the space
                // is split evenly.
                intColWidth = new int[intColCount + 1];
                for (num = 0; num <= intColCount; num++)
                {
                    intColWidth[num] = 150;
                }
            }
            for (num = 0; num <= intColCount; num++)
            {
                totalWidth += intColWidth[num];
            }
            // Scales the requested widths into the control width minus the row header, the right
            // margin and a further 15 pixels. Example: Width 538, margin 3 and four default
            // weights of 150 give (538 - 20 - 3 - 15) / 600 = 500 / 600, so each column becomes
            // 125 pixels.
            double rate = (double)(treeGrid.Width - treeGrid.RowHeadersWidth - intMarginRight - 15) / totalWidth;
            for (num = 0; num <= intColCount; num++)
            {
                // A column whose scaled width would be 5 pixels or less is hidden instead of
                // shown, so a weight of 0 hides a column.
                if (rate * intColWidth[num] > 5.0)
                {
                    // checked makes an out-of-range width throw OverflowException rather than wrap
                    // around.
                    treeGrid.Columns[num].Width = checked((int)Math.Round(rate * intColWidth[num]));
                    treeGrid.Columns[num].Visible = true;
                }
                else
                {
                    treeGrid.Columns[num].Visible = false;
                }
            }
            // Sorting is switched off per column unless blnIsSort is set, so clicking a header
            // does not reorder the rows.
            if (!blnIsSort)
            {
                for (num = 0; num <= intColCount; num++)
                {
                    treeGrid.Columns[num].SortMode = DataGridViewColumnSortMode.NotSortable;
                }
            }
            int endindex;
            // intColIsReadonly holds column indexes, not flags: {0, 2} makes the first and third
            // columns read-only.
            if (intColIsReadonly != null)
            {
                endindex = intColIsReadonly.Count() - 1;
                for (num = 0; num <= endindex; num++)
                {
                    treeGrid.Columns[intColIsReadonly[num]].ReadOnly = true;
                }

            }
            // Alignment codes are 0 for left, 1 for center and anything else for right, all
            // vertically centered. Entries apply by position from column 0, and getCellAlignment
            // reads them back in the same coding.
            if (byteColAlig != null)
            {
                endindex = byteColAlig.Count() - 1;
                for (num = 0; num <= endindex; num++)
                {
                    switch (byteColAlig[num])
                    {
                        case 0:
                            treeGrid.Columns[num].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            break;
                        case 1:
                            treeGrid.Columns[num].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            break;
                        default:
                            treeGrid.Columns[num].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Rescales a grid's existing visible columns so that together they fill the control's
        /// width while keeping their ratios. When intColsWidth has exactly one entry per column,
        /// those widths are applied first, and an entry of 5 or less hides its column. With any
        /// other length the array is ignored and the current widths are used. Nothing happens for a
        /// grid narrower than 1 pixel, and every exception is swallowed, leaving whatever widths
        /// were already set.
        /// </summary>
        public void SetGridColumnsWidth(DataGridView dgvGrid, int intMarginRight = 3, int[] intColsWidth = null)
        {
            int i;
            int totalWidth = 0;
            int visibleRows = 0;
            try
            {
                if (dgvGrid.Width < 1)
                {
                    return;
                }
                double rate;
                if (intColsWidth != null && intColsWidth.Count() == dgvGrid.Columns.Count)
                {
                    int endindex = intColsWidth.Count() - 1;
                    for (i = 0; i <= endindex; i++)
                    {
                        dgvGrid.Columns[i].Visible = true;
                        if (intColsWidth[i] > 5)
                        {
                            dgvGrid.Columns[i].Width = intColsWidth[i];
                        }
                        else
                        {
                            dgvGrid.Columns[i].Visible = false;
                        }
                    }
                }
                int colEnd = dgvGrid.Columns.Count - 1;
                for (i = 0; i <= colEnd; i++)
                {
                    if (dgvGrid.Columns[i].Visible)
                    {
                        totalWidth += dgvGrid.Columns[i].Width;
                    }
                }
                // The extra 2 pixels in the divisor make the scaled columns come out slightly
                // narrower than the available space.
                totalWidth += 2;
                int rowEnd = dgvGrid.Rows.Count - 1;
                for (i = 0; i <= rowEnd; i++)
                {
                    if (dgvGrid.Rows[i].Visible)
                    {
                        visibleRows++;
                    }
                }
                // When fewer rows are displayed than are visible, the grid needs vertical
                // scrolling, so the system scroll bar width is also taken from the space. The row
                // header width is subtracted only while the row header is shown. Example: Width
                // 400, no row header, margin 3, no scrolling and visible widths 100 and 98 give
                // 397 / 200 = 1.985, so the widths become 199 and 195.
                if (dgvGrid.RowHeadersVisible)
                {
                    if (dgvGrid.DisplayedRowCount(false) < visibleRows)
                    {
                        rate = (double)(dgvGrid.Width - dgvGrid.RowHeadersWidth - SystemInformation.VerticalScrollBarWidth - intMarginRight) / totalWidth;
                    }
                    else
                    {
                        rate = (double)(dgvGrid.Width - dgvGrid.RowHeadersWidth - intMarginRight) / totalWidth;
                    }
                }
                else
                {
                    if (dgvGrid.DisplayedRowCount(false) < visibleRows)
                    {
                        rate = (double)(dgvGrid.Width - SystemInformation.VerticalScrollBarWidth - intMarginRight) / totalWidth;
                    }
                    else
                    {
                        rate = (double)(dgvGrid.Width - intMarginRight) / totalWidth;
                    }
                }
                for (i = 0; i <= colEnd; i++)
                {
                    if (dgvGrid.Columns[i].Visible)
                    {
                        // Each width is rounded on its own, so the new total can differ from the
                        // target by a pixel or two.
                        dgvGrid.Columns[i].Width = checked((int)Math.Round(dgvGrid.Columns[i].Width * rate));
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// DataGridView counterpart of SetTreeGridColumns, using the same type and alignment codes.
        /// Here byteColType[0] is honored, columns get no names, and the row header width and row
        /// template height are parameters. Without byteColType, setting ColumnCount adds or removes
        /// text box columns until there is one per header. With byteColType, new columns are
        /// appended. Width scaling subtracts only the row header and the margin, with no extra 15
        /// pixels.
        /// </summary>
        public void SetGridColumns(DataGridView dgvGrid, string[] strColHeaders, int[] intColWidth = null, int intMarginRight = 3, bool blnIsSort = false, int[] intColIsReadonly = null, byte[] byteColType = null, byte[] byteColAlig = null, int intRowHeight = 32, int intRowHeadersWidth = 20)
        {
            int intColCount = strColHeaders.Length - 1;
            int totalWidth = 0;
            int i;
            if (byteColType == null)
            {
                dgvGrid.ColumnCount = intColCount + 1;
                for (i = 0; i <= intColCount; i++)
                {
                    dgvGrid.Columns[i].HeaderText = strColHeaders[i];
                }
            }
            else
            {
                for (i = 0; i <= intColCount; i++)
                {
                    switch (byteColType[i])
                    {
                        case 0:
                            {
                                DataGridViewColumn column = new DataGridViewTextBoxColumn();
                                column.HeaderText = strColHeaders[i];
                                dgvGrid.Columns.Add(column);
                                break;
                            }
                        case 1:
                            {
                                DataGridViewColumn column = new DataGridViewNewColumn.DataGridViewPrassBar.DataGridViewProgressBarColumn();
                                column.HeaderText = strColHeaders[i];
                                dgvGrid.Columns.Add(column);
                                break;
                            }
                        case 2:
                            {
                                DataGridViewColumn column = new DataGridViewCheckBoxColumn();
                                column.HeaderText = strColHeaders[i];
                                dgvGrid.Columns.Add(column);
                                break;
                            }
                        case 3:
                            {
                                DataGridViewColumn column = new DataGridViewComboBoxColumn();
                                column.HeaderText = strColHeaders[i];
                                dgvGrid.Columns.Add(column);
                                break;
                            }
                        case 4:
                            {
                                DataGridViewColumn column = new DataGridViewLinkColumn();
                                column.HeaderText = strColHeaders[i];
                                dgvGrid.Columns.Add(column);
                                break;
                            }
                        case 5:
                            {
                                DataGridViewColumn column = new DataGridViewButtonColumn();
                                column.HeaderText = strColHeaders[i];
                                dgvGrid.Columns.Add(column);
                                break;
                            }
                        case 6:
                            {
                                DataGridViewColumn column = new DataGridViewImageColumn();
                                column.HeaderText = strColHeaders[i];
                                dgvGrid.Columns.Add(column);
                                break;
                            }
                    }
                }
            }
            dgvGrid.RowHeadersWidth = intRowHeadersWidth;
            if (intColWidth == null)
            {
                intColWidth = new int[intColCount + 1];
                for (i = 0; i <= intColCount; i++)
                {
                    intColWidth[i] = 150;
                }
            }
            // lastCol clamps to the shorter of the header and width arrays, so a short width array
            // does not throw. The columns past it keep their default width and do not count toward
            // the total. Example: four headers with widths {100, 300} scale only columns 0 and 1,
            // which share all the space 1:3.
            int lastCol = Math.Min(intColCount, intColWidth.Count() - 1);
            for (i = 0; i <= lastCol; i++)
            {
                totalWidth += intColWidth[i];
            }

            // Example: Width 423, row header 20, margin 3 and widths {100, 300} give 400 / 400 =
            // 1.0, so the columns become 100 and 300 pixels.
            double rate = (double)(dgvGrid.Width - dgvGrid.RowHeadersWidth - intMarginRight) / totalWidth;
            for (i = 0; i <= lastCol; i++)
            {
                if (rate * intColWidth[i] > 5.0)
                {
                    dgvGrid.Columns[i].Width = (int)Math.Round(rate * intColWidth[i]);
                    dgvGrid.Columns[i].Visible = true;
                }
                else
                {
                    dgvGrid.Columns[i].Visible = false;
                }
            }
            if (!blnIsSort)
            {
                // Unlike the width loop, this loop covers every header index, so columns beyond
                // the width array still lose sorting.
                for (i = 0; i <= intColCount; i++)
                {
                    dgvGrid.Columns[i].SortMode = DataGridViewColumnSortMode.NotSortable;
                }
            }
            if (intColIsReadonly != null)
            {
                int endIndex = intColIsReadonly.Count() - 1;

                for (i = 0; i <= endIndex; i++)
                {
                    dgvGrid.Columns[intColIsReadonly[i]].ReadOnly = true;
                }
            }
            if (byteColAlig != null)
            {
                // Alignment also stops at the shorter of the two arrays, so giving fewer codes
                // than columns is allowed.
                int lastAligned = Math.Min(intColCount, byteColAlig.Count() - 1);
                for (i = 0; i <= lastAligned; i++)
                {
                    switch (byteColAlig[i])
                    {
                        case 0:
                            dgvGrid.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            break;
                        case 1:
                            dgvGrid.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            break;
                        default:
                            dgvGrid.Columns[i].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                            break;
                    }
                }
            }
            // RowTemplate.Height shapes only rows created afterwards, so it affects rows added
            // after this call and not the rows already present.
            dgvGrid.RowTemplate.Height = intRowHeight;
        }

        // 此方法转换treeview
        public DataTable TreeToDt(TreeView tree, ref DataTable dt, short layer = 2, short pID = 3)
        {
            DataTable result;
            try
            {
                // Flattens the tree into dt in depth-first preorder, one row per node. Column 0
                // holds the node Name after its first character as an integer (a node named "k12"
                // gives 12), column 1 the Text, column layer the depth, and column pID the
                // parent's number, or -1 for roots. A row is added before the first root and a
                // spare one after each root, and the final spare is removed, so an empty tree
                // leaves dt as it was. dt must already have columns at indexes 0, 1, layer and
                // pID. Returns dt itself, or null on failure.
                DataRow dr = dt.Rows.Add();
                foreach (TreeNode tn in tree.Nodes)
                {
                    ListTreeNode(tn, dr, layer, pID);
                    dr = dt.Rows.Add();
                }
                // The row removed here is the spare added after the last root, or the first row
                // when there are no roots.
                dt.Rows.Remove(dr);
                result = dt;
            }
            catch (Exception)
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Fills dr for nod and appends rows for its subtree to dr's own table. Children that have
        /// children recurse, while leaves are written inline with the same four columns. A failure,
        /// such as a name whose tail is not an integer, shows the exception in a message box. The
        /// row already added for that node stays partly filled, and the calls above it carry on
        /// with their remaining children.
        /// </summary>
        private void ListTreeNode(TreeNode nod, DataRow dr, short layer = 2, short pID = 3)
        {
            try
            {
                dr[0] = Conversions.ToInteger(Strings.Mid(nod.Name, 2));
                dr[1] = nod.Text;
                // Level is 0 for a root, so only deeper nodes have a Parent whose number can be
                // read.
                if (nod.Level > 0)
                {
                    dr[layer] = nod.Level;
                    dr[pID] = Conversions.ToInteger(Strings.Mid(nod.Parent.Name, 2));
                }
                else
                {
                    dr[layer] = 0;
                    dr[pID] = -1;
                }
                int endindex = nod.Nodes.Count - 1;
                for (int i = 0; i <= endindex; i++)
                {
                    if (nod.Nodes[i].Nodes.Count > 0)
                    {
                        DataRow tmpRow = dr.Table.Rows.Add();
                        ListTreeNode(nod.Nodes[i], tmpRow, layer, pID);
                    }
                    else
                    {
                        DataRow tmpRow = dr.Table.Rows.Add();
                        tmpRow[0] = Conversions.ToInteger(Strings.Mid(nod.Nodes[i].Name, 2));
                        tmpRow[1] = nod.Nodes[i].Text;
                        tmpRow[layer] = nod.Nodes[i].Level;
                        tmpRow[pID] = Conversions.ToInteger(Strings.Mid(nod.Name, 2));
                    }
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, "温馨提示");
            }
        }

        /// <summary>
        /// Searches each root's subtree in order and returns the first node whose Name equals
        /// NodName exactly, or null when none matches or the search throws. Only Name is compared,
        /// not Text.
        /// </summary>
        public TreeNode FindNode(TreeView iTree, string NodName)
        {
            TreeNode findNode;
            try
            {
                TreeNode rtnNode = null;
                bool blnFind = false;
                foreach (TreeNode tnNode in iTree.Nodes)
                {
                    rtnNode = NodesFindNode(tnNode, NodName);
                    if (rtnNode != null)
                    {
                        blnFind = true;
                        break;
                    }
                }
                if (blnFind)
                {
                    findNode = rtnNode;
                }
                else
                {
                    findNode = null;
                }
            }
            catch (Exception)
            {
                findNode = null;
            }
            return findNode;
        }

        /// <summary>
        /// Depth-first preorder search: tnParent itself is checked first, then each child subtree
        /// in turn, stopping at the first hit. A null start yields null. CompareString with a false
        /// text flag compares binary, so "A1" does not match "a1".
        /// </summary>
        public TreeNode NodesFindNode(TreeNode tnParent, string strValue)
        {
            TreeNode result;
            try
            {
                if (tnParent == null)
                {
                    result = null;
                }
                else if (Operators.CompareString(tnParent.Name, strValue, false) == 0)
                {
                    result = tnParent;
                }
                else
                {
                    TreeNode tnRet = null;
                    foreach (TreeNode tn in tnParent.Nodes)
                    {
                        tnRet = this.NodesFindNode(tn, strValue);
                        if (tnRet != null)
                        {
                            break;
                        }
                    }
                    result = tnRet;
                }
            }
            catch (Exception)
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Appends every descendant of nod to NodeList in depth-first preorder, growing the array
        /// by one slot per node while CopyArray keeps the earlier contents. An existing NodeList is
        /// extended, not replaced, so callers must reset it to null between uses, as the tree key
        /// methods do. nod itself is not added, and a node without children leaves NodeList
        /// untouched.
        /// </summary>
        public void GetAllChildNode(TreeNode nod, ref TreeNode[] NodeList)
        {
            try
            {
                foreach (TreeNode nd in nod.Nodes)
                {
                    if (NodeList == null)
                        NodeList = new TreeNode[1];
                    else
                        NodeList = (TreeNode[])Utils.CopyArray(NodeList, new TreeNode[Information.UBound(NodeList, 1) + 2]);
                    // UBound gives the last index, which after the resize is the new empty slot.
                    NodeList[Information.UBound(NodeList, 1)] = nd;
                    if (nd.Nodes.Count != 0)
                        GetAllChildNode(nd, ref NodeList);
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, "温馨提示");
            }
        }


        /// <summary>
        /// Collects the numbers of every checked node, roots and descendants alike, as a list such
        /// as "(3,7,12)". Each entry is a node Name minus its first character, in root-then-subtree
        /// preorder. When nothing is checked the text is still "(" with length 1, so the result is
        /// "". Failures also return "".
        /// </summary>
        public string GetTreeCheckNodeKey(TreeView treeX)
        {
            string result;
            try
            {
                TreeNode[] myChildNodes = null;
                TreeNode SNode = null;
                string strRet = "(";
                int endindex = treeX.Nodes.Count - 1;
                for (int nd = 0; nd <= endindex; nd++)
                {
                    SNode = treeX.Nodes[nd];
                    if (SNode.Checked)
                    {
                        strRet = strRet + Strings.Mid(SNode.Name, 2) + ",";
                    }
                    // The child list is rebuilt per root and cleared after use, because
                    // GetAllChildNode would otherwise keep appending to the previous root's nodes.
                    GetAllChildNode(SNode, ref myChildNodes);
                    if (myChildNodes != null)
                    {
                        for (int nodv = 0; nodv <= Information.UBound(myChildNodes, 1); nodv++)
                        {
                            if (myChildNodes[nodv].Checked)
                            {
                                strRet = strRet + Strings.Mid(myChildNodes[nodv].Name, 2) + ",";
                            }
                        }
                    }
                    myChildNodes = null;
                }
                // Left with the length minus one drops the trailing comma before the closing
                // parenthesis is added.
                if (Strings.Len(strRet) > 1)
                    strRet = Strings.Left(strRet, Strings.Len(strRet) - 1) + ")";
                else
                    strRet = "";
                result = strRet;
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Builds the same list as GetTreeCheckNodeKey but for every node whatever its check state,
        /// so any non-empty tree yields a list and an empty tree gives "".
        /// </summary>
        public string GetTreeNodeKey(TreeView treeX)
        {
            string result;
            try
            {
                TreeNode[] myChildNodes = null;
                TreeNode SNode = null;
                string strRet = "(";
                int endindex = treeX.Nodes.Count - 1;
                for (int mynode = 0; mynode <= endindex; mynode++)
                {
                    SNode = treeX.Nodes[mynode];
                    strRet = strRet + Strings.Mid(SNode.Name, 2) + ",";
                    GetAllChildNode(SNode, ref myChildNodes);
                    if (myChildNodes != null)
                    {
                        for (int i = 0; i <= Information.UBound(myChildNodes, 1); i++)
                        {
                            strRet = strRet + Strings.Mid(myChildNodes[i].Name, 2) + ",";
                        }
                    }
                    myChildNodes = null;
                }
                if (Strings.Len(strRet) > 1)
                    strRet = Strings.Mid(strRet, 1, Strings.Len(strRet) - 1) + ")";
                else
                    strRet = "";
                result = strRet;
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Returns every node of the tree in one array, in the same preorder as GetTreeNodeKey, or
        /// null for an empty tree or on failure.
        /// </summary>
        public TreeNode[] GetTreeNode(TreeView treeX)
        {
            TreeNode[] result;
            try
            {
                TreeNode[] myChildNodes = null;
                TreeNode SNode = null;
                TreeNode[] _NodeList = new TreeNode[1];
                int endindex = treeX.Nodes.Count - 1;
                for (int nd = 0; nd <= endindex; nd++)
                {
                    SNode = treeX.Nodes[nd];
                    // The current last slot is either the initial one or the spare left by the
                    // previous root, so each root lands right after the previous root's
                    // descendants.
                    _NodeList[Information.UBound(_NodeList, 1)] = SNode;
                    GetAllChildNode(SNode, ref myChildNodes);
                    if (myChildNodes != null)
                    {
                        for (int i = 0; i <= Information.UBound(myChildNodes, 1); i++)
                        {
                            _NodeList = (TreeNode[])Utils.CopyArray(_NodeList, new TreeNode[Information.UBound(_NodeList, 1) + 2]);
                            _NodeList[Information.UBound(_NodeList, 1)] = myChildNodes[i];
                        }
                    }
                    // 留一个空位给下一个根节点,循环后去掉
                    _NodeList = (TreeNode[])Utils.CopyArray(_NodeList, new TreeNode[Information.UBound(_NodeList, 1) + 2]);
                    myChildNodes = null;
                }
                // After the loop the array ends with one unused spare, and copying into a length
                // equal to UBound drops it. Example: one root with two children gives root, child,
                // child, spare (UBound 3) and a result of length 3. With no roots UBound stays 0
                // and null is returned.
                if (Information.UBound(_NodeList, 1) > 0)
                {
                    _NodeList = (TreeNode[])Utils.CopyArray(_NodeList, new TreeNode[Information.UBound(_NodeList, 1)]);
                    result = _NodeList;
                }
                else
                {
                    result = null;
                }
            }
            catch (Exception)
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Hashes the file's bytes with MD5 and returns 32 lowercase hex characters, or "" when the
        /// file cannot be opened or read. FileMode.Open on its own asks for read-write access, so a
        /// read-only file, or one another process holds open for writing, also yields "".
        /// </summary>
        public string GetMD5(string fileFullName)
        {
            string result;
            try
            {
                FileStream stream = new FileStream(fileFullName, FileMode.Open);
                MD5 md5 = new MD5CryptoServiceProvider();
                byte[] retVal = md5.ComputeHash(stream);
                stream.Close();
                StringBuilder sb = new StringBuilder();
                int endindex = retVal.Length - 1;
                for (int i = 0; i <= endindex; i++)
                {
                    sb.Append(retVal[i].ToString("x2"));
                }
                result = sb.ToString();
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Joins the array with splitChar, so {"a", "b", "c"} gives "a,b,c". Null or empty input
        /// gives "", a single element is returned as it is, and null elements join as empty text.
        /// </summary>
        public string ConvertArrayToStr(string[] strArray, string splitChar = ",")
        {
            string result = "";
            if ((strArray != null) && (strArray.Count() > 0))
            {
                result = strArray[0];
                int endindex = strArray.Count() - 1;
                for (int i = 1; i <= endindex; i++)
                {
                    result = result + splitChar + strArray[i];
                }
            }
            return result;
        }

        /// <summary>
        /// MD5 of the trimmed string's UTF-16 little-endian bytes, returned as uppercase hex pairs
        /// joined by hyphens, 47 characters in all. GetStrMD5 hashes the same bytes and drops the
        /// hyphens, so the two results for one input agree once the hyphens are removed. Leading
        /// and trailing spaces do not change the hash because of the trim.
        /// </summary>
        public string MD5psw(string Str)
        {
            string result;
            try
            {
                MD5 md5 = (MD5)CryptoConfig.CreateFromName("MD5");
                UnicodeEncoding unicode = new UnicodeEncoding();
                byte[] arrayBytes = unicode.GetBytes(Strings.Trim(Str));
                byte[] hashValue = md5.ComputeHash(arrayBytes);
                result = BitConverter.ToString(hashValue);
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Keeps only ASCII digits, ASCII letters, underscore and period, in their original order:
        /// "a-b.c 1" gives "ab.c1". A null input has length 0 and gives "".
        /// </summary>
        public string onlyEnAndNum(string Str)
        {
            string result;
            string ret = "";
            string keyWords = "0123456789_QWERTYUIOPASDFGHJKLZXCVBNMqwertyuiopasdfghjklzxcvbnm.";
            try
            {
                int i;
                int endindex = Strings.Len(Str);
                for (i = 1; i <= endindex; i++)
                {
                    // The comparison is binary, so a letter matches only its own case in the list,
                    // and both cases are listed.
                    if (Strings.InStr(1, keyWords, Strings.Mid(Str, i, 1), CompareMethod.Binary) > 0)
                    {
                        ret += Strings.Mid(Str, i, 1);
                    }
                }
                result = ret;
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Keeps only the ASCII digits 0 to 9, so "A1-2 b3" gives "123". Full-width digits are
        /// dropped.
        /// </summary>
        public string onlyNum(string Str)
        {
            string result;
            string ret = "";
            string keyWords = "0123456789";
            try
            {
                int i;
                int endindex = Strings.Len(Str);
                for (i = 1; i <= endindex; i++)
                {
                    if (Strings.InStr(1, keyWords, Strings.Mid(Str, i, 1), CompareMethod.Binary) != 0)
                    {
                        ret += Strings.Mid(Str, i, 1);
                    }
                }
                result = ret;
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Writes the box's RTF markup to wordPath and overwrites any existing file. The output is
        /// RTF text whatever the extension. Returns false when the file cannot be written.
        /// </summary>
        public bool SaveRichboxToWord(RichTextBox RichBox, string wordPath)
        {
            bool result;
            try
            {
                StreamWriter sr = new StreamWriter(wordPath, false);
                sr.Write(RichBox.Rtf);
                sr.Close();
                result = true;
            }
            catch (Exception)
            {
                result = false;
            }
            return result;
        }

        /// <summary>
        /// RichTextBox.LoadFile given only a path expects RTF, so a file that is not RTF throws and
        /// the method returns false.
        /// </summary>
        public bool ReadWordToRichbox(RichTextBox RichBox, string wordPath)
        {
            bool result;
            try
            {
                RichBox.LoadFile(wordPath);
                result = true;
            }
            catch (Exception)
            {
                result = false;
            }
            return result;
        }

        /// <summary>
        /// Returns the index of the first item containing findStr when byAll is set, or equal to it
        /// when byAll is clear, and -1 otherwise. The substring test is case-sensitive. An empty
        /// findStr matches item 0, because InStr reports position 1 for an empty search string.
        /// Exact matching uses VB object equality, so a numeric item can equal its text form.
        /// </summary>
        public int FindComboxIndex(ComboBox Combox, string findStr, bool byAll = true)
        {
            int result;
            try
            {
                if (byAll)
                {
                    int ret = -1;
                    // The checked ushort bound makes an empty list (Count - 1 = -1) throw
                    // OverflowException, which the catch turns into -1. Lists of more than 65,536
                    // items also end at -1 this way.
                    ushort endindex = checked((ushort)(Combox.Items.Count - 1));
                    for (ushort nd = 0; nd <= endindex; nd = checked((ushort)(nd + 1)))
                    {
                        if (Strings.InStr(Conversions.ToString(Combox.Items[nd]), findStr, CompareMethod.Binary) > 0)
                        {
                            ret = nd;
                            break;
                        }
                    }
                    result = ret;
                }
                else
                {
                    int ret = -1;
                    ushort endindex = checked((ushort)(Combox.Items.Count - 1));
                    for (ushort nd = 0; nd <= endindex; nd = checked((ushort)(nd + 1)))
                    {
                        if (Operators.ConditionalCompareObjectEqual(Combox.Items[nd], findStr, false))
                        {
                            ret = nd;
                            break;
                        }
                    }
                    result = ret;
                }
            }
            catch (Exception)
            {
                result = -1;
            }
            return result;
        }

        /// <summary>
        /// Returns a spreadsheet automation object through COM late binding. With isNewObject set
        /// it starts a new instance, otherwise it attaches to a running one. The
        /// "excel.application" ProgID is tried first and "ET.Application" second, and a failure of
        /// the first is only printed to debug output. null means neither could be created or found.
        /// </summary>
        public object GetExcelApp(bool isNewObject = false)
        {
            object result;
            if (isNewObject)
            {
                try
                {
                    return Interaction.CreateObject("excel.application", "");
                }
                catch (Exception ex)
                {
                    Debug.Print(ex.ToString());
                }
                try
                {
                    result = Interaction.CreateObject("ET.Application", "");
                }
                catch (Exception)
                {
                    result = null;
                }
            }
            else
            {
                try
                {
                    // GetObject with no path returns an instance already running under the ProgID
                    // and throws when none is, which passes control on to the second ProgID.
                    return Interaction.GetObject(null, "excel.application");
                }
                catch (Exception ex)
                {
                    Debug.Print(ex.ToString());
                }

                try
                {
                    result = Interaction.GetObject(null, "ET.Application");
                }
                catch (Exception)
                {
                    result = null;
                }
            }
            return result;
        }

        /// <summary>
        /// Removes rows from a grid. In cell selection modes each row touched by a selected cell is
        /// collected once and then removed, so several selected cells in one row remove it only
        /// once. In full-row mode the selected rows are removed, except the new-row placeholder.
        /// Errors are ignored, so a failure part way through keeps the removals already made.
        /// </summary>
        public void DelGridRows(DataGridView grid)
        {
            try
            {
                if (grid.SelectionMode != DataGridViewSelectionMode.FullRowSelect)
                {
                    if (grid.SelectedCells != null)
                    {
                        List<DataGridViewRow> rows = new List<DataGridViewRow>();
                        foreach (DataGridViewCell cell in grid.SelectedCells)
                        {
                            bool blnAdd = true;
                            int endindex = rows.Count - 1;
                            for (int i = 0; i <= endindex; i++)
                            {
                                if (rows[i].Index == cell.RowIndex)
                                {
                                    blnAdd = false;
                                    break;
                                }
                            }
                            if (blnAdd)
                            {
                                rows.Add(grid.Rows[cell.RowIndex]);
                            }
                        }

                        foreach (DataGridViewRow row in rows)
                        {
                            grid.Rows.Remove(row);
                        }
                    }
                }
                else if (grid.SelectedRows != null)
                {
                    foreach (DataGridViewRow row in grid.SelectedRows)
                    {
                        if (!row.IsNewRow)
                        {
                            grid.Rows.Remove(row);
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Inserts blank rows above the selection, one per selected row, and gives them the height
        /// and style of the first selected row. An empty grid gets one new row at the end instead.
        /// Failures show the exception in a message box.
        /// </summary>
        public void InsertGridRows(DataGridView grid)
        {
            try
            {
                if (grid.Rows.Count > 0)
                {
                    if (grid.SelectionMode != DataGridViewSelectionMode.FullRowSelect)
                    {
                        if (grid.SelectedCells != null)
                        {
                            List<DataGridViewRow> rows = new List<DataGridViewRow>();
                            foreach (DataGridViewCell cell in grid.SelectedCells)
                            {
                                bool blnAdd = true;
                                int endIndex = rows.Count - 1;
                                for (int k = 0; k <= endIndex; k++)
                                {
                                    if (rows[k].Index == cell.RowIndex)
                                    {
                                        blnAdd = false;
                                        break;
                                    }
                                }
                                if (blnAdd)
                                {
                                    rows.Add(grid.Rows[cell.RowIndex]);
                                }
                            }
                            // Finds the smallest selected row index. The large start value lies
                            // above any real index.
                            int rowIndex = 100000000;
                            int i;
                            for (i = 0; i < rows.Count; i++)
                            {
                                if (rows[i].Index < rowIndex)
                                {
                                    rowIndex = rows[i].Index;
                                }
                            }
                            // Example: rows 2 and 5 selected in a cell mode give rows.Count 2 and
                            // rowIndex 2, so two rows are inserted at index 2 and the old row 2
                            // moves to 4. lastRow is that moved row, and the loop copies its
                            // height and style into rows 2 to 4, itself included.
                            grid.Rows.Insert(rowIndex, rows.Count);
                            int lastRow = rowIndex + rows.Count;
                            for (i = rowIndex; i <= lastRow; i++)
                            {
                                grid.Rows[i].Height = grid.Rows[lastRow].Height;
                                grid.Rows[i].DefaultCellStyle = grid.Rows[lastRow].DefaultCellStyle;
                            }
                        }
                    }
                    else if (grid.SelectedRows != null)
                    {
                        int rowIndex = 1000000000;
                        foreach (DataGridViewRow row in grid.SelectedRows)
                        {
                            if (row.Index < rowIndex)
                            {
                                rowIndex = row.Index;
                            }
                        }
                        grid.Rows.Insert(rowIndex, grid.SelectedRows.Count);
                        int lastRow = rowIndex + grid.SelectedRows.Count;
                        for (int i = rowIndex; i <= lastRow; i++)
                        {
                            grid.Rows[i].Height = grid.Rows[lastRow].Height;
                            grid.Rows[i].DefaultCellStyle = grid.Rows[lastRow].DefaultCellStyle;
                        }
                    }
                }
                else
                {
                    grid.Rows.Add();
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, "温馨提示");
            }
        }

        /// <summary>
        /// Evaluates user-typed arithmetic with NCalc after normalizing it. ASCII and full-width
        /// commas are removed, so "1,200" reads as 1200. Full-width parentheses and the ideographic
        /// full stop become "(", ")" and ".". Input that InChinese rejects, or that NCalc cannot
        /// parse or evaluate, yields null. Example: "（1,200+300）*2" becomes "(1200+300)*2" and
        /// evaluates to 3000.
        /// </summary>
        public object GGs(string calString)
        {
            object expResult;
            try
            {
                calString = calString.Replace(",", "").Replace("，", "").Replace("（", "(").Replace("）", ")").Replace("。", ".");
                // The check runs after normalizing, so full-width brackets and commas are accepted
                // while any other non-ASCII character is not.
                if (InChinese(calString))
                {
                    expResult = null;
                }
                else
                {
                    Expression expression = new Expression(calString);
                    // The result comes back as an object whose type depends on the operands NCalc
                    // sees, so callers convert it themselves.
                    expResult = expression.Evaluate();
                }
            }
            catch (Exception)
            {
                expResult = null;
            }
            return expResult;
        }

        /// <summary>
        /// Works like GGs but also accepts list-style input. Each CRLF becomes "+", so pasted lines
        /// are summed, and full-width plus and minus, × and ÷ become ASCII operators. "++" is
        /// collapsed in one pass, so a single blank line between items still yields one plus.
        /// Example: "100\r\n200×3" becomes "100+200*3", which evaluates to 700.
        /// </summary>
        public object GGsByNorm(string calString)
        {
            object expResult;
            try
            {
                calString = calString.Replace("\r\n", "+").Replace("＋", "+").Replace("×", "*").Replace("÷", "/").Replace("－", "-").Replace(",", "").Replace("++", "+").Replace("（", "(").Replace("）", ")").Replace("。", ".").Replace("，", "");
                if (InChinese(calString))
                {
                    expResult = null;
                }
                else
                {
                    Expression expression = new Expression(calString);
                    expResult = expression.Evaluate();
                }
            }
            catch (Exception)
            {
                expResult = null;
            }
            return expResult;
        }

        /// <summary>
        /// Screens expression text for GGs and GGsByNorm, returning true (reject) when it contains
        /// ".." or any character from U+003A to U+FFFD. That range starts at the colon, so besides
        /// CJK text it rejects every ASCII letter and the symbols : ; &lt; = &gt; ? @ [ \ ] ^ _ ` {
        /// | } ~. Only digits, spaces, controls and the ASCII punctuation below the colon, such as
        /// + - * / ( ) . %, get through. As a result, NCalc functions, parameters and comparisons
        /// never reach Evaluate. A regex failure counts as acceptable input.
        /// </summary>
        public bool InChinese(string calString)
        {
            bool result;
            try
            {
                if (Strings.InStr(calString, "..", CompareMethod.Binary) > 0)
                {
                    result = true;
                }
                else
                {
                    Regex rule = new Regex(@"[\u003a-\ufffd]");
                    if (rule.IsMatch(calString))
                    {
                        result = true;
                    }
                    else
                    {
                        result = false;
                    }
                }
            }
            catch (Exception)
            {
                result = false;
            }
            return result;
        }

        // 获得文件的长度
        public ulong GetfileLength(string filePath)
        {
            // Returns the file size in bytes. A missing or unreadable file yields 0, which cannot
            // be told apart from an empty file.
            ulong result;
            try
            {
                FileInfo o_Info = new FileInfo(filePath);
                result = (ulong)o_Info.Length;
            }
            catch (Exception)
            {
                result = 0L;
            }
            return result;
        }

        // 得到grid各列的宽度
        public double[] GetGridColWidths(DataGridView grid, bool UnVisible = true)
        {
            // Lists column widths as doubles. With UnVisible set only visible columns are
            // included, so entry i is the i-th visible column by index, not column i. An empty
            // grid gives an empty array, while GetGridWidths returns null.
            double[] result;
            try
            {
                int size = grid.Columns.Count;
                List<double> _GridColWidths = new List<double>();
                if (UnVisible)
                {
                    int endIndex = size - 1;
                    for (int i = 0; i <= endIndex; i++)
                    {
                        if (grid.Columns[i].Visible)
                        {
                            _GridColWidths.Add(grid.Columns[i].Width);
                        }
                    }
                }
                else
                {
                    int endIndex = size - 1;
                    for (int i = 0; i <= endIndex; i++)
                    {
                        _GridColWidths.Add(grid.Columns[i].Width);
                    }
                }
                result = _GridColWidths.ToArray();
            }
            catch (Exception)
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Sums the values of the selected cells that VB's IsNumeric accepts, skipping empty and
        /// non-numeric cells. Numeric text such as "12.5" counts too. Any conversion error makes
        /// the whole result 0.
        /// </summary>
        public double SumCellVall(DataGridView Grid)
        {
            double result;
            try
            {
                double dblReturn = 0.0;
                foreach (DataGridViewCell dc in Grid.SelectedCells)
                {
                    if (Versioned.IsNumeric(dc.Value))
                    {
                        dblReturn += Conversions.ToDouble(dc.Value);
                    }
                }
                result = dblReturn;
            }
            catch (Exception)
            {
                result = 0.0;
            }
            return result;
        }

        /// <summary>
        /// Adds s to a combo-like control's Items unless an equal item is already there. Late
        /// binding lets any object exposing Items with Count, an indexer and Add work. Equality is
        /// VB object comparison. Any failure, including a control without these members, is ignored
        /// and nothing is added.
        /// </summary>
        public void AddItemToCombox(string s, object xBox)
        {
            try
            {
                object items = NewLateBinding.LateGet(xBox, null, "Items", new object[0], null, null, null);
                int endindex = Conversions.ToInteger(NewLateBinding.LateGet(items, null, "Count", new object[0], null, null, null)) - 1;
                for (int index = 0; index <= endindex; index++)
                {
                    // Passing the index as an argument to the late-bound "Items" reads
                    // Items[index].
                    if (Operators.ConditionalCompareObjectEqual(NewLateBinding.LateGet(xBox, null, "Items", new object[] { index }, null, null, null), s, false))
                    {
                        return;
                    }
                }
                NewLateBinding.LateCall(NewLateBinding.LateGet(xBox, null, "Items", new object[0], null, null, null), null, "Add", new object[] { s }, null, null, null, true);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Starts exePath hidden with "/C " plus cmd as its arguments and waits for it to exit.
        /// Returns the captured standard output, or standard error when the output is empty, or "".
        /// Nothing is caught, so a missing executable throws to the caller, and the call blocks
        /// until the process ends.
        /// </summary>
        public string ExecuteCmd(string cmd, string exePath)
        {
            ProcessStartInfo startInfo = new ProcessStartInfo(exePath);
            startInfo.Arguments = "/C " + cmd;
            startInfo.RedirectStandardError = true;
            startInfo.RedirectStandardOutput = true;
            startInfo.UseShellExecute = false;
            startInfo.CreateNoWindow = true;
            Process Proc = Process.Start(startInfo);
            // 错误输出另行读取,以免其缓冲区满时子进程阻塞
            var err = Proc.StandardError.ReadToEndAsync();
            string s = Proc.StandardOutput.ReadToEnd();
            // err.Result is read only after standard output has been drained, and WaitForExit
            // follows both, so both streams have been read to their end before the exit is
            // awaited.
            string msg = err.Result;
            Proc.WaitForExit();
            if (s.Length != 0)
            {
                return s;
            }
            else if (msg.Length != 0)
            {
                return msg;
            }
            else
            {
                return "";
            }
        }

        /// <summary>
        /// Starts exePath with Process.Start and returns without waiting. Exceptions reach the
        /// caller.
        /// </summary>
        public void Execute(string exePath)
        {
            Process.Start(exePath);
        }

        /// <summary>
        /// Appends dt's rows to the grid without clearing the rows already there. If the grid has
        /// columns, values are copied by position into as many columns as both share. Otherwise one
        /// text column per DataTable column is created, named and headed with the column name.
        /// Failures show the exception in a message box, and rows copied before the failure remain.
        /// </summary>
        public void ShowDtToGrid(DataTable dt, DataGridView grid)
        {
            try
            {
                int outCol;

                if (grid.Columns.Count > 0)
                {
                    outCol = Math.Min(dt.Columns.Count - 1, grid.Columns.Count - 1);
                }
                else
                {
                    outCol = dt.Columns.Count - 1;
                    for (int c = 0; c <= outCol; c++)
                        grid.Columns.Add(dt.Columns[c].ColumnName, dt.Columns[c].ColumnName);
                }

                int i;

                int lastRow = dt.Rows.Count - 1;
                for (int j = 0; j <= lastRow; j++)
                {
                    int index = grid.Rows.Add();
                    for (i = 0; i <= outCol; i++)
                    {
                        grid.Rows[index].Cells[i].Value = dt.Rows[j][i];
                    }
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, "温馨提示");
            }
        }

        /// <summary>
        /// Writes an amount in Chinese uppercase financial numerals with 元, 角 and 分 units, rounded
        /// half away from zero to the fen. Example: for 1005.3 the integer part builds "壹仟零佰零拾伍元"
        /// and the fraction builds "叁角整". The unit replacements give "壹仟零零伍元叁角整", and collapsing
        /// the zero runs returns "壹仟零伍元叁角整". Amounts within 0.005 of zero give "零元整", negatives get
        /// the prefix "负", and integer parts longer than 13 digits return a message followed by the
        /// number.
        /// </summary>
        public string DxNumber(double number)
        {
            if (Math.Abs(number) <= 0.005)
                return "零元整";
            string head;
            if (number < -0.005)
            {
                head = "负";
                number = Math.Abs(number);
            }
           else
            {
                head = "";
            }
            // unit is indexed by a digit's distance from the right end of the integer part. Index
            // 12 is the highest used, which caps the integer part at 13 digits.
            string[] cls = new string[10];
            string[] unit = new string[14];
            string[] cent = new string[3];
            cls[0] = "零";
            cls[1] = "壹";
            cls[2] = "贰";
            cls[3] = "叁";
            cls[4] = "肆";
            cls[5] = "伍";
            cls[6] = "陆";
            cls[7] = "柒";
            cls[8] = "捌";
            cls[9] = "玖";
            unit[0] = "元";
            unit[1] = "拾";
            unit[2] = "佰";
            unit[3] = "仟";
            unit[4] = "万";
            unit[5] = "拾";
            unit[6] = "佰";
            unit[7] = "仟";
            unit[8] = "亿";
            unit[9] = "拾";
            unit[10] = "佰";
            unit[11] = "仟";
            unit[12] = "万";
            cent[0] = "元";
            cent[1] = "角";
            cent[2] = "分";
            string s = "";
            string d = "";
            string zero = "整";
            // ToString follows the current culture, while the parsing below expects "." as the
            // decimal separator.
            string calString = Math.Round(number, 2, MidpointRounding.AwayFromZero).ToString();
            int pos = calString.IndexOf(".");
            if (pos == -1)
            {
                d = cent[0] + zero;
            }
            else
            {
                string str = Strings.Trim(calString.Substring(pos + 1));
                int num = 1;
                for (int i = 0; i < str.Length; i++)
                {
                    string ch = Conversions.ToString(str[i]);
                    d = d + cls[Conversions.ToInteger(ch)] + cent[num];
                    num++;
                }
                // Fraction cleanup: "零分" means there is no fen, and "零角" keeps a single 零 between
                // 元 and a fen digit. A fraction holding only 角, two characters such as "伍角", gets
                // "整" appended. Example: 0.05 gives "零角伍分", which becomes "零伍分".
                d = d.Replace("零分", "整");
                d = d.Replace("零角", "零");
                d = d.Replace("零零", "");
                d = d.Replace("零整", "整");
                if (d.Length == 0 || d.Length == 2)
                {
                    d += "整";
                }
            }
            string str2 = Strings.Trim(calString).Substring(0, pos == -1 ? calString.Length : pos);
            if (str2.Length > 13)
            {
                return "数字太大，本程序无法转换" + calString;
            }
            int num2 = str2.Length - 1;
            for (int j = 0; j < str2.Length; j++)
            {
                string ch = Conversions.ToString(str2[j]);
                s = s + cls[Conversions.ToInteger(ch)] + unit[num2];
                num2--;
            }
            // A zero in a 拾, 佰 or 仟 position keeps only its 零. 零元, 零万 and 零亿 keep their unit so
            // the group names survive until the later pass.
            s = s.Replace("零拾", "零");
            s = s.Replace("零佰", "零");
            s = s.Replace("零仟", "零");
            string str3 = s + d;
            bool flag = false;
            d = "";
            string ch2 = "";
            // Runs of 零 are collapsed. Each 零 is held back and emitted once, as a prefix, before
            // the next other character, so zeros at the very end vanish. Example: "壹佰零零元元整" for
            // 100 becomes "壹佰零元元整".
            for (int k = 0; k < str3.Length; k++)
            {
                str2 = Conversions.ToString(str3[k]);
                if (str2 == "零")
                {
                    flag = true;
                    ch2 = "";
                }
                else
                {
                    if (flag)
                    {
                        ch2 = "零" + str2;
                        flag = false;
                    }
                    else
                    {
                        ch2 = str2;
                    }
                }
                d += ch2;
            }
            // A zero before a group unit is dropped. The doubled 元 from a whole amount, an integer
            // part ending in 元 followed by the fraction "元整", merges into one, so 100 ends as
            // "壹佰元整".
            d = d.Replace("零万", "万");
            d = d.Replace("零亿", "亿");
            d = d.Replace("零元", "元");
            d = d.Replace("元元", "元");
            // 亿 after a 万 group of zeros keeps no 万; an amount under one yuan starts at its 角 or 分
            str3 = d.Replace("亿万", "亿").TrimStart('元', '零');
            return head + str3;
        }

        /// <summary>
        /// Returns the distinct row indexes of the selected cells in the order the cells are
        /// enumerated, unsorted, or null when there is no current cell.
        /// </summary>
        public int[] GetSelectedRows(DataGridView g)
        {
            int[] result;
            try
            {
                DataGridViewCell dc = g.CurrentCell;
                if (dc == null)
                {
                    result = null;
                }
                else
                {
                    List<int> rows = new List<int>();
                    foreach (DataGridViewCell cell in g.SelectedCells)
                    {
                        bool blnAdd = true;
                        int endindex = rows.Count - 1;
                        for (int i = 0; i <= endindex; i++)
                        {
                            if (cell.RowIndex == rows[i])
                            {
                                blnAdd = false;
                                break;
                            }
                        }
                        if (blnAdd)
                        {
                            rows.Add(cell.RowIndex);
                        }
                    }
                    result = rows.ToArray();
                }
            }
            catch (Exception)
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Copies a block of a worksheet, reached by late binding, into rows appended to the grid,
        /// one per worksheet row from starRow to endRow inclusive. With an empty ExcelColList, grid
        /// column j receives worksheet column j+1. Otherwise the comma list gives the 1-based
        /// worksheet column for each grid column in turn, so "3,1" fills grid column 0 from column
        /// 3 and grid column 1 from column 1. Entries beyond the grid's column count are ignored.
        /// Failures show a message box and keep the rows already added.
        /// </summary>
        public void ExcelToGrid(object xlSheet, DataGridView grid, int starRow = 1, int endRow = 0, string ExcelColList = "")
        {
            try
            {
                int gridColCount = grid.Columns.Count;
                bool blnAllCol = Operators.CompareString(ExcelColList, "", false) == 0;
                int[] excelCols;
                int colCount;
                if (blnAllCol)
                {
                    colCount = gridColCount;
                    excelCols = new int[colCount];
                    for (int j = 0; j < gridColCount; j++)
                    {
                        excelCols[j] = j + 1;
                    }
                }
                else
                {
                    // Entries are parsed with ToInteger, so a non-numeric entry throws before any
                    // row is added.
                    string[] arrCols = ExcelColList.Split(',');
                    colCount = Math.Min(arrCols.Length, gridColCount);
                    excelCols = new int[colCount];
                    for (int i = 0; i < colCount; i++)
                    {
                        excelCols[i] = Conversions.ToInteger(arrCols[i]);
                    }
                }
                if (endRow <= 0)
                {
                    // With endRow at 0 or below, endRow becomes the row of the cell that
                    // Cells.Find returns for "*" with the given SearchOrder, LookIn and
                    // SearchDirection arguments.
                    object lastCell = NewLateBinding.LateGet(NewLateBinding.LateGet(xlSheet, null, "Cells", new object[0], null, null, null), null, "Find", new object[] { 1, -4123, 2, "*" }, new string[] { "SearchOrder", "LookIn", "SearchDirection" }, null, null);
                    endRow = Conversions.ToInteger(NewLateBinding.LateGet(NewLateBinding.LateGet(lastCell, null, "EntireRow", new object[0], null, null, null), null, "Row", new object[0], null, null, null));
                }
                // starRow greater than endRow adds no rows.
                for (int num = starRow; num <= endRow; num++)
                {
                    int rowIndex = grid.Rows.Add();
                    for (int j = 0; j < colCount; j++)
                    {
                        DataGridViewCell cell = grid.Rows[rowIndex].Cells[j];
                        object[] array = new object[] { num, excelCols[j] };
                        // copyBack lets the late-bound call report the arguments it passes back by
                        // reference. The row counter and the column map are refreshed from the
                        // argument array when flagged, so they keep their values unless the call
                        // changes them.
                        bool[] copyBack = new bool[]
						{
							true,
							true
						};
                        object obj = NewLateBinding.LateGet(xlSheet, null, "cells", array, null, null, copyBack);
                        if (copyBack[0])
                        {
                            num = Conversions.ToInteger(array[0]);
                        }
                        if (copyBack[1])
                        {
                            excelCols[j] = Conversions.ToInteger(array[1]);
                        }
                        // The cell's value is stored in the grid cell unchanged, without
                        // conversion to text.
                        cell.Value = NewLateBinding.LateGet(obj, null, "value", new object[0], null, null, null);
                    }
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, "温馨提示");
            }
        }

        /// <summary>
        /// Serializes the table with XmlSerializer into an XML string, which DeserializeDataTable
        /// turns back into a DataTable. Any serialization failure yields "".
        /// </summary>
        public string SerializeDataTableXml(DataTable dt)
        {
            string result;
            try
            {
                StringBuilder sb = new StringBuilder();
                XmlWriter writer = XmlWriter.Create(sb);
                XmlSerializer xmlSerializer = new XmlSerializer(typeof(DataTable));
                xmlSerializer.Serialize(writer, dt);
                writer.Close();
                result = sb.ToString();
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        /// <summary>
        /// An empty string, or XML that fails to deserialize, gives null. Otherwise a new DataTable
        /// is returned.
        /// </summary>
        public DataTable DeserializeDataTable(string _Xml)
        {
            DataTable result;
            try
            {
                if (Operators.CompareString(_Xml, "", false) == 0)
                {
                    result = null;
                }
                else
                {
                    StringReader sr = new StringReader(_Xml);
                    XmlReader writer = XmlReader.Create(sr);
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(DataTable));
                    DataTable _dt = (DataTable)xmlSerializer.Deserialize(writer);
                    result = _dt;
                }
            }
            catch (Exception)
            {
                result = null;
            }
            return result;
        }

        // 去重stringArr
        public string[] DeleteStrRpeat(string[] Strs)
        {
            // Returns the distinct strings in first-occurrence order, so {"b", "a", "b"} gives
            // {"b", "a"}. The comparison is ordinal and case-sensitive. A null array throws, since
            // nothing is caught. Each Contains scans the whole list, so the cost grows with the
            // square of the length.
            List<string> getList = new List<string>();
            foreach (string x in Strs)
            {
                if (!getList.Contains(x))
                    getList.Add(x);
            }
            return getList.ToArray();
        }

        // 去重IntArr
        public int[] DeleteIntRpeat(int[] Ints)
        {
            // Keeps integers in first-occurrence order, so {3, 1, 3, 2} gives {3, 1, 2}.
            List<int> getList = new List<int>();
            foreach (int x in Ints)
            {
                if (!getList.Contains(x))
                    getList.Add(x);
            }
            return getList.ToArray().Distinct<int>().ToArray<int>();
        }

        // 按照字符长度添加回车字符
        public string CharAddCrlf(string Str, int Strlen, string AddStr)
        {
            // Keeps a running width that starts at 1. Characters whose AscW code lies strictly
            // between 19967 and 40870 add 2, and all others add 1. When a character arrives with
            // the count already at Strlen or above, it is appended followed by AddStr and the
            // count restarts at 1. Example: "abcdef" with Strlen 4 and AddStr "|" gives "abcd|ef".
            // Failures return "".
            string result;
            try
            {
                string RetStr = "";
                int cnt = 1;
                int endindex = Strings.Len(Str);
                for (int i = 1; i <= endindex; i++)
                {
                    string chr = Strings.Mid(Str, i, 1);
                    if (cnt >= Strlen)
                    {
                        RetStr = RetStr + chr + AddStr;
                        cnt = 1;
                        continue;
                    }
                    RetStr += chr;
                    if ((Strings.AscW(chr) > -40870 && Strings.AscW(chr) < -19967) || (Strings.AscW(chr) < 40870 && Strings.AscW(chr) > 19967))
                        cnt += 2;
                    else
                        cnt++;
                }
                result = RetStr;
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Adds one string column per comma-separated name to dt. Spaces anywhere are removed and
        /// full-width commas act as separators, so "id， name" adds "id" and "name". Duplicate names
        /// throw to the caller, and an empty entry gets a default name from the DataTable.
        /// </summary>
        public void SetDtCols(ref DataTable dt, string colNames)
        {
            string[] cols = colNames.Replace(" ", "").Replace("，", ",").Split(',');
            for (int i = 0; i < cols.Length; i++)
            {
                dt.Columns.Add(cols[i]);
            }
        }

        /// <summary>
        /// Recovers the rate from a tax-inclusive total and its tax as tax / (total - tax).
        /// Example: total 109 with tax 9 gives 9 / 100 = 0.09. A total within 0.0001 of zero
        /// returns 100.0 instead.
        /// </summary>
        public double GetZZSshuilv(double 含税总额, double 税额)
        {
            double result;
            try
            {
                if (Math.Abs(含税总额) > 0.0001)
                {
                    result = (税额 / (含税总额 - 税额));
                }
                else
                    result = 100.0;
            }
            catch (Exception)
            {
                result = 100.0;
            }
            return result;
        }

        /// <summary>
        /// Splits the tax out of a tax-inclusive total at the given rate as total / (1 + rate) ×
        /// rate. Example: 109 at the default 0.09 gives 100 × 0.09 = 9, and GetZZSshuilv(109, 9)
        /// returns the rate 0.09 again.
        /// </summary>
        public double getZZS(double 含税总额, double 税率 = 0.09)
        {
            double result;
            try
            {
                result = 含税总额 / (1.0 + 税率) * 税率;
            }
            catch (Exception)
            {
                result = 0.0;
            }
            return result;
        }

        /// <summary>
        /// Returns the same widths as GetGridColWidths, but the array grows by one per column and
        /// stays null when no column qualifies, so callers must handle null rather than an empty
        /// array.
        /// </summary>
        public double[] GetGridWidths(DataGridView grid, bool UnVisible = true)
        {
            double[] result;
            try
            {
                int fieldCount = grid.Columns.Count;
                double[] _GridWidths = null;
                int j = 0;
                if (UnVisible)
                {
                    for (int i = 0; i < fieldCount; i++)
                    {
                        if (grid.Columns[i].Visible)
                        {
                            _GridWidths = (double[])Utils.CopyArray(_GridWidths, new double[j + 1]);
                            _GridWidths[j] = grid.Columns[i].Width;
                            j++;
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < fieldCount; i++)
                    {
                        _GridWidths = (double[])Utils.CopyArray(_GridWidths, new double[j + 1]);
                        _GridWidths[j] = grid.Columns[i].Width;
                        j++;
                    }
                }
                result = _GridWidths;
            }
            catch (Exception)
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Reads each column's alignment back in the codes SetGridColumns accepts: 1 for
        /// MiddleCenter, 2 for MiddleRight and 0 for everything else, including the top, bottom and
        /// NotSet alignments. With UnVisible set, hidden columns are skipped and later positions
        /// shift. Returns null when no column qualifies.
        /// </summary>
        public byte[] getCellAlignment(DataGridView grid, bool UnVisible = true)
        {
            byte[] result;
            try
            {
                int fieldCount = grid.Columns.Count;
                byte[] _Alignment = null;
                int j = 0;
                if (UnVisible)
                {
                    for (int i = 0; i < fieldCount; i++)
                    {
                        if (grid.Columns[i].Visible)
                        {
                            _Alignment = (byte[])Utils.CopyArray(_Alignment, new byte[j + 1]);
                            _Alignment[j] = (byte)(grid.Columns[i].DefaultCellStyle.Alignment == DataGridViewContentAlignment.MiddleCenter ? 1 : grid.Columns[i].DefaultCellStyle.Alignment == DataGridViewContentAlignment.MiddleRight ? 2 : 0);
                            j++;
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < fieldCount; i++)
                    {
                        _Alignment = (byte[])Utils.CopyArray(_Alignment, new byte[j + 1]);
                        _Alignment[j] = (byte)(grid.Columns[i].DefaultCellStyle.Alignment == DataGridViewContentAlignment.MiddleCenter ? 1 : grid.Columns[i].DefaultCellStyle.Alignment == DataGridViewContentAlignment.MiddleRight ? 2 : 0);
                        j++;
                    }
                }
                result = _Alignment;
            }
            catch (Exception)
            {
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Linear search. A null array contains nothing, so the result is false.
        /// </summary>
        public bool IntInArr(int[] Arr, int targetValue)
        {
            if (Arr != null)
            {
                foreach (int n in Arr)
                {
                    if (n == targetValue)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Copies a grid, passed as an object and read by late binding, into a new DataTable with
        /// columns named after the headers, using GetGridCellValue for each value. There are three
        /// modes: visible columns and rows only (UnVisible set), all columns and rows, or only the
        /// columns listed in usedCols in that order, skipping hidden rows when UnVisible is set.
        /// NumberCols selects columns formatted by MyFormat, and suojin indents column 0 by tree
        /// level. Returns null for a grid without columns, or after showing a failure in a message
        /// box.
        /// </summary>
        public DataTable SetGridToDataTable(object g, bool UnVisible = true, bool suojin = false, int[] usedCols = null, int[] NumberCols = null, bool No0 = true, bool geshihua = true, int MaxRow = 0)
        {
            DataTable result;
            try
            {
                int fieldCount = Conversions.ToInteger(NewLateBinding.LateGet(NewLateBinding.LateGet(g, null, "Columns", new object[0], null, null, null), null, "Count", new object[0], null, null, null));
                bool isNumber;
                int rowCount;
                if (MaxRow == 0)
                {
                    // rowCount counts hidden rows too, and for a grid that lets users add rows it
                    // also counts the new-row placeholder.
                    rowCount = Conversions.ToInteger(NewLateBinding.LateGet(NewLateBinding.LateGet(g, null, "Rows", new object[0], null, null, null), null, "Count", new object[0], null, null, null));
                }
                else
                {
                    // MaxRow limits reading to MaxRow + 1 rows, counting hidden ones: MaxRow 10
                    // reads grid rows 0 to 10.
                    rowCount = Math.Min(Conversions.ToInteger(NewLateBinding.LateGet(NewLateBinding.LateGet(g, null, "Rows", new object[0], null, null, null), null, "Count", new object[0], null, null, null)), MaxRow + 1);
                }
                if (fieldCount > 0)
                {
                    DataTable _DataTable = new DataTable();
                    int j;
                    DataRow _DataRow;
                    if (usedCols == null)
                    {
                        if (UnVisible)
                        {
                            int endindex = fieldCount - 1;
                            for (int i = 0; i <= endindex; i++)
                            {
                                if (this.GridItemVisible(g, "Columns", i))
                                {
                                    this.AddGridHeaderToTable(g, _DataTable, i);
                                }
                            }
                            int lastRow = rowCount - 1;
                            for (int i = 0; i <= lastRow; i++)
                            {
                                if (this.GridItemVisible(g, "Rows", i))
                                {
                                    _DataRow = _DataTable.Rows.Add();
                                    j = 0;
                                    for (int num = 0; num <= endindex; num++)
                                    {
                                        // In this mode NumberCols is matched against the grid
                                        // column index.
                                        isNumber = this.IntInArr(NumberCols, num);
                                        if (this.GridItemVisible(g, "Columns", num))
                                        {
                                            _DataRow[j] = this.GetGridCellValue(g, i, num, isNumber, No0, geshihua);
                                            j++;
                                        }
                                    }
                                    if (suojin)
                                    {
                                        this.IndentTreeRow(g, _DataRow, i);
                                    }
                                }
                            }
                        }
                        else
                        {
                            int endindex = fieldCount - 1;
                            for (int i = 0; i <= endindex; i++)
                            {
                                this.AddGridHeaderToTable(g, _DataTable, i);
                            }
                            int lastRow = rowCount - 1;
                            for (int i = 0; i <= lastRow; i++)
                            {
                                _DataRow = _DataTable.Rows.Add();
                                j = 0;
                                for (int num = 0; num <= endindex; num++)
                                {
                                    isNumber = this.IntInArr(NumberCols, num);
                                    _DataRow[j] = this.GetGridCellValue(g, i, num, isNumber, No0, geshihua);
                                    j++;
                                }
                                if (suojin)
                                {
                                    this.IndentTreeRow(g, _DataRow, i);
                                }
                            }
                        }
                    }
                    else
                    {
                        int endIndex = usedCols.Count() - 1;
                        for (int i = 0; i <= endIndex; i++)
                        {
                            this.AddGridHeaderToTable(g, _DataTable, usedCols[i]);
                        }
                        int lastRow = rowCount - 1;
                        for (int i = 0; i <= lastRow; i++)
                        {
                            if (UnVisible && !this.GridItemVisible(g, "Rows", i))
                            {
                                continue;
                            }
                            _DataRow = _DataTable.Rows.Add();
                            for (int num = 0; num <= endIndex; num++)
                            {
                                // In usedCols mode NumberCols is matched against the position
                                // within usedCols, not the grid column: usedCols {4, 2} with
                                // NumberCols {0} formats grid column 4.
                                isNumber = this.IntInArr(NumberCols, num);
                                _DataRow[num] = this.GetGridCellValue(g, i, usedCols[num], isNumber, No0, geshihua);
                            }
                            if (suojin)
                            {
                                this.IndentTreeRow(g, _DataRow, i);
                            }
                        }
                    }
                    result = _DataTable;
                }
                else
                {
                    result = null;
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, "温馨提示");
                result = null;
            }
            return result;
        }

        /// <summary>
        /// Reads Visible from g.Columns[index] or g.Rows[index], depending on collectionName.
        /// </summary>
        private bool GridItemVisible(object g, string collectionName, int index)
        {
            return Conversions.ToBoolean(NewLateBinding.LateGet(NewLateBinding.LateGet(g, null, collectionName, new object[] { index }, null, null, null), null, "Visible", new object[0], null, null, null));
        }

        /// <summary>
        /// Adds a table column named after the grid header with every space removed. Two headers
        /// that are equal once spaces are removed make Columns.Add throw.
        /// </summary>
        private void AddGridHeaderToTable(object g, DataTable table, int colIndex)
        {
            string header = Conversions.ToString(NewLateBinding.LateGet(NewLateBinding.LateGet(g, null, "Columns", new object[] { colIndex }, null, null, null), null, "HeaderText", new object[0], null, null, null));
            table.Columns.Add(header.Replace(" ", ""));
        }

        /// <summary>
        /// Picks the output by the column's runtime type name. Text-like columns listed as numeric
        /// go through MyFormat with 2 decimals, progress values get "%" appended, check boxes
        /// become "√" or "×", images become "", and anything else returns its raw Value. A class
        /// derived from a listed column type falls to the default branch, because only exact names
        /// match.
        /// </summary>
        private object GetGridCellValue(object g, int rowIndex, int colIndex, bool isNumber, bool No0, bool geshihua)
        {
            object column = NewLateBinding.LateGet(g, null, "Columns", new object[] { colIndex }, null, null, null);
            string typeName = column.GetType().Name;
            object cell = NewLateBinding.LateGet(NewLateBinding.LateGet(g, null, "Rows", new object[] { rowIndex }, null, null, null), null, "Cells", new object[] { colIndex }, null, null, null);
            switch (typeName)
            {
                case "DataGridViewTextBoxColumn":
                case "DataGridViewComboBoxColumn":
                case "DataGridViewLinkColumn":
                    if (isNumber)
                    {
                        return this.MyFormat(Conversions.ToDouble(NewLateBinding.LateGet(cell, null, "Value", new object[0], null, null, null)), 2, No0, geshihua);
                    }
                    return NewLateBinding.LateGet(cell, null, "Value", new object[0], null, null, null);
                case "DataGridViewProgressBarColumn":
                    return Operators.ConcatenateObject(NewLateBinding.LateGet(cell, null, "Value", new object[0], null, null, null), "%");
                case "DataGridViewCheckBoxColumn":
                    if (Conversions.ToBoolean(NewLateBinding.LateGet(cell, null, "Value", new object[0], null, null, null)))
                    {
                        return "√";
                    }
                    return "×";
                case "DataGridViewImageColumn":
                    return "";
                default:
                    return NewLateBinding.LateGet(cell, null, "Value", new object[0], null, null, null);
            }
        }

        /// <summary>
        /// Prefixes column 0 with 4 × Level − 3 spaces taken from the tree node for the row, so
        /// level 1 gets 1 space and each deeper level 4 more. g must offer GetNodeForRow, as a
        /// TreeGridView does.
        /// </summary>
        private void IndentTreeRow(object g, DataRow dataRow, int rowIndex)
        {
            object node = NewLateBinding.LateGet(g, null, "GetNodeForRow", new object[] { rowIndex }, null, null, null);
            dataRow[0] = Operators.ConcatenateObject(Strings.Space(Conversions.ToInteger(Operators.SubtractObject(Operators.MultiplyObject(4, NewLateBinding.LateGet(node, null, "Level", new object[0], null, null, null)), 3))), dataRow[0]);
        }

        // 判断文件是否已关闭
        public bool FileIsReady(string filepath)
        {
            bool result;
            try
            {
                // File.Open with only FileMode.Open asks for read-write access and no sharing. The
                // file therefore counts as ready only when it exists, can be written, and no other
                // open handle blocks it. The stream is closed at once.
                File.Open(filepath, FileMode.Open).Close();
                result = true;
            }
            catch (Exception)
            {
                result = false;
            }
            return result;
        }

        // 长度不够给 字符串添加字符 chr
        public string MyStringLen(string s, int strLen = 10, char chr = '0')
        {
            // Left-pads s with chr up to strLen, so "42" becomes "0000000042" with the defaults.
            // Text already that long or longer is returned unchanged, never cut.
            string result;
            try
            {
                if (Strings.Len(s) >= strLen)
                {
                    result = s;
                }
                else
                {
                    // Prefixing a full run of strLen fill characters and keeping the rightmost
                    // strLen gives exactly the needed padding. A null s counts as length 0 and
                    // gives only fill characters.
                    result = Strings.Right(new string(chr, strLen) + s, strLen);
                }
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        //　将任何字符串计算成长度为32位的md5串
        public string GetStrMD5(string str)
        {
            // Unlike MD5psw there is no exception handling here. The result is 32 uppercase hex
            // characters.
            MD5 md5 = (MD5)CryptoConfig.CreateFromName("MD5");
            UnicodeEncoding unicode = new UnicodeEncoding();
            byte[] arrayBytes = unicode.GetBytes(Strings.Trim(str));
            byte[] hashValue = md5.ComputeHash(arrayBytes);
            return BitConverter.ToString(hashValue).Replace("-", "");
        }

        // 返回应用程序路径
        public string AppPath(bool youHouZhui = true)
        {
            // A true flag returns the AppDomain's ApplicationBase and a false flag returns
            // Application.StartupPath. Both normally name the executable's folder, and
            // ApplicationBase normally ends with a directory separator. GetAppPath has the same
            // body.
            string result;
            try
            {
                if (youHouZhui)
                {
                    result = AppDomain.CurrentDomain.SetupInformation.ApplicationBase;
                }
                else
                {
                    result = Application.StartupPath;
                }
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        // 格式化前面n个字符
        public string MyFormatStr(string s, int lLen = 4)
        {
            // Fixes s to exactly lLen characters: shorter text is padded on the right with spaces
            // ("ab" becomes "ab  "), and longer text is cut ("abcdef" becomes "abcd").
            string result;
            try
            {
                int getLen = Strings.Len(s);
                if (getLen < lLen)
                {
                    result = s + Strings.Space(lLen - getLen);
                }
                else
                {
                    result = Strings.Left(s, lLen);
                }
            }
            catch (Exception)
            {
                result = Strings.Space(lLen);
            }
            return result;
        }

        // 记录错误
        public bool MsgErrorlog(string s, bool IsOnlyShow = false)
        {
            // Either shows s in a message box or appends it to bin\Errorlog.txt under the
            // application base, creating the file first when it is missing. No line break is
            // added, so callers must include their own separators between entries. Returns false
            // if showing or writing fails.
            bool result;
            try
            {
                if (IsOnlyShow)
                {
                    Interaction.MsgBox(s, MsgBoxStyle.OkOnly, "温馨提示");
                }
                else
                {
                    // The log path starts from GetAppPath(true), the application base folder,
                    // whatever the current directory is.
                    string fileName = this.GetAppPath(true) + "\\bin\\Errorlog.txt";
                    if (!WelteTor.My.MyProject.Computer.FileSystem.FileExists(fileName))
                    {
                        WelteTor.My.MyProject.Computer.FileSystem.WriteAllText(fileName, string.Empty, false);
                    }
                    WelteTor.My.MyProject.Computer.FileSystem.WriteAllText(fileName, s, true);
                }
                result = true;
            }
            catch (Exception)
            {
                result = false;
            }
            return result;
        }

        // 返回应用程序路径
        public string GetAppPath(bool youHouZhui = true)
        {
            string result;
            try
            {
                if (youHouZhui)
                {
                    result = AppDomain.CurrentDomain.SetupInformation.ApplicationBase;
                }
                else
                {
                    result = Application.StartupPath;
                }
            }
            catch (Exception)
            {
                result = "";
            }
            return result;
        }

        /// <summary>
        /// Returns the first table whose TableName equals dtName exactly, case-sensitive, or null
        /// when none does. The list is only read.
        /// </summary>
        public DataTable FindTables(ref List<DataTable> tables, string dtName)
        {
            DataTable result = null;
            int endindex = tables.Count - 1;
            for (int x = 0; x <= endindex; x++)
            {
                if (Operators.CompareString(tables[x].TableName, dtName, false) == 0)
                {
                    result = tables[x];
                    break;
                }
            }
            return result;
        }

        /// <summary>
        /// Adds up every numeric value in the listed column indexes across all rows, including the
        /// new-row placeholder, whose empty cells are skipped. Called without cols, cols.Count()
        /// throws inside the try and the result is 0. An out-of-range column index also returns 0.
        /// </summary>
        public double SumGrid(DataGridView g, int[] cols = null)
        {
            double result;
            try
            {
                int colCount = cols.Count() - 1;
                double dblRet = 0.0;
                int endindex = g.Rows.Count - 1;
                for (int nd = 0; nd <= endindex; nd++)
                {
                    for (int i = 0; i <= colCount; i++)
                    {
                        if (Versioned.IsNumeric(g.Rows[nd].Cells[cols[i]].Value))
                            dblRet += Conversions.ToDouble(g.Rows[nd].Cells[cols[i]].Value);
                    }
                }
                result = dblRet;
            }
            catch (Exception)
            {
                result = 0.0;
            }
            return result;
        }

        /// <summary>
        /// Asks WMI on the local machine for Win32_Processor.AddressWidth and returns it, for
        /// example 64. With several processors the last one read wins. Any failure, or a query with
        /// no results (int.Parse of an empty string throws), returns 32.
        /// </summary>
        public int GetOSBit()
        {
            int result;
            try
            {
                string val = string.Empty;
                ConnectionOptions connOption = new ConnectionOptions();
                ManagementScope mscope = new ManagementScope("\\\\localhost", connOption);
                ObjectQuery oQuery = new ObjectQuery("select AddressWidth from Win32_Processor");
                ManagementObjectSearcher mos = new ManagementObjectSearcher(mscope, oQuery);
                foreach (ManagementObject mo in mos.Get())
                {
                    val = mo["AddressWidth"].ToString();
                }
                result = int.Parse(val);
            }
            catch (Exception)
            {
                result = 32;
            }
            return result;
        }

        /// <summary>
        /// Finds the first row whose idColIndex cell equals idvalue under VB comparison, so a cell
        /// holding the text "7" also matches 7, and sets that row's valueColIndex cell. Later
        /// matches are untouched, and nothing happens when no row matches. Exceptions such as a bad
        /// column index reach the caller.
        /// </summary>
        public void SetCellValue(DataGridView g, int idColIndex, int idvalue, int valueColIndex, int SetValue)
        {
            int endIndex = g.Rows.Count - 1;
            for (int row = 0; row <= endIndex; row++)
            {
                if (Operators.ConditionalCompareObjectEqual(g.Rows[row].Cells[idColIndex].Value, idvalue, false))
                {
                    g.Rows[row].Cells[valueColIndex].Value = SetValue;
                    break;
                }
            }
        }
    }
}

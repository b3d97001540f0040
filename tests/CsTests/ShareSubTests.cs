/*
 * Tests ShareSub's helpers: money formatting and Chinese capital amounts, grid and tree-grid
 * column setup, tree views, grid editing, grids and spreadsheet sheets turned into tables,
 * formulas, hashes, strings, files, processes and combo boxes. Tests that need controls derive
 * from OnAForm, which shows a new 600 by 400 form before each test and disposes of it after. As a
 * result, docked controls get real handles and sizes. The process and chmod tests assume a
 * Unix-like machine with /bin/echo and /bin/sh.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AdvancedDataGridView;
using DataGridViewNewColumn.DataGridViewPrassBar;
using NUnit.Framework;
using WelteTor;

namespace CsTests
{
    /// <summary>Each test works on controls of a shown form.</summary>
    public abstract class OnAForm
    {
        /// <summary>
        /// NUnit by default runs every test of a fixture on one instance, so this ShareSub is
        /// shared by all of them.
        /// </summary>
        protected readonly ShareSub sub = new ShareSub();
        protected Form form;

        /// <summary>
        /// Showing the form creates handles and lays out docked controls, so the width-sharing code
        /// measures a real grid.
        /// </summary>
        [SetUp]
        public void ShowForm() { form = new Form { Width = 600, Height = 400 }; form.Show(); }

        [TearDown]
        public void CloseForm() => form.Dispose();

        protected T Add<T>(T control) where T : Control
        {
            // A docked control fills the form, so the width tests compare against g.Width rather
            // than against fixed numbers.
            control.Dock = DockStyle.Fill;
            form.Controls.Add(control);
            return control;
        }

        protected DataGridView Grid(params object[][] rows)
        {
            // With no new-row line, Rows.Count counts only the rows given here.
            var g = Add(new DataGridView { AllowUserToAddRows = false });
            // The column count is that of the longest row; cells of shorter rows stay null.
            g.ColumnCount = rows.Max(r => r.Length);
            foreach (var r in rows) g.Rows.Add(r);
            return g;
        }
    }

    public class NumberTests
    {
        readonly ShareSub sub = new ShareSub();

        [Test]
        public void MyFormatDropsTinyFractionsAndGroups()
        {
            // By these asserts MyFormat defaults to two decimals with grouping, and a fraction
            // that rounds to zero is dropped along with its point, as 12.004 gives "12".
            Assert.That(sub.MyFormat(1234.5), Is.EqualTo("1,234.50"));
            Assert.That(sub.MyFormat(12.004), Is.EqualTo("12"));
            Assert.That(sub.MyFormat(3.14159, 2, true, false), Is.EqualTo("3.14"));
            // Turning the third argument to false removes the grouping.
            Assert.That(sub.MyFormat(1234.5, 2, false, false), Is.EqualTo("1234.50"));
        }

        [Test]
        public void DxNumberWritesCapitals()
        {
            // Amounts are written in capital numerals with yuan, jiao and fen, and 整 closes any
            // amount that has no fen. A run of zeros inside a number gives a single 零, as 1005.07
            // shows with one 零 before the five and one before the seven fen. An empty group of
            // four digits between 亿 and 万 also gives 零. An amount under one yuan omits 元 unless it
            // rounds to zero.
            Assert.That(sub.DxNumber(100), Is.EqualTo("壹佰元整"));
            Assert.That(sub.DxNumber(-12.5), Is.EqualTo("负壹拾贰元伍角整"));
            Assert.That(sub.DxNumber(1.234), Is.EqualTo("壹元贰角叁分"), "rounded to cents");
            Assert.That(sub.DxNumber(0.001), Is.EqualTo("零元整"));
            Assert.That(sub.DxNumber(100000000), Is.EqualTo("壹亿元整"));
            Assert.That(sub.DxNumber(300000000.5), Is.EqualTo("叁亿元伍角整"));
            Assert.That(sub.DxNumber(100010000), Is.EqualTo("壹亿零壹万元整"));
            Assert.That(sub.DxNumber(0.5), Is.EqualTo("伍角整"));
            Assert.That(sub.DxNumber(0.06), Is.EqualTo("陆分"));
            Assert.That(sub.DxNumber(1005.07), Is.EqualTo("壹仟零伍元零柒分"));
            Assert.That(sub.DxNumber(1e14), Does.StartWith("数字太大"));
        }

        [Test]
        public void ValueAddedTax()
        {
            // 109 gives 9 only with a default rate of 9%, because 109 × 0.09 / 1.09 = 9; in the
            // same way, 113 at 13% gives 13.
            Assert.That(sub.getZZS(109), Is.EqualTo(9).Within(1e-9));
            Assert.That(sub.getZZS(113, 0.13), Is.EqualTo(13).Within(1e-9));
            // The rate comes back from the amount and the tax as 9 / (109 − 9) = 0.09; for an
            // amount of 0 the assert expects 100.
            Assert.That(sub.GetZZSshuilv(109, 9), Is.EqualTo(0.09).Within(1e-9));
            Assert.That(sub.GetZZSshuilv(0, 5), Is.EqualTo(100));
        }
    }

    public class ColumnTests : OnAForm
    {
        [Test]
        public void GridColumnsTakeHeadersTypesAndShareTheWidth()
        {
            var g = Add(new DataGridView());
            // By the asserts, type codes 1 and 2 give a progress-bar column and a check-box
            // column. The widths act as shares of the grid: 200 is twice 100. A share of 2 leaves
            // a column too narrow, so it ends hidden, and column 0 ends read-only.
            sub.SetGridColumns(g, new[] { "名称", "进度", "完成", "删" }, new[] { 100, 200, 100, 2 }, 3, false, new[] { 0 }, new byte[] { 0, 1, 2, 5 }, new byte[] { 0, 1, 2 });
            Assert.That(g.Columns.Cast<DataGridViewColumn>().Select(c => c.HeaderText), Is.EqualTo(new[] { "名称", "进度", "完成", "删" }));
            Assert.That(g.Columns[1], Is.InstanceOf<DataGridViewProgressBarColumn>());
            Assert.That(g.Columns[2], Is.InstanceOf<DataGridViewCheckBoxColumn>());
            Assert.That(g.Columns[1].Width, Is.EqualTo(2 * g.Columns[0].Width).Within(1));
            Assert.That(g.Columns[3].Visible, Is.False, "a column too narrow is hidden");
            Assert.That(g.Columns[0].ReadOnly, Is.True);
            Assert.That(g.Columns[1].DefaultCellStyle.Alignment, Is.EqualTo(DataGridViewContentAlignment.MiddleCenter));
            // Hidden columns are left out of the widths unless the second argument is false.
            Assert.That(sub.GetGridColWidths(g), Has.Length.EqualTo(3));
            Assert.That(sub.GetGridColWidths(g, false), Has.Length.EqualTo(4));
        }

        [Test]
        public void TreeGridColumnsStartWithTheTreeColumn()
        {
            var g = Add(new TreeGridView());
            // Column 0 becomes the tree column, and equal shares give equal widths.
            sub.SetTreeGridColumns(g, new[] { "项目", "进度" }, new[] { 1, 1 }, 3, false, null, new byte[] { 0, 1 });
            Assert.That(g.Columns[0], Is.InstanceOf<TreeGridColumn>());
            Assert.That(g.Columns[1], Is.InstanceOf<DataGridViewProgressBarColumn>());
            Assert.That(g.Columns[0].Width, Is.EqualTo(g.Columns[1].Width));
        }

        [Test]
        public void WidthsFillTheGrid()
        {
            var g = Grid(new object[] { "a", "b" });
            sub.SetGridColumnsWidth(g, 3, new[] { 100, 300 });
            Assert.That(g.Columns[1].Width, Is.EqualTo(3 * g.Columns[0].Width).Within(2));
            // Shares of 100 and 300 split the width left of the row headers 1:3, minus about 3
            // pixels; the tolerances absorb the rounding.
            Assert.That(g.Columns[0].Width + g.Columns[1].Width, Is.EqualTo(g.Width - g.RowHeadersWidth - 3).Within(3));
        }
    }

    public class TreeTests : OnAForm
    {
        /// <summary>
        /// Builds three levels: n1 holds n11, which in turn holds n111, and n1 also holds n12,
        /// while n2 stands alone. Only n12 and n2 are checked, so results over checked nodes differ
        /// from results over all nodes.
        /// </summary>
        TreeView Tree()
        {
            var tree = Add(new TreeView { CheckBoxes = true });
            var a = tree.Nodes.Add("n1", "一标段");
            a.Nodes.Add("n11", "一号楼").Nodes.Add("n111", "基础");
            a.Nodes.Add("n12", "二号楼").Checked = true;
            tree.Nodes.Add("n2", "二标段").Checked = true;
            return tree;
        }

        [Test]
        public void FindsNodesByName()
        {
            var tree = Tree();
            // The search reaches nodes at any depth by Name; a null collection gives null instead
            // of throwing.
            Assert.That(sub.FindNode(tree, "n111").Text, Is.EqualTo("基础"));
            Assert.That(sub.FindNode(tree, "n9"), Is.Null);
            Assert.That(sub.NodesFindNode(null, "n1"), Is.Null);
        }

        [Test]
        public void KeysAndNodesOfTheWholeTree()
        {
            var tree = Tree();
            // Each key is a node's name without its leading "n". Keys are listed depth-first,
            // parents before children, and wrapped in parentheses.
            Assert.That(sub.GetTreeNodeKey(tree), Is.EqualTo("(1,11,111,12,2)"));
            Assert.That(sub.GetTreeCheckNodeKey(tree), Is.EqualTo("(12,2)"));
            Assert.That(sub.GetTreeNode(tree).Select(n => n.Name), Is.EqualTo(new[] { "n1", "n11", "n111", "n12", "n2" }));
            // An empty tree gives null nodes, yet an empty string of checked keys.
            Assert.That(sub.GetTreeNode(Add(new TreeView())), Is.Null);
            Assert.That(sub.GetTreeCheckNodeKey(Add(new TreeView())), Is.EqualTo(""));
        }

        [Test]
        public void TreeToDtListsIdTextLevelAndParent()
        {
            var dt = new DataTable();
            // The list mixes an ASCII comma, a full-width comma and spaces, and all of them must
            // separate the four names.
            sub.SetDtCols(ref dt, "id, text，level,pid");
            sub.TreeToDt(Tree(), ref dt);
            // Each row holds key, text, depth counted from 0, and the parent's key, which is -1
            // for a top node.
            Assert.That(dt.Rows.Cast<DataRow>().Select(r => string.Join("|", r.ItemArray)),
                Is.EqualTo(new[] { "1|一标段|0|-1", "11|一号楼|1|1", "111|基础|2|11", "12|二号楼|1|1", "2|二标段|0|-1" }));
        }
    }

    public class GridEditTests : OnAForm
    {
        [Test]
        public void InsertedRowsTakeTheSelectedRowsLook()
        {
            var g = Grid(new object[] { "a" }, new object[] { "b" }, new object[] { "c" });
            g.Rows[1].Height = 40;
            g.Rows[2].Height = 60;
            // The new blank row goes above the current row and copies its height: row 1 is 40
            // high, so the new row 1 is 40 and "b" moves down to row 2.
            g.CurrentCell = g.Rows[1].Cells[0];
            sub.InsertGridRows(g);
            Assert.That(g.Rows.Count, Is.EqualTo(4));
            Assert.That(g.Rows[1].Cells[0].Value, Is.Null);
            Assert.That(g.Rows[1].Height, Is.EqualTo(40));
            Assert.That(g.Rows[2].Cells[0].Value, Is.EqualTo("b"));
            // The current cell is now on "c", the last row at 60, and the insert still works
            // there, giving a new row 3 of 60.
            g.CurrentCell = g.Rows[3].Cells[0];
            sub.InsertGridRows(g);
            Assert.That(g.Rows.Count, Is.EqualTo(5), "the last row too");
            Assert.That(g.Rows[3].Height, Is.EqualTo(60));
        }

        [Test]
        public void DeletesSelectedRowsAndSumsSelectedCells()
        {
            var g = Grid(new object[] { "a", 1.5 }, new object[] { "b", "x" }, new object[] { "c", 2 });
            g.MultiSelect = true;
            g.ClearSelection();
            g.CurrentCell = g.Rows[0].Cells[1];
            g.Rows[1].Cells[1].Selected = true;
            g.Rows[2].Cells[1].Selected = true;
            // The text "x" is skipped, so 1.5 + 2 = 3.5; SumGrid over column 1 adds up the same
            // cells across every row.
            Assert.That(sub.SumCellVall(g), Is.EqualTo(3.5));
            Assert.That(sub.GetSelectedRows(g).OrderBy(i => i), Is.EqualTo(new[] { 0, 1, 2 }));
            Assert.That(sub.SumGrid(g, new[] { 1 }), Is.EqualTo(3.5));
            Assert.That(sub.SumGrid(g), Is.EqualTo(0), "no columns named");
            g.ClearSelection();
            // The current cell stays in row 0, yet only row 1 is deleted, so deletion follows the
            // selected cells.
            g.Rows[1].Cells[0].Selected = true;
            sub.DelGridRows(g);
            Assert.That(g.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value), Is.EqualTo(new[] { "a", "c" }));
            g.CurrentCell = null;
            // With no current cell the result is null, not an empty array.
            Assert.That(sub.GetSelectedRows(g), Is.Null);
        }

        [Test]
        public void SetsCellByIdAndShowsTables()
        {
            var g = Grid(new object[] { 5, 0 }, new object[] { 6, 0 });
            // The call finds the row whose column 0 holds 6 and sets that row's column 1 to 9.
            sub.SetCellValue(g, 0, 6, 1, 9);
            Assert.That(g.Rows[1].Cells[1].Value, Is.EqualTo(9));
            var dt = new DataTable();
            sub.SetDtCols(ref dt, "编号,名称");
            dt.Rows.Add(1, "桩基");
            var shown = Add(new DataGridView());
            // The first call builds the columns from the table's names, and a second call only
            // appends the rows again.
            sub.ShowDtToGrid(dt, shown);
            Assert.That(shown.Columns[1].HeaderText, Is.EqualTo("名称"));
            Assert.That(shown.Rows[0].Cells[1].Value, Is.EqualTo("桩基"));
            sub.ShowDtToGrid(dt, shown);
            Assert.That(shown.ColumnCount, Is.EqualTo(2), "a grid with columns gets none again");
            Assert.That(shown.Rows[1].Cells[1].Value, Is.EqualTo("桩基"));
        }
    }

    public class GridToTableTests : OnAForm
    {
        [Test]
        public void VisibleCellsBecomeATable()
        {
            var g = Add(new DataGridView { AllowUserToAddRows = false });
            // The header "名 称" holds a space, type code 2 makes column 2 a check box, and no
            // widths are given.
            sub.SetGridColumns(g, new[] { "名 称", "金额", "完成", "隐" }, null, 3, false, null, new byte[] { 0, 0, 2, 0 });
            g.Rows.Add("甲", 1234.5, true, "x");
            g.Rows.Add("乙", 2, false, "y");
            g.Columns[3].Visible = false;
            g.Rows[1].Visible = false;
            // With the first flag true, the hidden column and the hidden row are skipped. The
            // space is dropped from the header, column 1 is formatted as 1,234.50, and a ticked
            // box becomes √.
            var dt = sub.SetGridToDataTable(g, true, false, null, new[] { 1 });
            Assert.That(dt.Columns.Cast<DataColumn>().Select(c => c.ColumnName), Is.EqualTo(new[] { "名称", "金额", "完成" }));
            Assert.That(dt.Rows.Cast<DataRow>().Select(r => string.Join("|", r.ItemArray)), Is.EqualTo(new[] { "甲|1,234.50|√" }));
            // With the first flag false, the named columns come out in the order given, 3 then 0,
            // and hidden cells are included.
            var used = sub.SetGridToDataTable(g, false, false, new[] { 3, 0 });
            Assert.That(used.Rows.Cast<DataRow>().Select(r => string.Join("|", r.ItemArray)), Is.EqualTo(new[] { "x|甲", "y|乙" }));
        }

        [Test]
        public void TreeRowsAreIndentedByLevel()
        {
            var g = Add(new TreeGridView { AllowUserToAddRows = false });
            sub.SetTreeGridColumns(g, new[] { "项目", "进度" }, null, 3, false, null, new byte[] { 0, 1 });
            var top = g.Nodes.Add("一标段", 50);
            top.Nodes.Add("一号楼", 20).Nodes.Add("基础", 100);
            g.Nodes.Add("二标段", 0);
            // The third row is 基础, which sits at level 3 under 一号楼.
            Assert.That(g.GetNodeForRow(2).Level, Is.EqualTo(3));
            var dt = sub.SetGridToDataTable(g, true, true);
            // Names are indented by 4 × (level − 1) + 1 spaces, giving 1, 5 and 9, and progress
            // values gain a percent sign.
            Assert.That(dt.Rows.Cast<DataRow>().Select(r => string.Join("|", r.ItemArray)),
                Is.EqualTo(new[] { " 一标段|50%", "     一号楼|20%", "         基础|100%", " 二标段|0%" }));
        }

        [Test]
        public void GridWithoutColumnsGivesNothing()
        {
            // A grid with no columns gives null, not an empty table.
            Assert.That(sub.SetGridToDataTable(Add(new DataGridView())), Is.Null);
        }

        [Test]
        public void SpreadsheetRowsFillTheGrid()
        {
            var xl = new ExcelStandIn.Application();
            var sheet = xl.Workbooks.add().Worksheets.add();
            // Row 1 holds headers, and row 3 has an empty third cell.
            sheet.Cells[1, 1] = "名称"; sheet.Cells[1, 2] = "数量"; sheet.Cells[1, 3] = "单位";
            sheet.Cells[2, 1] = "柱"; sheet.Cells[2, 2] = 3; sheet.Cells[2, 3] = "根";
            sheet.Cells[3, 1] = "梁"; sheet.Cells[3, 2] = 4;
            var g = Add(new DataGridView { AllowUserToAddRows = false, ColumnCount = 2 });
            // Reading starts at sheet row 2 and fills the grid's two columns from the first two
            // sheet columns, ending at the last row that has values.
            sub.ExcelToGrid(sheet, g, 2);
            Assert.That(g.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value + "|" + r.Cells[1].Value), Is.EqualTo(new[] { "柱|3", "梁|4" }));
            g.Rows.Clear();
            // This time reading starts at row 1 and stops after row 2, and "3,1" sends sheet
            // columns 3 and 1, in that order, into the grid's columns.
            sub.ExcelToGrid(sheet, g, 1, 2, "3,1");
            Assert.That(g.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value + "|" + r.Cells[1].Value), Is.EqualTo(new[] { "单位|名称", "根|柱" }));
        }
    }

    public class FormulaTests
    {
        readonly ShareSub sub = new ShareSub();

        [Test]
        public void FormulasAcceptWrittenSignsAndRefuseText()
        {
            // A thousands comma and full-width brackets are accepted, while a word or an
            // unbalanced bracket gives null.
            Assert.That(sub.GGs("1,000*（2+1）"), Is.EqualTo(3000));
            Assert.That(sub.GGs("2*长"), Is.Null);
            Assert.That(sub.GGs("2*(1"), Is.Null);
            // The result 8 equals 2×3 plus 4÷2, the two lines added together.
            Assert.That(sub.GGsByNorm("2×3\r\n4÷2"), Is.EqualTo(8));
            // Although "1..2" holds no Chinese, it gives true, while a well-formed formula gives
            // false.
            Assert.That(sub.InChinese("1..2"), Is.True);
            Assert.That(sub.InChinese("(1+2)*3.5"), Is.False);
        }
    }

    public class HashStringFileTests : OnAForm
    {
        [Test]
        public void Hashes()
        {
            var file = Path.GetTempFileName();
            File.WriteAllText(file, "abc");
            // A file's digest comes back in lowercase hex, and a missing file gives an empty
            // string.
            Assert.That(sub.GetMD5(file), Is.EqualTo("900150983cd24fb0d6963f7d28e17f72"));
            Assert.That(sub.GetMD5(file + ".none"), Is.EqualTo(""));
            // String digests come back in uppercase hex; MD5psw places dashes between the bytes.
            Assert.That(sub.GetStrMD5(" abc "), Is.EqualTo("CE1473CF80C6B3FDA8E3DFC006ADC315"));
            Assert.That(sub.MD5psw("abc"), Is.EqualTo("CE-14-73-CF-80-C6-B3-FD-A8-E3-DF-C0-06-AD-C3-15"));
        }

        [Test]
        public void StringsAndArrays()
        {
            Assert.That(sub.ConvertArrayToStr(new[] { "a", "b" }, ";"), Is.EqualTo("a;b"));
            Assert.That(sub.ConvertArrayToStr(null), Is.EqualTo(""));
            // Only letters, digits, underscore and dot survive.
            Assert.That(sub.onlyEnAndNum("工a_1.号"), Is.EqualTo("a_1."));
            Assert.That(sub.onlyNum("第12号3"), Is.EqualTo("123"));
            // Duplicates are removed and the first occurrences keep their order.
            Assert.That(sub.DeleteStrRpeat(new[] { "a", "b", "a" }), Is.EqualTo(new[] { "a", "b" }));
            Assert.That(sub.DeleteIntRpeat(new[] { 3, 3, 1 }), Is.EqualTo(new[] { 3, 1 }));
            // Going by both asserts, each piece holds one character fewer than the width: a width
            // of 3 gives pieces of 2 and a width of 4 gives pieces of 3, whether the letters are
            // Chinese or Latin.
            Assert.That(sub.CharAddCrlf("工程款ab", 3, "|"), Is.EqualTo("工程|款a|b"));
            Assert.That(sub.CharAddCrlf("钢筋混凝土工程", 4, "|"), Is.EqualTo("钢筋混|凝土工|程"), "a break once the count reaches the width");
            // Padding uses leading zeros up to the length, and a longer string is left as it is.
            Assert.That(sub.MyStringLen("42", 5), Is.EqualTo("00042"));
            Assert.That(sub.MyStringLen("123456", 5), Is.EqualTo("123456"));
            // Strings are padded with spaces or cut to four characters.
            Assert.That(sub.MyFormatStr("ab"), Is.EqualTo("ab  "));
            Assert.That(sub.MyFormatStr("abcdef"), Is.EqualTo("abcd"));
            Assert.That(sub.IntInArr(new[] { 1, 2 }, 2), Is.True);
            Assert.That(sub.IntInArr(null, 2), Is.False);
            var dt = new DataTable("t");
            sub.SetDtCols(ref dt, "a,b");
            dt.Rows.Add("1", "2");
            Assert.That(sub.DeserializeDataTable(sub.SerializeDataTableXml(dt)).Rows[0]["b"], Is.EqualTo("2"));
            // An empty string gives null.
            Assert.That(sub.DeserializeDataTable(""), Is.Null);
            var tables = new System.Collections.Generic.List<DataTable> { new DataTable("x"), dt };
            Assert.That(sub.FindTables(ref tables, "t"), Is.SameAs(dt));
        }

        [Test]
        public void RichTextGoesToAFileAndBack()
        {
            var file = Path.GetTempFileName();
            // The file is deleted so that the first save has to create it.
            File.Delete(file);
            var box = Add(new RichTextBox { Text = "Site notes" });
            Assert.That(sub.SaveRichboxToWord(box, file), Is.True);
            var back = Add(new RichTextBox());
            Assert.That(sub.ReadWordToRichbox(back, file), Is.True);
            Assert.That(back.Text.Trim(), Is.EqualTo("Site notes"));
            box.Text = "Second";
            sub.SaveRichboxToWord(box, file);
            sub.ReadWordToRichbox(back, file);
            Assert.That(back.Text.Trim(), Is.EqualTo("Second"), "a save replaces the file");
            Assert.That(sub.ReadWordToRichbox(back, file + ".none"), Is.False);
        }

        [Test]
        public void FilesAndProcesses()
        {
            var file = Path.GetTempFileName();
            File.WriteAllText(file, "12345");
            Assert.That(sub.GetfileLength(file), Is.EqualTo(5));
            Assert.That(sub.GetfileLength(file + ".none"), Is.EqualTo(0));
            Assert.That(sub.FileIsReady(file), Is.True);
            // A handle opened with FileShare.None makes the file count as not ready until it
            // closes.
            using (File.Open(file, FileMode.Open, FileAccess.Read, FileShare.None))
                Assert.That(sub.FileIsReady(file), Is.False, "still open elsewhere");
            // "/C " is put before the command, and /bin/echo simply prints it back.
            Assert.That(sub.ExecuteCmd("hi", "/bin/echo"), Is.EqualTo("/C hi\n"));
            // /bin/sh cannot run "/C hi", so the only output left is its error text, which
            // mentions /C.
            Assert.That(sub.ExecuteCmd("hi", "/bin/sh"), Does.Contain("/C"), "its error output when it prints nothing else");
            var noisy = Path.GetTempFileName();
            // The script writes 200000 bytes to standard error, more than a pipe buffer holds,
            // before it prints "done". If the output were read before the error stream was
            // drained, the script would block, and the ten-second wait catches that.
            File.WriteAllText(noisy, "#!/bin/sh\nhead -c 200000 /dev/zero >&2\necho done\n");
            System.Diagnostics.Process.Start("chmod", "+x " + noisy).WaitForExit();
            var run = System.Threading.Tasks.Task.Run(() => sub.ExecuteCmd("hi", noisy));
            Assert.That(run.Wait(10000), Is.True, "much error output does not hold the command up");
            // Only standard output is returned when it holds anything.
            Assert.That(run.Result, Is.EqualTo("done\n"));
            Assert.That(sub.AppPath(), Is.EqualTo(AppDomain.CurrentDomain.BaseDirectory));
            Assert.That(sub.GetOSBit(), Is.EqualTo(Environment.Is64BitOperatingSystem ? 64 : 32));
        }

        [Test]
        public void ErrorsAreLoggedUnderBin()
        {
            var log = sub.GetAppPath() + "bin/Errorlog.txt";
            // The bin folder may not exist under the test run's base folder; deleting the log
            // gives the test a fresh start.
            Directory.CreateDirectory(Path.GetDirectoryName(log));
            File.Delete(log);
            Assert.That(sub.MsgErrorlog("错一"), Is.True);
            Assert.That(sub.MsgErrorlog("错二"), Is.True);
            // Messages are appended with no separator or line break between them.
            Assert.That(File.ReadAllText(log), Is.EqualTo("错一错二"));
        }

        [Test]
        public void ComboHelpers()
        {
            var box = Add(new ComboBox());
            Assert.That(sub.FindComboxIndex(box, "楼"), Is.EqualTo(-1));
            sub.AddItemToCombox("一号楼", box);
            sub.AddItemToCombox("二号楼", box);
            // Adding an item that is already there does nothing.
            sub.AddItemToCombox("一号楼", box);
            Assert.That(box.Items.Cast<object>(), Is.EqualTo(new[] { "一号楼", "二号楼" }));
            // By default any part of an item's text matches; with false, only the whole text does.
            Assert.That(sub.FindComboxIndex(box, "二"), Is.EqualTo(1));
            Assert.That(sub.FindComboxIndex(box, "二", false), Is.EqualTo(-1));
            Assert.That(sub.FindComboxIndex(box, "二号楼", false), Is.EqualTo(1));
        }
    }
}

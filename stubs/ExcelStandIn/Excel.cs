// A stand-in for the spreadsheet program (Excel / WPS ET), which has no COM server on this machine:
// CreateObject("Excel.Application") or ("ET.Application") makes this class. It only keeps what the
// program gives it: the workbooks and sheets, their cells, the format of rows, columns and ranges, merges
// and the page setup, so they can be read back. While it is visible it writes its sheets as tab-separated
// text to excel-stand-in.txt in the temp folder (Application.TextFile).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;

namespace ExcelStandIn
{
    [ProgId("Excel.Application")]
    public class Application
    {
        public static readonly string TextFile = Path.Combine(Path.GetTempPath(), "excel-stand-in.txt");
        bool visible;
        public Application() { Workbooks = new Workbooks(this); }
        public Workbooks Workbooks { get; }
        public object Calculation { get; set; }
        public object CalculateBeforeSave { get; set; }
        public bool Visible { get { return visible; } set { visible = value; Changed(); } }

        internal void Changed()
        {
            if (!visible) return;
            var text = new StringBuilder();
            foreach (var sheet in Workbooks.SelectMany(b => b.Worksheets))
            {
                text.AppendLine("[" + sheet.Name + "]");
                int rows = sheet.Values.Keys.Select(k => k.Item1).DefaultIfEmpty(0).Max();
                int cols = sheet.Values.Keys.Select(k => k.Item2).DefaultIfEmpty(0).Max();
                for (int r = 1; r <= rows; r++)
                    text.AppendLine(string.Join("\t", Enumerable.Range(1, cols).Select(c => Convert.ToString(sheet.Value(r, c)))));
            }
            File.WriteAllText(TextFile, text.ToString());
        }
    }

    [ProgId("ET.Application")]
    public class EtApplication : Application { }

    public class Workbooks : List<Workbook>
    {
        readonly Application app;
        internal Workbooks(Application app) { this.app = app; }
        public Workbook add() { var book = new Workbook(app); Add(book); return book; }
    }

    public class Workbook
    {
        /// <summary>
        /// A new workbook here has no sheets until add is called, unlike Excel, where Workbooks.Add
        /// gives a workbook with at least one sheet.
        /// </summary>
        internal Workbook(Application app) { Worksheets = new Worksheets(app); }
        public Worksheets Worksheets { get; }
    }

    public class Worksheets : List<Worksheet>
    {
        readonly Application app;
        internal Worksheets(Application app) { this.app = app; }
        public Worksheet add() { var sheet = new Worksheet(app, "Sheet" + (Count + 1)); Add(sheet); return sheet; }
    }

    public class Worksheet
    {
        internal const int MaxRow = 1048576, MaxColumn = 16384;
        internal readonly Application App;
        internal readonly Dictionary<Tuple<int, int>, object> Values = new Dictionary<Tuple<int, int>, object>();
        internal readonly Dictionary<string, Format> Formats = new Dictionary<string, Format>();
        public readonly List<string> Merged = new List<string>();
        internal Worksheet(Application app, string name) { App = app; Name = name; }
        public string Name { get; }
        public PageSetup PageSetup { get; } = new PageSetup();
        public Range Cells => new Range(this, 1, 1, MaxRow, MaxColumn);
        public Range Rows => new Range(this, 1, 1, MaxRow, MaxColumn, byRows: true);
        public Range Columns => new Range(this, 1, 1, MaxRow, MaxColumn, byColumns: true);
        public Range Range(Range from, Range to) =>
            new Range(this, Math.Min(from.Row, to.Row), Math.Min(from.Column, to.Column), Math.Max(from.LastRow, to.LastRow), Math.Max(from.LastColumn, to.LastColumn));

        internal object Value(int row, int column)
        {
            object value;
            return Values.TryGetValue(Tuple.Create(row, column), out value) ? value : null;
        }
        internal void SetValue(int row, int column, object value)
        {
            if (value is Range) value = ((Range)value).Value;
            Values[Tuple.Create(row, column)] = value;
            App.Changed();
        }
    }

    /// <summary>Formats kept for one address, whatever Range object reaches it.</summary>
    public class Format
    {
        public Font Font { get; } = new Font();
        public Borders Borders { get; } = new Borders();
        public object HorizontalAlignment, ColumnWidth, RowHeight, WrapText;
    }

    public class Font { public object Size { get; set; } public object Bold { get; set; } }
    public class Borders { public object LineStyle { get; set; } }

    public class PageSetup
    {
        public object PrintArea { get; set; }
        public object PrintTitleRows { get; set; }
        public object CenterHorizontally { get; set; }
        public object LeftMargin { get; set; }
        public object RightMargin { get; set; }
        public object TopMargin { get; set; }
        public object BottomMargin { get; set; }
        public object HeaderMargin { get; set; }
        public object FooterMargin { get; set; }
        public object Orientation { get; set; }
        public object CenterFooter { get; set; }
        public object RightFooter { get; set; }
    }

    public class Range
    {
        readonly Worksheet sheet;
        readonly bool byRows, byColumns;
        public Range(Worksheet sheet, int row, int column, int lastRow, int lastColumn, bool byRows = false, bool byColumns = false)
        {
            this.sheet = sheet; Row = row; Column = column; LastRow = lastRow; LastColumn = lastColumn;
            this.byRows = byRows; this.byColumns = byColumns;
        }
        public int Row { get; }
        public int Column { get; }
        internal int LastRow { get; }
        internal int LastColumn { get; }

        /// <summary>Rows(3), Rows("4:10"), Columns(2)</summary>
        public Range this[object index]
        {
            get
            {
                var parts = Convert.ToString(index).Split(':').Select(int.Parse).ToArray();
                int first = parts[0], last = parts[parts.Length - 1];
                if (byColumns) return new Range(sheet, 1, first, Worksheet.MaxRow, last);
                return new Range(sheet, first, 1, last, Worksheet.MaxColumn);
            }
        }

        /// <summary>Cells(row, column), counted from this range's first cell</summary>
        public object this[object row, object column]
        {
            get { int r = Row + Convert.ToInt32(row) - 1, c = Column + Convert.ToInt32(column) - 1; return new Range(sheet, r, c, r, c); }
            set { sheet.SetValue(Row + Convert.ToInt32(row) - 1, Column + Convert.ToInt32(column) - 1, value); }
        }

        /// <summary>
        /// Only the range's first cell is read or written, unlike Excel, where the Value of a
        /// multi-cell range is an array and setting it fills every cell.
        /// </summary>
        public object Value { get { return sheet.Value(Row, Column); } set { sheet.SetValue(Row, Column, value); } }
        public string Address =>
            (LastRow - Row == Worksheet.MaxRow - 1) ? "$" + Letters(Column) + ":$" + Letters(LastColumn)
            : (LastColumn - Column == Worksheet.MaxColumn - 1) ? "$" + Row + ":$" + LastRow
            : "$" + Letters(Column) + "$" + Row + (LastRow == Row && LastColumn == Column ? "" : ":$" + Letters(LastColumn) + "$" + LastRow);
        public Range EntireRow => new Range(sheet, Row, 1, LastRow, Worksheet.MaxColumn);

        Format Format
        {
            get
            {
                Format format;
                // Formats are kept by address text, so a format set through Columns(2) is not seen
                // through Cells(1, 2), unlike Excel, where formats belong to the cells themselves.
                if (!sheet.Formats.TryGetValue(Address, out format)) sheet.Formats[Address] = format = new Format();
                return format;
            }
        }
        public Font Font => Format.Font;
        public Borders Borders => Format.Borders;
        public object HorizontalAlignment { get { return Format.HorizontalAlignment; } set { Format.HorizontalAlignment = value; } }
        public object ColumnWidth { get { return Format.ColumnWidth; } set { Format.ColumnWidth = value; } }
        public object RowHeight { get { return Format.RowHeight; } set { Format.RowHeight = value; } }
        public object WrapText { get { return Format.WrapText; } set { Format.WrapText = value; } }
        /// <summary>
        /// The merge is only recorded; every cell keeps its value, unlike Excel, which keeps only
        /// the upper-left cell's value.
        /// </summary>
        public void Merge() { sheet.Merged.Add(Address); sheet.App.Changed(); }

        /// <summary>The last cell holding a value (What "*", by rows, searching back), or null.</summary>
        public Range Find(object What, object LookIn = null, object SearchOrder = null, object SearchDirection = null)
        {
            // Every argument is ignored and the whole sheet is searched whatever this range
            // covers, unlike Excel, which looks for What inside the range. The result agrees with
            // Excel only for "*" searched by rows, backwards.
            var last = sheet.Values.Where(v => v.Value != null && Convert.ToString(v.Value) != "").Select(v => v.Key)
                .OrderBy(k => k.Item1).ThenBy(k => k.Item2).LastOrDefault();
            return last == null ? null : new Range(sheet, last.Item1, last.Item2, last.Item1, last.Item2);
        }

        static string Letters(int column)
        {
            var s = "";
            for (; column > 0; column = (column - 1) / 26) s = (char)('A' + (column - 1) % 26) + s;
            return s;
        }
    }
}

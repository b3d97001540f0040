/*
 * Draws a grid cell's numeric value as a light green bar with the number and a percent sign
 * centred over it; the column exists so that each cell it adds is such a cell.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DataGridViewNewColumn.DataGridViewPrassBar
{
    /// <summary>A column whose cells draw their numeric value (0 to 100) as a bar.</summary>
    public class DataGridViewProgressBarColumn : DataGridViewColumn
    {
        public DataGridViewProgressBarColumn() : base(new DataGridViewProgressBarCell()) { }
    }

    public class DataGridViewProgressBarCell : DataGridViewTextBoxCell
    {
        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates cellState,
            object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            // The background and border are painted with an empty formatted value and without the
            // content foreground, so the cell's own text never shows under the bar.
            base.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, "", errorText, cellStyle, advancedBorderStyle, paintParts & ~DataGridViewPaintParts.ContentForeground);
            double percent;
            if (!double.TryParse(Convert.ToString(value), out percent)) return;
            // The bar is inset 2 pixels on each side and only its width is clamped to 0–100: a
            // value of 150 fills the bar while the label still reads 150%.
            var bar = new Rectangle(cellBounds.X + 2, cellBounds.Y + 2, (int)((cellBounds.Width - 4) * Math.Max(0, Math.Min(100, percent)) / 100), cellBounds.Height - 5);
            graphics.FillRectangle(Brushes.LightGreen, bar);
            TextRenderer.DrawText(graphics, percent + "%", cellStyle.Font, cellBounds, cellStyle.ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }
    }
}

// A stand-in for the chart control of System.Windows.Forms.DataVisualization, whose Mono build throws
// NotImplementedException and which no registry here serves for net48: only the members the program calls.
// It keeps the points of its series and prints them as bars scaled into the rectangle it is given, each
// with its label under it and its value above it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public class Chart : Control
    {
        public Chart() { Printing = new PrintingManager(this); }
        public List<ChartArea> ChartAreas { get; } = new List<ChartArea>();
        public SeriesCollection Series { get; } = new SeriesCollection();
        public PrintingManager Printing { get; }
    }

    public class ChartArea { }

    public class SeriesCollection : List<Series>
    {
        public Series Add(string name)
        {
            var series = new Series { Name = name };
            Add(series);
            return series;
        }
    }

    public class Series
    {
        public string Name { get; set; }
        public DataPointCollection Points { get; } = new DataPointCollection();
    }

    public class DataPoint
    {
        public string Label { get; set; }
        public double Value { get; set; }
    }

    public class DataPointCollection : List<DataPoint>
    {
        public void AddXY(object xValue, object yValue) => Add(new DataPoint { Label = Convert.ToString(xValue), Value = Convert.ToDouble(yValue) });
    }

    public class PrintingManager
    {
        readonly Chart chart;
        internal PrintingManager(Chart chart) { this.chart = chart; }

        /// <summary>Draws the series' points as bars into position, the largest value reaching the top.</summary>
        public void PrintPaint(Graphics graphics, Rectangle position)
        {
            var points = chart.Series.SelectMany(s => s.Points).ToList();
            var max = points.Select(p => p.Value).DefaultIfEmpty(0).Max();
            var line = chart.Font.GetHeight(graphics);
            var slot = position.Width / (float)Math.Max(points.Count, 1);
            var baseline = position.Bottom - line;
            var centred = new StringFormat { Alignment = StringAlignment.Center };
            for (var i = 0; i < points.Count; i++)
            {
                var x = position.X + i * slot;
                var height = max > 0 ? (float)(points[i].Value / max) * (baseline - position.Y - line) : 0;
                graphics.FillRectangle(Brushes.SteelBlue, x + slot / 4, baseline - height, slot / 2, height);
                graphics.DrawString(points[i].Value.ToString("#,0.##"), chart.Font, Brushes.Black, new RectangleF(x, baseline - height - line, slot, line), centred);
                graphics.DrawString(points[i].Label, chart.Font, Brushes.Black, new RectangleF(x, baseline, slot, line), centred);
            }
        }
    }
}

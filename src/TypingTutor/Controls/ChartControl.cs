/*
 * Draws a line chart in OnRender from three plain list properties. Because they are not dependency
 * properties, changing a list does not itself request a redraw, and DrawChart is the call that
 * invalidates the visual. Tick values map linearly between the first and last YItems, and labels
 * and points are spaced evenly across the plot width. Text goes through
 * CircularProgressBar.DrawCentredText.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Media;

namespace TypingTutor.Controls
{
    /// <summary>
    /// A line chart: YItems are the ticks of the value axis (first to last spans it), XItems the
    /// labels along the bottom, and DataItems the values, point i drawn over label i. DrawChart
    /// draws what has been set.
    /// </summary>
    public class ChartControl : FrameworkElement
    {
        private const double AxisMargin = 30;

        public List<string> XItems { get; set; } = new List<string>();

        public List<double> YItems { get; set; } = new List<double>();

        public List<double> DataItems { get; set; } = new List<double>();

        public void DrawChart()
        {
            InvalidateVisual();
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            // The transparent fill covers the whole control before any early return, so the
            // control is hit-testable even where nothing else is drawn.
            drawingContext.DrawRectangle(Brushes.Transparent, null, new Rect(0, 0, ActualWidth, ActualHeight));
            // The plot area leaves 30 at the left and bottom for labels and 10 at the top and
            // right, which is why every y below is offset by 10.
            double width = ActualWidth - AxisMargin - 10;
            double height = ActualHeight - AxisMargin - 10;
            if (width <= 0 || height <= 0 || YItems.Count < 1)
                return;

            double min = YItems.First();
            double max = YItems.Last();
            // Equal or descending first and last ticks would give a zero or negative span in the
            // divisions below. YItems { 5 } becomes the range 5 to 6.
            if (max <= min)
                max = min + 1;
            var gridPen = new Pen(Brushes.LightGray, 1);
            var axisPen = new Pen(Brushes.Gray, 1);
            double fontSize = 10;

            // value axis: one grid line and label per tick
            foreach (var y in YItems)
            {
                // With min 0, max 100 and height 200, the tick 25 gives py = 10 + 200 - 50 = 160.
                double py = 10 + height - (y - min) / (max - min) * height;
                drawingContext.DrawLine(gridPen, new Point(AxisMargin, py), new Point(AxisMargin + width, py));
                CircularProgressBar.DrawCentredText(this, drawingContext, y.ToString("0.##", CultureInfo.CurrentCulture), new Point(AxisMargin / 2, py), fontSize);
            }
            drawingContext.DrawLine(axisPen, new Point(AxisMargin, 10), new Point(AxisMargin, 10 + height));
            drawingContext.DrawLine(axisPen, new Point(AxisMargin, 10 + height), new Point(AxisMargin + width, 10 + height));

            // Spacing uses the longer list so that label i and point i share an x. With width 300
            // and 4 items, step is 100. A single item gives step 0 and sits at x = 30.
            int count = Math.Max(XItems.Count, DataItems.Count);
            double step = count > 1 ? width / (count - 1) : 0;
            for (int i = 0; i < XItems.Count; i++)
                CircularProgressBar.DrawCentredText(this, drawingContext, XItems[i], new Point(AxisMargin + i * step, 10 + height + AxisMargin / 2), fontSize);

            // Values are clamped to the tick range, so an out-of-range value is pinned to the top
            // or bottom edge instead of leaving the plot.
            var points = DataItems.Select((v, i) => new Point(AxisMargin + i * step, 10 + height - (Math.Max(min, Math.Min(max, v)) - min) / (max - min) * height)).ToList();
            var linePen = new Pen(Brushes.SteelBlue, 2);
            for (int i = 1; i < points.Count; i++)
                drawingContext.DrawLine(linePen, points[i - 1], points[i]);
            foreach (var point in points)
                drawingContext.DrawEllipse(Brushes.SteelBlue, null, point, 3, 3);
        }
    }
}

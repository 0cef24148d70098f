/*
 * Draws a round gauge sized to the smaller of its width and height: a face, a 270 degree scale arc
 * starting at -135, a needle set by CurrentValue against the scale top from GetScaleMax, and the
 * value printed below the centre. Any change to CurrentValue redraws it because the property is
 * registered with AffectsRender. The arc, circle point and text drawing come from
 * CircularProgressBar's helpers.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Media;

namespace TypingTutor.Controls
{
    /// <summary>
    /// A round gauge: a needle over a 270 degree scale and the value in figures. The scale's top is
    /// 100, or the next of 200, 500, 1000, 2000... that holds CurrentValue.
    /// </summary>
    public class MeterControl : FrameworkElement
    {
        public static readonly DependencyProperty CurrentValueProperty = DependencyProperty.Register("CurrentValue", typeof(double), typeof(MeterControl),
            new FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.AffectsRender));

        public double CurrentValue
        {
            get => (double)GetValue(CurrentValueProperty);
            set => SetValue(CurrentValueProperty, value);
        }

        private double GetScaleMax()
        {
            double max = 100;
            int step = 0;
            // The factors cycle 2, 2.5, 2 by step modulo 3. For 350, 100 becomes 200 and then 500,
            // and the loop stops, so the top is 500. Zero or negative values keep the top at 100.
            while (CurrentValue > max)
            {
                // 100, 200, 500, 1000, 2000, 5000...
                max *= step % 3 == 1 ? 2.5 : 2;
                step++;
            }
            return max;
        }

        protected override Size MeasureOverride(Size availableSize)
        {
            return CircularProgressBar.GetDefaultSize(availableSize, 80);
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            double size = Math.Min(ActualWidth, ActualHeight);
            // Below this size the gauge would be unreadable, so nothing is drawn.
            if (size <= 10)
                return;
            var center = new Point(ActualWidth / 2, ActualHeight / 2);
            double radius = size / 2 - 2;
            drawingContext.DrawEllipse(Brushes.WhiteSmoke, new Pen(Brushes.Gray, 1), center, radius, radius);
            drawingContext.DrawGeometry(null, new Pen(Brushes.SteelBlue, Math.Max(2, size / 20)), CircularProgressBar.GetArc(center, radius * 0.85, -135, 270));

            // The fraction is clamped to 0..1, so a negative value rests the needle at the start
            // of the scale. For example, 350 of 500 gives 0.7, and the needle angle is -135 + 189
            // = 54.
            double fraction = Math.Max(0, Math.Min(1, CurrentValue / GetScaleMax()));
            Point tip = CircularProgressBar.GetCirclePoint(center, radius * 0.75, -135 + fraction * 270);
            drawingContext.DrawLine(new Pen(Brushes.OrangeRed, Math.Max(1.5, size / 40)), center, tip);
            drawingContext.DrawEllipse(Brushes.DimGray, null, center, size / 20, size / 20);

            CircularProgressBar.DrawCentredText(this, drawingContext, CurrentValue.ToString("0", CultureInfo.CurrentCulture),
                new Point(center.X, center.Y + radius * 0.55), size / 6);
        }
    }
}

/*
 * Draws a progress ring in OnRender: a grey full track, a blue arc for Value / MaxValue, and Value
 * rounded in the centre. Both properties are registered with AffectsRender, so setting either
 * redraws the control. The static helpers are internal and shared; ChartControl uses
 * DrawCentredText for its labels.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;

namespace TypingTutor.Controls
{
    /// <summary>
    /// A ring that fills clockwise from the top as Value approaches MaxValue, with Value in its
    /// centre. A MaxValue of 0 or less draws an empty ring.
    /// </summary>
    public class CircularProgressBar : FrameworkElement
    {
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register("Value", typeof(double), typeof(CircularProgressBar),
            new FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.AffectsRender));

        public static readonly DependencyProperty MaxValueProperty = DependencyProperty.Register("MaxValue", typeof(double), typeof(CircularProgressBar),
            new FrameworkPropertyMetadata(100.0, FrameworkPropertyMetadataOptions.AffectsRender));

        public double Value
        {
            get => (double)GetValue(ValueProperty);
            set => SetValue(ValueProperty, value);
        }

        public double MaxValue
        {
            get => (double)GetValue(MaxValueProperty);
            set => SetValue(MaxValueProperty, value);
        }

        protected override Size MeasureOverride(Size availableSize)
        {
            // Asks for at most 40 by 40. Under unconstrained layout, with infinite available size,
            // that is exactly 40 by 40.
            return GetDefaultSize(availableSize, 40);
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            double size = Math.Min(ActualWidth, ActualHeight);
            // A ring of 4 or less is not drawn at all, not even the text.
            if (size <= 4)
                return;
            // The stroke is centred on the radius, so radius = (size - thickness) / 2 keeps its
            // outer edge inside the square. For size 40: thickness 4, radius 18, outer edge at 20.
            double thickness = Math.Max(2, size / 10);
            var center = new Point(ActualWidth / 2, ActualHeight / 2);
            double radius = (size - thickness) / 2;
            drawingContext.DrawEllipse(null, new Pen(Brushes.LightGray, thickness), center, radius, radius);

            // Value 25 of 100 sweeps 90 degrees. Value 150 clamps to a full ring, and a negative
            // Value draws no arc.
            double fraction = MaxValue > 0 ? Math.Max(0, Math.Min(1, Value / MaxValue)) : 0;
            if (fraction > 0)
                drawingContext.DrawGeometry(null, new Pen(Brushes.SteelBlue, thickness), GetArc(center, radius, 0, fraction * 360));

            // The text is rounded to a whole number, with a font size of a third of the side.
            DrawCentredText(this, drawingContext, Value.ToString("0", CultureInfo.CurrentCulture), center, size / 3);
        }

        /// <summary>
        /// A square of the given side where the layout leaves the size open, else what fits.
        /// </summary>
        internal static Size GetDefaultSize(Size availableSize, double side)
        {
            return new Size(Math.Min(side, availableSize.Width), Math.Min(side, availableSize.Height));
        }

        /// <summary>
        /// An open arc of the circle, angles in degrees clockwise from the top.
        /// </summary>
        internal static Geometry GetArc(Point center, double radius, double startAngle, double sweepAngle)
        {
            // An ArcSegment whose start and end points coincide draws nothing, so a full sweep is
            // drawn as an ellipse instead.
            if (sweepAngle >= 360)
                return new EllipseGeometry(center, radius, radius);
            Point start = GetCirclePoint(center, radius, startAngle);
            Point end = GetCirclePoint(center, radius, startAngle + sweepAngle);
            var figure = new PathFigure { StartPoint = start, IsClosed = false };
            // Sweeps over 180 need the large-arc flag. Without it, a sweep of 270 would be drawn
            // the short way, as 90 degrees.
            figure.Segments.Add(new ArcSegment(end, new Size(radius, radius), 0, sweepAngle > 180, SweepDirection.Clockwise, true));
            var geometry = new PathGeometry();
            geometry.Figures.Add(figure);
            return geometry;
        }

        internal static Point GetCirclePoint(Point center, double radius, double angle)
        {
            double radians = angle * Math.PI / 180;
            // WPF's y grows downward, so angle 0 gives the top (center.Y - radius) and 90 gives
            // the right (center.X + radius), running clockwise.
            return new Point(center.X + radius * Math.Sin(radians), center.Y - radius * Math.Cos(radians));
        }

        internal static void DrawCentredText(FrameworkElement element, DrawingContext drawingContext, string text, Point center, double fontSize)
        {
            var formattedText = new FormattedText(text, CultureInfo.CurrentCulture, FlowDirection.LeftToRight,
                new Typeface(TextElement.GetFontFamily(element), FontStyles.Normal, FontWeights.Normal, FontStretches.Normal),
                fontSize, TextElement.GetForeground(element) ?? Brushes.Black, VisualTreeHelper.GetDpi(element).PixelsPerDip);
            // Shifting by half the measured width and height centres the text on the point. A null
            // foreground falls back to black above.
            drawingContext.DrawText(formattedText, new Point(center.X - formattedText.Width / 2, center.Y - formattedText.Height / 2));
        }
    }
}

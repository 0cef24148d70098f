/*
 * Turns mouse positions into an Angle from 0 to 360, measured clockwise from the top around the
 * control's centre. It draws a knob with an arc swept from 0 to that Angle and a needle pointing
 * at it. Pressing the left button captures the mouse and sets the angle, moves while captured keep
 * setting it, and the button-up releases the capture. Angle binds two-way by default, so turning
 * the knob updates the bound source.
 */
using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;

namespace TypingTutor.Controls
{
    /// <summary>
    /// A knob the user turns with the mouse: Angle runs clockwise from the top, 0 to 360. The
    /// mouse is captured while the left button is down, so the button-up reaches this control.
    /// </summary>
    public class SpeedWheelControl : FrameworkElement
    {
        public static readonly DependencyProperty AngleProperty = DependencyProperty.Register("Angle", typeof(double), typeof(SpeedWheelControl),
            new FrameworkPropertyMetadata(90.0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public SpeedWheelControl()
        {
            Cursor = Cursors.Hand;
        }

        public double Angle
        {
            get => (double)GetValue(AngleProperty);
            set => SetValue(AngleProperty, value);
        }

        private void SetAngle(Point position)
        {
            var vector = position - new Point(ActualWidth / 2, ActualHeight / 2);
            // A point within one pixel of the centre has no reliable direction, so it leaves Angle
            // unchanged.
            if (vector.Length < 1)
                return;
            // Negating Y makes up the zero direction, because screen Y grows downward. A point
            // right of the centre (10, 0) gives 90 and one below it (0, 10) gives 180. One to the
            // left (-10, 0) gives -90, which is shifted to 270.
            double angle = Math.Atan2(vector.X, -vector.Y) * 180 / Math.PI;
            Angle = angle < 0 ? angle + 360 : angle;
        }

        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            CaptureMouse();
            SetAngle(e.GetPosition(this));
            base.OnMouseLeftButtonDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (IsMouseCaptured)
                SetAngle(e.GetPosition(this));
            base.OnMouseMove(e);
        }

        protected override void OnMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            ReleaseMouseCapture();
            base.OnMouseLeftButtonUp(e);
        }

        protected override Size MeasureOverride(Size availableSize)
        {
            return CircularProgressBar.GetDefaultSize(availableSize, 40);
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            double size = Math.Min(ActualWidth, ActualHeight);
            if (size <= 4)
                return;
            var center = new Point(ActualWidth / 2, ActualHeight / 2);
            double radius = size / 2 - 1;
            drawingContext.DrawEllipse(Brushes.WhiteSmoke, new Pen(Brushes.Gray, 1), center, radius, radius);
            // At zero there is no sweep, so the arc is skipped and only the needle is drawn.
            if (Angle > 0)
                drawingContext.DrawGeometry(null, new Pen(Brushes.SteelBlue, Math.Max(2, size / 10)), CircularProgressBar.GetArc(center, radius * 0.8, 0, Angle));
            drawingContext.DrawLine(new Pen(Brushes.OrangeRed, 2), center, CircularProgressBar.GetCirclePoint(center, radius, Angle));
        }
    }
}

/*
 * Draws the right pinky finger over the on-screen keyboard, reaching from below the panel up to a
 * target key, in one of several preview styles. The method reads the margins and sizes of the
 * target key and of the pinky rest key and derives anchor points from them. Depending on the
 * style, it either builds path data strings for Geometry.Parse or positions and rotates three
 * segment images on the canvas. It shares several fields with the rest of the partial class: the
 * rest-key fields, the two right-pinky paths, the three segment images, the brushes and
 * FingersPreviewType, which a failed Skeleton, XRay, Robot or default draw switches to Cartoon.
 * Coordinates come from ActualWidth, ActualHeight and Margin, so layout must already have run.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using TypingTutor.Utils;

namespace TypingTutor.Controls;

public partial class KeyboardControl : UserControl, INotifyPropertyChanged
{
    /// <summary>
    /// Called with the key the pinky should point at. isRest marks the resting pose, which gets the
    /// thin shared stroke or the lower image opacity instead of the highlighted look. Each branch
    /// overwrites the geometry or image placement it set before, so the method can be called again
    /// whenever the target key changes.
    /// </summary>
    void DrawRightPinky(KeyControl key, bool isRest = false)
    {
        // Without the rest key there is no anchor for the finger base, and the None style draws
        // nothing. In both cases the method returns and whatever was drawn before is left as it
        // was.
        if (_rightPinkyRestKey == null || FingersPreviewType == FingerPreviewTypes.None)
            return;

        // width is the pinky thickness. Its half, width2, sets the rest-point x and the side
        // offsets of the contour in the skeleton-based styles.
        var width = GetPinkyWidth();
        var width2 = width / 2;
        // diff is the gap between the target key's bottom edge and the panel bottom. Example: a
        // key with Margin.Top 70 and ActualHeight 30 on a 200-high panel gives diff = 100.
        var diff = KeyBoardPanel.ActualHeight - (key.Margin.Top + key.ActualHeight);

        // Stays empty for Skeleton and Robot, which place images instead of building path data.
        string path = "";
        if (FingersPreviewType == FingerPreviewTypes.Cartoon)
        {
            // (x1, y1) is the centre of the target key, around which the tip arc is drawn.
            var x1 = key.Margin.Left + key.ActualWidth / 2;
            var y1 = key.Margin.Top + key.ActualHeight / 2;

            // These three points lie on a vertical line one pinky width right of the rest key's
            // right edge: at the panel bottom, then diff/1.8 and diff/1.4 above it. With diff =
            // 100 and a 200 panel they sit at y 200, about 144.4 and about 128.6, so the right
            // side rises straight before bending toward the key.
            var point1 = new Point(_rightPinkyRestKey.Margin.Left + _rightPinkyRestKey.ActualWidth + width, KeyBoardPanel.ActualHeight);
            var point2 = new Point(_rightPinkyRestKey.Margin.Left + _rightPinkyRestKey.ActualWidth + width, KeyBoardPanel.ActualHeight - diff / 1.8);
            var point3 = new Point(_rightPinkyRestKey.Margin.Left + _rightPinkyRestKey.ActualWidth + width, KeyBoardPanel.ActualHeight - diff / 1.4);

            // The right side reaches the key's bottom edge one width right of the key centre. The
            // next three points shape the tip, with point6 a quarter key height above the centre
            // as the top of the arc.
            var point4 = new Point(x1 + width, key.Margin.Top + key.ActualHeight);
            var point5 = new Point(x1 + width / 2, y1);
            var point6 = new Point(x1, y1 - key.ActualHeight / 4);
            var point7 = new Point(x1 - width / 2, y1);

            // The return side starts at the key's bottom edge one width in from the key's right
            // edge. It comes back down past the rest key's right edge to point11 on the panel
            // bottom.
            var point8 = new Point(key.Margin.Left + key.ActualWidth - width, key.Margin.Top + key.ActualHeight);
            var point9 = new Point(_rightPinkyRestKey.Margin.Left + _rightPinkyRestKey.ActualWidth + width / 1.5 - width, KeyBoardPanel.ActualHeight - diff / 1.4);
            var point10 = new Point(_rightPinkyRestKey.Margin.Left + _rightPinkyRestKey.ActualWidth - 4, KeyBoardPanel.ActualHeight - diff / 1.8);
            var point11 = new Point(_rightPinkyRestKey.Margin.Left + _rightPinkyRestKey.ActualWidth, KeyBoardPanel.ActualHeight);

            // Each C segment takes two control points and an end point. The outline therefore runs
            // from point1 up to point4, around the tip to point7, down to point10, and a straight
            // L closes it onto point11.
            path = "M " + GetStr(point1) + " C " + GetStr(point2) + "  " + GetStr(point3) + "  " + GetStr(point4) + " C " + GetStr(point5) + "  " + GetStr(point6) + "  " + GetStr(point7) + " C" + GetStr(point8) + "  " + GetStr(point9) + "  " + GetStr(point10) + " L " + GetStr(point11);

            // Clears the crease lines that the default style puts in the second path, since
            // Cartoon has none.
            _rightPinkyLinesPath.Data = null;
            _rightPinkyPath.Data = Geometry.Parse(path);

            // A resting pose, or finger colours switched off, uses the shared line brush at
            // thickness 1. An active pinky gets its own brush at thickness 2.
            if (isRest || !ShowFingerLineColors)
            {
                _rightPinkyPath.Stroke = _fingerLineBrush;
                _rightPinkyPath.StrokeThickness = 1;
            }
            else
            {
                _rightPinkyPath.Stroke = _rightPinkyBrush;
                _rightPinkyPath.StrokeThickness = 2;
            }
        }
        else if (FingersPreviewType == FingerPreviewTypes.Skeleton)
        {
            try
            {
                // Skeleton, XRay and Robot share this skeleton. keyPoint is the target key's
                // centre. restPoint sits at the panel bottom, half a width right of the rest key's
                // right edge, measured with Width rather than ActualWidth. joint1 is their
                // midpoint shifted 20 right, and joint2 is the midpoint of keyPoint and joint1
                // shifted 10 right. Example: restPoint (300, 200) and keyPoint (260, 80) give
                // joint1 (300, 140) and joint2 (290, 110).
                var keyPoint = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                var restPoint = new Point(_rightPinkyRestKey.Margin.Left + _rightPinkyRestKey.Width + width2, KeyBoardPanel.ActualHeight);
                var joint1 = new Point((restPoint.X + keyPoint.X) / 2 + 20, (restPoint.Y + keyPoint.Y) / 2);
                var joint2 = new Point((keyPoint.X + joint1.X) / 2 + 10, (keyPoint.Y + joint1.Y) / 2);

                // Each segment image is sized to its segment's length and placed with its left
                // edge at the segment's upper end, vertically centred on that point. It is then
                // rotated about its left-middle point (0, Height/2) by the angle GetAngle returns
                // for the segment.
                var lengthFinger0 = GetLength(joint1, restPoint);
                var angleFinger0 = GetAngle(joint1, restPoint);
                _rightPinkyImage1.Width = lengthFinger0;
                _rightPinkyImage1.Height = width;
                Canvas.SetLeft(_rightPinkyImage1, joint1.X);
                Canvas.SetTop(_rightPinkyImage1, joint1.Y - _rightPinkyImage1.Height / 2);
                RotatedImage(_rightPinkyImage1, angleFinger0, 0, _rightPinkyImage1.Height / 2);

                var lengthFinger1 = GetLength(joint2, joint1);
                var angleFinger1 = GetAngle(joint2, joint1);
                _rightPinkyImage2.Width = lengthFinger1;
                // Heights taper by 5 per segment toward the tip. A pinky width below 10 would make
                // the tip height negative, which WPF rejects with an exception that ends in the
                // catch below.
                _rightPinkyImage2.Height = width - 5;
                Canvas.SetLeft(_rightPinkyImage2, joint2.X);
                Canvas.SetTop(_rightPinkyImage2, joint2.Y - _rightPinkyImage2.Height / 2);
                RotatedImage(_rightPinkyImage2, angleFinger1, 0, _rightPinkyImage2.Height / 2);

                var lengthFinger2 = GetLength(keyPoint, joint2);
                var angleFinger2 = GetAngle(keyPoint, joint2);
                _rightPinkyImage3.Width = lengthFinger2;
                _rightPinkyImage3.Height = width - 10;
                Canvas.SetLeft(_rightPinkyImage3, keyPoint.X);
                Canvas.SetTop(_rightPinkyImage3, keyPoint.Y - _rightPinkyImage3.Height / 2);
                RotatedImage(_rightPinkyImage3, angleFinger2, 0, _rightPinkyImage3.Height / 2);

                // Rest-pose images are drawn more transparent than active ones.
                if (isRest)
                {
                    _rightPinkyImage1.Opacity = 0.5;
                    _rightPinkyImage2.Opacity = 0.5;
                    _rightPinkyImage3.Opacity = 0.5;
                }
                else
                {
                    _rightPinkyImage1.Opacity = 0.8;
                    _rightPinkyImage2.Opacity = 0.8;
                    _rightPinkyImage3.Opacity = 0.8;
                }
            }
            catch (Exception ex)
            {
                // Any failure in this style is logged and the preview style is switched to
                // Cartoon. Later draws then take the path-based branch instead.
                LogUtils.Log(ex);
                FingersPreviewType = FingerPreviewTypes.Cartoon;
            }
        }
        else if (FingersPreviewType == FingerPreviewTypes.XRay)
        {
            try
            {
                var geometries = new GeometryGroup();

                // XRay places the same three images at two-thirds of the pinky width. It also
                // builds the contour used by the default style, so the images show inside an
                // outline.
                var width1 = width / 1.5;
                var keyPoint = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                var restPoint = new Point(_rightPinkyRestKey.Margin.Left + _rightPinkyRestKey.Width + width2, KeyBoardPanel.ActualHeight);
                var joint1 = new Point((restPoint.X + keyPoint.X) / 2 + 20, (restPoint.Y + keyPoint.Y) / 2);
                var joint2 = new Point((keyPoint.X + joint1.X) / 2 + 10, (keyPoint.Y + joint1.Y) / 2);

                var lengthFinger0 = GetLength(joint1, restPoint);
                var angleFinger0 = GetAngle(joint1, restPoint);
                _rightPinkyImage1.Width = lengthFinger0;
                _rightPinkyImage1.Height = width1;
                Canvas.SetLeft(_rightPinkyImage1, joint1.X);
                Canvas.SetTop(_rightPinkyImage1, joint1.Y - _rightPinkyImage1.Height / 2);
                RotatedImage(_rightPinkyImage1, angleFinger0, 0, _rightPinkyImage1.Height / 2);

                var lengthFinger1 = GetLength(joint2, joint1);
                var angleFinger1 = GetAngle(joint2, joint1);
                _rightPinkyImage2.Width = lengthFinger1;
                _rightPinkyImage2.Height = width1 - 5;
                Canvas.SetLeft(_rightPinkyImage2, joint2.X);
                Canvas.SetTop(_rightPinkyImage2, joint2.Y - _rightPinkyImage2.Height / 2);
                RotatedImage(_rightPinkyImage2, angleFinger1, 0, _rightPinkyImage2.Height / 2);

                var lengthFinger2 = GetLength(keyPoint, joint2);
                var angleFinger2 = GetAngle(keyPoint, joint2);
                _rightPinkyImage3.Width = lengthFinger2;
                _rightPinkyImage3.Height = width1 - 10;
                Canvas.SetLeft(_rightPinkyImage3, keyPoint.X);
                Canvas.SetTop(_rightPinkyImage3, keyPoint.Y - _rightPinkyImage3.Height / 2);
                RotatedImage(_rightPinkyImage3, angleFinger2, 0, _rightPinkyImage3.Height / 2);

                if (isRest)
                {
                    _rightPinkyImage1.Opacity = 0.5;
                    _rightPinkyImage2.Opacity = 0.5;
                    _rightPinkyImage3.Opacity = 0.5;
                }
                else
                {
                    _rightPinkyImage1.Opacity = 0.8;
                    _rightPinkyImage2.Opacity = 0.8;
                    _rightPinkyImage3.Opacity = 0.8;
                }

                // The contour is built from point pairs that GetParallelPoints returns for each
                // skeleton segment and an offset near half a width. GetX gives the x for a chosen
                // y from such a pair. This first pair, for restPoint to joint1, starts the contour
                // at the panel bottom (point1), eases in through point2 and point3, and reaches
                // point6 at the pair's upper end.
                var parallelMomentPoints = GetParallelPoints(restPoint, joint1, width2);
                var point1 = new Point(parallelMomentPoints.Item1.X, KeyBoardPanel.ActualHeight);
                var x10 = GetX(KeyBoardPanel.ActualHeight - 2, parallelMomentPoints.Item1, parallelMomentPoints.Item2);
                var point2 = new Point(x10, KeyBoardPanel.ActualHeight - 2);
                var point3 = new Point((parallelMomentPoints.Item1.X + parallelMomentPoints.Item2.X) / 2, (parallelMomentPoints.Item1.Y + parallelMomentPoints.Item2.Y) / 2);
                var x12 = GetX(parallelMomentPoints.Item2.Y + 8, parallelMomentPoints.Item1, parallelMomentPoints.Item2);
                var point4 = new Point(x12, parallelMomentPoints.Item2.Y + 8);
                var point6 = new Point(parallelMomentPoints.Item2.X, parallelMomentPoints.Item2.Y);

                // The joint1-to-joint2 pair uses an offset 1.5 smaller, and the pairs toward the
                // key use 2.5 smaller, which narrows the contour toward the tip. Points taken 8 in
                // y from a pair's ends serve as the control and end points around each joint.
                var parallelIndexPoints = GetParallelPoints(joint1, joint2, width2 - 1.5);
                var x15 = GetX(parallelIndexPoints.Item1.Y - 8, parallelIndexPoints.Item1, parallelIndexPoints.Item2);
                var point7 = new Point(x15, parallelIndexPoints.Item1.Y - 8);
                var x16 = GetX(parallelIndexPoints.Item2.Y + 8, parallelIndexPoints.Item1, parallelIndexPoints.Item2);
                var point8 = new Point(x16, parallelIndexPoints.Item2.Y + 8);
                var point9 = new Point(parallelIndexPoints.Item2.X, parallelIndexPoints.Item2.Y);

                // The hand pair covers joint2 to keyPoint, and its upper end, point12, controls
                // the curve over the tip. point13 is taken 5 above the key centre from the
                // joint2-keyPoint pair itself.
                var parallelHandPoints = GetParallelPoints(joint2, keyPoint, width2 - 2.5);
                var x18 = GetX(parallelHandPoints.Item1.Y - 8, parallelHandPoints.Item1, parallelHandPoints.Item2);
                var point10 = new Point(x18, parallelIndexPoints.Item2.Y - 8);
                var point12 = new Point(parallelHandPoints.Item2.X, parallelHandPoints.Item2.Y);

                var x19 = GetX(keyPoint.Y - 5, joint2, keyPoint);
                var point13 = new Point(x19, keyPoint.Y - 5);

                // From here the pairs are requested with their ends swapped (keyPoint to joint2,
                // joint2 to joint1, joint1 to restPoint). These give the return side of the
                // contour as it comes back down to the panel bottom.
                var parallelFingerPoints = GetParallelPoints(keyPoint, joint2, width2 - 2.5);
                var point14 = parallelFingerPoints.Item1;
                var x20 = GetX(parallelFingerPoints.Item2.Y - 8, parallelFingerPoints.Item1, parallelFingerPoints.Item2);
                var point15 = new Point(x20, parallelFingerPoints.Item2.Y - 8);
                var point16 = new Point(parallelFingerPoints.Item2.X, parallelFingerPoints.Item2.Y);

                var parallelIndexPoints2 = GetParallelPoints(joint2, joint1, width2 - 1.5);
                var x21 = GetX(parallelIndexPoints2.Item1.Y + 8, parallelIndexPoints2.Item1, parallelIndexPoints2.Item2);
                var point17 = new Point(x21, parallelIndexPoints2.Item1.Y + 8);
                var x22 = GetX(parallelIndexPoints2.Item2.Y - 8, parallelIndexPoints2.Item1, parallelIndexPoints2.Item2);
                var point18 = new Point(x22, parallelIndexPoints2.Item2.Y - 8);
                var point19 = new Point(parallelIndexPoints2.Item2.X, parallelIndexPoints2.Item2.Y);

                var parallelMomentPoints2 = GetParallelPoints(joint1, restPoint, width2);
                var x23 = GetX(parallelMomentPoints2.Item1.Y + 8, parallelMomentPoints2.Item1, parallelMomentPoints2.Item2);
                var point20 = new Point(x23, parallelMomentPoints2.Item1.Y + 8);
                var x24 = GetX(KeyBoardPanel.ActualHeight - 8, parallelMomentPoints2.Item1, parallelMomentPoints2.Item2);
                var point22 = new Point(x24, parallelMomentPoints2.Item2.Y - 8);
                // The contour ends at the panel bottom, one ring-finger width right of the right
                // ring rest key's right edge. This style therefore also reads _rightRingRestKey,
                // which the guard at the top does not check.
                var point23 = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.ActualWidth + GetRingWidth(), KeyBoardPanel.ActualHeight);

                // Segment order: move to point1, then a smooth S through point2 to point3. Five C
                // segments follow, ending at point7, point10, point14, point17 and point20, and a
                // final S reaches point23. Geometry.Parse throws on malformed data, which the
                // catch handles.
                path = "M " + GetStr(point1) + " S " + GetStr(point2) + "  " + GetStr(point3) + " C " + GetStr(point4) + "  " + GetStr(point6) + "  " + GetStr(point7) + " C " + GetStr(point8) + "  " + GetStr(point9) + "  " + GetStr(point10) + " C "
                               + GetStr(point12) + "  " + GetStr(point13) + "  " + GetStr(point14) + " C " + GetStr(point15) + "  " + GetStr(point16) + "  " + GetStr(point17) + " C " + GetStr(point18) + "  " + GetStr(point19) + "  " + GetStr(point20)
                               + " S " + GetStr(point22) + "  " + GetStr(point23);
                geometries.Children.Add(Geometry.Parse(path));

                // The contour replaces any earlier path data, and the images placed above stay
                // visible along with it.
                _rightPinkyPath.Data = geometries;
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
                FingersPreviewType = FingerPreviewTypes.Cartoon;
            }
        }
        else if (FingersPreviewType == FingerPreviewTypes.Robot)
        {
            try
            {
                var keyPoint = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                var restPoint = new Point(_rightPinkyRestKey.Margin.Left + _rightPinkyRestKey.Width + width2, KeyBoardPanel.ActualHeight);
                var joint1 = new Point((restPoint.X + keyPoint.X) / 2 + 20, (restPoint.Y + keyPoint.Y) / 2);
                var joint2 = new Point((keyPoint.X + joint1.X) / 2 + 10, (keyPoint.Y + joint1.Y) / 2);

                var lengthFinger0 = GetLength(joint1, restPoint);
                var angleFinger0 = GetAngle(joint1, restPoint);
                _rightPinkyImage1.Width = lengthFinger0;
                _rightPinkyImage1.Height = width;
                Canvas.SetLeft(_rightPinkyImage1, joint1.X);
                Canvas.SetTop(_rightPinkyImage1, joint1.Y - _rightPinkyImage1.Height / 2);
                RotatedImage(_rightPinkyImage1, angleFinger0, 0, _rightPinkyImage1.Height / 2);

                var lengthFinger1 = GetLength(joint2, joint1);
                var angleFinger1 = GetAngle(joint2, joint1);
                // Robot matches Skeleton except that the two upper segments are drawn 4 longer
                // than their measured length. Because each image starts at its upper end, the
                // extra length runs 4 past the next joint down.
                _rightPinkyImage2.Width = lengthFinger1 + 4;
                _rightPinkyImage2.Height = width - 5;
                Canvas.SetLeft(_rightPinkyImage2, joint2.X);
                Canvas.SetTop(_rightPinkyImage2, joint2.Y - _rightPinkyImage2.Height / 2);
                RotatedImage(_rightPinkyImage2, angleFinger1, 0, _rightPinkyImage2.Height / 2);

                var lengthFinger2 = GetLength(keyPoint, joint2);
                var angleFinger2 = GetAngle(keyPoint, joint2);
                _rightPinkyImage3.Width = lengthFinger2 + 4;
                _rightPinkyImage3.Height = width - 10;
                Canvas.SetLeft(_rightPinkyImage3, keyPoint.X);
                Canvas.SetTop(_rightPinkyImage3, keyPoint.Y - _rightPinkyImage3.Height / 2);
                RotatedImage(_rightPinkyImage3, angleFinger2, 0, _rightPinkyImage3.Height / 2);

                if (isRest)
                {
                    _rightPinkyImage1.Opacity = 0.5;
                    _rightPinkyImage2.Opacity = 0.5;
                    _rightPinkyImage3.Opacity = 0.5;
                }
                else
                {
                    _rightPinkyImage1.Opacity = 0.8;
                    _rightPinkyImage2.Opacity = 0.8;
                    _rightPinkyImage3.Opacity = 0.8;
                }
            }
            catch (Exception ex)
            {
                // Same fallback as Skeleton: log, then switch to Cartoon.
                LogUtils.Log(ex);
                FingersPreviewType = FingerPreviewTypes.Cartoon;
            }
        }
        else
        {
            // Every other preview type value lands here. It draws the contour plus two crease
            // lines, with no images.
            try
            {
                // Two groups keep the contour and the crease lines in separate Path elements, so
                // the contour can be restyled on its own.
                var geometries = new GeometryGroup();
                var lines = new GeometryGroup();

                var keyPoint = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                var restPoint = new Point(_rightPinkyRestKey.Margin.Left + _rightPinkyRestKey.Width + width2, KeyBoardPanel.ActualHeight);
                var joint1 = new Point((restPoint.X + keyPoint.X) / 2 + 20, (restPoint.Y + keyPoint.Y) / 2);
                var joint2 = new Point((keyPoint.X + joint1.X) / 2 + 10, (keyPoint.Y + joint1.Y) / 2);

                // These are the same contour points as in the XRay branch, with the same pairs,
                // offsets and segment order.
                var parallelMomentPoints = GetParallelPoints(restPoint, joint1, width2);
                var point1 = new Point(parallelMomentPoints.Item1.X, KeyBoardPanel.ActualHeight);
                var x10 = GetX(KeyBoardPanel.ActualHeight - 2, parallelMomentPoints.Item1, parallelMomentPoints.Item2);
                var point2 = new Point(x10, KeyBoardPanel.ActualHeight - 2);
                var point3 = new Point((parallelMomentPoints.Item1.X + parallelMomentPoints.Item2.X) / 2, (parallelMomentPoints.Item1.Y + parallelMomentPoints.Item2.Y) / 2);
                var x12 = GetX(parallelMomentPoints.Item2.Y + 8, parallelMomentPoints.Item1, parallelMomentPoints.Item2);
                var point4 = new Point(x12, parallelMomentPoints.Item2.Y + 8);
                var point6 = new Point(parallelMomentPoints.Item2.X, parallelMomentPoints.Item2.Y);

                var parallelIndexPoints = GetParallelPoints(joint1, joint2, width2 - 1.5);
                var x15 = GetX(parallelIndexPoints.Item1.Y - 8, parallelIndexPoints.Item1, parallelIndexPoints.Item2);
                var point7 = new Point(x15, parallelIndexPoints.Item1.Y - 8);
                var x16 = GetX(parallelIndexPoints.Item2.Y + 8, parallelIndexPoints.Item1, parallelIndexPoints.Item2);
                var point8 = new Point(x16, parallelIndexPoints.Item2.Y + 8);
                var point9 = new Point(parallelIndexPoints.Item2.X, parallelIndexPoints.Item2.Y);

                var parallelHandPoints = GetParallelPoints(joint2, keyPoint, width2 - 2.5);
                var x18 = GetX(parallelHandPoints.Item1.Y - 8, parallelHandPoints.Item1, parallelHandPoints.Item2);
                var point10 = new Point(x18, parallelIndexPoints.Item2.Y - 8);
                var point12 = new Point(parallelHandPoints.Item2.X, parallelHandPoints.Item2.Y);

                var x19 = GetX(keyPoint.Y - 5, joint2, keyPoint);
                var point13 = new Point(x19, keyPoint.Y - 5);

                var parallelFingerPoints = GetParallelPoints(keyPoint, joint2, width2 - 2.5);
                var point14 = parallelFingerPoints.Item1;
                var x20 = GetX(parallelFingerPoints.Item2.Y - 8, parallelFingerPoints.Item1, parallelFingerPoints.Item2);
                var point15 = new Point(x20, parallelFingerPoints.Item2.Y - 8);
                var point16 = new Point(parallelFingerPoints.Item2.X, parallelFingerPoints.Item2.Y);

                var parallelIndexPoints2 = GetParallelPoints(joint2, joint1, width2 - 1.5);
                var x21 = GetX(parallelIndexPoints2.Item1.Y + 8, parallelIndexPoints2.Item1, parallelIndexPoints2.Item2);
                var point17 = new Point(x21, parallelIndexPoints2.Item1.Y + 8);
                var x22 = GetX(parallelIndexPoints2.Item2.Y - 8, parallelIndexPoints2.Item1, parallelIndexPoints2.Item2);
                var point18 = new Point(x22, parallelIndexPoints2.Item2.Y - 8);
                var point19 = new Point(parallelIndexPoints2.Item2.X, parallelIndexPoints2.Item2.Y);

                var parallelMomentPoints2 = GetParallelPoints(joint1, restPoint, width2);
                var x23 = GetX(parallelMomentPoints2.Item1.Y + 8, parallelMomentPoints2.Item1, parallelMomentPoints2.Item2);
                var point20 = new Point(x23, parallelMomentPoints2.Item1.Y + 8);
                var x24 = GetX(KeyBoardPanel.ActualHeight - 8, parallelMomentPoints2.Item1, parallelMomentPoints2.Item2);
                var point22 = new Point(x24, parallelMomentPoints2.Item2.Y - 8);
                var point23 = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.ActualWidth + GetRingWidth(), KeyBoardPanel.ActualHeight);

                path = "M " + GetStr(point1) + " S " + GetStr(point2) + "  " + GetStr(point3) + " C " + GetStr(point4) + "  " + GetStr(point6) + "  " + GetStr(point7) + " C " + GetStr(point8) + "  " + GetStr(point9) + "  " + GetStr(point10) + " C "
                    + GetStr(point12) + "  " + GetStr(point13) + "  " + GetStr(point14) + " C " + GetStr(point15) + "  " + GetStr(point16) + "  " + GetStr(point17) + " C " + GetStr(point18) + "  " + GetStr(point19) + "  " + GetStr(point20)
                    + " S " + GetStr(point22) + "  " + GetStr(point23);

                geometries.Children.Add(Geometry.Parse(path));

                // Each crease is a smooth curve across the finger, nudged half a pixel outward at
                // both ends. The first runs from point10 to point15 near joint2, and the second
                // from point4 to point20 near joint1. Each has its control point midway in x and
                // 10 above the end point's y.
                var pathLine1 = "M " + GetStr(new Point(point10.X - 0.5, point10.Y)) + " S " + GetStr((point10.X + point15.X) / 2, point15.Y - 10) + " " + GetStr(new Point(point15.X + 0.5, point15.Y));
                var pathLine2 = "M " + GetStr(new Point(point4.X - 0.5, point4.Y)) + " S " + GetStr((point4.X + point20.X) / 2, point20.Y - 10) + " " + GetStr(new Point(point20.X + 0.5, point20.Y));
                lines.Children.Add(Geometry.Parse(pathLine1));
                lines.Children.Add(Geometry.Parse(pathLine2));

                // Both paths are replaced on every call, so no creases from a previous key remain.
                _rightPinkyLinesPath.Data = lines;
                _rightPinkyPath.Data = geometries;

                // Same stroke rule as Cartoon. Only the contour path is restyled here, and the
                // lines path keeps whatever stroke it already has.
                if (isRest || !ShowFingerLineColors)
                {
                    _rightPinkyPath.Stroke = _fingerLineBrush;
                    _rightPinkyPath.StrokeThickness = 1;
                }
                else
                {
                    _rightPinkyPath.Stroke = _rightPinkyBrush;
                    _rightPinkyPath.StrokeThickness = 2;
                }
            }
            catch (Exception ex)
            {
                // If building or parsing fails, neither path is updated. The error is logged and
                // the style drops to Cartoon.
                LogUtils.Log(ex);
                FingersPreviewType = FingerPreviewTypes.Cartoon;
            }
        }
    }
}

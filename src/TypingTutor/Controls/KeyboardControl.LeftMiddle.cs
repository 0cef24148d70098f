/*
 * Draws the left middle finger of the on-screen hand as an overlay reaching from its resting key,
 * _leftMiddleRestKey, to the key passed in. The shape depends on FingersPreviewType. Cartoon
 * builds a single Bezier outline. Skeleton and Robot stretch and rotate three image segments. XRay
 * uses those segments plus a traced outline, and the remaining type draws only the outline plus
 * two crease curves. Every shape is built from the key's Margin and Actual sizes and from
 * KeyBoardPanel.ActualHeight, so layout must have run first. The shared _leftMiddlePath,
 * _leftMiddleLinesPath and the three _leftMiddleImage fields are reused and overwritten on each
 * call, not recreated.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Shapes;
using TypingTutor.Properties;
using TypingTutor.Utils;
using Path = System.Windows.Shapes.Path;

namespace TypingTutor.Controls {
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged {

        /// <summary>
        /// isRest draws the finger in its resting state: the thin neutral stroke in the path-based
        /// styles, or 0.5 image opacity instead of 0.8 in the image-based ones.
        /// </summary>
        private void DrawLeftMiddle(KeyControl key, bool isRest = false) {
            // Nothing is drawn until the rest key is known, and the None preview type turns the
            // overlay off, so the method returns before touching any shape.
            if (_leftMiddleRestKey == null || FingersPreviewType == FingerPreviewTypes.None) return;

            // The finger width from GetMiddleWidth sets the outline offsets and the heights of the
            // image segments in every branch.
            var width = GetMiddleWidth();
            // distanceY is the vertical gap from the key's bottom edge to the panel's bottom edge.
            // For example, panel height 200, key top 50 and key height 40 give 200 - 90 = 110.
            var distanceY = KeyBoardPanel.ActualHeight - (key.Margin.Top + key.ActualHeight);
            // Only the Cartoon, XRay and default branches assign the path string, which is then
            // parsed with WPF path markup (M move, C cubic Bezier, S smooth cubic, L line).
            var path = "";
            if (FingersPreviewType == FingerPreviewTypes.Cartoon) {

                // keyX and keyY are the centre of the target key in panel coordinates. The
                // fingertip arc is built around them.
                var keyX = key.Margin.Left + key.ActualWidth / 2;
                var keyY = key.Margin.Top + key.ActualHeight / 2;

                // The three left points run up from the panel's bottom edge, one finger width left
                // of the rest key. With distanceY 110 and height 200 they sit at y 200, 200 -
                // 110/1.8 ≈ 138.9 and 200 - 110/1.4 ≈ 121.4.
                var left = new Point(_leftMiddleRestKey.Margin.Left - width, KeyBoardPanel.ActualHeight);
                var left2 = new Point(_leftMiddleRestKey.Margin.Left - width, KeyBoardPanel.ActualHeight - distanceY / 1.8);
                var left3 = new Point(_leftMiddleRestKey.Margin.Left - width, KeyBoardPanel.ActualHeight - distanceY / 1.4);

                // These five points shape the fingertip. The curve reaches the key's bottom-left
                // corner, bulges a quarter of the key height above its centre, and returns to the
                // key bottom one finger width to the right.
                var middleLeft = new Point(key.Margin.Left, key.Margin.Top + key.ActualHeight);
                var middleLeft2 = new Point(keyX - width / 2, keyY);
                var middle = new Point(keyX, keyY - key.ActualHeight / 4);
                var middleRight = new Point(keyX + width / 4, keyY);
                var middleRight2 = new Point(key.Margin.Left + width, key.Margin.Top + key.ActualHeight);

                // The right side descends at the same 1/1.4 and 1/1.8 fractions of distanceY as
                // the left side. It ends on the bottom edge at the rest key's left margin, so the
                // outline stays open at the bottom.
                var right = new Point(_leftMiddleRestKey.Margin.Left - width / 1.5 + width, KeyBoardPanel.ActualHeight - distanceY / 1.4);
                var right2 = new Point(_leftMiddleRestKey.Margin.Left + 4, KeyBoardPanel.ActualHeight - distanceY / 1.8);
                var right3 = new Point(_leftMiddleRestKey.Margin.Left, KeyBoardPanel.ActualHeight);

                // The path is three cubic segments (left side up, fingertip, right side down) and
                // a final straight line back to the bottom edge.
                path = "M " + GetStr(left) + " C " + GetStr(left2) + "  " + GetStr(left3) + "  " + GetStr(middleLeft) +
                       " C " + GetStr(middleLeft2) + "  " + GetStr(middle) + "  " + GetStr(middleRight) + " C" + GetStr(middleRight2) + "  " + GetStr(right) + "  " + GetStr(right2) +
                       " L " + GetStr(right3);

                // Cartoon has no crease lines, so any left over from the default style are
                // cleared.
                _leftMiddleLinesPath.Data = null;
                _leftMiddlePath.Data = Geometry.Parse(path);
                // The resting or uncoloured finger gets the shared _fingerLineBrush at thickness
                // 1. The active, coloured finger gets its own _leftMiddleBrush at thickness 2.
                if (isRest || !ShowFingerLineColors) {
                    _leftMiddlePath.Stroke = _fingerLineBrush;
                    _leftMiddlePath.StrokeThickness = 1;
                }
                else {
                    _leftMiddlePath.Stroke = _leftMiddleBrush;
                    _leftMiddlePath.StrokeThickness = 2;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.Skeleton) {
                try {
                    // Skeleton places three joints between the base on the bottom edge and the key
                    // centre. middle1 is the base-to-key midpoint shifted 20 left, and middle2 is
                    // the middle1-to-key midpoint shifted 10 left. Base (100,200) and key (60,70)
                    // give middle1 (60,135) and middle2 (50,102.5).
                    var keyPoint = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                    var line = new Point(_leftMiddleRestKey.Margin.Left - width / 2, KeyBoardPanel.ActualHeight);
                    var middle1 = new Point((line.X + keyPoint.X) / 2 - 20, (line.Y + keyPoint.Y) / 2);
                    var middle2 = new Point((keyPoint.X + middle1.X) / 2 - 10, (keyPoint.Y + middle1.Y) / 2);

                    // Each image's width comes from GetLength of its two joints and its rotation
                    // from GetAngle. The image is anchored at the joint nearer the fingertip.
                    var length1 = GetLength(middle1, line);
                    var angle1 = GetAngle(middle1, line);
                    _leftMiddleImage1.Width = length1;
                    _leftMiddleImage1.Height = width;
                    Canvas.SetLeft(_leftMiddleImage1, middle1.X);
                    // Subtracting half the height centres the image vertically on the joint. The
                    // last two RotatedImage arguments pass that same left-edge midpoint (0, half
                    // height), so it stays on the joint.
                    Canvas.SetTop(_leftMiddleImage1, middle1.Y - _leftMiddleImage1.Height / 2);
                    RotatedImage(_leftMiddleImage1, angle1, 0, _leftMiddleImage1.Height / 2);

                    var length2 = GetLength(middle2, middle1);
                    var angle2 = GetAngle(middle2, middle1);
                    _leftMiddleImage2.Width = length2;
                    // Heights shrink by 5 per segment toward the tip (width, width - 5, width -
                    // 10), giving a tapering finger.
                    _leftMiddleImage2.Height = width - 5;
                    Canvas.SetLeft(_leftMiddleImage2, middle2.X);
                    Canvas.SetTop(_leftMiddleImage2, middle2.Y - _leftMiddleImage2.Height / 2);
                    RotatedImage(_leftMiddleImage2, angle2, 0, _leftMiddleImage2.Height / 2);

                    var length3 = GetLength(keyPoint, middle2);
                    var angle3 = GetAngle(keyPoint, middle2);
                    _leftMiddleImage3.Width = length3;
                    _leftMiddleImage3.Height = width - 10;
                    Canvas.SetLeft(_leftMiddleImage3, keyPoint.X);
                    Canvas.SetTop(_leftMiddleImage3, keyPoint.Y - _leftMiddleImage3.Height / 2);
                    RotatedImage(_leftMiddleImage3, angle3, 0, _leftMiddleImage3.Height / 2);

                    // The resting finger is drawn at 0.5 opacity and the pressing finger at 0.8.
                    if (isRest) {
                        _leftMiddleImage1.Opacity = 0.5;
                        _leftMiddleImage2.Opacity = 0.5;
                        _leftMiddleImage3.Opacity = 0.5;
                    }
                    else {
                        _leftMiddleImage1.Opacity = 0.8;
                        _leftMiddleImage2.Opacity = 0.8;
                        _leftMiddleImage3.Opacity = 0.8;
                    }
                }
                catch (Exception ex) {
                    // On any failure the exception is logged and the preview type falls back to
                    // Cartoon. Cartoon's branch builds only a path, with no images.
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.XRay) {
                try {
                    var geometryGroup = new GeometryGroup();
                    // XRay uses the same three joints as Skeleton, but with narrower images (width
                    // / 1.5, then minus 4 and minus 8) so the outline drawn later surrounds them.
                    var widthMiddle = width / 1.5;
                    var keyPoint = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                    var line = new Point(_leftMiddleRestKey.Margin.Left - width / 2, KeyBoardPanel.ActualHeight);
                    var middle1 = new Point((line.X + keyPoint.X) / 2 - 20, (line.Y + keyPoint.Y) / 2);
                    var middle2 = new Point((keyPoint.X + middle1.X) / 2 - 10, (keyPoint.Y + middle1.Y) / 2);


                    var length1 = GetLength(middle1, line);
                    var angle1 = GetAngle(middle1, line);
                    _leftMiddleImage1.Width = length1;
                    _leftMiddleImage1.Height = widthMiddle;
                    Canvas.SetLeft(_leftMiddleImage1, middle1.X);
                    Canvas.SetTop(_leftMiddleImage1, middle1.Y - _leftMiddleImage1.Height / 2);
                    RotatedImage(_leftMiddleImage1, angle1, 0, _leftMiddleImage1.Height / 2);

                    var length2 = GetLength(middle2, middle1);
                    var angle2 = GetAngle(middle2, middle1);
                    _leftMiddleImage2.Width = length2;
                    _leftMiddleImage2.Height = widthMiddle - 4;
                    Canvas.SetLeft(_leftMiddleImage2, middle2.X);
                    Canvas.SetTop(_leftMiddleImage2, middle2.Y - _leftMiddleImage2.Height / 2);
                    RotatedImage(_leftMiddleImage2, angle2, 0, _leftMiddleImage2.Height / 2);

                    var length3 = GetLength(keyPoint, middle2);
                    var angle3 = GetAngle(keyPoint, middle2);
                    _leftMiddleImage3.Width = length3;
                    _leftMiddleImage3.Height = widthMiddle - 8;
                    Canvas.SetLeft(_leftMiddleImage3, keyPoint.X);
                    Canvas.SetTop(_leftMiddleImage3, keyPoint.Y - _leftMiddleImage3.Height / 2);
                    RotatedImage(_leftMiddleImage3, angle3, 0, _leftMiddleImage3.Height / 2);

                    if (isRest) {
                        _leftMiddleImage1.Opacity = 0.5;
                        _leftMiddleImage2.Opacity = 0.5;
                        _leftMiddleImage3.Opacity = 0.5;
                    }
                    else {
                        _leftMiddleImage1.Opacity = 0.8;
                        _leftMiddleImage2.Opacity = 0.8;
                        _leftMiddleImage3.Opacity = 0.8;
                    }

                    // The outline starts on the bottom edge at the left margin of
                    // _leftIndexRestKey minus GetRingWidth(). The outline's side points then come
                    // from GetParallelPoints, offset from each bone segment.
                    var line2 = new Point(_leftIndexRestKey.Margin.Left - GetRingWidth(), KeyBoardPanel.ActualHeight);
                    // Going up the finger, pair1, pair2 and pair3 follow the bone segments base to
                    // middle1, middle1 to middle2 and middle2 to key. Their offsets are width/2,
                    // width/2 - 1.5 and width/2 - 2.5, so the outline narrows toward the tip.
                    var pair1 = GetParallelPoints(line, middle1, width / 2);
                    // GetX is asked for an x on the pair's line at a chosen y. The ±8 values place
                    // control points 8 units from a segment end, so adjacent segments join in a
                    // curve rather than a sharp corner.
                    var ex = GetX(KeyBoardPanel.ActualHeight - 2, pair1.Item1, pair1.Item2);
                    var point1 = new Point(ex, KeyBoardPanel.ActualHeight - 2);
                    var center = new Point((pair1.Item1.X + pair1.Item2.X) / 2, (pair1.Item1.Y + pair1.Item2.Y) / 2);
                    var ex2 = GetX(pair1.Item2.Y + 8, pair1.Item1, pair1.Item2);
                    var point2 = new Point(ex2, pair1.Item2.Y + 8);
                    var point3 = new Point(pair1.Item2.X, pair1.Item2.Y);

                    var pair2 = GetParallelPoints(middle1, middle2, width / 2 - 1.5);
                    var ex3 = GetX(pair2.Item1.Y - 8, pair2.Item1, pair2.Item2);
                    var point4 = new Point(ex3, pair2.Item1.Y - 8);
                    var ex4 = GetX(pair2.Item2.Y + 8, pair2.Item1, pair2.Item2);
                    var point5 = new Point(ex4, pair2.Item2.Y + 8);
                    var point6 = new Point(pair2.Item2.X, pair2.Item2.Y);
                    var pair3 = GetParallelPoints(middle2, keyPoint, width / 2 - 2.5);
                    var ex5 = GetX(pair3.Item1.Y - 8, pair3.Item1, pair3.Item2);
                    var point7 = new Point(ex5, pair2.Item2.Y - 8);
                    var point8 = new Point(pair3.Item2.X, pair3.Item2.Y);
                    var ex1 = GetX(keyPoint.Y - 5, middle2, keyPoint);
                    var point9 = new Point(ex1, keyPoint.Y - 5);

                    // Coming back down, pair4, pair5 and pair6 reverse the segment order (key to
                    // middle2, middle2 to middle1, middle1 to base) with the same offsets. This
                    // traces the finger's other side to point17 on the bottom edge.
                    var pair4 = GetParallelPoints(keyPoint, middle2, width / 2 - 2.5);

                    var point10 = pair4.Item1;
                    var ex6 = GetX(pair4.Item2.Y - 8, pair4.Item1, pair4.Item2);
                    var point11 = new Point(ex6, pair4.Item2.Y - 8);
                    var point12 = new Point(pair4.Item2.X, pair4.Item2.Y);
                    var pair5 = GetParallelPoints(middle2, middle1, width / 2 - 1.5);
                    var ex7 = GetX(pair5.Item1.Y + 8, pair5.Item1, pair5.Item2);
                    var point13 = new Point(ex7, pair5.Item1.Y + 8);
                    var ex8 = GetX(pair5.Item2.Y - 8, pair5.Item1, pair5.Item2);
                    var point14 = new Point(ex8, pair5.Item2.Y - 8);
                    var point15 = new Point(pair5.Item2.X, pair5.Item2.Y);
                    var pair6 = GetParallelPoints(middle1, line, width / 2);
                    var ex9 = GetX(pair6.Item1.Y + 8, pair6.Item1, pair6.Item2);
                    var point16 = new Point(ex9, pair6.Item1.Y + 8);
                    var ex10 = GetX(KeyBoardPanel.ActualHeight, pair6.Item1, pair6.Item2);
                    var point17 = new Point(ex10, KeyBoardPanel.ActualHeight);

                    // The outline is a smooth start from line2, Bezier curves through the parallel
                    // points, a straight piece at the fingertip from point10 to point11, and
                    // curves back down ending at point17.
                    path = "M " + GetStr(line2) + " S " + GetStr(point1) + "  " + GetStr(center) + " C " + GetStr(point2) + "  " + GetStr(point3) + "  " + GetStr(point4) +
                           " C " + GetStr(point5) + "  " + GetStr(point6) + "  " + GetStr(point7) + " C " + GetStr(point8) + "  " + GetStr(point9) + "  " + GetStr(point10) +
                           " L " + GetStr(point11) + " C " + GetStr(point12) + "  " + GetStr(point13) + "  " + GetStr(point14) + " C " + GetStr(point15) + "  " + GetStr(point16) +
                           "  " + GetStr(point17);

                    // The outline replaces _leftMiddlePath's data, but this branch leaves its
                    // stroke and _leftMiddleLinesPath as they were.
                    geometryGroup.Children.Add(Geometry.Parse(path));
                    _leftMiddlePath.Data = geometryGroup;
                }
                catch (Exception ex) {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.Robot) {
                try {
                    var keyPoint = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                    var line = new Point(_leftMiddleRestKey.Margin.Left - width / 2, KeyBoardPanel.ActualHeight);
                    var middle1 = new Point((line.X + keyPoint.X) / 2 - 20, (line.Y + keyPoint.Y) / 2);
                    var middle2 = new Point((keyPoint.X + middle1.X) / 2 - 10, (keyPoint.Y + middle1.Y) / 2);

                    var length1 = GetLength(middle1, line);
                    var angle1 = GetAngle(middle1, line);
                    _leftMiddleImage1.Width = length1;
                    _leftMiddleImage1.Height = width;
                    Canvas.SetLeft(_leftMiddleImage1, middle1.X);
                    Canvas.SetTop(_leftMiddleImage1, middle1.Y - _leftMiddleImage1.Height / 2);
                    RotatedImage(_leftMiddleImage1, angle1, 0, _leftMiddleImage1.Height / 2);

                    var length2 = GetLength(middle2, middle1);
                    var angle2 = GetAngle(middle2, middle1);
                    // Robot matches Skeleton, except the two upper segments are 4 units longer
                    // than their joint distance.
                    _leftMiddleImage2.Width = length2 + 4;
                    _leftMiddleImage2.Height = width - 5;
                    Canvas.SetLeft(_leftMiddleImage2, middle2.X);
                    Canvas.SetTop(_leftMiddleImage2, middle2.Y - _leftMiddleImage2.Height / 2);
                    RotatedImage(_leftMiddleImage2, angle2, 0, _leftMiddleImage2.Height / 2);

                    var length3 = GetLength(keyPoint, middle2);
                    var angle3 = GetAngle(keyPoint, middle2);
                    _leftMiddleImage3.Width = length3 + 4;
                    _leftMiddleImage3.Height = width - 10;
                    Canvas.SetLeft(_leftMiddleImage3, keyPoint.X);
                    Canvas.SetTop(_leftMiddleImage3, keyPoint.Y - _leftMiddleImage3.Height / 2);
                    RotatedImage(_leftMiddleImage3, angle3, 0, _leftMiddleImage3.Height / 2);

                    if (isRest) {
                        _leftMiddleImage1.Opacity = 0.5;
                        _leftMiddleImage2.Opacity = 0.5;
                        _leftMiddleImage3.Opacity = 0.5;
                    }
                    else {
                        _leftMiddleImage1.Opacity = 0.8;
                        _leftMiddleImage2.Opacity = 0.8;
                        _leftMiddleImage3.Opacity = 0.8;
                    }
                }
                catch (Exception ex) {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else {
                try {
                    var geometryGroup = new GeometryGroup();
                    var geometryGroupLines = new GeometryGroup();
                    // The default style computes the same joints and outline as XRay but draws no
                    // images. It adds crease curves and applies stroke colours as Cartoon does.
                    var keyPoint = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                    var line = new Point(_leftMiddleRestKey.Margin.Left - width / 2, KeyBoardPanel.ActualHeight);
                    var middle1 = new Point((line.X + keyPoint.X) / 2 - 20, (line.Y + keyPoint.Y) / 2);
                    var middle2 = new Point((keyPoint.X + middle1.X) / 2 - 10, (keyPoint.Y + middle1.Y) / 2);

                    var line2 = new Point(_leftIndexRestKey.Margin.Left - GetRingWidth(), KeyBoardPanel.ActualHeight);
                    var pair1 = GetParallelPoints(line, middle1, width / 2);
                    var ex = GetX(KeyBoardPanel.ActualHeight - 2, pair1.Item1, pair1.Item2);
                    var point1 = new Point(ex, KeyBoardPanel.ActualHeight - 2);
                    var center = new Point((pair1.Item1.X + pair1.Item2.X) / 2, (pair1.Item1.Y + pair1.Item2.Y) / 2);
                    var ex2 = GetX(pair1.Item2.Y + 8, pair1.Item1, pair1.Item2);
                    var point2 = new Point(ex2, pair1.Item2.Y + 8);
                    var point3 = new Point(pair1.Item2.X, pair1.Item2.Y);

                    var pair2 = GetParallelPoints(middle1, middle2, width / 2 - 1.5);
                    var ex3 = GetX(pair2.Item1.Y - 8, pair2.Item1, pair2.Item2);
                    var point4 = new Point(ex3, pair2.Item1.Y - 8);
                    var ex4 = GetX(pair2.Item2.Y + 8, pair2.Item1, pair2.Item2);
                    var point5 = new Point(ex4, pair2.Item2.Y + 8);
                    var point6 = new Point(pair2.Item2.X, pair2.Item2.Y);
                    var pair3 = GetParallelPoints(middle2, keyPoint, width / 2 - 2.5);
                    var ex5 = GetX(pair3.Item1.Y - 8, pair3.Item1, pair3.Item2);
                    var point7 = new Point(ex5, pair2.Item2.Y - 8);
                    var point8 = new Point(pair3.Item2.X, pair3.Item2.Y);
                    var ex1 = GetX(keyPoint.Y - 5, middle2, keyPoint);
                    var point9 = new Point(ex1, keyPoint.Y - 5);

                    var pair4 = GetParallelPoints(keyPoint, middle2, width / 2 - 2.5);

                    var point10 = pair4.Item1;
                    var ex6 = GetX(pair4.Item2.Y - 8, pair4.Item1, pair4.Item2);
                    var point11 = new Point(ex6, pair4.Item2.Y - 8);
                    var point12 = new Point(pair4.Item2.X, pair4.Item2.Y);
                    var pair5 = GetParallelPoints(middle2, middle1, width / 2 - 1.5);
                    var ex7 = GetX(pair5.Item1.Y + 8, pair5.Item1, pair5.Item2);
                    var point13 = new Point(ex7, pair5.Item1.Y + 8);
                    var ex8 = GetX(pair5.Item2.Y - 8, pair5.Item1, pair5.Item2);
                    var point14 = new Point(ex8, pair5.Item2.Y - 8);
                    var point15 = new Point(pair5.Item2.X, pair5.Item2.Y);
                    var pair6 = GetParallelPoints(middle1, line, width / 2);
                    var ex9 = GetX(pair6.Item1.Y + 8, pair6.Item1, pair6.Item2);
                    var point16 = new Point(ex9, pair6.Item1.Y + 8);
                    var ex10 = GetX(KeyBoardPanel.ActualHeight, pair6.Item1, pair6.Item2);
                    var point17 = new Point(ex10, KeyBoardPanel.ActualHeight);

                    path = "M " + GetStr(line2) + " S " + GetStr(point1) + "  " + GetStr(center) + " C " + GetStr(point2) + "  " + GetStr(point3) + "  " + GetStr(point4) +
                           " C " + GetStr(point5) + "  " + GetStr(point6) + "  " + GetStr(point7) + " C " + GetStr(point8) + "  " + GetStr(point9) + "  " + GetStr(point10) +
                           " L " + GetStr(point11) + " C " + GetStr(point12) + "  " + GetStr(point13) + "  " + GetStr(point14) + " C " + GetStr(point15) + "  " + GetStr(point16) +
                           "  " + GetStr(point17);

                    geometryGroup.Children.Add(Geometry.Parse(path));

                    // Each crease is a smooth curve from one outline point to its opposite point
                    // across the finger, widened by half a unit at each end. It bows to 8 above
                    // the second point's y, with the midpoint of the two x values as control
                    // point.
                    var path1 = "M " + GetStr(new Point(point7.X - .5, point7.Y)) + " S " + GetStr((point7.X + point11.X) / 2, point11.Y - 8) + " " + GetStr(new Point(point11.X + .5, point11.Y));
                    var path2 = "M " + GetStr(new Point(point2.X - .5, point2.Y)) + " S " + GetStr((point2.X + point16.X) / 2, point16.Y - 8) + " " + GetStr(new Point(point16.X + .5, point16.Y));

                    geometryGroupLines.Children.Add(Geometry.Parse(path1));
                    geometryGroupLines.Children.Add(Geometry.Parse(path2));
                    // The crease lines go into the separate _leftMiddleLinesPath, so other
                    // branches can clear them independently of the outline in _leftMiddlePath.
                    _leftMiddleLinesPath.Data = geometryGroupLines;
                    _leftMiddlePath.Data = geometryGroup;
                    // The stroke rule matches Cartoon: neutral brush at thickness 1 for rest or
                    // uncoloured, the finger's own brush at thickness 2 otherwise.
                    if (isRest || !ShowFingerLineColors) {
                        _leftMiddlePath.Stroke = _fingerLineBrush;
                        _leftMiddlePath.StrokeThickness = 1;
                    }
                    else {
                        _leftMiddlePath.Stroke = _leftMiddleBrush;
                        _leftMiddlePath.StrokeThickness = 2;
                    }
                }
                catch (Exception ex) {
                    // A failed build is logged and the preview type is switched to Cartoon, so the
                    // next call takes the Cartoon branch.
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
        }
    }
}

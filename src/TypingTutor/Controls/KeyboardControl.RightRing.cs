/*
 * Draws the right ring finger on the keyboard overlay, reaching from below the panel's bottom edge
 * up to the centre of the key passed in, in whichever style FingersPreviewType selects. Cartoon
 * and Default build WPF path-markup strings and parse them into _rightRingPath, and Default also
 * puts two short crease arcs into _rightRingLinesPath. Skeleton, X-Ray and Robot instead size,
 * place and rotate the three bone images _rightRingImage1 to _rightRingImage3, one per finger
 * segment, and X-Ray also adds an outline around them. Every style except Cartoon runs inside a
 * try block whose catch logs the exception and sets FingersPreviewType to Cartoon. The layout
 * fields (_rightRingRestKey, _rightMiddleRestKey, KeyBoardPanel) must already be measured, because
 * every coordinate comes from their Margin and Actual sizes.
 */
using System;
using System.ComponentModel;
using System.Text.Json;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using TypingTutor.Utils;
using Point = System.Windows.Point;

namespace TypingTutor.Controls
{
    /// <summary>
    /// Interaction logic for KeyboardControl.xaml
    /// </summary>
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged
    {
        /// <summary>
        /// Computes every point in KeyBoardPanel coordinates from the key's Margin and
        /// ActualWidth/ActualHeight, so the key must be laid out first. isRest switches to the
        /// faded look: thin neutral stroke or lower image opacity. The base of the finger is always
        /// anchored to the right of _rightRingRestKey, whatever key is targeted.
        /// </summary>
        private void DrawRightRing(KeyControl key, bool isRest = false)
        {
            // With no rest key or with previews turned off, the method returns before touching any
            // geometry or image, so whatever was drawn last stays on screen.
            if (_rightRingRestKey == null || FingersPreviewType == FingerPreviewTypes.None)
            {
                return;
            }

            // ringHeight is half the finger width. The outline code uses it as the offset from a
            // bone's centre line to one edge, which makes the outline ringWidth wide at the base.
            double ringWidth = GetRingWidth();
            double ringHeight = ringWidth / 2;

            // Distance from the key's bottom edge down to the panel's bottom edge. Example: panel
            // height 200, key Top 100 and height 40 gives 200 - 140 = 60.
            double _yAxes = KeyBoardPanel.ActualHeight - (key.Margin.Top + key.ActualHeight);

            string path = "";

            // Cartoon is a single closed-looking stroke. It rises from the bottom edge to the
            // key's bottom-right corner, bends over a tip just above the key centre, and returns
            // to the right edge of the rest key.
            if (FingersPreviewType == FingerPreviewTypes.Cartoon)
            {
                #region Cartoon
                var keyX = key.Margin.Left + key.ActualWidth / 2;
                var keyY = key.Margin.Top + key.ActualHeight / 2;

                // startPoint, point1 and point2 share one x, ringWidth to the right of the rest
                // key's right edge, so the first curve leaves the bottom edge vertically. With
                // _yAxes 60 and panel height 200, the control points sit at y = 200 - 60/1.8 ≈
                // 166.7 and y = 200 - 60/1.4 ≈ 157.1.
                var startPoint = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.ActualWidth + ringWidth, KeyBoardPanel.ActualHeight);
                var point1 = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.ActualWidth + ringWidth, KeyBoardPanel.ActualHeight - _yAxes / 1.8);
                var point2 = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.ActualWidth + ringWidth, KeyBoardPanel.ActualHeight - _yAxes / 1.4);
                var point3 = new Point(key.Margin.Left + key.ActualWidth, key.Margin.Top + key.ActualHeight);
                // point4 to point6 draw the fingertip. The arc runs from half a ring width right
                // of the key centre, through a peak a quarter of the key height above it, to half
                // a ring width left of it.
                var point4 = new Point(keyX + ringWidth / 2, keyY);
                var point5 = new Point(keyX, keyY - key.ActualHeight / 4);
                var point6 = new Point(keyX - ringWidth / 2, keyY);
                // The return side starts ringWidth left of the key's right edge. It mirrors the
                // rising side so that the finger keeps roughly ringWidth of thickness.
                var point7 = new Point(key.Margin.Left + key.ActualWidth - ringWidth, key.Margin.Top + key.ActualHeight);
                var point8 = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.ActualWidth + ringWidth / 1.5 - ringWidth, KeyBoardPanel.ActualHeight - _yAxes / 1.4);
                var point9 = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.ActualWidth - 4, KeyBoardPanel.ActualHeight - _yAxes / 1.8);
                var point10 = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.ActualWidth, KeyBoardPanel.ActualHeight);

                // Path markup: M moves to the start, each C takes two control points and an end
                // point, and L closes straight down to the bottom edge at the rest key's right
                // edge.
                path = "M " + GetStr(startPoint) +
                    " C " + GetStr(point1) + "  " + GetStr(point2) + "  " + GetStr(point3) +
                    " C " + GetStr(point4) + "  " + GetStr(point5) + "  " + GetStr(point6) +
                    " C" + GetStr(point7) + "  " + GetStr(point8) + "  " + GetStr(point9) +
                    " L " + GetStr(point10);

                // The crease lines belong only to the Default style, so they are cleared here or
                // they would stay visible over the cartoon finger.
                _rightRingLinesPath.Data = null;
                _rightRingPath.Data = Geometry.Parse(path);
                // A resting hand, or ShowFingerLineColors turned off, gets the shared
                // _fingerLineBrush at thickness 1. An active finger gets its own _rightRingBrush
                // at thickness 2.
                if (isRest || ShowFingerLineColors == false)
                {
                    _rightRingPath.Stroke = _fingerLineBrush;
                    _rightRingPath.StrokeThickness = 1;
                }
                else
                {
                    _rightRingPath.Stroke = _rightRingBrush;
                    _rightRingPath.StrokeThickness = 2;
                }
                #endregion
            }
            else if (FingersPreviewType == FingerPreviewTypes.Skeleton)
            {
                #region Skeleton
                try
                {
                    // The skeleton has three bones: base to middlePoint2, middlePoint2 to
                    // middlePoint3, and middlePoint3 to the key centre (startPoint). The tip bone
                    // reaches the key centre while the base sits at the bottom edge, ringHeight
                    // right of the rest key.
                    var keyX1 = key.Margin.Left + key.ActualWidth / 2;
                    var keyY1 = key.Margin.Top + key.ActualHeight / 2;

                    var startPoint = new Point(keyX1, keyY1);
                    var endPoint = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.Width + ringHeight, KeyBoardPanel.ActualHeight);

                    Point middlePoint = new Point((endPoint.X + startPoint.X) / 2, (endPoint.Y + startPoint.Y) / 2);
                    // The joints bow to the right of the straight base-to-key line. middlePoint2
                    // is the midpoint moved 20 right, and middlePoint3 is the midpoint of
                    // startPoint and middlePoint2 moved 10 right. Example: startPoint (300,80) and
                    // endPoint (260,200) give the midpoint (280,140), middlePoint2 (300,140) and
                    // middlePoint3 (310,110).
                    Point middlePoint2 = new Point((endPoint.X + startPoint.X) / 2 + 20, (endPoint.Y + startPoint.Y) / 2);
                    Point middlePoint3 = new Point((startPoint.X + middlePoint2.X) / 2 + 10, (startPoint.Y + middlePoint2.Y) / 2);

                    // Each bone image gets the length of its segment as Width and is rotated by
                    // that segment's angle. GetLength and GetAngle both take the segment's points
                    // in the same order.
                    var length = GetLength(middlePoint2, endPoint);
                    var angle = GetAngle(middlePoint2, endPoint);

                    // Base bone: it is placed with its left edge on middlePoint2 and shifted up by
                    // half its height, so its centre line runs through the joint.
                    _rightRingImage1.Width = length;
                    _rightRingImage1.Height = ringWidth;
                    Canvas.SetLeft(_rightRingImage1, middlePoint2.X);
                    Canvas.SetTop(_rightRingImage1, middlePoint2.Y - _rightRingImage1.Height / 2);
                    // The pivot passed is (0, Height / 2), the image's left-middle point, which is
                    // the same point that SetLeft/SetTop put on the joint. The bone therefore
                    // swings about that joint.
                    RotatedImage(_rightRingImage1, angle, 0, _rightRingImage1.Height / 2);

                    var length1 = GetLength(middlePoint3, middlePoint2);
                    var angle1 = GetAngle(middlePoint3, middlePoint2);

                    _rightRingImage2.Width = length1;
                    // Bone heights taper by 5 per segment towards the tip. A ringWidth under 10
                    // makes the tip height negative, which WPF rejects by throwing, and that ends
                    // in the catch below.
                    _rightRingImage2.Height = ringWidth - 5;
                    Canvas.SetLeft(_rightRingImage2, middlePoint3.X);
                    Canvas.SetTop(_rightRingImage2, middlePoint3.Y - _rightRingImage2.Height / 2);
                    RotatedImage(_rightRingImage2, angle1, 0, _rightRingImage2.Height / 2);

                    var length2 = GetLength(startPoint, middlePoint3);
                    var angle2 = GetAngle(startPoint, middlePoint3);

                    _rightRingImage3.Width = length2;
                    _rightRingImage3.Height = ringWidth - 10;
                    Canvas.SetLeft(_rightRingImage3, startPoint.X);
                    Canvas.SetTop(_rightRingImage3, startPoint.Y - _rightRingImage3.Height / 2);
                    RotatedImage(_rightRingImage3, angle2, 0, _rightRingImage3.Height / 2);

                    // Resting fingers are drawn at 0.5 opacity and the active finger at 0.8, so a
                    // resting hand looks faded.
                    if (isRest)
                    {
                        _rightRingImage1.Opacity = 0.5;
                        _rightRingImage2.Opacity = 0.5;
                        _rightRingImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _rightRingImage1.Opacity = 0.8;
                        _rightRingImage2.Opacity = 0.8;
                        _rightRingImage3.Opacity = 0.8;
                    }
                }
                catch (Exception ex)
                {
                    // Any failure is logged, and the preview style is set to Cartoon, whose branch
                    // has no try block, instead of this style being kept.
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
                #endregion
            }
            else if (FingersPreviewType == FingerPreviewTypes.XRay)
            {
                #region X-Ray
                try
                {
                    // X-Ray draws the same three bones, narrower, plus the outline that the
                    // Default style uses, placed in _rightRingPath.
                    var geometryAllRx1 = new GeometryGroup();

                    // The bones here are ringWidth / 1.5 wide, so the ringWidth-wide outline
                    // leaves a visible margin around them.
                    var width = ringWidth / 1.5;
                    var keyX1 = key.Margin.Left + key.ActualWidth / 2;
                    var keyY1 = key.Margin.Top + key.ActualHeight / 2;

                    var startPoint = new Point(keyX1, keyY1);
                    var endPoint = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.Width + ringHeight, KeyBoardPanel.ActualHeight);

                    Point middlePoint = new Point((endPoint.X + startPoint.X) / 2, (endPoint.Y + startPoint.Y) / 2);
                    Point middlePoint2 = new Point((endPoint.X + startPoint.X) / 2 + 20, (endPoint.Y + startPoint.Y) / 2);
                    Point middlePoint3 = new Point((startPoint.X + middlePoint2.X) / 2 + 10, (startPoint.Y + middlePoint2.Y) / 2);

                    var length = GetLength(middlePoint2, endPoint);
                    var angle = GetAngle(middlePoint2, endPoint);

                    _rightRingImage1.Width = length;
                    _rightRingImage1.Height = width;
                    Canvas.SetLeft(_rightRingImage1, middlePoint2.X);
                    Canvas.SetTop(_rightRingImage1, middlePoint2.Y - _rightRingImage1.Height / 2);
                    RotatedImage(_rightRingImage1, angle, 0, _rightRingImage1.Height / 2);

                    var length1 = GetLength(middlePoint3, middlePoint2);
                    var angle1 = GetAngle(middlePoint3, middlePoint2);

                    _rightRingImage2.Width = length1;
                    _rightRingImage2.Height = width - 5;
                    Canvas.SetLeft(_rightRingImage2, middlePoint3.X);
                    Canvas.SetTop(_rightRingImage2, middlePoint3.Y - _rightRingImage2.Height / 2);
                    RotatedImage(_rightRingImage2, angle1, 0, _rightRingImage2.Height / 2);

                    var length2 = GetLength(startPoint, middlePoint3);
                    var angle2 = GetAngle(startPoint, middlePoint3);

                    _rightRingImage3.Width = length2;
                    _rightRingImage3.Height = width - 10;
                    Canvas.SetLeft(_rightRingImage3, startPoint.X);
                    Canvas.SetTop(_rightRingImage3, startPoint.Y - _rightRingImage3.Height / 2);
                    RotatedImage(_rightRingImage3, angle2, 0, _rightRingImage3.Height / 2);

                    if (isRest)
                    {
                        _rightRingImage1.Opacity = 0.5;
                        _rightRingImage2.Opacity = 0.5;
                        _rightRingImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _rightRingImage1.Opacity = 0.8;
                        _rightRingImage2.Opacity = 0.8;
                        _rightRingImage3.Opacity = 0.8;
                    }

                    // From here on the outline is built as in Default. Each bone is offset
                    // sideways, by ringHeight at the base and slightly less towards the tip, and
                    // points near each end of the offset lines become curve controls.
                    var startParallelPoints = GetParallelPoints(endPoint, middlePoint2, ringHeight);

                    var startPoint1 = new Point(startParallelPoints.Item1.X, KeyBoardPanel.ActualHeight);

                    var point1X = GetX(KeyBoardPanel.ActualHeight - 2, startParallelPoints.Item1, startParallelPoints.Item2);
                    var point1 = new Point(point1X, KeyBoardPanel.ActualHeight - 2);

                    var point1Y = GetX(KeyBoardPanel.ActualHeight - 20, startParallelPoints.Item1, startParallelPoints.Item2);
                    var point2 = new Point((startParallelPoints.Item1.X + startParallelPoints.Item2.X) / 2, (startParallelPoints.Item1.Y + startParallelPoints.Item2.Y) / 2);

                    var point2Y = GetX(startParallelPoints.Item2.Y + 8, startParallelPoints.Item1, startParallelPoints.Item2);
                    var point3 = new Point(point2Y, startParallelPoints.Item2.Y + 8);
                    var point4 = new Point(startParallelPoints.Item2.X, startParallelPoints.Item2.Y);

                    var parallelMiddle = GetParallelPoints(middlePoint2, middlePoint3, ringHeight - 1.5);

                    var point5X = GetX(parallelMiddle.Item1.Y - 8, parallelMiddle.Item1, parallelMiddle.Item2);
                    var point5 = new Point(point5X, parallelMiddle.Item1.Y - 8);

                    var point6X = GetX(parallelMiddle.Item2.Y + 8, parallelMiddle.Item1, parallelMiddle.Item2);
                    var point6 = new Point(point6X, parallelMiddle.Item2.Y + 8);
                    var point7 = new Point(parallelMiddle.Item2.X, parallelMiddle.Item2.Y);

                    var parallelMiddle1 = GetParallelPoints(middlePoint3, startPoint, ringHeight - 2.5);

                    var point8X = GetX(parallelMiddle1.Item1.Y - 8, parallelMiddle1.Item1, parallelMiddle1.Item2);
                    var point8 = new Point(point8X, parallelMiddle.Item2.Y - 8);
                    var point9 = new Point(parallelMiddle1.Item2.X, parallelMiddle1.Item2.Y);

                    var point10X = GetX(startPoint.Y - 5, middlePoint3, startPoint);
                    var point10 = new Point(point10X, startPoint.Y - 5);

                    var parallelMiddle2 = GetParallelPoints(startPoint, middlePoint3, ringHeight - 2.5);
                    var point11 = parallelMiddle2.Item1;

                    var point12X = GetX(parallelMiddle2.Item2.Y - 8, parallelMiddle2.Item1, parallelMiddle2.Item2);
                    var point12 = new Point(point12X, parallelMiddle2.Item2.Y - 8);
                    var point13 = new Point(parallelMiddle2.Item2.X, parallelMiddle2.Item2.Y);

                    var parallelMiddle3 = GetParallelPoints(middlePoint3, middlePoint2, ringHeight - 1.5);

                    var point14X = GetX(parallelMiddle3.Item1.Y + 8, parallelMiddle3.Item1, parallelMiddle3.Item2);
                    var point14 = new Point(point14X, parallelMiddle3.Item1.Y + 8);

                    var point15X = GetX(parallelMiddle3.Item2.Y - 8, parallelMiddle3.Item1, parallelMiddle3.Item2);
                    var point15 = new Point(point15X, parallelMiddle3.Item2.Y - 8);
                    var point16 = new Point(parallelMiddle3.Item2.X, parallelMiddle3.Item2.Y);

                    var parallelMiddle4 = GetParallelPoints(middlePoint2, endPoint, ringHeight);

                    var point17X = GetX(parallelMiddle4.Item1.Y + 8, parallelMiddle4.Item1, parallelMiddle4.Item2);
                    var point17 = new Point(point17X, parallelMiddle4.Item1.Y + 8);

                    var point18X = GetX(KeyBoardPanel.ActualHeight - 8, parallelMiddle4.Item1, parallelMiddle4.Item2);
                    var point18 = new Point(point18X, parallelMiddle4.Item2.Y - 8);

                    // The outline closes on the panel's bottom edge. Its x is built from
                    // _rightMiddleRestKey and a fresh GetRingWidth() call.
                    var endPoint1 = new Point(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.ActualWidth + GetRingWidth(), KeyBoardPanel.ActualHeight);

                    path = "M " + GetStr(startPoint1) + " S " + GetStr(point1) + "  " + GetStr(point2) + " C " + GetStr(point3) + "  " + GetStr(point4) + "  " + GetStr(point5) +
                        " C " + GetStr(point6) + "  " + GetStr(point7) + "  " + GetStr(point8) + " C " + GetStr(point9) + "  " + GetStr(point10) + "  " + GetStr(point11) +
                        " C " + GetStr(point12) + "  " + GetStr(point13) + "  " + GetStr(point14) + " C " + GetStr(point15) + "  " + GetStr(point16) + "  " + GetStr(point17) +
                        " S " + GetStr(point18) + "  " + GetStr(endPoint1);

                    // The parsed figure is wrapped in a GeometryGroup before it is assigned to
                    // _rightRingPath.Data.
                    geometryAllRx1.Children.Add(Geometry.Parse(path));

                    _rightRingPath.Data = geometryAllRx1;
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
                #endregion
            }
            else if (FingersPreviewType == FingerPreviewTypes.Robot)
            {
                #region Robot
                // Robot uses the same bone layout and image heights as Skeleton, without any
                // outline.
                try
                {
                    var keyX1 = key.Margin.Left + key.ActualWidth / 2;
                    var keyY1 = key.Margin.Top + key.ActualHeight / 2;

                    var startPoint = new Point(keyX1, keyY1);
                    var endPoint = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.Width + ringHeight, KeyBoardPanel.ActualHeight);

                    Point middlePoint = new Point((endPoint.X + startPoint.X) / 2, (endPoint.Y + startPoint.Y) / 2);
                    Point middlePoint2 = new Point((endPoint.X + startPoint.X) / 2 + 20, (endPoint.Y + startPoint.Y) / 2);
                    Point middlePoint3 = new Point((startPoint.X + middlePoint2.X) / 2 + 10, (startPoint.Y + middlePoint2.Y) / 2);

                    var length = GetLength(middlePoint2, endPoint);
                    var angle = GetAngle(middlePoint2, endPoint);

                    _rightRingImage1.Width = length;
                    _rightRingImage1.Height = ringWidth;
                    Canvas.SetLeft(_rightRingImage1, middlePoint2.X);
                    Canvas.SetTop(_rightRingImage1, middlePoint2.Y - _rightRingImage1.Height / 2);
                    RotatedImage(_rightRingImage1, angle, 0, _rightRingImage1.Height / 2);

                    var length1 = GetLength(middlePoint3, middlePoint2);
                    var angle1 = GetAngle(middlePoint3, middlePoint2);

                    // The two outer bones are 4 longer than their segments, so each overlaps the
                    // next joint and no gap shows where the rotated images meet.
                    _rightRingImage2.Width = length1 + 4;
                    _rightRingImage2.Height = ringWidth - 5;
                    Canvas.SetLeft(_rightRingImage2, middlePoint3.X);
                    Canvas.SetTop(_rightRingImage2, middlePoint3.Y - _rightRingImage2.Height / 2);
                    RotatedImage(_rightRingImage2, angle1, 0, _rightRingImage2.Height / 2);

                    var length2 = GetLength(startPoint, middlePoint3);
                    var angle2 = GetAngle(startPoint, middlePoint3);

                    _rightRingImage3.Width = length2 + 4;
                    _rightRingImage3.Height = ringWidth - 10;
                    Canvas.SetLeft(_rightRingImage3, startPoint.X);
                    Canvas.SetTop(_rightRingImage3, startPoint.Y - _rightRingImage3.Height / 2);
                    RotatedImage(_rightRingImage3, angle2, 0, _rightRingImage3.Height / 2);

                    if (isRest)
                    {
                        _rightRingImage1.Opacity = 0.5;
                        _rightRingImage2.Opacity = 0.5;
                        _rightRingImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _rightRingImage1.Opacity = 0.8;
                        _rightRingImage2.Opacity = 0.8;
                        _rightRingImage3.Opacity = 0.8;
                    }
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
                #endregion
            }
            else
            {
                #region Default
                try
                {
                    // Default draws a finger outline. geometryAll holds the outline and
                    // geometryAll1 holds two crease arcs at the joints, and they go to separate
                    // Path elements.
                    var geometryAll = new GeometryGroup();
                    var geometryAll1 = new GeometryGroup();

                    var keyX1 = key.Margin.Left + key.ActualWidth / 2;
                    var keyY1 = key.Margin.Top + key.ActualHeight / 2;

                    var startPoint = new Point(keyX1, keyY1);
                    // The bone points are computed exactly as in the image-based styles, so every
                    // style bends the finger the same way.
                    var endPoint = new Point(_rightRingRestKey.Margin.Left + _rightRingRestKey.Width + ringHeight, KeyBoardPanel.ActualHeight);

                    Point middlePoint = new Point((endPoint.X + startPoint.X) / 2, (endPoint.Y + startPoint.Y) / 2);
                    Point middlePoint2 = new Point((endPoint.X + startPoint.X) / 2 + 20, (endPoint.Y + startPoint.Y) / 2);
                    Point middlePoint3 = new Point((startPoint.X + middlePoint2.X) / 2 + 10, (startPoint.Y + middlePoint2.Y) / 2);

                    // GetParallelPoints takes the base bone's two ends and ringHeight. Its two
                    // results give the outline edge beside that bone: Item1 at the base end and
                    // Item2 at the joint end.
                    var startParallelPoints = GetParallelPoints(endPoint, middlePoint2, ringHeight);

                    // The outline starts on the bottom edge straight below the first offset point,
                    // so the finger appears to come up from outside the panel.
                    var startPoint1 = new Point(startParallelPoints.Item1.X, KeyBoardPanel.ActualHeight);

                    // GetX is given a target y and the two ends of an offset line, and its result
                    // is used as the x of a point at that y. point1 sits 2 px above the bottom
                    // edge on that line.
                    var point1X = GetX(KeyBoardPanel.ActualHeight - 2, startParallelPoints.Item1, startParallelPoints.Item2);
                    var point1 = new Point(point1X, KeyBoardPanel.ActualHeight - 2);

                    var point1Y = GetX(KeyBoardPanel.ActualHeight - 20, startParallelPoints.Item1, startParallelPoints.Item2);
                    var point2 = new Point((startParallelPoints.Item1.X + startParallelPoints.Item2.X) / 2, (startParallelPoints.Item1.Y + startParallelPoints.Item2.Y) / 2);

                    // Points 8 px inside each end of an offset segment act as curve controls near
                    // the joint. Together with the segment's end point, they round the bend
                    // instead of leaving a sharp corner.
                    var point2Y = GetX(startParallelPoints.Item2.Y + 8, startParallelPoints.Item1, startParallelPoints.Item2);
                    var point3 = new Point(point2Y, startParallelPoints.Item2.Y + 8);
                    var point4 = new Point(startParallelPoints.Item2.X, startParallelPoints.Item2.Y);

                    // Each bone further from the base is offset by less: 1.5 less for the middle
                    // bone and 2.5 less for the tip bone. This tapers the finger towards the tip.
                    var parallelMiddle = GetParallelPoints(middlePoint2, middlePoint3, ringHeight - 1.5);

                    var point5X = GetX(parallelMiddle.Item1.Y - 8, parallelMiddle.Item1, parallelMiddle.Item2);
                    var point5 = new Point(point5X, parallelMiddle.Item1.Y - 8);

                    var point6X = GetX(parallelMiddle.Item2.Y + 8, parallelMiddle.Item1, parallelMiddle.Item2);
                    var point6 = new Point(point6X, parallelMiddle.Item2.Y + 8);
                    var point7 = new Point(parallelMiddle.Item2.X, parallelMiddle.Item2.Y);

                    var parallelMiddle1 = GetParallelPoints(middlePoint3, startPoint, ringHeight - 2.5);

                    var point8X = GetX(parallelMiddle1.Item1.Y - 8, parallelMiddle1.Item1, parallelMiddle1.Item2);
                    var point8 = new Point(point8X, parallelMiddle.Item2.Y - 8);
                    var point9 = new Point(parallelMiddle1.Item2.X, parallelMiddle1.Item2.Y);

                    // point10 sits 5 above the key centre on the tip bone's own line. Used as a
                    // control point, it shapes the rounded fingertip between the two sides.
                    var point10X = GetX(startPoint.Y - 5, middlePoint3, startPoint);
                    var point10 = new Point(point10X, startPoint.Y - 5);

                    // The return side uses the same bones with their end points given in the
                    // opposite order: tip bone, then middle, then base. Each reversed pair is
                    // passed to GetParallelPoints with the same offset as its outbound pair, so
                    // the outline comes back down the finger.
                    var parallelMiddle2 = GetParallelPoints(startPoint, middlePoint3, ringHeight - 2.5);
                    var point11 = parallelMiddle2.Item1;
                    
                    var point12X = GetX(parallelMiddle2.Item2.Y - 8, parallelMiddle2.Item1, parallelMiddle2.Item2);
                    var point12 = new Point(point12X, parallelMiddle2.Item2.Y - 8);
                    var point13 = new Point(parallelMiddle2.Item2.X, parallelMiddle2.Item2.Y);

                    var parallelMiddle3 = GetParallelPoints(middlePoint3, middlePoint2, ringHeight - 1.5);

                    var point14X = GetX(parallelMiddle3.Item1.Y + 8, parallelMiddle3.Item1, parallelMiddle3.Item2);
                    var point14 = new Point(point14X, parallelMiddle3.Item1.Y + 8);

                    var point15X = GetX(parallelMiddle3.Item2.Y - 8, parallelMiddle3.Item1, parallelMiddle3.Item2);
                    var point15 = new Point(point15X, parallelMiddle3.Item2.Y - 8);
                    var point16 = new Point(parallelMiddle3.Item2.X, parallelMiddle3.Item2.Y);

                    // The last offset is again the full ringHeight, which matches the outbound
                    // base width so the finger's two sides finish equally thick.
                    var parallelMiddle4 = GetParallelPoints(middlePoint2, endPoint, ringHeight);

                    var point17X = GetX(parallelMiddle4.Item1.Y + 8, parallelMiddle4.Item1, parallelMiddle4.Item2);
                    var point17 = new Point(point17X, parallelMiddle4.Item1.Y + 8);

                    var point18X = GetX(KeyBoardPanel.ActualHeight - 8, parallelMiddle4.Item1, parallelMiddle4.Item2);
                    var point18 = new Point(point18X, parallelMiddle4.Item2.Y - 8);

                    var endPoint1 = new Point(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.ActualWidth + GetRingWidth(), KeyBoardPanel.ActualHeight);

                    // S is a smooth cubic: its first control point mirrors the previous curve's
                    // second one, which gives two point arguments each. The C segments walk up one
                    // side, around the tip and down the other.
                    path = "M " + GetStr(startPoint1) + " S " + GetStr(point1) + "  " + GetStr(point2) + " C " + GetStr(point3) + "  " + GetStr(point4) + "  " + GetStr(point5) +
                        " C " + GetStr(point6) + "  " + GetStr(point7) + "  " + GetStr(point8) + " C " + GetStr(point9) + "  " + GetStr(point10) + "  " + GetStr(point11) +
                        " C " + GetStr(point12) + "  " + GetStr(point13) + "  " + GetStr(point14) + " C " + GetStr(point15) + "  " + GetStr(point16) + "  " + GetStr(point17) +
                        " S " + GetStr(point18) + "  " + GetStr(endPoint1);

                    geometryAll.Children.Add(Geometry.Parse(path));

                    // The first crease runs across the middle-to-tip joint, from point8 to
                    // point12. Each end is pushed 0.5 outward so the line reaches the outline.
                    var pointInX = point8.X - 0.5;
                    var pointInY = point8.Y;

                    var pointIn = new Point(pointInX, pointInY);

                    var pointOutX = point12.X + 0.5;
                    var pointOutY = point12.Y;

                    var pointOut = new Point(pointOutX, pointOutY);

                    // The crease peaks midway between its ends and 15 above point12, which bows it
                    // towards the tip like a knuckle fold.
                    var middlePoint1 = (point8.X + point12.X) / 2;

                    var middleX = middlePoint1;
                    var middleY = point12.Y - 15;

                    // The second crease crosses the base-to-middle joint, between point3 and
                    // point17, again widened by 0.5 each side. It is bowed less, 10 above point17.
                    var pointInX1 = point3.X - 0.5;
                    var pointInY1 = point3.Y;

                    var pointIn1 = new Point(pointInX1, pointInY1);

                    var pointOutX1 = point17.X + 0.5;
                    var pointOutY1 = point17.Y;

                    var pointOut1 = new Point(pointOutX1, pointOutY1);

                    var middlePoint2X = (point3.X + point17.X) / 2;

                    var middleX1 = middlePoint2X;
                    var middleY1 = point17.Y - 10;

                    // Each crease is a single smooth curve, M start then S with one control and
                    // the end point. GetStr is used here in its x/y overload for the peak.
                    string path1 = "M " + GetStr(pointIn) + " S " + GetStr(middleX, middleY) + " " + GetStr(pointOut);
                    string path2 = "M " + GetStr(pointIn1) + " S " + GetStr(middleX1, middleY1) + " " + GetStr(pointOut1);

                    geometryAll1.Children.Add(Geometry.Parse(path1));
                    geometryAll1.Children.Add(Geometry.Parse(path2));

                    // The creases live in _rightRingLinesPath so they can be styled apart from the
                    // outline. Only the outline's stroke is changed below.
                    _rightRingLinesPath.Data = geometryAll1;
                    _rightRingPath.Data = geometryAll;

                    if (isRest || ShowFingerLineColors == false)
                    {
                        _rightRingPath.Stroke = _fingerLineBrush;
                        _rightRingPath.StrokeThickness = 1;
                    }
                    else
                    {
                        _rightRingPath.Stroke = _rightRingBrush;
                        _rightRingPath.StrokeThickness = 2;
                    }
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
                #endregion
            }
        }
    }
}

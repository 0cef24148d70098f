/*
 * Draws the right index finger over the on-screen keyboard as it reaches from its rest key to a
 * target key, and maintains the keyboard's character collection. DrawRightIndex reads the layout
 * of the target key, the rest key and KeyBoardPanel. Depending on FingersPreviewType, it either
 * builds a finger outline in WPF path markup or sizes, places and rotates three bone images; any
 * failure is logged and the preview type falls back to Cartoon. The panel members keep KeyChars,
 * looked up by character text, in step with KeyCharsData, which is filled only in design mode, and
 * rebuild KeyControlsData as id/text pairs from KeyControls.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using TypingTutor.Utils;
using Image = System.Windows.Controls.Image;

namespace TypingTutor.Controls
{
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged
    {
        /* A repeat of FingerPreviewTypes (KeyboardControl.DesignModeAndTypes.cs holds the one that
           is built).
        /// <summary>
        /// None turns the finger preview off entirely.
        /// </summary>
        public enum FingerPreviewTypes
        {
            None,
            Cartoon,
            Skeleton,
            XRay,
            Robot
        }
        */

        #region finger preview

        private void DrawRightIndex(KeyControl key, bool isRest = false)
        {
            // Nothing is drawn until the rest key is known or while the preview is off; shapes
            // from an earlier call are left as they were.
            if (_rightIndexRestKey is null || FingersPreviewType == FingerPreviewTypes.None)
                return;

            // indexWidth is the finger's full thickness; half of it is the sideways offset used
            // for the finger's centre line and outline edges.
            var indexWidth = GetIndexWidth();
            var indexWidth2 = indexWidth / 2;

            // Distance from the bottom edge of the target key down to the bottom of the panel. For
            // example, a panel 300 high and a key at top 100 with height 50 give 150.
            var remainingHeight = KeyBoardPanel.ActualHeight - (key.Margin.Top + key.ActualHeight);

            var data = "";
            // Cartoon draws a single closed-looking outline: up from the panel bottom on the right
            // of the rest key, over a rounded tip on the target key, and back down to the rest
            // key's right edge.
            if (FingersPreviewType == FingerPreviewTypes.Cartoon) //cartoon 
            {
                // Centre of the target key; the fingertip curve is built around it.
                var fx = key.Margin.Left + key.ActualWidth / 2;
                var fy = key.Margin.Top + key.ActualHeight / 2;

                // p1 to p3 sit on one vertical line, indexWidth to the right of the rest key's
                // right edge. With remainingHeight 150 and panel height 300, p2 is at y ≈ 216.7
                // (300 − 150/1.8) and p3 at y ≈ 192.9 (300 − 150/1.4), so the first curve bends
                // upward before swinging to p4.
                var p1 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth + indexWidth, KeyBoardPanel.ActualHeight);
                var p2 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth + indexWidth, KeyBoardPanel.ActualHeight - remainingHeight / 1.8);
                var p3 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth + indexWidth, KeyBoardPanel.ActualHeight - remainingHeight / 1.4);
                // p4 is the bottom-right corner of the target key, where the right side of the
                // finger ends.
                var p4 = new Point(key.Margin.Left + key.ActualWidth, key.Margin.Top + key.ActualHeight);
                // p5, p6 and p7 form the tip: half a finger width either side of the key centre,
                // with p6 a quarter key height above the centre, so the tip bulges upward over the
                // key.
                var p5 = new Point(fx + (indexWidth / 2), fy);
                var p6 = new Point(fx, fy - key.ActualHeight / 4);
                var p7 = new Point(fx - (indexWidth / 2), fy);
                // p8 is one finger width left of the key's bottom-right corner, the start of the
                // finger's left side on the way back down.
                var p8 = new Point((key.Margin.Left + key.ActualWidth) - indexWidth, key.Margin.Top + key.ActualHeight);
                var p9 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth + indexWidth / 1.5 - indexWidth, KeyBoardPanel.ActualHeight - remainingHeight / 1.4);
                // pa and pb bring the left side down to the rest key's right edge at the panel
                // bottom, closing the outline with a straight line.
                var pa = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth - 4, KeyBoardPanel.ActualHeight - remainingHeight / 1.8);
                var pb = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth, KeyBoardPanel.ActualHeight);

                // In path markup, M moves to the start, each C takes two control points and an end
                // point of a cubic Bézier, and L draws a straight line; GetStr turns each point
                // into coordinate text.
                data = ("M " + GetStr(p1) + " C " + GetStr(p2) + "  " + GetStr(p3) + "  " + GetStr(p4) +
                 " C " + GetStr(p5) + "  " + GetStr(p6) + "  " + GetStr(p7) +
                 " C" + GetStr(p8) + "  " + GetStr(p9) + "  " + GetStr(pa) +
                 " L " + GetStr(pb));
                // Clears the crease lines, which only the last branch draws, so none are left over
                // from another preview type.
                _rightIndexLinesPath.Data = null;
                _rightIndexPath.Data = Geometry.Parse(data);
                // The resting finger, or any finger when colored finger lines are off, uses the
                // plain line brush at thickness 1; a finger on its way to a key gets the
                // index-finger brush at thickness 2.
                if (isRest || !ShowFingerLineColors)
                {
                    _rightIndexPath.Stroke = _fingerLineBrush;
                    _rightIndexPath.StrokeThickness = 1;
                }
                else
                {
                    _rightIndexPath.Stroke = _rightIndexBrush;
                    _rightIndexPath.StrokeThickness = 2;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.Skeleton)
            {
                // Skeleton models the finger as three straight bones joined at point3 and point2,
                // each drawn as a stretched and rotated image.
                try
                {
                    // keyPoint is the target key's centre; restKeyPoint is at the panel bottom,
                    // half a finger width right of the rest key's right edge (using its Width).
                    var keyPoint = new Point(key.Margin.Left + (key.ActualWidth / 2), key.Margin.Top + (key.ActualHeight / 2));
                    var restKeyPoint = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.Width + indexWidth2,
                        KeyBoardPanel.ActualHeight);
                    // point3 is the midpoint of the two ends moved 20 right, and point2 is the
                    // midpoint of keyPoint and point3 moved 10 right, which bends the finger
                    // outward. Example: rest (200,300) and key (260,125) give point3 (250,212.5)
                    // and point2 (265,168.75).
                    var midKeyPoint = new Point((restKeyPoint.X + keyPoint.X) / 2, (restKeyPoint.Y + keyPoint.Y) / 2);
                    var point3 = new Point(((restKeyPoint.X + keyPoint.X) / 2) + 20, (restKeyPoint.Y + keyPoint.Y) / 2);
                    var point2 = new Point((keyPoint.X + point3.X) / 2 + 10, (keyPoint.Y + point3.Y) / 2);

                    //bone1
                    //angle
                    var bone1Width = GetLength(point3, restKeyPoint);
                    // Each image is as long as its bone and as tall as the finger. Its left edge
                    // sits at the bone's tip-side end, centred vertically on it, and it is rotated
                    // about that left-middle point by the bone's angle, so the far end lands on
                    // the other joint.
                    var bone1Angle = GetAngle(point3, restKeyPoint);
                    _rightIndexImage1.Width = bone1Width;
                    _rightIndexImage1.Height = indexWidth;
                    Canvas.SetLeft(_rightIndexImage1, point3.X);
                    Canvas.SetTop(_rightIndexImage1, point3.Y - _rightIndexImage1.Height / 2);
                    RotatedImage(_rightIndexImage1, bone1Angle, 0, _rightIndexImage1.Height / 2);

                    //bone2
                    var bone2Width = GetLength(point2, point3);
                    var bone2Angle = GetAngle(point2, point3);
                    _rightIndexImage2.Width = bone2Width;
                    // Bone heights drop by 5 and then 10 from the base, so the finger tapers
                    // toward the tip.
                    _rightIndexImage2.Height = indexWidth - 5;
                    Canvas.SetLeft(_rightIndexImage2, point2.X);
                    Canvas.SetTop(_rightIndexImage2, point2.Y - _rightIndexImage2.Height / 2);
                    RotatedImage(_rightIndexImage2, bone2Angle, 0, _rightIndexImage2.Height / 2);

                    //bone3
                    var bone3Width = GetLength(keyPoint, point2);
                    var bone3Angle = GetAngle(keyPoint, point2);
                    _rightIndexImage3.Width = bone3Width;
                    _rightIndexImage3.Height = indexWidth - 10;
                    Canvas.SetLeft(_rightIndexImage3, keyPoint.X);
                    Canvas.SetTop(_rightIndexImage3, keyPoint.Y - _rightIndexImage3.Height / 2);
                    RotatedImage(_rightIndexImage3, bone3Angle, 0, _rightIndexImage3.Height / 2);

                    // The resting finger is drawn fainter (0.5) than a finger reaching a key
                    // (0.8).
                    if (isRest)
                    {
                        _rightIndexImage1.Opacity = 0.5;
                        _rightIndexImage2.Opacity = 0.5;
                        _rightIndexImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _rightIndexImage1.Opacity = 0.8;
                        _rightIndexImage2.Opacity = 0.8;
                        _rightIndexImage3.Opacity = 0.8;
                    }
                }
                catch (Exception ex)
                {
                    // Any error in layout is logged and the type switches to Cartoon, so later
                    // calls take the cartoon branch instead.
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.XRay)
            {
                // XRay places the same three bones, thinner, and also draws the finger outline
                // around them in _rightIndexPath.
                try
                {
                    GeometryGroup gg = new GeometryGroup();

                    // Bone heights here start from two thirds of the finger width instead of the
                    // full width.
                    var curveY = indexWidth / 1.5;
                    var keyPoint = new Point(key.Margin.Left + (key.ActualWidth / 2), key.Margin.Top + (key.ActualHeight / 2));
                    var restKeyPoint = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.Width + indexWidth2,
                        KeyBoardPanel.ActualHeight);
                    var midKeyPoint = new Point((restKeyPoint.X + keyPoint.X) / 2, (restKeyPoint.Y + keyPoint.Y) / 2);
                    var point3 = new Point(((restKeyPoint.X + keyPoint.X) / 2) + 20, (restKeyPoint.Y + keyPoint.Y) / 2);
                    var point2 = new Point((keyPoint.X + point3.X) / 2 + 10, (keyPoint.Y + point3.Y) / 2);

                    //bone1
                    //angle
                    var bone1Width = GetLength(point3, restKeyPoint);
                    var bone1Angle = GetAngle(point3, restKeyPoint);
                    _rightIndexImage1.Width = bone1Width;
                    _rightIndexImage1.Height = curveY;
                    Canvas.SetLeft(_rightIndexImage1, point3.X);
                    Canvas.SetTop(_rightIndexImage1, point3.Y - _rightIndexImage1.Height / 2);
                    RotatedImage(_rightIndexImage1, bone1Angle, 0, _rightIndexImage1.Height / 2);

                    //bone2
                    var bone2Width = GetLength(point2, point3);
                    var bone2Angle = GetAngle(point2, point3);
                    _rightIndexImage2.Width = bone2Width;
                    _rightIndexImage2.Height = curveY - 5;
                    Canvas.SetLeft(_rightIndexImage2, point2.X);
                    Canvas.SetTop(_rightIndexImage2, point2.Y - _rightIndexImage2.Height / 2);
                    RotatedImage(_rightIndexImage2, bone2Angle, 0, _rightIndexImage2.Height / 2);

                    //bone3
                    var bone3Width = GetLength(keyPoint, point2);
                    var bone3Angle = GetAngle(keyPoint, point2);
                    _rightIndexImage3.Width = bone3Width;
                    _rightIndexImage3.Height = curveY - 10;
                    Canvas.SetLeft(_rightIndexImage3, keyPoint.X);
                    Canvas.SetTop(_rightIndexImage3, keyPoint.Y - _rightIndexImage3.Height / 2);
                    RotatedImage(_rightIndexImage3, bone3Angle, 0, _rightIndexImage3.Height / 2);

                    if (isRest)
                    {
                        _rightIndexImage1.Opacity = 0.5;
                        _rightIndexImage2.Opacity = 0.5;
                        _rightIndexImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _rightIndexImage1.Opacity = 0.8;
                        _rightIndexImage2.Opacity = 0.8;
                        _rightIndexImage3.Opacity = 0.8;
                    }

                    // The outline is built from edges offset to the side of each bone segment,
                    // going out base to tip and back tip to base. GetX finds the x at a chosen y
                    // on the line through the two points, which places control points 8 pixels in
                    // from the joints to round the corners.
                    var points = GetParallelPoints(restKeyPoint, point3, indexWidth2);
                    var p1 = new Point(points.Item1.X, KeyBoardPanel.ActualHeight);
                    var x0 = GetX(KeyBoardPanel.ActualHeight - 2, points.Item1, points.Item2);
                    var p2 = new Point(x0, KeyBoardPanel.ActualHeight - 2);
                    var x1 = GetX(KeyBoardPanel.ActualHeight - 20, points.Item1, points.Item2);
                    var p3 = new Point((points.Item1.X + points.Item2.X) / 2, (points.Item1.Y + points.Item2.Y) / 2);
                    var x2 = GetX(points.Item2.Y + 8, points.Item1, points.Item2);
                    var p4 = new Point(x2, points.Item2.Y + 8);
                    var p5 = new Point(points.Item2.X, points.Item2.Y);

                    // Offsets shrink by 1.5 and 2.5 on the upper bones so the outline narrows
                    // toward the tip.
                    var points2 = GetParallelPoints(point3, point2, indexWidth2 - 1.5);
                    var x3 = GetX(points2.Item1.Y - 8, points2.Item1, points2.Item2);
                    var p6 = new Point(x3, points2.Item1.Y - 8);
                    var x4 = GetX(points2.Item2.Y + 8, points2.Item1, points2.Item2);
                    var p7 = new Point(x4, points2.Item2.Y + 8);
                    var p8 = new Point(points2.Item2.X, points2.Item2.Y);

                    var points3 = GetParallelPoints(point2, keyPoint, indexWidth2 - 2.5);
                    var x5 = GetX(points3.Item1.Y - 8, points3.Item1, points3.Item2);
                    var p9 = new Point(x5, points2.Item2.Y - 8);
                    var p10 = new Point(points3.Item2.X, points3.Item2.Y);

                    // p11 lies on the bone's own centre line, 5 above the key centre, and forms
                    // the very tip of the outline between the two sides.
                    var x6 = GetX(keyPoint.Y - 5, point2, keyPoint);
                    var p11 = new Point(x6, keyPoint.Y - 5);

                    // The return edges walk the segments in reverse: key to point2, point2 to
                    // point3, then point3 to the rest point.
                    var points4 = GetParallelPoints(keyPoint, point2, indexWidth2 - 2.5);
                    var p12 = points4.Item1;
                    var x7 = GetX(points4.Item2.Y - 8, points4.Item1, points4.Item2);
                    var p13 = new Point(x7, points4.Item2.Y - 8);
                    var p14 = new Point(points4.Item2.X, points4.Item2.Y);

                    var points5 = GetParallelPoints(point2, point3, indexWidth2 - 1.5);
                    var x8 = GetX(points5.Item1.Y + 8, points5.Item1, points5.Item2);
                    var p15 = new Point(x8, points5.Item1.Y + 8);
                    var x9 = GetX(points5.Item2.Y - 8, points5.Item1, points5.Item2);
                    var p16 = new Point(x9, points5.Item2.Y - 8);
                    var p17 = new Point(points5.Item2.X, points5.Item2.Y);

                    var points6 = GetParallelPoints(point3, restKeyPoint, indexWidth2);
                    var x10 = GetX(points6.Item1.Y + 8, points6.Item1, points6.Item2);
                    var p18 = new Point(x10, points6.Item1.Y + 8);
                    var x11 = GetX(KeyBoardPanel.ActualHeight - 8, points6.Item1, points6.Item2);
                    var p19 = new Point(x11, points6.Item2.Y - 8);

                    // p20 ends the outline at the panel bottom, 10 left of the rest key's right
                    // edge.
                    var p20 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.Width - 10, KeyBoardPanel.ActualHeight);
                    // S is a smooth cubic that takes one control point and an end point, reusing
                    // the reflection of the previous control point; it eases the path out of and
                    // back into the panel bottom.
                    data = ("M " + GetStr(p1) + " S " + GetStr(p2) + "  " + GetStr(p3) +
                      " C " + GetStr(p4) + "  " + GetStr(p5) + "  " + GetStr(p6) +
                      " C " + GetStr(p7) + "  " + GetStr(p8) + "  " + GetStr(p9) +
                      " C " + GetStr(p10) + "  " + GetStr(p11) + "  " + GetStr(p12) +
                      " C " + GetStr(p13) + "  " + GetStr(p14) + "  " + GetStr(p15) +
                      " C " + GetStr(p16) + "  " + GetStr(p17) + "  " + GetStr(p18) +
                      " S " + GetStr(p19) + "  " + GetStr(p20)
                      );
                    gg.Children.Add(Geometry.Parse(data));
                    _rightIndexPath.Data = gg;
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.Robot)
            {
                // Robot uses the full finger width for the bones like Skeleton, but the two upper
                // bones are 4 longer than the gap between their joints, so neighbouring images
                // overlap at the joints.
                try
                {
                    var keyPoint = new Point(key.Margin.Left + (key.ActualWidth / 2), key.Margin.Top + (key.ActualHeight / 2));
                    var restKeyPoint = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.Width + indexWidth2,
                        KeyBoardPanel.ActualHeight);
                    var midKeyPoint = new Point((restKeyPoint.X + keyPoint.X) / 2, (restKeyPoint.Y + keyPoint.Y) / 2);
                    var point3 = new Point(((restKeyPoint.X + keyPoint.X) / 2) + 20, (restKeyPoint.Y + keyPoint.Y) / 2);
                    var point2 = new Point((keyPoint.X + point3.X) / 2 + 10, (keyPoint.Y + point3.Y) / 2);

                    //bone1
                    //angle
                    var bone1Width = GetLength(point3, restKeyPoint);
                    var bone1Angle = GetAngle(point3, restKeyPoint);
                    _rightIndexImage1.Width = bone1Width;
                    _rightIndexImage1.Height = indexWidth;
                    Canvas.SetLeft(_rightIndexImage1, point3.X);
                    Canvas.SetTop(_rightIndexImage1, point3.Y - _rightIndexImage1.Height / 2);
                    RotatedImage(_rightIndexImage1, bone1Angle, 0, _rightIndexImage1.Height / 2);

                    //bone2
                    var bone2Width = GetLength(point2, point3) + 4;
                    var bone2Angle = GetAngle(point2, point3);
                    _rightIndexImage2.Width = bone2Width;
                    _rightIndexImage2.Height = indexWidth - 5;
                    Canvas.SetLeft(_rightIndexImage2, point2.X);
                    Canvas.SetTop(_rightIndexImage2, point2.Y - _rightIndexImage2.Height / 2);
                    RotatedImage(_rightIndexImage2, bone2Angle, 0, _rightIndexImage2.Height / 2);

                    //bone3
                    var bone3Width = GetLength(keyPoint, point2) + 4;
                    var bone3Angle = GetAngle(keyPoint, point2);
                    _rightIndexImage3.Width = bone3Width;
                    _rightIndexImage3.Height = indexWidth - 10;
                    Canvas.SetLeft(_rightIndexImage3, keyPoint.X);
                    Canvas.SetTop(_rightIndexImage3, keyPoint.Y - _rightIndexImage3.Height / 2);
                    RotatedImage(_rightIndexImage3, bone3Angle, 0, _rightIndexImage3.Height / 2);

                    if (isRest)
                    {
                        _rightIndexImage1.Opacity = 0.5;
                        _rightIndexImage2.Opacity = 0.5;
                        _rightIndexImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _rightIndexImage1.Opacity = 0.8;
                        _rightIndexImage2.Opacity = 0.8;
                        _rightIndexImage3.Opacity = 0.8;
                    }
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else
            {
                // Any remaining preview type draws only the outline plus two crease lines across
                // the finger, with no bone images.
                try
                {
                    var gg1 = new GeometryGroup();
                    var gg2 = new GeometryGroup();
                    var keyPoint = new Point(key.Margin.Left + (key.ActualWidth / 2), key.Margin.Top + (key.ActualHeight / 2));
                    var restKeyPoint = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.Width + indexWidth2,
                        KeyBoardPanel.ActualHeight);
                    var midKeyPoint = new Point((restKeyPoint.X + keyPoint.X) / 2, (restKeyPoint.Y + keyPoint.Y) / 2);
                    var point3 = new Point(((restKeyPoint.X + keyPoint.X) / 2) + 20, (restKeyPoint.Y + keyPoint.Y) / 2);
                    var point2 = new Point((keyPoint.X + point3.X) / 2 + 10, (keyPoint.Y + point3.Y) / 2);

                    var points = GetParallelPoints(restKeyPoint, point3, indexWidth2);
                    var p1 = new Point(points.Item1.X, KeyBoardPanel.ActualHeight);
                    var x0 = GetX(KeyBoardPanel.ActualHeight - 2, points.Item1, points.Item2);
                    var p2 = new Point(x0, KeyBoardPanel.ActualHeight - 2);
                    var x1 = GetX(KeyBoardPanel.ActualHeight - 20, points.Item1, points.Item2);
                    var p3 = new Point((points.Item1.X + points.Item2.X) / 2, (points.Item1.Y + points.Item2.Y) / 2);
                    var x2 = GetX(points.Item2.Y + 8, points.Item1, points.Item2);
                    var p4 = new Point(x2, points.Item2.Y + 8);
                    var p5 = new Point(points.Item2.X, points.Item2.Y);

                    var points2 = GetParallelPoints(point3, point2, indexWidth2 - 1.5);
                    var x3 = GetX(points2.Item1.Y - 8, points2.Item1, points2.Item2);
                    var p6 = new Point(x3, points2.Item1.Y - 8);
                    var x4 = GetX(points2.Item2.Y + 8, points2.Item1, points2.Item2);
                    var p7 = new Point(x4, points2.Item2.Y + 8);
                    var p8 = new Point(points2.Item2.X, points2.Item2.Y);

                    var points3 = GetParallelPoints(point2, keyPoint, indexWidth2 - 2.5);
                    var x5 = GetX(points3.Item1.Y - 8, points3.Item1, points3.Item2);
                    var p9 = new Point(x5, points2.Item2.Y - 8);
                    var p10 = new Point(points3.Item2.X, points3.Item2.Y);

                    var x6 = GetX(keyPoint.Y - 5, point2, keyPoint);
                    var p11 = new Point(x6, keyPoint.Y - 5);

                    var points4 = GetParallelPoints(keyPoint, point2, indexWidth2 - 2.5);
                    var p12 = points4.Item1;
                    var x7 = GetX(points4.Item2.Y - 8, points4.Item1, points4.Item2);
                    var p13 = new Point(x7, points4.Item2.Y - 8);
                    var p14 = new Point(points4.Item2.X, points4.Item2.Y);

                    var points5 = GetParallelPoints(point2, point3, indexWidth2 - 1.5);
                    var x8 = GetX(points5.Item1.Y + 8, points5.Item1, points5.Item2);
                    var p15 = new Point(x8, points5.Item1.Y + 8);
                    var x9 = GetX(points5.Item2.Y - 8, points5.Item1, points5.Item2);
                    var p16 = new Point(x9, points5.Item2.Y - 8);
                    var p17 = new Point(points5.Item2.X, points5.Item2.Y);

                    var points6 = GetParallelPoints(point3, restKeyPoint, indexWidth2);
                    var x10 = GetX(points6.Item1.Y + 8, points6.Item1, points6.Item2);
                    var p18 = new Point(x10, points6.Item1.Y + 8);
                    var x11 = GetX(KeyBoardPanel.ActualHeight - 8, points6.Item1, points6.Item2);
                    var p19 = new Point(x11, points6.Item2.Y - 8);

                    var p20 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.Width - 10, KeyBoardPanel.ActualHeight);
                    data = ("M " + GetStr(p1) + " S " + GetStr(p2) + "  " + GetStr(p3) +
                      " C " + GetStr(p4) + "  " + GetStr(p5) + "  " + GetStr(p6) +
                      " C " + GetStr(p7) + "  " + GetStr(p8) + "  " + GetStr(p9) +
                      " C " + GetStr(p10) + "  " + GetStr(p11) + "  " + GetStr(p12) +
                      " C " + GetStr(p13) + "  " + GetStr(p14) + "  " + GetStr(p15) +
                      " C " + GetStr(p16) + "  " + GetStr(p17) + "  " + GetStr(p18) +
                      " S " + GetStr(p19) + "  " + GetStr(p20)
                      );
                    // The outline and the creases go into separate geometries, because the creases
                    // live in _rightIndexLinesPath while the outline is in _rightIndexPath.
                    gg1.Children.Add(Geometry.Parse(data));
                    // Each crease runs from one side of the outline to the other: from p9 to p13
                    // and from p4 to p18. Its control point lies midway in x and 10 above the far
                    // end, so the crease bows upward; the ±0.5 nudges the ends into the outline.
                    var fingerLinesPath1 = $"M {GetStr(new Point(p9.X - 0.5, p9.Y))} S {GetStr(((p9.X + p13.X) / 2), p13.Y - 10)} {GetStr(new Point(p13.X + 0.5, p13.Y))}";
                    var fingerLinesPath2 = $"M {GetStr(new Point(p4.X - 0.5, p4.Y))} S {GetStr(((p4.X + p18.X) / 2), p18.Y - 10)} {GetStr(new Point(p18.X + 0.5, p18.Y))}";
                    gg2.Children.Add(Geometry.Parse(fingerLinesPath1));
                    gg2.Children.Add(Geometry.Parse(fingerLinesPath2));
                    _rightIndexLinesPath.Data = gg2;
                    _rightIndexPath.Data = gg1;

                    // Same stroke rule as in Cartoon: plain thin line at rest or when colors are
                    // off, colored thicker line otherwise.
                    if (isRest || !ShowFingerLineColors)
                    {
                        _rightIndexPath.Stroke = _fingerLineBrush;
                        _rightIndexPath.StrokeThickness = 1;
                    }
                    else
                    {
                        _rightIndexPath.Stroke = _rightIndexBrush;
                        _rightIndexPath.StrokeThickness = 2;
                    }
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
        }

        #endregion finger preview

        #region panel

        /// <summary>
        /// Rebuilds the id/text list from scratch so it matches KeyControls after keys change.
        /// </summary>
        public void RefreshKeyControlsData()
        {
            KeyControlsData.Clear();
            // An entry with id 0 and empty text always comes first, ahead of every real key.
            KeyControlsData.Add(new KeyValuePair<int, string>(0, string.Empty));
            foreach (var control in KeyControls.Values)
            {
                // Key captions may span several lines; replacing line breaks with spaces keeps
                // each entry on one line.
                KeyControlsData.Add(new KeyValuePair<int, string>(control.Id, control.Text.Replace(Environment.NewLine, " ")));
            }
        }

        /// <summary>
        /// checks whether a character exsists in this keyboard character collection
        /// </summary>
        /// <param name="chrText"></param>
        /// <returns></returns>
        public bool IsKeyCharExists(string chrText)
        {
            // Exact match on the stored key text, so a tab or newline must be passed as the real
            // character.
            if (KeyChars.ContainsKey(chrText))
                return true;
            return false;
        }

        /// <summary>
        /// add character
        /// </summary>
        /// <param name="charText"></param>
        /// <param name="keyId"></param>
        /// <param name="modifierId"></param>
        /// <param name="modifier2Id"></param>
        /// <param name="modifier3Id"></param>
        public void AddChar(string charText, int keyId, int modifierId = 0, int modifier2Id = 0, int modifier3Id = 0, int index = -1)
        {
            var keyText = charText;

            // Turns the typed two-character text backslash-t or backslash-n into a real tab or
            // newline; any other text is stored as given.
            if (keyText == "\\t")
                keyText = "\t";
            else if (keyText == @"\n")
                keyText = "\n";

            // The duplicate check runs on the translated text, so a typed escape matches the
            // real character already stored.
            if (KeyChars.ContainsKey(keyText))
            {
                // The alert shows the text as typed, not the translated character.
                var strMsg = AppUtils.GetLocalString("StrCharacter", "Char") + " " + charText + " " + AppUtils.GetLocalString("StrAlreadyExists", "already exists");
                ShowMessage(strMsg, MessageTypes.Alert);
                return;
            }

            var keyChar = new KeyChar(keyText, keyId, modifierId, modifier2Id, modifier3Id);
            // A non-negative index inserts at that place in KeyCharsData; the default −1 appends.
            if (index >= 0)
            {
                InsertChar(keyChar, index);
            }
            else
            {
                AddChar(keyChar);
            }
        }

        /// <summary>
        /// KeyChars is keyed by KeyText. If adding there throws, as it can for a duplicate,
        /// KeyCharsData is skipped too, so both collections stay in step and the caller sees no
        /// error.
        /// </summary>
        public void AddChar(KeyChar keyChar)
        {
            try
            {
                KeyChars.Add(keyChar.KeyText, keyChar);
                // KeyCharsData is only filled in design mode.
                if (DesignMode)
                {
                    KeyCharsData.Add(keyChar);
                }
            }
            catch
            {
                //ignore exists or any other error
            }
        }

        /// <summary>
        /// Unlike the overload above, errors from KeyChars.Add or from the insert reach the caller;
        /// the string overload checks for duplicates before getting here.
        /// </summary>
        public void InsertChar(KeyChar keyChar, int index)
        {
            KeyChars.Add(keyChar.KeyText, keyChar);
            if (DesignMode)
            {
                KeyCharsData.Insert(index, keyChar);
            }
        }

        /// <summary>
        /// delete all characters
        /// </summary>
        private void ClearChars()
        {
            // Both collections are cleared, including KeyCharsData outside design mode, so they
            // start empty together.
            KeyChars.Clear();
            KeyCharsData.Clear();
        }

        /// <summary>
        /// delete the spacified character
        /// </summary>
        /// <param name="chrText"></param>
        public void RemoveChar(string chrText)
        {
            // Unknown text is ignored. No escape translation happens here, so the caller must pass
            // the stored text, for example a real tab rather than backslash-t.
            if (!IsKeyCharExists(chrText))
                return;

            // Looks up the stored KeyChar and hands it to the overload that takes a KeyChar, which
            // does the actual removal.
            var @char = KeyChars[chrText];
            RemoveChar(@char);
        }

        #endregion panel
    }
}

/*
 * Draws the left thumb over the on-screen keyboard, reaching from the bottom edge of KeyBoardPanel
 * below the left index rest key up to a point inside the target key. Key Margin values and
 * ActualWidth/ActualHeight serve as canvas coordinates. The Cartoon style and the final else
 * branch build path-markup strings for _leftThumbPath. Skeleton and Robot stretch and rotate two
 * thumb images. XRay does both. If one of the non-Cartoon styles throws, the error is logged and
 * FingersPreviewType is set to Cartoon.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using TypingTutor.Properties;
using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged
    {
        /// <summary>
        /// Positions the left thumb graphics over key. When isRest is true, the thumb is drawn with
        /// the plain finger brush and a thin line, or with lower image opacity.
        /// </summary>
        private void DrawLeftThumb(KeyControl key, bool isRest = false)
        {
            // Without both rest keys there is no anchor for the thumb's base, so nothing is drawn
            // or changed.
            if (_leftThumbRestKey == null || _leftIndexRestKey == null || FingersPreviewType == FingerPreviewTypes.None)
                return;

            // This width sets the size of the base on the bottom edge and the thickness of the
            // images. Some styles narrow halfWidth later.
            var width = GetThumbWidth();
            var halfWidth = width / 2;

            if (FingersPreviewType == FingerPreviewTypes.Cartoon)
            {
                // The base spans from the index rest key's left edge to one thumb width to its
                // right, both points on the panel's bottom edge.
                var x1 = _leftIndexRestKey.Margin.Left;
                var x2 = _leftIndexRestKey.Margin.Left + width;
                var y1 = KeyBoardPanel.ActualHeight;
                var y2 = KeyBoardPanel.ActualHeight;

                // The tip sits a third of the way across the key and a quarter of the way down
                // from its top.
                var c1x = key.Margin.Left + key.ActualWidth / 3;
                var c1y = key.Margin.Top + key.ActualHeight / 4;

                // Control points sit between base and tip. For example, with y1 = 200 and c1y =
                // 50, b1y is 125 and b2y is 125 - 75/1.5 = 75, two thirds of the way up to the
                // tip.
                var b1x = x1 + (c1x - x1) / 2;
                var b1y = y1 - (y1 - c1y) / 2;

                var b2x = b1x;
                var b2y = b1y - (b1y - c1y) / 1.5;

                var b3x = c1x + width / 4;
                var b3y = c1y;

                var b4x = b1x + width;
                var b4y = b1y - (b1y - c1y) / 1.5;

                var e1x = b1x + width;
                var e1y = b1y + 2;

                var e2x = x2;
                var e2y = y2;

                // The small x and y nudges on the control points shape the curve around the tip.
                var p0 = new Point(x1, y1);
                var p1 = new Point(b1x + 5, b1y);
                var p2 = new Point(b2x - 5, b2y);
                var p3 = new Point(b3x, b3y);
                var p4 = new Point(b4x + 2, b4y);
                var p5 = new Point(e1x, e1y);
                var p6 = new Point(e2x, e2y);

                // Two cubic Bezier segments go up from the left base corner to the tip, then back
                // down to the right base corner.
                var path = "M " + GetStr(p0) + " C " + GetStr(p1) + "  " + GetStr(p2) + "  " + GetStr(p3) + " C " + GetStr(p4) + "  " + GetStr(p5) + "  " + GetStr(p6);

                _leftThumbPath.Data = System.Windows.Media.Geometry.Parse(path);

                // A highlighted thumb gets _rightThumbBrush at thickness 2. A resting thumb, or
                // one with colours turned off, gets _fingerLineBrush at thickness 1.
                if (!isRest && ShowFingerLineColors)
                {
                    _leftThumbPath.Stroke = _rightThumbBrush;
                    _leftThumbPath.StrokeThickness = 2;
                }
                else
                {
                    _leftThumbPath.Stroke = _fingerLineBrush;
                    _leftThumbPath.StrokeThickness = 1;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.Skeleton)
            {
                try
                {
                    // The tip is about 43% across the key and 40% down from its top.
                    Point point1 = new Point(key.Margin.Left + key.ActualWidth / 2.3, (key.Margin.Top) + key.ActualHeight / 2.5);

                    // The base point is half a thumb width right of the index rest key, on the
                    // panel's bottom edge.
                    Point point2 = new Point(_leftIndexRestKey.Margin.Left + halfWidth, KeyBoardPanel.ActualHeight);

                    // The joint is the midpoint of tip and base, moved 5 units right, and splits
                    // the thumb into two image segments.
                    Point point3 = new Point(((point2.X + point1.X) / 2) + 5, (point2.Y + point1.Y) / 2);

                    var length = GetLength(point3, point2);
                    var angle = GetAngle(point3, point2);

                    // The lower segment runs from the joint to the base, with 10 extra units of
                    // length for overlap. It is rotated about its left-middle point, which
                    // Canvas.SetTop places on the joint.
                    _leftThumbImage2.Width = length + 10;
                    _leftThumbImage2.Height = width - 5;
                    Canvas.SetLeft(_leftThumbImage2, point3.X);
                    Canvas.SetTop(_leftThumbImage2, point3.Y - (_leftThumbImage2.Height / 2));
                    RotatedImage(_leftThumbImage2, angle, 0, _leftThumbImage2.Height / 2);



                    // The upper segment runs from the tip to the joint and is anchored at the tip
                    // in the same way.
                    var point4 = point1;

                    var length2 = GetLength(point4, point3);
                    var angle2 = GetAngle(point4, point3);

                    _leftThumbImage3.Width = length2;
                    _leftThumbImage3.Height = width - 10;
                    Canvas.SetLeft(_leftThumbImage3, point4.X);
                    Canvas.SetTop(_leftThumbImage3, point4.Y - (_leftThumbImage3.Height / 2));
                    RotatedImage(_leftThumbImage3, angle2, 0, _leftThumbImage3.Height / 2);



                    // Image1 is not moved here; only its opacity follows the rest state, together
                    // with the other two images.
                    if (isRest)
                    {
                        _leftThumbImage1.Opacity = 0.5;
                        _leftThumbImage2.Opacity = 0.5;
                        _leftThumbImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _leftThumbImage1.Opacity = 0.8;
                        _leftThumbImage2.Opacity = 0.8;
                        _leftThumbImage3.Opacity = 0.8;
                    }
                }
                catch (Exception e)
                {
                    // Any failure in this style is logged and the preview type falls back to
                    // Cartoon.
                    LogUtils.Log(e);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.XRay)
            {
                try
                {
                    var geometryGroup = new GeometryGroup();
                    // The key height relative to thumb width narrows the outline. For example,
                    // with width 40, halfWidth 20 and key height 30, the ratio is 0.75, so
                    // halfWidth becomes 20/1.6 = 12.5.
                    var ratio = key.ActualHeight / width;

                    if (ratio < 0.4)
                        halfWidth = halfWidth / 2;
                    else if (ratio < 1)
                        halfWidth = halfWidth / 1.6;
                    else
                        halfWidth = halfWidth / 1.3;

                    // The images use two thirds of the thumb width, so the bones fit inside the
                    // outline drawn below.
                    var width2 = width / 1.5;

                    Point point1 = new Point(key.Margin.Left + key.ActualWidth / 2.3, (key.Margin.Top) + key.ActualHeight / 2.5);

                    Point point2 = new Point(_leftIndexRestKey.Margin.Left + halfWidth, KeyBoardPanel.ActualHeight);
                    Point point3 = new Point(((point2.X + point1.X) / 2) + 5, (point2.Y + point1.Y) / 2);

                    var length = GetLength(point3, point2);
                    var angle = GetAngle(point3, point2);

                    _leftThumbImage2.Width = length + 10;
                    _leftThumbImage2.Height = width2 - 5;
                    Canvas.SetLeft(_leftThumbImage2, point3.X);
                    Canvas.SetTop(_leftThumbImage2, point3.Y - (_leftThumbImage2.Height / 2));
                    RotatedImage(_leftThumbImage2, angle, 0, _leftThumbImage2.Height / 2);



                    var point4 = point1;

                    var length2 = GetLength(point4, point3);
                    var angle2 = GetAngle(point4, point3);

                    _leftThumbImage3.Width = length2;
                    _leftThumbImage3.Height = width2 - 10;
                    Canvas.SetLeft(_leftThumbImage3, point4.X);
                    Canvas.SetTop(_leftThumbImage3, point4.Y - (_leftThumbImage3.Height / 2));
                    RotatedImage(_leftThumbImage3, angle2, 0, _leftThumbImage3.Height / 2);


                    if (isRest)
                    {
                        _leftThumbImage1.Opacity = 0.5;
                        _leftThumbImage2.Opacity = 0.5;
                        _leftThumbImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _leftThumbImage1.Opacity = 0.8;
                        _leftThumbImage2.Opacity = 0.8;
                        _leftThumbImage3.Opacity = 0.8;
                    }


                    // This builds a line offset by halfWidth from the base-to-tip axis. GetX then
                    // finds its x at the tip's height, which gives the outline's left point at the
                    // tip level.
                    var parallelPoints1 = GetParallelPoints(point2, point4, -halfWidth);
                    var x1 = GetX(point4.Y, parallelPoints1.Item1, parallelPoints1.Item2);
                    Point point20 = new Point(x1, point4.Y);
                    // The left side of the outline starts 10 units right of the rest key's left
                    // edge, on the bottom edge. Point30 and point40 are midpoints toward point20,
                    // nudged to curve the side.
                    Point point10 = new Point(_leftIndexRestKey.Margin.Left + 10, KeyBoardPanel.ActualHeight);
                    var point30 = new Point((point20.X + point10.X) / 2, (point20.Y + point10.Y) / 2);
                    var point40 = new Point((point20.X + point30.X) / 2, (point20.Y + point30.Y) / 2);
                    var point50 = new Point(point30.X + 5, point30.Y);
                    var point60 = new Point(point40.X - 2, point40.Y);

                    // The endpoints are swapped relative to the first call, with the same offset.
                    // This line gives the right side at the tip level (point21) and at the bottom
                    // edge (point22).
                    var parallelPoints2 = GetParallelPoints(point4, point2, -halfWidth);
                    var x2 = GetX(point4.Y, parallelPoints2.Item1, parallelPoints2.Item2);
                    Point point21 = new Point(x2, point4.Y);
                    var x22 = GetX(KeyBoardPanel.ActualHeight, parallelPoints2.Item1, parallelPoints2.Item2);
                    Point point22 = new Point(x22, KeyBoardPanel.ActualHeight);
                    var point31 = new Point((point22.X + point21.X) / 2, (point22.Y + point21.Y) / 2);
                    var point41 = new Point((point22.X + point31.X) / 2, (point22.Y + point31.Y) / 2);
                    var point61 = new Point(point31.X - 2, point31.Y);
                    var point71 = new Point(point41.X + 5, point41.Y);
                    var point81 = new Point(point22.X + 5, KeyBoardPanel.ActualHeight);

                    // In path markup, the extra point after M is an implicit line to point50. Two
                    // cubic curves follow: one up to the tip, then one down to just right of
                    // point22.
                    var path = "M " + GetStr(point10) + "  " + GetStr(point50) + " C " + GetStr(point60) + "  " + GetStr(point20) + "  " + GetStr(point4) + " C " + GetStr(point61) + "  " + GetStr(point71) + "  " + GetStr(point81);

                    geometryGroup.Children.Add(System.Windows.Media.Geometry.Parse(path));



                    // The stroke of _leftThumbPath is not set in this style, so it keeps whatever
                    // a previous call assigned.
                    _leftThumbPath.Data = geometryGroup;
                }
                catch (Exception e)
                {
                    LogUtils.Log(e);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.Robot)
            {
                // The Robot style places the two images with the same arithmetic as the Skeleton
                // style.
                try
                {
                    Point point1 = new Point(key.Margin.Left + key.ActualWidth / 2.3, (key.Margin.Top) + key.ActualHeight / 2.5);

                    Point point2 = new Point(_leftIndexRestKey.Margin.Left + halfWidth, KeyBoardPanel.ActualHeight);

                    Point point3 = new Point(((point2.X + point1.X) / 2) + 5, (point2.Y + point1.Y) / 2);

                    var length = GetLength(point3, point2);
                    var angle = GetAngle(point3, point2);

                    _leftThumbImage2.Width = length + 10;
                    _leftThumbImage2.Height = width - 5;
                    Canvas.SetLeft(_leftThumbImage2, point3.X);
                    Canvas.SetTop(_leftThumbImage2, point3.Y - (_leftThumbImage2.Height / 2));
                    RotatedImage(_leftThumbImage2, angle, 0, _leftThumbImage2.Height / 2);

                    var point4 = point1;

                    var length2 = GetLength(point4, point3);
                    var angle2 = GetAngle(point4, point3);

                    _leftThumbImage3.Width = length2;
                    _leftThumbImage3.Height = width - 10;
                    Canvas.SetLeft(_leftThumbImage3, point4.X);
                    Canvas.SetTop(_leftThumbImage3, point4.Y - (_leftThumbImage3.Height / 2));
                    RotatedImage(_leftThumbImage3, angle2, 0, _leftThumbImage3.Height / 2);

                    if (isRest)
                    {
                        _leftThumbImage1.Opacity = 0.5;
                        _leftThumbImage2.Opacity = 0.5;
                        _leftThumbImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _leftThumbImage1.Opacity = 0.8;
                        _leftThumbImage2.Opacity = 0.8;
                        _leftThumbImage3.Opacity = 0.8;
                    }
                }
                catch (Exception e)
                {
                    LogUtils.Log(e);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else
            {
                // The remaining preview types draw an outline like XRay's, without images, and add
                // a small detail stroke in _leftThumbLinesPath.
                try
                {
                    // line
                    var geometryGroup = new GeometryGroup();
                    var geometryGroup2 = new GeometryGroup();

                    // line
                    var ratio = key.ActualHeight / width;

                    if (ratio < 0.4)
                        halfWidth = halfWidth / 2;
                    else if (ratio < 1)
                        halfWidth = halfWidth / 1.6;
                    else
                        halfWidth = halfWidth / 1.3;

                    Point point1 = new Point(key.Margin.Left + key.ActualWidth / 2.3, key.Margin.Top + key.ActualHeight / 2.5);

                    Point point2 = new Point(_leftIndexRestKey.Margin.Left + halfWidth, KeyBoardPanel.ActualHeight);

                    // The offset line and GetX give the left side of the outline at the tip's
                    // height, as in XRay but measured from point1.
                    var parallelPoints1 = GetParallelPoints(point2, point1, -halfWidth);
                    var x1 = GetX(point1.Y, parallelPoints1.Item1, parallelPoints1.Item2);
                    Point point20 = new Point(x1, point1.Y);

                    Point point10 = new Point(_leftIndexRestKey.Margin.Left + 10, KeyBoardPanel.ActualHeight);
                    var point30 = new Point((point20.X + point10.X) / 2, (point20.Y + point10.Y) / 2);
                    var point40 = new Point((point20.X + point30.X) / 2, (point20.Y + point30.Y) / 2);
                    var point50 = new Point(point30.X + 5, point30.Y);
                    var point60 = new Point(point40.X - 2, point40.Y);


                    var parallelPoints2 = GetParallelPoints(point1, point2, -halfWidth);
                    var x2 = GetX(point1.Y, parallelPoints2.Item1, parallelPoints2.Item2);
                    Point point21 = new Point(x2, point1.Y);
                    var x22 = GetX(KeyBoardPanel.ActualHeight, parallelPoints2.Item1, parallelPoints2.Item2);
                    Point point22 = new Point(x22, KeyBoardPanel.ActualHeight);
                    var point31 = new Point((point22.X + point21.X) / 2, (point22.Y + point21.Y) / 2);
                    var point41 = new Point((point22.X + point31.X) / 2, (point22.Y + point31.Y) / 2);
                    // Point51, halfway between the tip and the right side at tip level, becomes
                    // the first control point of the down curve.
                    var point51 = new Point((point1.X + point21.X) / 2, (point1.Y + point21.Y) / 2);
                    var point61 = new Point(point31.X - 2, point31.Y);
                    var point71 = new Point(point41.X + 5, point41.Y);
                    var point81 = new Point(point22.X + 5, KeyBoardPanel.ActualHeight);

                    // After the implicit line to point50 and the curve up to the tip, the second
                    // curve ends at point71. A straight L segment then closes to point81 on the
                    // bottom edge.
                    var path = "M " + GetStr(point10) + "  " + GetStr(point50) + " C " + GetStr(point60) + "  " + GetStr(point20) + "  " + GetStr(point1) + " C " + GetStr(point51) + "  " + GetStr(point61) + "  " + GetStr(point71) + " L " + GetStr(point81);

                    // line
                    geometryGroup2.Children.Add(System.Windows.Media.Geometry.Parse(path));

                    // This is a short smooth curve starting at point50 and running right by half
                    // of halfWidth, 5 units lower, drawn as a separate line.
                    geometryGroup.Children.Add(System.Windows.Media.Geometry.Parse("M " + GetStr(point50) + " S " + GetStr(new Point(point50.X + halfWidth / 4, point50.Y + 5)) + "  " + GetStr(new Point(point50.X + halfWidth / 2, point50.Y + 5))));
                    // The detail stroke and the outline go to two separate paths, so only the
                    // outline's stroke changes with the rest state below.
                    _leftThumbLinesPath.Data = geometryGroup;
                    _leftThumbPath.Data = geometryGroup2;
                    if (!isRest && ShowFingerLineColors)
                    {
                        _leftThumbPath.Stroke = _rightThumbBrush;
                        _leftThumbPath.StrokeThickness = 2;
                    }
                    else
                    {
                        _leftThumbPath.Stroke = _fingerLineBrush;
                        _leftThumbPath.StrokeThickness = 1;
                    }
                }
                catch (Exception e)
                {
                    LogUtils.Log(e);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
        }
    }
}

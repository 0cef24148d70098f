/*
 * Positions the right thumb's on-screen drawing so that it stretches from its resting spot at the
 * bottom edge of the keyboard panel up to a target key. It draws in one of several styles picked
 * by FingersPreviewType. The cartoon style and the final default style build Bézier path data
 * strings and parse them into the right-thumb paths. The skeleton, x-ray and robot styles size,
 * place and rotate two thumb images, and x-ray also adds an outline path. Every style except
 * cartoon catches any exception, logs it and switches FingersPreviewType to Cartoon.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Threading;
using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    /// <summary>
    /// KeyboardControl.xaml 的交互逻辑
    /// </summary>
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged
    {
        #region Fingers

        /// <summary>
        /// Redraws the right thumb aimed at key; isRest selects the dimmer look (thin neutral
        /// stroke or 0.5 image opacity) used when the thumb is at rest rather than reaching for a
        /// key.
        /// </summary>
        private void DrawRightThumb(KeyControl key, bool isRest = false)
        {
            // Both rest keys must already be known because their margins anchor the drawing, and
            // None means nothing is drawn at all; the early return leaves whatever was drawn last
            // in place.
            if (_leftThumbRestKey == null || _rightIndexRestKey == null || FingersPreviewType == FingerPreviewTypes.None)
            {
                return;
            }

            // r is the thumb width and halfR half of it; the x-ray and default styles shrink halfR
            // further depending on the key's height.
            double r = GetThumbWidth();
            double halfR = r / 2;
            double top = KeyBoardPanel.ActualHeight;
            double top2 = key.Margin.Top;
            double h = key.ActualHeight;

            // The cartoon style has no try/catch, so it is also the fallback that every other
            // style switches to when its drawing fails.
            if (FingersPreviewType == FingerPreviewTypes.Cartoon)
            {
                double x1, x2, y1, y2;
                // The thumb base runs along the panel's bottom edge, from the right edge of the
                // right index rest key (x1) leftward by one thumb width (x2).
                x1 = _rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth;
                x2 = _rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth - r;
                y1 = KeyBoardPanel.ActualHeight;
                y2 = KeyBoardPanel.ActualHeight;

                // The tip aims at a point two thirds across the target key and a quarter of the
                // way down it.
                double nextX1 = key.Margin.Left + key.ActualWidth - key.ActualWidth / 3;
                double nextY2 = key.Margin.Top + key.ActualHeight / 4;

                // Worked example: rest key Left 400 and Width 40, r 30, panel height 200, target
                // Left 460, Width 45, Top 20, Height 40 gives x1 440, x2 410, nextX1 490, nextY2
                // 30, mx1 465, my1 115, and then point2 is (470, 58.33), point3 (482.5, 30) and
                // point6 (410, 200).
                double mx1 = x1 - ((x1 - nextX1) / 2);
                double my1 = y1 - ((y1 - nextY2) / 2);
                var point0 = new Point(x1, y1);
                var point1 = new Point(mx1 - 5, my1);
                var point2 = new Point(mx1 + 5, my1 - ((my1 - nextY2) / 1.5));
                var point3 = new Point(nextX1 - r / 4, nextY2);

                var point4 = new Point(mx1 - r + 2, my1 - ((my1 - nextY2) / 1.5));
                var point5 = new Point(mx1 - r, my1 + 2);
                var point6 = new Point(x2, y2);
                // The outline goes up one side with the first cubic curve to the tip near point3,
                // then comes back down the other side with the second curve to the base's left
                // corner; the path is left open.
                var d = "M " + GetStr(point0) + " C " + GetStr(point1) + "  " + GetStr(point2) + "  " + GetStr(point3) +
                        " C " + GetStr(point4) + "  " + GetStr(point5) + "  " + GetStr(point6);
                _rightThumbPath.Data = Geometry.Parse(d);
                // The thumb's own brush and a 2-pixel stroke are used only when the thumb is
                // active and finger colours are enabled; otherwise the shared finger-line brush
                // and a 1-pixel stroke are used.
                if (isRest || !ShowFingerLineColors)
                {
                    _rightThumbPath.Stroke = _fingerLineBrush;
                    _rightThumbPath.StrokeThickness = 1;
                }
                else
                {
                    _rightThumbPath.Stroke = _rightThumbBrush;
                    _rightThumbPath.StrokeThickness = 2;
                }

                return;
            }

            if (FingersPreviewType == FingerPreviewTypes.Skeleton)
            {
                try
                {
                    // p2 is the fingertip target inside the key and p1 the thumb base on the
                    // panel's bottom edge, half a thumb width in from the rest key's right edge;
                    // the skeleton, x-ray and robot styles all use this same pair.
                    var p2 = new Point(key.Margin.Left + key.ActualWidth / 1.7, key.Margin.Top + key.ActualHeight / 2.5);
                    var p1 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth - halfR,
                        KeyBoardPanel.ActualHeight);


                    // The joint sits at the midpoint of base and tip, shifted 5 pixels left so the
                    // two segments meet at a slight bend.
                    var pointPo = new Point((p1.X + p2.X) / 2 - 5, (p1.Y + p2.Y) / 2);
                    var length2 = GetLength(pointPo, p1);
                    var angle = GetAngle(pointPo, p1);
                    // The lower segment image starts at the joint and is rotated toward the base
                    // around its left-middle point, so its width is the joint-to-base distance
                    // plus 10 pixels of overlap.
                    _rightThumbImage2.Width = length2 + 10;
                    _rightThumbImage2.Height = r - 5;
                    Canvas.SetLeft(_rightThumbImage2, pointPo.X);
                    Canvas.SetTop(_rightThumbImage2, pointPo.Y - _rightThumbImage2.Height / 2);
                    // The upper segment is anchored at the tip p2 and rotated toward the joint in
                    // the same way, so the two images meet at pointPo.
                    RotatedImage(_rightThumbImage2, angle, 0, _rightThumbImage2.Height / 2);

                    var length = GetLength(p2, pointPo);
                    var angle2 = GetAngle(p2, pointPo);
                    _rightThumbImage3.Width = length;
                    _rightThumbImage3.Height = r - 10;
                    Canvas.SetLeft(_rightThumbImage3, p2.X);
                    Canvas.SetTop(_rightThumbImage3, p2.Y - _rightThumbImage3.Height / 2);
                    RotatedImage(_rightThumbImage3, angle2, 0, _rightThumbImage3.Height / 2);
                    // Image1 is not moved here, only given the same rest or active opacity as the
                    // two segments.
                    if (isRest)
                    {
                        _rightThumbImage1.Opacity = 0.5;
                        _rightThumbImage2.Opacity = 0.5;
                        _rightThumbImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _rightThumbImage1.Opacity = 0.8;
                        _rightThumbImage2.Opacity = 0.8;
                        _rightThumbImage3.Opacity = 0.8;
                    }
                }
                catch (Exception e)
                {
                    // After the switch to Cartoon, later calls take the cartoon branch until the
                    // preview type is changed again.
                    LogUtils.Log(e);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.XRay)
            {
                try
                {
                    var _2 = new GeometryGroup();
                    // The ratio of key height to thumb width chooses how much halfR shrinks: with
                    // r 30 (halfR 15), a key 40 high gives a ratio of 1.33 and halfR 15 / 1.3 ≈
                    // 11.5, and a key 20 high gives 0.67 and halfR 15 / 1.6 ≈ 9.4.
                    var r10 = key.ActualHeight / r;

                    if (r10 < 0.4)
                        halfR /= 2;
                    else if (r10 < 1)
                        halfR /= 1.6;
                    else
                        halfR /= 1.3;


                    // In x-ray the image heights come from r / 1.5 rather than r, so the bones are
                    // drawn thinner than in the skeleton style.
                    double length = r / 1.5;

                    var p2 = new Point(key.Margin.Left + key.ActualWidth / 1.7, key.Margin.Top + key.ActualHeight / 2.5);
                    var p1 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth - halfR,
                        KeyBoardPanel.ActualHeight);

                    var pointPo = new Point((p1.X + p2.X) / 2 - 5, (p1.Y + p2.Y) / 2);
                    var length2 = GetLength(pointPo, p1);
                    var angle = GetAngle(pointPo, p1);
                    _rightThumbImage2.Width = length2 + 10;
                    _rightThumbImage2.Height = length - 5;
                    Canvas.SetLeft(_rightThumbImage2, pointPo.X);
                    Canvas.SetTop(_rightThumbImage2, pointPo.Y - _rightThumbImage2.Height / 2);
                    RotatedImage(_rightThumbImage2, angle, 0, _rightThumbImage2.Height / 2);

                    var length3 = GetLength(p2, pointPo);
                    var angle2 = GetAngle(p2, pointPo);
                    _rightThumbImage3.Width = length3;
                    _rightThumbImage3.Height = length - 10;
                    Canvas.SetLeft(_rightThumbImage3, p2.X);
                    Canvas.SetTop(_rightThumbImage3, p2.Y - _rightThumbImage3.Height / 2);
                    RotatedImage(_rightThumbImage3, angle2, 0, _rightThumbImage3.Height / 2);

                    // The result of GetParallelPoints for p1→p2 at distance halfR is passed to
                    // GetX at the tip's height, giving p12, the x of one side of the outline level
                    // with the fingertip.
                    var points = GetParallelPoints(p1, p2, halfR);

                    var x = GetX(p2.Y, points.Item1, points.Item2);

                    var p12 = new Point(x, p2.Y);
                    // p4 is the outline's start on the bottom edge, 10 pixels in from the rest
                    // key's right edge, and p3 and p11 are midpoints toward p12 that serve as
                    // curve control points.
                    var p4 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth - 10, KeyBoardPanel.ActualHeight);
                    var p3 = new Point((p12.X + p4.X) / 2, (p12.Y + p4.Y) / 2);
                    var p11 = new Point((p12.X + p3.X) / 2, (p12.Y + p3.Y) / 2);

                    var p13 = new Point((p3.X) - 5, p3.Y);
                    var p5 = new Point(p11.X + 2, p11.Y);

                    // The reversed call (p2→p1) gives the opposite side; GetX on it at the tip's
                    // height gives p6 and at the panel's bottom gives p7, the outline's far base
                    // corner.
                    var points2 = GetParallelPoints(p2, p1, halfR);

                    var x5 = GetX(p2.Y, points2.Item1, points2.Item2);

                    var p6 = new Point(x5, p2.Y);


                    var x6 = GetX(KeyBoardPanel.ActualHeight, points2.Item1, points2.Item2);



                    var p7 = new Point(x6, KeyBoardPanel.ActualHeight);

                    // p8 and p9 are the midpoint and three-quarter point from p6 down to p7;
                    // nudged by 2 and 5 pixels they become the returning curve's controls.
                    var p8 = new Point((p7.X + p6.X) / 2, (p7.Y + p6.Y) / 2);
                    var p9 = new Point((p7.X + p8.X) / 2, (p7.Y + p8.Y) / 2);


                    var p14 = new Point(p8.X + 2, p8.Y);
                    var p15 = new Point(p9.X - 5, p9.Y);
                    var p16 = new Point(p7.X - 5, KeyBoardPanel.ActualHeight);

                    // The x-ray outline runs from p4 up the first side to the tip p2, then back
                    // down to p16, 5 pixels left of p7, and is shown over the bone images.
                    var d = "M " + GetStr(p4) + "  " + GetStr(p13) + " C " + GetStr(p5) + "  " + GetStr(p12) + "  " + GetStr(p2) + " C " + GetStr(p14)
                            + "  " + GetStr(p15) + "  " + GetStr(p16);
                    _2.Children.Add(Geometry.Parse(d));

                    _rightThumbPath.Data = _2;
                    if (isRest)
                    {
                        _rightThumbImage1.Opacity = 0.5;
                        _rightThumbImage2.Opacity = 0.5;
                        _rightThumbImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _rightThumbImage1.Opacity = 0.8;
                        _rightThumbImage2.Opacity = 0.8;
                        _rightThumbImage3.Opacity = 0.8;
                    }
                }
                catch (Exception e)
                {
                    LogUtils.Log(e);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.Robot)
            {
                try
                {
                    // The robot style places the two segment images exactly as the skeleton style
                    // does, but without the x-ray outline.
                    var p2 = new Point(key.Margin.Left + key.ActualWidth / 1.7, key.Margin.Top + key.ActualHeight / 2.5);
                    var p1 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth - halfR,
                        KeyBoardPanel.ActualHeight);


                    var pointPo = new Point((p1.X + p2.X) / 2 - 5, (p1.Y + p2.Y) / 2);
                    var length2 = GetLength(pointPo, p1);
                    var angle = GetAngle(pointPo, p1);
                    _rightThumbImage2.Width = length2 + 10;
                    _rightThumbImage2.Height = r - 5;
                    Canvas.SetLeft(_rightThumbImage2, pointPo.X);
                    Canvas.SetTop(_rightThumbImage2, pointPo.Y - _rightThumbImage2.Height / 2);
                    RotatedImage(_rightThumbImage2, angle, 0, _rightThumbImage2.Height / 2);

                    var length = GetLength(p2, pointPo);
                    var angle2 = GetAngle(p2, pointPo);
                    _rightThumbImage3.Width = length;
                    _rightThumbImage3.Height = r - 10;
                    Canvas.SetLeft(_rightThumbImage3, p2.X);
                    Canvas.SetTop(_rightThumbImage3, p2.Y - _rightThumbImage3.Height / 2);
                    RotatedImage(_rightThumbImage3, angle2, 0, _rightThumbImage3.Height / 2);


                    if (isRest)
                    {
                        _rightThumbImage1.Opacity = 0.5;
                        _rightThumbImage2.Opacity = 0.5;
                        _rightThumbImage3.Opacity = 0.5;
                   }
                    else
                    {
                        _rightThumbImage1.Opacity = 0.8;
                        _rightThumbImage2.Opacity = 0.8;
                        _rightThumbImage3.Opacity = 0.8;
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
                try
                {
                    var _ = new GeometryGroup();
                    var _2 = new GeometryGroup();
                    // The default style shrinks halfR by the same height ratio as x-ray before
                    // building the outline.
                    var r10 = key.ActualHeight / r;
                    if (r10 < 0.4)
                        halfR /= 2;
                    else if (r10 < 1)
                        halfR /= 1.6;
                    else
                        halfR /= 1.3;

                    var p2 = new Point(key.Margin.Left + key.ActualWidth / 1.7, key.Margin.Top + key.ActualHeight / 2.5);
                    var p1 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth - halfR,
                        KeyBoardPanel.ActualHeight);


                    var points = GetParallelPoints(p1, p2, halfR);

                    var x = GetX(p2.Y, points.Item1, points.Item2);

                    var p12 = new Point(x, p2.Y);
                    var p4 = new Point(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth - 10,
                        KeyBoardPanel.ActualHeight);
                    var p3 = new Point((p12.X + p4.X) / 2, (p12.Y + p4.Y) / 2);
                    var p11 = new Point((p12.X + p3.X) / 2, (p12.Y + p3.Y) / 2);

                    var p13 = new Point((p3.X) - 5, p3.Y);
                    var p5 = new Point(p11.X + 2, p11.Y);

                    var points2 = GetParallelPoints(p2, p1, halfR);

                    var x5 = GetX(p2.Y, points2.Item1, points2.Item2);

                    var p6 = new Point(x5, p2.Y);


                    var x6 = GetX(KeyBoardPanel.ActualHeight, points2.Item1, points2.Item2);


                    var p7 = new Point(x6, KeyBoardPanel.ActualHeight);

                    var p8 = new Point((p7.X + p6.X) / 2, (p7.Y + p6.Y) / 2);
                    var p9 = new Point((p7.X + p8.X) / 2, (p7.Y + p8.Y) / 2);
                    // p10, the midpoint of the tip and p6, is an extra control point that rounds
                    // the fingertip before the outline turns down the far side.
                    var p10 = new Point((p2.X + p6.X) / 2, (p2.Y + p6.Y) / 2);


                    var p14 = new Point(p8.X + 2, p8.Y);
                    var p15 = new Point(p9.X - 5, p9.Y);
                    var p16 = new Point(p7.X - 5, KeyBoardPanel.ActualHeight);

                    // Unlike the x-ray path, this outline ends with a straight line to p16 after
                    // its second curve.
                    var d = "M " + GetStr(p4) + "  " + GetStr(p13) + " C " + GetStr(p5) + "  " + GetStr(p12) + "  " + GetStr(p2) + " C " + GetStr(p10)
                            + "  " + GetStr(p14) + "  " + GetStr(p15) + " L " + GetStr(p16);
                    _2.Children.Add(Geometry.Parse(d));
                    // A short smooth curve starts at p13 and runs leftward and 5 pixels down, its
                    // length set by halfR; it goes into the separate lines path, not the outline.
                    var fingerLinePath = "M " + GetStr(p13) + " S " + GetStr(new Point(p13.X - halfR / 4, p13.Y + 5)) +
                                         "  " + GetStr(new Point(p13.X - halfR / 2, p13.Y + 5));
                    _.Children.Add(Geometry.Parse(fingerLinePath));

                    _rightThumbLinesPath.Data = _;
                    _rightThumbPath.Data = _2;
                    // Same stroke rule as the cartoon style: thin neutral brush when resting or
                    // when finger colours are off.
                    if (isRest || !ShowFingerLineColors)
                    {
                        _rightThumbPath.Stroke = _fingerLineBrush;
                        _rightThumbPath.StrokeThickness = 1;
                    }
                    else
                    {
                        _rightThumbPath.Stroke = _rightThumbBrush;
                        _rightThumbPath.StrokeThickness = 2;
                    }
                }
                catch (Exception e)
                {
                    LogUtils.Log(e);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
        }
        #endregion
    }
}

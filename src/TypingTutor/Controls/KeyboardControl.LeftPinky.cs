/*
 * Draws the left pinky finger over the on-screen keyboard, reaching from a base point on the
 * bottom edge of KeyBoardPanel to the centre of a given key. FingersPreviewType picks the look.
 * Cartoon builds one outline path from Bezier curves. Skeleton and Robot stretch and rotate three
 * finger-segment images end to end. XRay does the same with thinner images and also traces an
 * outline. Any other style draws an outline plus two crease lines. The images, paths and brushes
 * are KeyboardControl fields that are reused on each call, and a failure in any non-Cartoon style
 * is logged and switches FingersPreviewType to Cartoon.
 */
using System;
using System.ComponentModel;
using System.Speech.Synthesis;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    /// <summary>
    /// Interaction logic for KeyboardControl.xaml
    /// </summary>
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged
    {
        #region Left Pinky
        /// <summary>
        /// Places the pinky so its tip sits on key; isRest draws it as resting, fainter (opacity
        /// 0.5 instead of 0.8) or with the neutral line brush. The segment styles share one layout:
        /// point2 is the base on the panel's bottom edge, half a finger width left of the pinky
        /// rest key; point4 is the midpoint of base and key centre moved 20 left; point5 is halfway
        /// from point4 to the key centre moved 10 left. Example: key centre (200,120), rest key
        /// left 150, width 20 gives point2 (140,300), point4 (150,210), point5 (165,165).
        /// </summary>
        private void DrawLeftPinky(KeyControl key, bool isRest = false)
        {
            // Without a rest key there is no base position to anchor the finger, and None means
            // nothing is drawn.
            if (_leftPinkyRestKey == null || FingersPreviewType == FingerPreviewTypes.None)
                return;

            double width = GetPinkyWidth();
            double halfWidth = width / 2;
            // Vertical gap from the bottom of the target key to the bottom of the panel; the
            // Cartoon control points sit at fractions of it. With panel height 300, key top 100
            // and key height 40 it is 160, which puts the control points at about y 211
            // (height/1.8 above the bottom) and y 186 (height/1.4).
            double height = KeyBoardPanel.ActualHeight - (key.Margin.Top + key.ActualHeight);
            string str = "";
            if (FingersPreviewType == FingerPreviewTypes.Cartoon)
            {
                // Key centre; the cartoon tip p23 is a quarter key height above it.
                double x1 = key.Margin.Left + key.ActualWidth / 2;
                double y1 = key.Margin.Top + key.ActualHeight / 2;

                // The outline starts on the bottom edge one finger width left of the rest key. It
                // curves up to one width left of the key centre at the key's bottom (p21), rounds
                // over the tip to one width right of the key's left edge (p32), then curves down
                // to 4 right of the rest key's left edge. A straight line closes it at the bottom.
                var p11 = new Point(_leftPinkyRestKey.Margin.Left - width, KeyBoardPanel.ActualHeight);
                var p12 = new Point(_leftPinkyRestKey.Margin.Left - width, KeyBoardPanel.ActualHeight - height / 1.8);
                var p13 = new Point(_leftPinkyRestKey.Margin.Left - width, KeyBoardPanel.ActualHeight - height / 1.4);
                var p21 = new Point(x1 - width, key.Margin.Top + key.ActualHeight);
                var p22 = new Point(x1 - width / 2, y1);
                var p23 = new Point(x1, y1 - key.ActualHeight / 4);
                var p31 = new Point(x1 + width / 2, y1);
                var p32 = new Point(key.Margin.Left + width, key.Margin.Top + key.ActualHeight);
                var p33 = new Point(_leftPinkyRestKey.Margin.Left - width / 1.5 + width, KeyBoardPanel.ActualHeight - height / 1.4);
                var p41 = new Point(_leftPinkyRestKey.Margin.Left + 4, KeyBoardPanel.ActualHeight - height / 1.8);
                var p42 = new Point(_leftPinkyRestKey.Margin.Left, KeyBoardPanel.ActualHeight);
                // Path markup: M moves to a point, C is a cubic Bezier given two control points
                // and an end point, L is a straight line.
                str = "M " + GetStr(p11) + " C " + GetStr(p12) + "  " + GetStr(p13) + "  " + GetStr(p21)
                    + " C " + GetStr(p22) + "  " + GetStr(p23) + "  " + GetStr(p31) + " C " + GetStr(p32)
                    + "  " + GetStr(p33) + "  " + GetStr(p41) + " L " + GetStr(p42);

                // Cartoon has no crease lines, so any left from the default outline style are
                // removed.
                _leftPinkyLinesPath.Data = null;
                _leftPinkyPath.Data = Geometry.Parse(str);
                // A resting finger, or one drawn with finger colours turned off, uses the shared
                // line brush; an active finger uses the pinky's own brush.
                if (isRest || !ShowFingerLineColors)
                {
                    _leftPinkyPath.Stroke = _fingerLineBrush;
                    _leftPinkyPath.StrokeThickness = 1;
                }
                else
                {
                    _leftPinkyPath.Stroke = _leftPinkyBrush;
                    _leftPinkyPath.StrokeThickness = 1;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.Skeleton)
            {
                try
                {
                    var point1 = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                    var point2 = new Point(_leftPinkyRestKey.Margin.Left - halfWidth, KeyBoardPanel.ActualHeight);
                    var point3 = new Point((point2.X + point1.X) / 2, (point2.Y + point1.Y) / 2);
                    var point4 = new Point((point2.X + point1.X) / 2 - 20, (point2.Y + point1.Y) / 2);
                    var point5 = new Point((point1.X + point4.X) / 2 - 10, (point1.Y + point4.Y) / 2);

                    // Each image is as long as its segment. Its left edge sits on the segment's
                    // start point, centred vertically on it, and it is rotated about that
                    // left-middle point by the angle from GetAngle. The base image is as thick as
                    // the finger.
                    double len1 = GetLength(point4, point2);
                    double angle1 = GetAngle(point4, point2);
                    _leftPinkyImage1.Width = len1;
                    _leftPinkyImage1.Height = width;
                    Canvas.SetLeft(_leftPinkyImage1, point4.X);
                    Canvas.SetTop(_leftPinkyImage1, point4.Y - _leftPinkyImage1.Height / 2);
                    RotatedImage(_leftPinkyImage1, angle1, 0, _leftPinkyImage1.Height / 2);

                    // Middle segment runs between point5 and point4 and is 5 thinner than the
                    // base.
                    double len2 = GetLength(point5, point4);
                    double angle2 = GetAngle(point5, point4);
                    _leftPinkyImage2.Width = len2;
                    _leftPinkyImage2.Height = width - 5;
                    Canvas.SetLeft(_leftPinkyImage2, point5.X);
                    Canvas.SetTop(_leftPinkyImage2, point5.Y - _leftPinkyImage2.Height / 2);
                    RotatedImage(_leftPinkyImage2, angle2, 0, _leftPinkyImage2.Height / 2);

                    // Tip segment starts at the key centre and is 10 thinner than the base.
                    double len3 = GetLength(point1, point5);
                    double angle3 = GetAngle(point1, point5);
                    _leftPinkyImage3.Width = len3;
                    _leftPinkyImage3.Height = width - 10;
                    Canvas.SetLeft(_leftPinkyImage3, point1.X);
                    Canvas.SetTop(_leftPinkyImage3, point1.Y - _leftPinkyImage3.Height / 2);
                    RotatedImage(_leftPinkyImage3, angle3, 0, _leftPinkyImage3.Height / 2);

                    // Resting fingers are shown at half opacity, active ones at 0.8.
                    if (isRest)
                    {
                        _leftPinkyImage1.Opacity = 0.5;
                        _leftPinkyImage2.Opacity = 0.5;
                        _leftPinkyImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _leftPinkyImage1.Opacity = 0.8;
                        _leftPinkyImage2.Opacity = 0.8;
                        _leftPinkyImage3.Opacity = 0.8;
                    }
                }
                catch(Exception ex)
                {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.XRay)
            {
                try
                {
                    var gg = new GeometryGroup();
                    // X-ray bones are thinner: rectHeight is two thirds of the finger width and
                    // shrinks by 4 per segment, so width 18 gives 12, 8 and 4.
                    double rectHeight = width / 1.5;
                    var point1 = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                    var point2 = new Point(_leftPinkyRestKey.Margin.Left - halfWidth, KeyBoardPanel.ActualHeight);
                    var point3 = new Point((point2.X + point1.X) / 2, (point2.Y + point1.Y) / 2);
                    var point4 = new Point((point2.X + point1.X) / 2 - 20, (point2.Y + point1.Y) / 2);
                    var point5 = new Point((point1.X + point4.X) / 2 - 10, (point1.Y + point4.Y) / 2);

                    double len1 = GetLength(point4, point2);
                    double angle1 = GetAngle(point4, point2);
                    _leftPinkyImage1.Width = len1;
                    _leftPinkyImage1.Height = rectHeight;
                    Canvas.SetLeft(_leftPinkyImage1, point4.X);
                    Canvas.SetTop(_leftPinkyImage1, point4.Y - _leftPinkyImage1.Height / 2);
                    RotatedImage(_leftPinkyImage1, angle1, 0, _leftPinkyImage1.Height / 2);

                    double len2 = GetLength(point5, point4);
                    double angle2 = GetAngle(point5, point4);
                    _leftPinkyImage2.Width = len2;
                    _leftPinkyImage2.Height = rectHeight - 4;
                    Canvas.SetLeft(_leftPinkyImage2, point5.X);
                    Canvas.SetTop(_leftPinkyImage2, point5.Y - _leftPinkyImage2.Height / 2);
                    RotatedImage(_leftPinkyImage2, angle2, 0, _leftPinkyImage2.Height / 2);

                    double len3 = GetLength(point1, point5);
                    double angle3 = GetAngle(point1, point5);
                    _leftPinkyImage3.Width = len3;
                    _leftPinkyImage3.Height = rectHeight - 8;
                    Canvas.SetLeft(_leftPinkyImage3, point1.X);
                    Canvas.SetTop(_leftPinkyImage3, point1.Y - _leftPinkyImage3.Height / 2);
                    RotatedImage(_leftPinkyImage3, angle3, 0, _leftPinkyImage3.Height / 2);

                    if (isRest)
                    {
                        _leftPinkyImage1.Opacity = 0.5;
                        _leftPinkyImage2.Opacity = 0.5;
                        _leftPinkyImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _leftPinkyImage1.Opacity = 0.8;
                        _leftPinkyImage2.Opacity = 0.8;
                        _leftPinkyImage3.Opacity = 0.8;
                    }

                    // draw pinky line
                    var p11 = new Point(_leftRingRestKey.Margin.Left - GetRingWidth(), KeyBoardPanel.ActualHeight);
                    // The outline starts at the ring finger's base, a ring width left of the ring
                    // rest key. It follows lines offset from the base, middle and tip segments by
                    // halfWidth, halfWidth-1.5 and halfWidth-2.5, so the finger narrows toward the
                    // tip. It then walks back through the same segments in reverse order to the
                    // bottom edge. GetParallelPoints gives an offset line's end points, and GetX
                    // gives the x on a line at a chosen y.
                    var (a, b) = GetParallelPoints(point2, point4, halfWidth);
                    var x = GetX(KeyBoardPanel.ActualHeight - 2, a, b);
                    var p21 = new Point(x, KeyBoardPanel.ActualHeight - 2);

                    double y1 = KeyBoardPanel.ActualHeight - 20;
                    var x1 = GetX(y1, a, b);
                    // p31 is the middle of the base offset line; p21, just above the bottom edge
                    // on that line, is its smoothing control point.
                    var p31 = new Point((a.X + b.X) / 2, (a.Y + b.Y) / 2);
                    // Points 8 units in from a segment's ends act as control points, so the curves
                    // round off at each joint rather than meeting at sharp corners.
                    var x2 = GetX(b.Y + 8, a, b);
                    var p32 = new Point(x2, b.Y + 8);
                    var p33 = new Point(b.X, b.Y);

                    var (c, d) = GetParallelPoints(point4, point5, halfWidth - 1.5);
                    var x3 = GetX(c.Y - 8, c, d);
                    var p41 = new Point(x3, c.Y - 8);
                    var x4 = GetX(d.Y + 8, c, d);
                    var p42 = new Point(x4, d.Y + 8);
                    var p43 = new Point(d.X, d.Y);

                    var (e, f) = GetParallelPoints(point5, point1, halfWidth - 2.5);
                    var x5 = GetX(e.Y - 8, e, f);
                    var p51 = new Point(x5, d.Y - 8);
                    var p52 = new Point(f.X, f.Y);

                    var y2 = point1.Y - 5;
                    var x6 = GetX(y2, point5, point1);
                    var p61 = new Point(x6, point1.Y - 5);

                    var (g, h) = GetParallelPoints(point1, point5, halfWidth - 2.5);
                    var p71 = g;
                    var x7 = GetX(h.Y - 8, g, h);
                    var p72 = new Point(x7, h.Y - 8);
                    var p73 = new Point(h.X, h.Y);


                    var (i, j) = GetParallelPoints(point5, point4, halfWidth - 1.5);
                    var x8 = GetX(i.Y + 8, i, j);
                    var p81 = new Point(x8, i.Y + 8);
                    var x9 = GetX(j.Y - 8, i, j);
                    var p82 = new Point(x9, j.Y - 8);
                    var p83 = new Point(j.X, j.Y);

                    // Back along the base segment on its own offset line, ending where that line
                    // reaches the panel's bottom edge.
                    var (k, l) = GetParallelPoints(point4, point2, halfWidth);
                    var x10 = GetX(k.Y + 8, k, l);
                    var p91 = new Point(x10, k.Y + 8);
                    var x11 = GetX(KeyBoardPanel.ActualHeight, k, l);
                    var p92 = new Point(x11, KeyBoardPanel.ActualHeight);

                    // S is a smooth cubic curve whose first control point mirrors the previous
                    // one; the remaining commands are C curves and one L line.
                    str = "M " + GetStr(p11) + " S " + GetStr(p21) + "  " + GetStr(p31) + " C " + GetStr(p32) + "  " + GetStr(p33) + "  " + GetStr(p41)
                        + " C " + GetStr(p42) + "  " + GetStr(p43) + "  " + GetStr(p51) + " C " + GetStr(p52) + "  " + GetStr(p61) + "  " + GetStr(p71)
                        + " L " + GetStr(p72) + " C " + GetStr(p73) + "  " + GetStr(p81) + "  " + GetStr(p82) + " C " + GetStr(p83) + "  " + GetStr(p91)
                        + "  " + GetStr(p92);
                    gg.Children.Add(Geometry.Parse(str));
                    // In X-ray mode the outline is set alongside the bone images, so both show.
                    _leftPinkyPath.Data = gg;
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
                    var point1 = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                    var point2 = new Point(_leftPinkyRestKey.Margin.Left - halfWidth, KeyBoardPanel.ActualHeight);
                    var point3 = new Point((point2.X + point1.X) / 2, (point2.Y + point1.Y) / 2);
                    var point4 = new Point((point2.X + point1.X) / 2 - 20, (point2.Y + point1.Y) / 2);
                    var point5 = new Point((point1.X + point4.X) / 2 - 10, (point1.Y + point4.Y) / 2);

                    // The Robot layout matches Skeleton's thickness taper.
                    double len1 = GetLength(point4, point2);
                    double angle1 = GetAngle(point4, point2);
                    _leftPinkyImage1.Width = len1;
                    _leftPinkyImage1.Height = width;
                    Canvas.SetLeft(_leftPinkyImage1, point4.X);
                    Canvas.SetTop(_leftPinkyImage1, point4.Y - _leftPinkyImage1.Height / 2);
                    RotatedImage(_leftPinkyImage1, angle1, 0, _leftPinkyImage1.Height / 2);

                    double len2 = GetLength(point5, point4);
                    double angle2 = GetAngle(point5, point4);
                    // The middle and tip images are 4 longer than the distance between their joint
                    // points, so neighbouring pieces overlap.
                    _leftPinkyImage2.Width = len2 + 4;
                    _leftPinkyImage2.Height = width - 5;
                    Canvas.SetLeft(_leftPinkyImage2, point5.X);
                    Canvas.SetTop(_leftPinkyImage2, point5.Y - _leftPinkyImage2.Height / 2);
                    RotatedImage(_leftPinkyImage2, angle2, 0, _leftPinkyImage2.Height / 2);

                    double len3 = GetLength(point1, point5);
                    double angle3 = GetAngle(point1, point5);
                    _leftPinkyImage3.Width = len3 + 4;
                    _leftPinkyImage3.Height = width - 10;
                    Canvas.SetLeft(_leftPinkyImage3, point1.X);
                    Canvas.SetTop(_leftPinkyImage3, point1.Y - _leftPinkyImage3.Height / 2);
                    RotatedImage(_leftPinkyImage3, angle3, 0, _leftPinkyImage3.Height / 2);

                    // Same opacity rule as the other image styles.
                    if (isRest)
                    {
                        _leftPinkyImage1.Opacity = 0.5;
                        _leftPinkyImage2.Opacity = 0.5;
                        _leftPinkyImage3.Opacity = 0.5;
                    }
                    else
                    {
                        _leftPinkyImage1.Opacity = 0.8;
                        _leftPinkyImage2.Opacity = 0.8;
                        _leftPinkyImage3.Opacity = 0.8;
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
                try
                {
                    // gg holds the finger outline, and gg2 holds the crease lines that go to the
                    // separate lines path.
                    var gg = new GeometryGroup();
                    var gg2 = new GeometryGroup();
                    var point1 = new Point(key.Margin.Left + key.ActualWidth / 2, key.Margin.Top + key.ActualHeight / 2);
                    var point2 = new Point(_leftPinkyRestKey.Margin.Left - halfWidth, KeyBoardPanel.ActualHeight);
                    var point3 = new Point((point2.X + point1.X) / 2, (point2.Y + point1.Y) / 2);
                    var point4 = new Point((point2.X + point1.X) / 2 - 20, (point2.Y + point1.Y) / 2);
                    var point5 = new Point((point1.X + point4.X) / 2 - 10, (point1.Y + point4.Y) / 2);

                    // draw pinky line
                    var p11 = new Point(_leftRingRestKey.Margin.Left - GetRingWidth(), KeyBoardPanel.ActualHeight);
                    var (a, b) = GetParallelPoints(point2, point4, halfWidth);
                    var x = GetX(KeyBoardPanel.ActualHeight - 2, a, b);
                    var p21 = new Point(x, KeyBoardPanel.ActualHeight - 2);

                    double y1 = KeyBoardPanel.ActualHeight - 20;
                    var x1 = GetX(y1, a, b);
                    var p31 = new Point((a.X + b.X) / 2, (a.Y + b.Y) / 2);
                    var x2 = GetX(b.Y + 8, a, b);
                    var p32 = new Point(x2, b.Y + 8);
                    var p33 = new Point(b.X, b.Y);

                    // The middle segment's offset is 1.5 smaller than the base's, which narrows
                    // the finger at the point4 joint.
                    var (c, d) = GetParallelPoints(point4, point5, halfWidth - 1.5);
                    var x3 = GetX(c.Y - 8, c, d);
                    var p41 = new Point(x3, c.Y - 8);
                    var x4 = GetX(d.Y + 8, c, d);
                    var p42 = new Point(x4, d.Y + 8);
                    var p43 = new Point(d.X, d.Y);

                    var (e, f) = GetParallelPoints(point5, point1, halfWidth - 2.5);
                    var x5 = GetX(e.Y - 8, e, f);
                    var p51 = new Point(x5, d.Y - 8);
                    var p52 = new Point(f.X, f.Y);

                    var y2 = point1.Y - 5;
                    var x6 = GetX(y2, point5, point1);
                    var p61 = new Point(x6, point1.Y - 5);

                    // The reversed point order (point1 to point5) starts the return trip from the
                    // tip.
                    var (g, h) = GetParallelPoints(point1, point5, halfWidth - 2.5);
                    var p71 = g;
                    var x7 = GetX(h.Y - 8, g, h);
                    var p72 = new Point(x7, h.Y - 8);
                    var p73 = new Point(h.X, h.Y);


                    var (i, j) = GetParallelPoints(point5, point4, halfWidth - 1.5);
                    var x8 = GetX(i.Y + 8, i, j);
                    var p81 = new Point(x8, i.Y + 8);
                    var x9 = GetX(j.Y - 8, i, j);
                    var p82 = new Point(x9, j.Y - 8);
                    var p83 = new Point(j.X, j.Y);

                    var (k, l) = GetParallelPoints(point4, point2, halfWidth);
                    var x10 = GetX(k.Y + 8, k, l);
                    var p91 = new Point(x10, k.Y + 8);
                    var x11 = GetX(KeyBoardPanel.ActualHeight, k, l);
                    var p92 = new Point(x11, KeyBoardPanel.ActualHeight);

                    str = "M " + GetStr(p11) + " S " + GetStr(p21) + "  " + GetStr(p31) + " C " + GetStr(p32) + "  " + GetStr(p33) + "  " + GetStr(p41)
                        + " C " + GetStr(p42) + "  " + GetStr(p43) + "  " + GetStr(p51) + " C " + GetStr(p52) + "  " + GetStr(p61) + "  " + GetStr(p71)
                        + " L " + GetStr(p72) + " C " + GetStr(p73) + "  " + GetStr(p81) + "  " + GetStr(p82) + " C " + GetStr(p83) + "  " + GetStr(p91)
                        + "  " + GetStr(p92);
                    gg.Children.Add(Geometry.Parse(str));

                    // Two crease lines cross the finger. str2 runs from p51 to p72 at the point5
                    // joint, and str3 runs from p32 to p91 at the point4 joint. Each bows through
                    // a control point midway across and 8 above the far end's y, and is stretched
                    // 0.5 past both ends to reach the outline.
                    var str2 = "M " + GetStr(new Point(p51.X - 0.5, p51.Y)) + " S "
                        + GetStr((p51.X + p72.X) / 2, p72.Y - 8) + " " + GetStr(new Point(p72.X + 0.5, p72.Y));
                    var str3 = "M " + GetStr(new Point(p32.X - 0.5, p32.Y)) + " S "
                        + GetStr((p32.X + p91.X) / 2, p91.Y - 8) + " " + GetStr(new Point(p91.X + 0.5, p91.Y));
                    gg2.Children.Add(Geometry.Parse(str2));
                    gg2.Children.Add(Geometry.Parse(str3));
                    // The crease lines live in _leftPinkyLinesPath, which the Cartoon branch
                    // clears.
                    _leftPinkyLinesPath.Data = gg2;

                    _leftPinkyPath.Data = gg;
                    // The brush rule is the same as Cartoon's: neutral for a resting or uncoloured
                    // finger, the pinky brush otherwise.
                    if (isRest || !ShowFingerLineColors)
                    {
                        _leftPinkyPath.Stroke = _fingerLineBrush;
                        _leftPinkyPath.StrokeThickness = 1;
                    }
                    else
                    {
                        _leftPinkyPath.Stroke = _leftPinkyBrush;
                        _leftPinkyPath.StrokeThickness = 1;
                    }
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
        }
    #endregion
    }
}

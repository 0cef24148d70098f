/*
 * Draws the left index finger on the keyboard panel so that it reaches up from the panel's bottom
 * edge, near the left index rest key, to a target key, in one of several preview styles.
 * DrawLeftIndex takes the rest key and style from the control's shared state. It works out every
 * point from key margins, actual key sizes and the panel's actual height. It then either sets
 * geometry on _leftIndexPath and _leftIndexLinesPath or sizes, places and rotates three image
 * segments. Layout must already have run for these sizes to mean anything, and the non-Cartoon
 * styles log any exception and switch the control to Cartoon.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using TypingTutor.Utils;

namespace TypingTutor.Controls;

/// <summary>
/// Interaction logic for KeyboardControl.xaml
/// </summary>
public partial class KeyboardControl : UserControl, INotifyPropertyChanged
{
    /// <summary>
    /// Keys are placed on the panel by their Margin, so Margin.Left and Margin.Top act as canvas
    /// coordinates here; isRest asks for the faint look (thin neutral stroke or 0.5 opacity) used
    /// when the finger sits on its rest key.
    /// </summary>
    private void DrawLeftIndex(KeyControl key, bool isRest = false)
    {
        // With no rest key, or with the None style, nothing is changed, so whatever was drawn
        // earlier stays on screen.
        if (_leftIndexRestKey is null || FingersPreviewType == FingerPreviewTypes.None)
        {
            return;
        }

        // The full width sizes the cartoon finger and the image heights, and half of it is the
        // sideways offset from the centre line to each outline side.
        double indexWidth = GetIndexWidth();
        double indexWidthHalf = indexWidth / 2;

        // This is the gap between the key's bottom edge and the panel bottom. For example, a 300
        // high panel and a key at top 100 with height 40 give 160.
        double totalKeyboardHeight = KeyBoardPanel.ActualHeight - (key.Margin.Top + key.ActualHeight);

        string pathString = "";

        // Cartoon is a single open outline: up the left side, round a tip over the key, and back
        // down to the rest key.
        if (FingersPreviewType == FingerPreviewTypes.Cartoon)
        {
            double keyCenterX = key.Margin.Left + (key.ActualWidth / 2);
            double keyCenterY = key.Margin.Top + (key.ActualHeight / 2);

            // start point:
            Point p1 = new(_leftIndexRestKey.Margin.Left - indexWidth, KeyBoardPanel.ActualHeight);
            // control point:
            Point cp1 = new(_leftIndexRestKey.Margin.Left - indexWidth, KeyBoardPanel.ActualHeight - (totalKeyboardHeight / 1.8));
            // The two side control points sit at 1/1.8 and 1/1.4 of the gap above the bottom. With
            // the 160 gap above, that is y 211.1 and 185.7, so the left side climbs straight up
            // before bending toward the key.
            Point cp2 = new(_leftIndexRestKey.Margin.Left - indexWidth, KeyBoardPanel.ActualHeight - (totalKeyboardHeight / 1.4));

            // end point:
            Point p2 = new(key.Margin.Left, key.Margin.Top + key.ActualHeight);

            // cp3 to cp5 round the fingertip over the key: the middle point is a quarter key
            // height above the key centre, and the outer two are half a finger width either side
            // of it.
            Point cp3 = new(keyCenterX - indexWidthHalf, keyCenterY);

            Point cp4 = new(keyCenterX, keyCenterY - (key.ActualHeight / 4.0));
            Point cp5 = new(keyCenterX + indexWidthHalf, keyCenterY);

            Point cp6 = new(key.Margin.Left + indexWidth, key.Margin.Top + key.ActualHeight);
            // Its x reduces to rest-key left plus a third of the width, for example plus 10 when
            // the width is 30, so the right side narrows toward the rest key as it comes down.
            Point cp7 = new((_leftIndexRestKey.Margin.Left - (indexWidth / 1.5)) + indexWidth,
                KeyBoardPanel.ActualHeight - (totalKeyboardHeight / 1.4));
            // cp8 ends the return curve 4 units right of the rest key's left edge, just above the
            // bottom, and the line to p3 then drops to the edge.
            Point cp8 = new(_leftIndexRestKey.Margin.Left + 4, KeyBoardPanel.ActualHeight - (totalKeyboardHeight / 1.8));

            // end point:
            Point p3 = new(_leftIndexRestKey.Margin.Left, KeyBoardPanel.ActualHeight);

            // This is WPF path markup: M moves to the start, and each C is a cubic Bezier with two
            // control points followed by its end point.
            pathString = "M " + GetStr(p1);
            pathString += " C " + GetStr(cp1) + "  " + GetStr(cp2) + "  " + GetStr(p2);

            // This segment starts at p2, the key's bottom-left corner, and uses cp5 as its end
            // point, so the outline passes half a width right of the key centre.
            pathString += " C " + GetStr(cp3) + "  " + GetStr(cp4) + "  " + GetStr(cp5);

            pathString += " C" + GetStr(cp6) + "  " + GetStr(cp7) + "  " + GetStr(cp8);

            // There is no closing command, so the outline stays open along the panel bottom
            // between p1 and p3.
            pathString += " L " + GetStr(p3);

            // Cartoon has no crease lines, so any lines left from the outline style are cleared.
            _leftIndexLinesPath.Data = null;
            _leftIndexPath.Data = Geometry.Parse(pathString);

            // Rest positions, or lines with colours turned off, get the shared thin 1-unit brush;
            // otherwise the finger's own brush is used at width 2.
            if (isRest || !ShowFingerLineColors)
            {
                _leftIndexPath.Stroke = _fingerLineBrush;
                _leftIndexPath.StrokeThickness = 1;
            }
            else
            {
                _leftIndexPath.Stroke = _leftIndexBrush;
                _leftIndexPath.StrokeThickness = 2;
            }
        }
        else if (FingersPreviewType == FingerPreviewTypes.Skeleton)
        {
            try
            {
                // Joints worked through one case: the rest key's left edge is 110, the width is 20
                // and the panel is 200 high, so iP1 is (100,200). With the key centre p1 at
                // (180,40), the knuckle iP3 is (120,120).
                Point p1 = new(key.Margin.Left + (key.ActualWidth / 2), key.Margin.Top + (key.ActualHeight / 2));
                Point iP1 = new(_leftIndexRestKey.Margin.Left - indexWidthHalf, KeyBoardPanel.ActualHeight);
                Point iP2 = new((iP1.X + p1.X) / 2, (iP1.Y + p1.Y) / 2);
                Point iP3 = new(((iP1.X + p1.X) / 2) - 20, (iP1.Y + p1.Y) / 2);

                // The middle joint is halfway between the key centre and the knuckle, shifted 10
                // left. In the example this gives (140,80), so the finger bends slightly left like
                // a real one.
                Point wP3 = new((p1.X + iP3.X) / 2 - 10, (p1.Y + iP3.Y) / 2);

                //3rd finger (with widths)
                double iP3Length = GetLength(iP3, iP1);
                // Each image is as wide as its segment, is set on the segment's upper end and is
                // centred vertically on it. It is turned there by the angle GetAngle gives, using
                // the image's left edge and half its height, which is the spot sitting on that
                // end.
                double iP3Angle = GetAngle(iP3, iP1);
                _leftIndexImage1.Width = iP3Length;
                _leftIndexImage1.Height = indexWidth;
                Canvas.SetLeft(_leftIndexImage1, iP3.X);
                Canvas.SetTop(_leftIndexImage1, iP3.Y - (_leftIndexImage1.Height / 2));
                RotatedImage(_leftIndexImage1, iP3Angle, 0, _leftIndexImage1.Height / 2);

                //2nd finger (with widths)
                double wP3Length = GetLength(wP3, iP3);
                double wP3Angle = GetAngle(wP3, iP3);
                _leftIndexImage2.Width = wP3Length;
                // The middle and tip images are 5 and 10 narrower than the base image, so the
                // finger tapers toward the tip.
                _leftIndexImage2.Height = indexWidth - 5;
                Canvas.SetLeft(_leftIndexImage2, wP3.X);
                Canvas.SetTop(_leftIndexImage2, wP3.Y - (_leftIndexImage2.Height / 2));
                RotatedImage(_leftIndexImage2, wP3Angle, 0, _leftIndexImage2.Height / 2);

                //1st finger (with widths)
                double p1Length = GetLength(p1, wP3);
                double p1Angle = GetAngle(p1, wP3);
                _leftIndexImage3.Width = p1Length;
                _leftIndexImage3.Height = indexWidth - 10;
                Canvas.SetLeft(_leftIndexImage3, p1.X);
                Canvas.SetTop(_leftIndexImage3, p1.Y - (_leftIndexImage3.Height / 2));
                RotatedImage(_leftIndexImage3, p1Angle, 0, _leftIndexImage3.Height / 2);

                // Rest positions are drawn at 0.5 opacity and active keys at 0.8, so all three
                // segments fade together.
                if (isRest)
                {
                    _leftIndexImage1.Opacity = 0.5;
                    _leftIndexImage2.Opacity = 0.5;
                    _leftIndexImage3.Opacity = 0.5;
                }
                else
                {
                    _leftIndexImage1.Opacity = 0.8;
                    _leftIndexImage2.Opacity = 0.8;
                    _leftIndexImage3.Opacity = 0.8;
                }
            }
            catch (Exception e)
            {
                // On any failure the style drops to Cartoon, whose drawing has no try block and no
                // images.
                LogUtils.Log(e);
                FingersPreviewType = FingerPreviewTypes.Cartoon;
            }
        }
        else if (FingersPreviewType == FingerPreviewTypes.XRay)
        {
            // X-ray combines the three segment images with a separate outline path built along
            // offset lines of the same joints.
            try
            {
                GeometryGroup innerPaths = new();
                // Images here are two thirds of the finger width and step down by 4 each segment.
                // For example, width 30 gives heights 20, 16 and 12.
                double imageHeight = indexWidth / 1.5;
                Point keyCenter = new(key.Margin.Left + (key.ActualWidth / 2), key.Margin.Top + (key.ActualHeight / 2));
                Point iP1 = new(_leftIndexRestKey.Margin.Left - indexWidthHalf, KeyBoardPanel.ActualHeight);
                Point iP2 = new((iP1.X + keyCenter.X) / 2, (iP1.Y + keyCenter.Y) / 2);
                Point iP3 = new(((iP1.X + keyCenter.X) / 2) - 20, (iP1.Y + keyCenter.Y) / 2);

                Point tipCenter = new((keyCenter.X + iP3.X) / 2 - 10, (keyCenter.Y + iP3.Y) / 2);

                //3rd finger (with widths)
                double iP3Length = GetLength(iP3, iP1);
                double iP3Angle = GetAngle(iP3, iP1);
                _leftIndexImage1.Width = iP3Length;
                _leftIndexImage1.Height = imageHeight;
                Canvas.SetLeft(_leftIndexImage1, iP3.X);
                Canvas.SetTop(_leftIndexImage1, iP3.Y - (_leftIndexImage1.Height / 2));
                RotatedImage(_leftIndexImage1, iP3Angle, 0, _leftIndexImage1.Height / 2);

                //2nd finger (with widths)
                double wP3Length = GetLength(tipCenter, iP3);
                double wP3Angle = GetAngle(tipCenter, iP3);
                _leftIndexImage2.Width = wP3Length;
                _leftIndexImage2.Height = imageHeight - 4;
                Canvas.SetLeft(_leftIndexImage2, tipCenter.X);
                Canvas.SetTop(_leftIndexImage2, tipCenter.Y - (_leftIndexImage2.Height / 2));
                RotatedImage(_leftIndexImage2, wP3Angle, 0, _leftIndexImage2.Height / 2);


                //1st finger (with widths)
                double p1Length = GetLength(keyCenter, tipCenter);
                double p1Angle = GetAngle(keyCenter, tipCenter);
                _leftIndexImage3.Width = p1Length;
                _leftIndexImage3.Height = imageHeight - 8;
                Canvas.SetLeft(_leftIndexImage3, keyCenter.X);
                Canvas.SetTop(_leftIndexImage3, keyCenter.Y - (_leftIndexImage3.Height / 2));

                RotatedImage(_leftIndexImage3, p1Angle, 0, _leftIndexImage3.Height / 2);

                if (isRest)
                {
                    _leftIndexImage1.Opacity = 0.5;
                    _leftIndexImage2.Opacity = 0.5;
                    _leftIndexImage3.Opacity = 0.5;
                }
                else
                {
                    _leftIndexImage1.Opacity = 0.8;
                    _leftIndexImage2.Opacity = 0.8;
                    _leftIndexImage3.Opacity = 0.8;
                }

                #region
                //make X-ray cross-section of finger
                Point xP1 = new(_leftIndexRestKey.Margin.Left + 10, KeyBoardPanel.ActualHeight);

                // The pair from GetParallelPoints is the base segment's side line, at half a
                // width. GetX gives the x where that line reaches y, here 2 units above the
                // bottom, for the control point of the first curve.
                var parallelPoints = GetParallelPoints(iP1, iP3, indexWidthHalf);
                double endY = KeyBoardPanel.ActualHeight - 2;
                double endX = GetX(endY, parallelPoints.Item1, parallelPoints.Item2);
                Point xP2 = new(endX, endY);

                var xStartY = KeyBoardPanel.ActualHeight - 20;
                var xStartX = GetX(xStartY, parallelPoints.Item1, parallelPoints.Item2);
                // The midpoint of the side line is where the first smooth curve ends.
                Point xP3 = new((parallelPoints.Item1.X + parallelPoints.Item2.X) / 2,
                        (parallelPoints.Item1.Y + parallelPoints.Item2.Y) / 2);

                // xcP0 is 8 below the side line's top end, and xjP1 is that end, so the curve
                // turns round the knuckle.
                var xcP0X = GetX(parallelPoints.Item2.Y + 8, parallelPoints.Item1, parallelPoints.Item2);
                Point xcP0 = new(xcP0X, parallelPoints.Item2.Y + 8);
                Point xjP1 = new(parallelPoints.Item2.X, parallelPoints.Item2.Y);

                // The middle segment's side line is offset 1.5 less than half the width, and the
                // tip segment's is offset 2.5 less, so the outline narrows toward the tip.
                var parallelPoints2 = GetParallelPoints(iP3, tipCenter, (indexWidthHalf) - 1.5);

                var xcP6X = GetX(parallelPoints2.Item1.Y - 8, parallelPoints2.Item1, parallelPoints2.Item2);
                Point xcP6 = new(xcP6X, parallelPoints2.Item1.Y - 8);

                var xcP1X = GetX(parallelPoints2.Item2.Y + 8, parallelPoints2.Item1, parallelPoints2.Item2);
                Point xcP1 = new(xcP1X, parallelPoints2.Item2.Y + 8);

                Point xP4 = new(parallelPoints2.Item2.X, parallelPoints2.Item2.Y);

                var parallelPoints3 = GetParallelPoints(tipCenter, keyCenter, (indexWidthHalf) - 2.5);
                var xcP3X = GetX(parallelPoints3.Item1.Y - 8, parallelPoints3.Item1, parallelPoints3.Item2);
                // This point takes its x from the tip side line but its y from the middle
                // segment's end, 8 above.
                Point xcP3 = new(xcP3X, parallelPoints2.Item2.Y - 8);

                Point xP5 = new(parallelPoints3.Item2.X, parallelPoints3.Item2.Y);

                // xcP3Start lies on the tip centre line itself, 5 above the key centre, and it
                // forms the rounded tip.
                var xcP3End = GetX(keyCenter.Y - 5, tipCenter, keyCenter);
                Point xcP3Start = new(xcP3End, keyCenter.Y - 5);

                // The tip, middle and base segments are passed again with their ends swapped, and
                // these pairs supply the points of the return side the path comes down.
                var parallelPoints4 = GetParallelPoints(keyCenter, tipCenter, (indexWidthHalf) - 2.5);

                Point xP8 = parallelPoints4.Item1;

                var xcP2X = GetX(parallelPoints4.Item2.Y - 8, parallelPoints4.Item1, parallelPoints4.Item2);
                Point xcP2 = new(xcP2X, parallelPoints4.Item2.Y - 8);
                Point xP7 = new(parallelPoints4.Item2.X, parallelPoints4.Item2.Y);

                var parallelPoints5 = GetParallelPoints(tipCenter, iP3, (indexWidthHalf) - 1.5);

                var xcP4X = GetX(parallelPoints5.Item1.Y + 8, parallelPoints5.Item1, parallelPoints5.Item2);
                Point xcP4 = new(xcP4X, parallelPoints5.Item1.Y + 8);

                var xcP4End = GetX(parallelPoints5.Item2.Y - 8, parallelPoints5.Item1, parallelPoints5.Item2);
                Point xcP4Start = new(xcP4End, parallelPoints5.Item2.Y - 8);

                Point xP6 = new(parallelPoints5.Item2.X, parallelPoints5.Item2.Y);

                var parallelPoints6 = GetParallelPoints(iP3, iP1, indexWidthHalf);

                var xcP5X = GetX(parallelPoints6.Item1.Y + 8, parallelPoints6.Item1, parallelPoints6.Item2);
                Point xcP5 = new(xcP5X, parallelPoints6.Item1.Y + 8);

                // xP9 ends the outline where the returning base side line meets the panel bottom.
                var xcP5EndY = KeyBoardPanel.ActualHeight;
                var xcP5EndX = GetX(xcP5EndY, parallelPoints6.Item1, parallelPoints6.Item2);
                Point xP9 = new(xcP5EndX, xcP5EndY);
                #endregion

                // start point:
                pathString = "M " + GetStr(xP1);
                // The path goes M, then S, a smooth cubic with one given control. After a move,
                // the omitted first control is the current point itself.
                pathString += " S " + GetStr(xP2) + "  " + GetStr(xP3);

                // The curves go up one side through the knuckle and middle joint, round the tip to
                // xP8, and straight to xcP2. They then come back down through the joints to xP9 at
                // the bottom.
                pathString += " C " + GetStr(xcP0) + "  " + GetStr(xjP1) + "  " + GetStr(xcP6);
                pathString += " C " + GetStr(xcP1) + "  " + GetStr(xP4) + "  " + GetStr(xcP3);
                pathString += " C " + GetStr(xP5) + "  " + GetStr(xcP3Start) + "  " + GetStr(xP8);
                pathString += " L " + GetStr(xcP2);
                pathString += " C " + GetStr(xP7) + "  " + GetStr(xcP4) + "  " + GetStr(xcP4Start);
                pathString += " C " + GetStr(xP6) + "  " + GetStr(xcP5) + "  " + GetStr(xP9);

                innerPaths.Children.Add(Geometry.Parse(pathString));

                // Only the outline geometry is set here.
                _leftIndexPath.Data = innerPaths;
            }
            catch (Exception e)
            {
                LogUtils.Log(e);
                FingersPreviewType = FingerPreviewTypes.Cartoon;
            }
        }
        else if (FingersPreviewType == FingerPreviewTypes.Robot)
        {
            // Robot places its images the same way as Skeleton.
            try
            {
                Point p1 = new(key.Margin.Left + (key.ActualWidth / 2), key.Margin.Top + (key.ActualHeight / 2));
                Point iP1 = new(_leftIndexRestKey.Margin.Left - indexWidthHalf, KeyBoardPanel.ActualHeight);
                Point iP2 = new((iP1.X + p1.X) / 2, (iP1.Y + p1.Y) / 2);
                Point iP3 = new(((iP1.X + p1.X) / 2) - 20, (iP1.Y + p1.Y) / 2);

                Point wP3 = new((p1.X + iP3.X) / 2 - 10, (p1.Y + iP3.Y) / 2);

                //3rd finger (with widths)
                double iP3Length = GetLength(iP3, iP1);
                double iP3Angle = GetAngle(iP3, iP1);
                _leftIndexImage1.Width = iP3Length;
                _leftIndexImage1.Height = indexWidth;
                Canvas.SetLeft(_leftIndexImage1, iP3.X);
                Canvas.SetTop(_leftIndexImage1, iP3.Y - (_leftIndexImage1.Height / 2));
                RotatedImage(_leftIndexImage1, iP3Angle, 0, _leftIndexImage1.Height / 2);

                //2nd finger (with widths)
                double wP3Length = GetLength(wP3, iP3);
                double wP3Angle = GetAngle(wP3, iP3);
                // The middle and tip images are 4 longer than their segments, so neighbouring
                // pieces overlap at the joints.
                _leftIndexImage2.Width = wP3Length + 4;
                _leftIndexImage2.Height = indexWidth - 5;
                Canvas.SetLeft(_leftIndexImage2, wP3.X);
                Canvas.SetTop(_leftIndexImage2, wP3.Y - (_leftIndexImage2.Height / 2));
                RotatedImage(_leftIndexImage2, wP3Angle, 0, _leftIndexImage2.Height / 2);

                //1st finger (with widths)
                double p1Length = GetLength(p1, wP3);
                double p1Angle = GetAngle(p1, wP3);
                _leftIndexImage3.Width = p1Length + 4;
                _leftIndexImage3.Height = indexWidth - 10;
                Canvas.SetLeft(_leftIndexImage3, p1.X);
                Canvas.SetTop(_leftIndexImage3, p1.Y - (_leftIndexImage3.Height / 2));
                RotatedImage(_leftIndexImage3, p1Angle, 0, _leftIndexImage3.Height / 2);


                if (isRest)
                {
                    _leftIndexImage1.Opacity = 0.5;
                    _leftIndexImage2.Opacity = 0.5;
                    _leftIndexImage3.Opacity = 0.5;
                }
                else
                {
                    _leftIndexImage1.Opacity = 0.8;
                    _leftIndexImage2.Opacity = 0.8;
                    _leftIndexImage3.Opacity = 0.8;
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
            // The default style draws a filled-out outline like X-ray's, built on wP3 as the
            // middle joint, plus two crease lines kept in a separate path.
            try
            {
                GeometryGroup paths = new();
                GeometryGroup innerPaths = new();

                // The joint points are computed the same way as in Skeleton, so the outline
                // follows the same bent centre line.
                Point p1 = new(key.Margin.Left + (key.ActualWidth / 2), key.Margin.Top + (key.ActualHeight / 2));
                Point iP1 = new(_leftIndexRestKey.Margin.Left - indexWidthHalf, KeyBoardPanel.ActualHeight);
                Point iP2 = new((iP1.X + p1.X) / 2, (iP1.Y + p1.Y) / 2);
                Point iP3 = new(((iP1.X + p1.X) / 2) - 20, (iP1.Y + p1.Y) / 2);

                Point wP3 = new((p1.X + iP3.X) / 2 - 10, (p1.Y + iP3.Y) / 2);

                // start point:
                Point fP1 = new(_leftIndexRestKey.Margin.Left + 10, KeyBoardPanel.ActualHeight);

                var parallelPoints = GetParallelPoints(iP1, iP3, indexWidthHalf);
                double endY = KeyBoardPanel.ActualHeight - 2;
                double endX = GetX(endY, parallelPoints.Item1, parallelPoints.Item2);
                Point fP2 = new(endX, endY);

                var startY = KeyBoardPanel.ActualHeight - 20;
                var startX = GetX(startY, parallelPoints.Item1, parallelPoints.Item2);
                Point fP3 = new((parallelPoints.Item1.X + parallelPoints.Item2.X) / 2,
                    (parallelPoints.Item1.Y + parallelPoints.Item2.Y) / 2);

                var cP0X = GetX(parallelPoints.Item2.Y + 8, parallelPoints.Item1, parallelPoints.Item2);
                Point cP0 = new(cP0X, parallelPoints.Item2.Y + 8);
                Point jP1 = new(parallelPoints.Item2.X, parallelPoints.Item2.Y);

                var parallelPoints2 = GetParallelPoints(iP3, wP3, (indexWidthHalf) - 1.5);
                var cP6X = GetX(parallelPoints2.Item1.Y - 8, parallelPoints2.Item1, parallelPoints2.Item2);
                Point cP6 = new(cP6X, parallelPoints2.Item1.Y - 8);
                var cP1X = GetX(parallelPoints2.Item2.Y + 8, parallelPoints2.Item1, parallelPoints2.Item2);
                Point cP1 = new(cP1X, parallelPoints2.Item2.Y + 8);
                Point fP4 = new(parallelPoints2.Item2.X, parallelPoints2.Item2.Y);

                var parallelPoints3 = GetParallelPoints(wP3, p1, (indexWidthHalf) - 2.5);
                var cP3X = GetX(parallelPoints3.Item1.Y - 8, parallelPoints3.Item1, parallelPoints3.Item2);
                Point cP3 = new(cP3X, parallelPoints2.Item2.Y - 8);
                Point fP5 = new(parallelPoints3.Item2.X, parallelPoints3.Item2.Y);

                var cP3End = GetX(p1.Y - 5, wP3, p1);
                Point cP3Start = new(cP3End, p1.Y - 5);

                var parallelPoints4 = GetParallelPoints(p1, wP3, (indexWidthHalf) - 2.5);

                Point fP8 = parallelPoints4.Item1;

                var cP2X = GetX(parallelPoints4.Item2.Y - 8, parallelPoints4.Item1, parallelPoints4.Item2);
                Point cP2 = new(cP2X, parallelPoints4.Item2.Y - 8);
                Point fP7 = new(parallelPoints4.Item2.X, parallelPoints4.Item2.Y);

                var parallelPoints5 = GetParallelPoints(wP3, iP3, (indexWidthHalf) - 1.5);

                var cP4X = GetX(parallelPoints5.Item1.Y + 8, parallelPoints5.Item1, parallelPoints5.Item2);
                Point cP4 = new(cP4X, parallelPoints5.Item1.Y + 8);

                var cP4End = GetX(parallelPoints5.Item2.Y - 8, parallelPoints5.Item1, parallelPoints5.Item2);
                Point cP4Start = new(cP4End, parallelPoints5.Item2.Y - 8);

                Point fP6 = new(parallelPoints5.Item2.X, parallelPoints5.Item2.Y);

                var parallelPoints6 = GetParallelPoints(iP3, iP1, indexWidthHalf);

                var cP5X = GetX(parallelPoints6.Item1.Y + 8, parallelPoints6.Item1, parallelPoints6.Item2);
                Point cP5 = new(cP5X, parallelPoints6.Item1.Y + 8);

                var cP5EndY = KeyBoardPanel.ActualHeight;
                var cP5EndX = GetX(cP5EndY, parallelPoints6.Item1, parallelPoints6.Item2);
                Point fP9 = new(cP5EndX, cP5EndY);


                // start point:
                pathString = "M " + GetStr(fP1);
                pathString += " S " + GetStr(fP2) + "  " + GetStr(fP3);

                pathString += " C " + GetStr(cP0) + "  " + GetStr(jP1) + "  " + GetStr(cP6);
                pathString += " C " + GetStr(cP1) + "  " + GetStr(fP4) + "  " + GetStr(cP3);
                pathString += " C " + GetStr(fP5) + "  " + GetStr(cP3Start) + "  " + GetStr(fP8);
                pathString += " L " + GetStr(cP2);
                pathString += " C " + GetStr(fP7) + "  " + GetStr(cP4) + "  " + GetStr(cP4Start);
                pathString += " C " + GetStr(fP6) + "  " + GetStr(cP5) + "  " + GetStr(fP9);
                paths.Children.Add(Geometry.Parse(pathString));


                //make inner path lines:
                //line 1:

                string l1 = "M " + GetStr(new Point(cP3.X - 0.5, cP3.Y));
                // The first crease runs from just left of cP3 to just right of cP2, bowing through
                // a control point at their mid x and 8 above cP2, across the tip-side joint.
                l1 += " S " + GetStr((cP3.X + cP2.X) / 2, cP2.Y - 8) + " " + GetStr(new Point(cP2.X + 0.5, cP2.Y));


                //line2:
                string l2 = "M " + GetStr(new Point(cP0.X - 0.5, cP0.Y));
                // The second crease spans cP0 to cP5 the same way, at the knuckle.
                l2 += " S " + GetStr((cP0.X + cP5.X) / 2, cP5.Y - 8) + " " + GetStr(new Point(cP5.X + 0.5, cP5.Y));

                // The creases go into their own group on _leftIndexLinesPath, so the outline brush
                // chosen below does not change them.
                innerPaths.Children.Add(Geometry.Parse(l1));
                innerPaths.Children.Add(Geometry.Parse(l2));

                _leftIndexLinesPath.Data = innerPaths;
                _leftIndexPath.Data = paths;

                // Only the outline's stroke follows the rest and colour settings; the crease path
                // keeps its own stroke.
                if (isRest || !ShowFingerLineColors)
                {
                    _leftIndexPath.Stroke = _fingerLineBrush;
                    _leftIndexPath.StrokeThickness = 1;
                }
                else
                {
                    _leftIndexPath.Stroke = _leftIndexBrush;
                    _leftIndexPath.StrokeThickness = 2;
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

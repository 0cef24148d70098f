/*
 * Draws the left ring finger's guide on the keyboard panel. The guide runs from a base point below
 * the ring finger's rest key up to the centre of a target key. FingersPreviewType selects the
 * branch: Cartoon, Skeleton, XRay and Robot each have their own, and any other value except None
 * falls through to a final outline branch. All coordinates come from the Margin and Actual sizes
 * of the key, _leftRingRestKey and KeyBoardPanel, so keys are assumed to be placed by Margin
 * inside the panel. Path branches write markup parsed into _leftRingPath and _leftRingLinesPath,
 * image branches size, place and rotate _leftRingImage1 to _leftRingImage3, and XRay does both. An
 * exception in any branch except Cartoon is logged and switches FingersPreviewType to Cartoon.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;
using TypingTutor.Utils;

namespace TypingTutor.Controls;

/// <summary>
/// Keyboard control.
/// </summary>
public partial class KeyboardControl : INotifyPropertyChanged
{
    /// <summary>
    /// Renders the finger reaching for key; isRest selects the dimmer styling (thin line brush or
    /// 0.5 opacity) used when the finger is shown at rest rather than pressing a key.
    /// </summary>
    private void DrawLeftRing(KeyControl key, bool isRest = false)
    {
        // Nothing is drawn and no existing geometry or image is touched when there is no rest key
        // or previews are off, so whatever was drawn before stays on screen.
        if (_leftRingRestKey is null || FingersPreviewType == FingerPreviewTypes.None)
        {
            return;
        }

        // num is the finger width used throughout, and num2 is half of it; every branch except
        // Cartoon puts the finger's base num2 left of the rest key's left edge.
        var num = GetRingWidth();
        var num2 = num / 2.0;
        // num3 is the gap from the key's bottom edge to the bottom of the panel, e.g. panel height
        // 300, key top 100 and key height 40 give num3 = 160.
        var num3 = ((FrameworkElement)KeyBoardPanel).ActualHeight - (((FrameworkElement)key).Margin.Top + ((FrameworkElement)key).ActualHeight);
        // Each path-drawing branch overwrites text with its own markup before parsing it.
        var text = "";
        if (FingersPreviewType == FingerPreviewTypes.Cartoon)
        {
            // num4 and num5 are the target key's centre in panel coordinates.
            var num4 = ((FrameworkElement)key).Margin.Left + ((FrameworkElement)key).ActualWidth / 2.0;
            var num5 = ((FrameworkElement)key).Margin.Top + ((FrameworkElement)key).ActualHeight / 2.0;
            // left, left2 and left3 all lie on x = rest key left minus num and climb from the
            // panel bottom; with num3 = 160 and height 300 their y values are 300, about 211.1 and
            // about 185.7.
            var left = new Point(((FrameworkElement)_leftRingRestKey).Margin.Left - num, ((FrameworkElement)KeyBoardPanel).ActualHeight);
            var left2 = new Point(((FrameworkElement)_leftRingRestKey).Margin.Left - num, ((FrameworkElement)KeyBoardPanel).ActualHeight - num3 / 1.8);
            var left3 = new Point(((FrameworkElement)_leftRingRestKey).Margin.Left - num, ((FrameworkElement)KeyBoardPanel).ActualHeight - num3 / 1.4);
            // left4 is the key's bottom-left corner, where the first curve ends and the fingertip
            // starts.
            var left4 = new Point(((FrameworkElement)key).Margin.Left, ((FrameworkElement)key).Margin.Top + ((FrameworkElement)key).ActualHeight);
            // left5 to left7 shape the tip: they span num/2 either side of the key centre, with
            // the middle point raised a quarter of the key height so the tip bulges upward.
            var left5 = new Point(num4 - num / 2.0, num5);
            var left6 = new Point(num4, num5 - ((FrameworkElement)key).ActualHeight / 4.0);
            var left7 = new Point(num4 + num / 2.0, num5);
            // left8 sits num to the right of the key's left edge on its bottom edge, the first
            // control point of the curve back down.
            var left8 = new Point(((FrameworkElement)key).Margin.Left + num, ((FrameworkElement)key).Margin.Top + ((FrameworkElement)key).ActualHeight);
            // left9's x works out to rest left + num/3 (e.g. num 18 gives +6), and left10 is 4
            // right of the rest key's left edge, so the return side narrows toward the base.
            var left9 = new Point(((FrameworkElement)_leftRingRestKey).Margin.Left - num / 1.5 + num, ((FrameworkElement)KeyBoardPanel).ActualHeight - num3 / 1.4);
            var left10 = new Point(((FrameworkElement)_leftRingRestKey).Margin.Left + 4.0, ((FrameworkElement)KeyBoardPanel).ActualHeight - num3 / 1.8);
            // left11 closes the outline at the panel bottom, directly under the rest key's left
            // edge.
            var left11 = new Point(((FrameworkElement)_leftRingRestKey).Margin.Left, ((FrameworkElement)KeyBoardPanel).ActualHeight);
            // Path markup: M moves to left, and each C takes two control points and an end point,
            // giving three cubic curves that end at left4, left7 and left10, then L draws a
            // straight line to left11.
            text = "M " + GetStr(left) + " C " + GetStr(left2) + "  " + GetStr(left3) + "  " + GetStr(left4) + " C " + GetStr(left5) + "  " + GetStr(left6) + "  " + GetStr(left7) + " C" + GetStr(left8) + "  " + GetStr(left9) + "  " + GetStr(left10) + " L " + GetStr(left11);
            // Cartoon draws no separate lines, so lines left by an earlier outline draw are
            // cleared here.
            _leftRingLinesPath.Data = null;
            _leftRingPath.Data = Geometry.Parse(text);
            // A resting finger, or one drawn with finger colours turned off, uses the shared
            // 1.0-thick line brush; an active coloured finger gets the ring brush at 2.0.
            if (isRest || !ShowFingerLineColors)
            {
                _leftRingPath.Stroke = _fingerLineBrush;
                _leftRingPath.StrokeThickness = 1.0;
            }
            else
            {
                _leftRingPath.Stroke = _leftRingBrush;
                _leftRingPath.StrokeThickness = 2.0;
            }

            return;
        }

        if (FingersPreviewType == FingerPreviewTypes.Skeleton)
        {
            try
            {
                // Three joints define the finger: left12 is the base, left13 the key centre,
                // left14 the midpoint of base and centre moved 20 left, and left15 the midpoint of
                // centre and left14 moved 10 left. For example, base (100,300) and centre
                // (160,120) give left14 (110,210) and left15 (125,165).
                var num6 = ((FrameworkElement)key).Margin.Left + ((FrameworkElement)key).ActualWidth / 2.0;
                var num7 = ((FrameworkElement)key).Margin.Top + ((FrameworkElement)key).ActualHeight / 2.0;
                var left12 = new Point(((FrameworkElement)_leftRingRestKey).Margin.Left - num2, ((FrameworkElement)KeyBoardPanel).ActualHeight);
                var left13 = new Point(num6, num7);
                var left14 = new Point((left12.X + num6) / 2.0 - 20.0, (left12.Y + num7) / 2.0);
                var left15 = new Point((num6 + left14.X) / 2.0 - 10.0, (num7 + left14.Y) / 2.0);
                // Image 1 spans left14 to left12: its width comes from GetLength of that pair and
                // its height is num.
                var length = GetLength(left14, left12);
                var angle = GetAngle(left14, left12);
                ((FrameworkElement)_leftRingImage1).Width = length;
                ((FrameworkElement)_leftRingImage1).Height = num;
                // The image's left edge is placed at left14 and its top is moved up half its
                // height, so left14 sits at the image's left-middle. That is also the pivot passed
                // to RotatedImage, which turns the image by the angle computed for the pair.
                Canvas.SetLeft((UIElement)(object)_leftRingImage1, left14.X);
                Canvas.SetTop((UIElement)(object)_leftRingImage1, left14.Y - ((FrameworkElement)_leftRingImage1).Height / 2.0);
                RotatedImage(_leftRingImage1, angle, 0.0, ((FrameworkElement)_leftRingImage1).Height / 2.0);
                var length2 = GetLength(left15, left14);
                var angle2 = GetAngle(left15, left14);
                ((FrameworkElement)_leftRingImage2).Width = length2;
                ((FrameworkElement)_leftRingImage2).Height = num - 5.0;
                Canvas.SetLeft((UIElement)(object)_leftRingImage2, left15.X);
                Canvas.SetTop((UIElement)(object)_leftRingImage2, left15.Y - ((FrameworkElement)_leftRingImage2).Height / 2.0);
                RotatedImage(_leftRingImage2, angle2, 0.0, ((FrameworkElement)_leftRingImage2).Height / 2.0);
                var length3 = GetLength(left13, left15);
                var angle3 = GetAngle(left13, left15);
                ((FrameworkElement)_leftRingImage3).Width = length3;
                ((FrameworkElement)_leftRingImage3).Height = num - 10.0;
                // The last piece is anchored at the key centre (left13) and sized and turned by
                // the left13-left15 pair.
                Canvas.SetLeft((UIElement)(object)_leftRingImage3, left13.X);
                Canvas.SetTop((UIElement)(object)_leftRingImage3, left13.Y - ((FrameworkElement)_leftRingImage3).Height / 2.0);
                RotatedImage(_leftRingImage3, angle3, 0.0, ((FrameworkElement)_leftRingImage3).Height / 2.0);
                // Resting fingers are drawn at 0.5 opacity and active ones at 0.8.
                if (isRest)
                {
                    ((UIElement)_leftRingImage1).Opacity = 0.5;
                    ((UIElement)_leftRingImage2).Opacity = 0.5;
                    ((UIElement)_leftRingImage3).Opacity = 0.5;
                }
                else
                {
                    ((UIElement)_leftRingImage1).Opacity = 0.8;
                    ((UIElement)_leftRingImage2).Opacity = 0.8;
                    ((UIElement)_leftRingImage3).Opacity = 0.8;
                }
            }
            catch (Exception exception2)
            {
                // Any failure while laying out the images is logged and the preview style drops to
                // Cartoon.
                LogUtils.Log(exception2);
                FingersPreviewType = FingerPreviewTypes.Cartoon;
            }

            return;
        }

        if (FingersPreviewType == FingerPreviewTypes.XRay)
        {
            try
            {
                var geometryGroup = new GeometryGroup();
                // num8 makes the bones thinner than the finger, e.g. num 18 gives heights 12, 8
                // and 4 for the three images.
                var num8 = num / 1.5;
                // The joint points use the same formulas as the Skeleton branch, so the bones line
                // up with that layout.
                var num9 = ((FrameworkElement)key).Margin.Left + ((FrameworkElement)key).ActualWidth / 2.0;
                var num10 = ((FrameworkElement)key).Margin.Top + ((FrameworkElement)key).ActualHeight / 2.0;
                var left16 = new Point(((FrameworkElement)_leftRingRestKey).Margin.Left - num2, ((FrameworkElement)KeyBoardPanel).ActualHeight);
                var left17 = new Point(num9, num10);
                var left18 = new Point((left16.X + num9) / 2.0 - 20.0, (left16.Y + num10) / 2.0);
                var left19 = new Point((num9 + left18.X) / 2.0 - 10.0, (num10 + left18.Y) / 2.0);
                var length4 = GetLength(left18, left16);
                var angle4 = GetAngle(left18, left16);
                ((FrameworkElement)_leftRingImage1).Width = length4;
                ((FrameworkElement)_leftRingImage1).Height = num8;
                Canvas.SetLeft((UIElement)(object)_leftRingImage1, left18.X);
                Canvas.SetTop((UIElement)(object)_leftRingImage1, left18.Y - ((FrameworkElement)_leftRingImage1).Height / 2.0);
                RotatedImage(_leftRingImage1, angle4, 0.0, ((FrameworkElement)_leftRingImage1).Height / 2.0);
                var length5 = GetLength(left19, left18);
                var angle5 = GetAngle(left19, left18);
                ((FrameworkElement)_leftRingImage2).Width = length5;
                ((FrameworkElement)_leftRingImage2).Height = num8 - 4.0;
                Canvas.SetLeft((UIElement)(object)_leftRingImage2, left19.X);
                Canvas.SetTop((UIElement)(object)_leftRingImage2, left19.Y - ((FrameworkElement)_leftRingImage2).Height / 2.0);
                RotatedImage(_leftRingImage2, angle5, 0.0, ((FrameworkElement)_leftRingImage2).Height / 2.0);
                // Opacity is set for all three images here, before image 3 has been sized, because
                // it does not depend on the geometry.
                if (isRest)
                {
                    ((UIElement)_leftRingImage1).Opacity = 0.5;
                    ((UIElement)_leftRingImage2).Opacity = 0.5;
                    ((UIElement)_leftRingImage3).Opacity = 0.5;
                }
                else
                {
                    ((UIElement)_leftRingImage1).Opacity = 0.8;
                    ((UIElement)_leftRingImage2).Opacity = 0.8;
                    ((UIElement)_leftRingImage3).Opacity = 0.8;
                }

                var length6 = GetLength(left17, left19);
                var angle6 = GetAngle(left17, left19);
                ((FrameworkElement)_leftRingImage3).Width = length6;
                ((FrameworkElement)_leftRingImage3).Height = num8 - 8.0;
                Canvas.SetLeft((UIElement)(object)_leftRingImage3, left17.X);
                Canvas.SetTop((UIElement)(object)_leftRingImage3, left17.Y - ((FrameworkElement)_leftRingImage3).Height / 2.0);
                RotatedImage(_leftRingImage3, angle6, 0.0, ((FrameworkElement)_leftRingImage3).Height / 2.0);
                // The outline starts at the panel bottom, GetMiddleWidth left of the middle
                // finger's rest key, so the ring outline begins at the neighbouring finger's base.
                var left20 = new Point(((FrameworkElement)_leftMiddleRestKey).Margin.Left - GetMiddleWidth(), ((FrameworkElement)KeyBoardPanel).ActualHeight);
                // GetParallelPoints returns a pair of points for each bone segment, with an offset
                // argument that goes num2, num2 - 1.5, num2 - 2.5 from base to tip. GetX is given
                // a y and a pair, and its result is used as the x at that y.
                var parallelPoints = GetParallelPoints(left16, left18, num2);
                var x = GetX(((FrameworkElement)KeyBoardPanel).ActualHeight - 2.0, parallelPoints.Item1, parallelPoints.Item2);
                var left21 = new Point(x, ((FrameworkElement)KeyBoardPanel).ActualHeight - 2.0);
                GetX(((FrameworkElement)KeyBoardPanel).ActualHeight - 20.0, parallelPoints.Item1, parallelPoints.Item2);
                // left22 is the midpoint of the first pair and the end point of the opening S
                // curve, whose control point left21 sits 2 above the panel bottom.
                var left22 = new Point((parallelPoints.Item1.X + parallelPoints.Item2.X) / 2.0, (parallelPoints.Item1.Y + parallelPoints.Item2.Y) / 2.0);
                var x2 = GetX(parallelPoints.Item2.Y + 8.0, parallelPoints.Item1, parallelPoints.Item2);
                // The points 8 below or above the ends of each pair, with the pair's end points,
                // act as control and end points, so the outline turns smoothly at each joint.
                var left23 = new Point(x2, parallelPoints.Item2.Y + 8.0);
                var left24 = new Point(parallelPoints.Item2.X, parallelPoints.Item2.Y);
                var parallelPoints2 = GetParallelPoints(left18, left19, num2 - 1.5);
                var x3 = GetX(parallelPoints2.Item1.Y - 8.0, parallelPoints2.Item1, parallelPoints2.Item2);
                var left25 = new Point(x3, parallelPoints2.Item1.Y - 8.0);
                var x4 = GetX(parallelPoints2.Item2.Y + 8.0, parallelPoints2.Item1, parallelPoints2.Item2);
                var left26 = new Point(x4, parallelPoints2.Item2.Y + 8.0);
                var left27 = new Point(parallelPoints2.Item2.X, parallelPoints2.Item2.Y);
                var parallelPoints3 = GetParallelPoints(left19, left17, num2 - 2.5);
                var x5 = GetX(parallelPoints3.Item1.Y - 8.0, parallelPoints3.Item1, parallelPoints3.Item2);
                var left28 = new Point(x5, parallelPoints2.Item2.Y - 8.0);
                var left29 = new Point(parallelPoints3.Item2.X, parallelPoints3.Item2.Y);
                // x6 is read from the left19-left17 segment itself at 5 above the key centre,
                // giving a control point near the fingertip.
                var x6 = GetX(left17.Y - 5.0, left19, left17);
                var left30 = new Point(x6, left17.Y - 5.0);
                // The return side uses the same segments with their points swapped (tip to joint,
                // joint to base), ending where the last pair meets the panel bottom at left37.
                var parallelPoints4 = GetParallelPoints(left17, left19, num2 - 2.5);
                var item = parallelPoints4.Item1;
                var x7 = GetX(parallelPoints4.Item2.Y - 8.0, parallelPoints4.Item1, parallelPoints4.Item2);
                var left31 = new Point(x7, parallelPoints4.Item2.Y - 8.0);
                var left32 = new Point(parallelPoints4.Item2.X, parallelPoints4.Item2.Y);
                var parallelPoints5 = GetParallelPoints(left19, left18, num2 - 1.5);
                var x8 = GetX(parallelPoints5.Item1.Y + 8.0, parallelPoints5.Item1, parallelPoints5.Item2);
                var left33 = new Point(x8, parallelPoints5.Item1.Y + 8.0);
                var x9 = GetX(parallelPoints5.Item2.Y - 8.0, parallelPoints5.Item1, parallelPoints5.Item2);
                var left34 = new Point(x9, parallelPoints5.Item2.Y - 8.0);
                var left35 = new Point(parallelPoints5.Item2.X, parallelPoints5.Item2.Y);
                var parallelPoints6 = GetParallelPoints(left18, left16, num2);
                var x10 = GetX(parallelPoints6.Item1.Y + 8.0, parallelPoints6.Item1, parallelPoints6.Item2);
                var left36 = new Point(x10, parallelPoints6.Item1.Y + 8.0);
                var x11 = GetX(((FrameworkElement)KeyBoardPanel).ActualHeight, parallelPoints6.Item1, parallelPoints6.Item2);
                var left37 = new Point(x11, ((FrameworkElement)KeyBoardPanel).ActualHeight);
                // Path markup: M moves to left20, S draws a smooth curve (one control point and an
                // end point), each C is a cubic with two control points and an end point, and L
                // draws the straight line across the fingertip from item to left31.
                text = "M " + GetStr(left20) + " S " + GetStr(left21) + "  " + GetStr(left22) + " C " + GetStr(left23) + "  " + GetStr(left24) + "  " + GetStr(left25) + " C " + GetStr(left26) + "  " + GetStr(left27) + "  " + GetStr(left28) + " C " + GetStr(left29) + "  " + GetStr(left30) + "  " + GetStr(item) + " L " + GetStr(left31) + " C " + GetStr(left32) + "  " + GetStr(left33) + "  " + GetStr(left34) + " C " + GetStr(left35) + "  " + GetStr(left36) + "  " + GetStr(left37);
                geometryGroup.Children.Add(Geometry.Parse(text));
                _leftRingPath.Data = geometryGroup;
            }
            catch (Exception exception3)
            {
                // On failure the exception is logged and the style falls back to Cartoon.
                LogUtils.Log(exception3);
                FingersPreviewType = FingerPreviewTypes.Cartoon;
            }

            return;
        }

        if (FingersPreviewType == FingerPreviewTypes.Robot)
        {
            try
            {
                // The layout is the same as Skeleton, except that images 2 and 3 are made 4 longer
                // than their computed lengths.
                var num11 = ((FrameworkElement)key).Margin.Left + ((FrameworkElement)key).ActualWidth / 2.0;
                var num12 = ((FrameworkElement)key).Margin.Top + ((FrameworkElement)key).ActualHeight / 2.0;
                var left38 = new Point(((FrameworkElement)_leftRingRestKey).Margin.Left - num2, ((FrameworkElement)KeyBoardPanel).ActualHeight);
                var left39 = new Point(num11, num12);
                var left40 = new Point((left38.X + num11) / 2.0 - 20.0, (left38.Y + num12) / 2.0);
                var left41 = new Point((num11 + left40.X) / 2.0 - 10.0, (num12 + left40.Y) / 2.0);
                var length7 = GetLength(left40, left38);
                var angle7 = GetAngle(left40, left38);
                ((FrameworkElement)_leftRingImage1).Width = length7;
                ((FrameworkElement)_leftRingImage1).Height = num;
                Canvas.SetLeft((UIElement)(object)_leftRingImage1, left40.X);
                Canvas.SetTop((UIElement)(object)_leftRingImage1, left40.Y - ((FrameworkElement)_leftRingImage1).Height / 2.0);
                RotatedImage(_leftRingImage1, angle7, 0.0, ((FrameworkElement)_leftRingImage1).Height / 2.0);
                var length8 = GetLength(left41, left40);
                var angle8 = GetAngle(left41, left40);
                ((FrameworkElement)_leftRingImage2).Width = length8 + 4.0;
                ((FrameworkElement)_leftRingImage2).Height = num - 5.0;
                Canvas.SetLeft((UIElement)(object)_leftRingImage2, left41.X);
                Canvas.SetTop((UIElement)(object)_leftRingImage2, left41.Y - ((FrameworkElement)_leftRingImage2).Height / 2.0);
                RotatedImage(_leftRingImage2, angle8, 0.0, ((FrameworkElement)_leftRingImage2).Height / 2.0);
                var length9 = GetLength(left39, left41);
                var angle9 = GetAngle(left39, left41);
                ((FrameworkElement)_leftRingImage3).Width = length9 + 4.0;
                ((FrameworkElement)_leftRingImage3).Height = num - 10.0;
                Canvas.SetLeft((UIElement)(object)_leftRingImage3, left39.X);
                Canvas.SetTop((UIElement)(object)_leftRingImage3, left39.Y - ((FrameworkElement)_leftRingImage3).Height / 2.0);
                RotatedImage(_leftRingImage3, angle9, 0.0, ((FrameworkElement)_leftRingImage3).Height / 2.0);
                if (isRest)
                {
                    ((UIElement)_leftRingImage1).Opacity = 0.5;
                    ((UIElement)_leftRingImage2).Opacity = 0.5;
                    ((UIElement)_leftRingImage3).Opacity = 0.5;
                }
                else
                {
                    ((UIElement)_leftRingImage1).Opacity = 0.8;
                    ((UIElement)_leftRingImage2).Opacity = 0.8;
                    ((UIElement)_leftRingImage3).Opacity = 0.8;
                }
            }
            catch (Exception exception4)
            {
                // On failure the exception is logged and the style falls back to Cartoon.
                LogUtils.Log(exception4);
                FingersPreviewType = FingerPreviewTypes.Cartoon;
            }

            return;
        }

        try
        {
            // geometryGroup2 receives the finger outline and geometryGroup3 two short joint arcs,
            // which go to _leftRingPath and _leftRingLinesPath respectively.
            var geometryGroup2 = new GeometryGroup();
            var geometryGroup3 = new GeometryGroup();
            var num13 = ((FrameworkElement)key).Margin.Left + ((FrameworkElement)key).ActualWidth / 2.0;
            var num14 = ((FrameworkElement)key).Margin.Top + ((FrameworkElement)key).ActualHeight / 2.0;
            // The base, joints and key centre are found exactly as in the XRay branch, so both
            // branches produce the same outline.
            var left42 = new Point(((FrameworkElement)_leftRingRestKey).Margin.Left - num2, ((FrameworkElement)KeyBoardPanel).ActualHeight);
            var left43 = new Point(num13, num14);
            var left44 = new Point((left42.X + num13) / 2.0 - 20.0, (left42.Y + num14) / 2.0);
            var left45 = new Point((num13 + left44.X) / 2.0 - 10.0, (num14 + left44.Y) / 2.0);
            var left46 = new Point(((FrameworkElement)_leftMiddleRestKey).Margin.Left - GetMiddleWidth(), ((FrameworkElement)KeyBoardPanel).ActualHeight);
            // Offsets shrink from num2 to num2 - 2.5 along the finger so the outline tapers toward
            // the tip.
            var parallelPoints7 = GetParallelPoints(left42, left44, num2);
            var x12 = GetX(((FrameworkElement)KeyBoardPanel).ActualHeight - 2.0, parallelPoints7.Item1, parallelPoints7.Item2);
            var left47 = new Point(x12, ((FrameworkElement)KeyBoardPanel).ActualHeight - 2.0);
            GetX(((FrameworkElement)KeyBoardPanel).ActualHeight - 20.0, parallelPoints7.Item1, parallelPoints7.Item2);
            var left48 = new Point((parallelPoints7.Item1.X + parallelPoints7.Item2.X) / 2.0, (parallelPoints7.Item1.Y + parallelPoints7.Item2.Y) / 2.0);
            var x13 = GetX(parallelPoints7.Item2.Y + 8.0, parallelPoints7.Item1, parallelPoints7.Item2);
            var left49 = new Point(x13, parallelPoints7.Item2.Y + 8.0);
            var left50 = new Point(parallelPoints7.Item2.X, parallelPoints7.Item2.Y);
            var parallelPoints8 = GetParallelPoints(left44, left45, num2 - 1.5);
            var x14 = GetX(parallelPoints8.Item1.Y - 8.0, parallelPoints8.Item1, parallelPoints8.Item2);
            var left51 = new Point(x14, parallelPoints8.Item1.Y - 8.0);
            var x15 = GetX(parallelPoints8.Item2.Y + 8.0, parallelPoints8.Item1, parallelPoints8.Item2);
            var left52 = new Point(x15, parallelPoints8.Item2.Y + 8.0);
            var left53 = new Point(parallelPoints8.Item2.X, parallelPoints8.Item2.Y);
            var parallelPoints9 = GetParallelPoints(left45, left43, num2 - 2.5);
            var x16 = GetX(parallelPoints9.Item1.Y - 8.0, parallelPoints9.Item1, parallelPoints9.Item2);
            var left54 = new Point(x16, parallelPoints8.Item2.Y - 8.0);
            var left55 = new Point(parallelPoints9.Item2.X, parallelPoints9.Item2.Y);
            // This control point is read from the unoffset left45-left43 segment, 5 above the key
            // centre.
            var x17 = GetX(left43.Y - 5.0, left45, left43);
            var left56 = new Point(x17, left43.Y - 5.0);
            var parallelPoints10 = GetParallelPoints(left43, left45, num2 - 2.5);
            var item2 = parallelPoints10.Item1;
            var x18 = GetX(parallelPoints10.Item2.Y - 8.0, parallelPoints10.Item1, parallelPoints10.Item2);
            var left57 = new Point(x18, parallelPoints10.Item2.Y - 8.0);
            var left58 = new Point(parallelPoints10.Item2.X, parallelPoints10.Item2.Y);
            var parallelPoints11 = GetParallelPoints(left45, left44, num2 - 1.5);
            var x19 = GetX(parallelPoints11.Item1.Y + 8.0, parallelPoints11.Item1, parallelPoints11.Item2);
            var left59 = new Point(x19, parallelPoints11.Item1.Y + 8.0);
            var x20 = GetX(parallelPoints11.Item2.Y - 8.0, parallelPoints11.Item1, parallelPoints11.Item2);
            var left60 = new Point(x20, parallelPoints11.Item2.Y - 8.0);
            var left61 = new Point(parallelPoints11.Item2.X, parallelPoints11.Item2.Y);
            var parallelPoints12 = GetParallelPoints(left44, left42, num2);
            var x21 = GetX(parallelPoints12.Item1.Y + 8.0, parallelPoints12.Item1, parallelPoints12.Item2);
            var left62 = new Point(x21, parallelPoints12.Item1.Y + 8.0);
            var x22 = GetX(((FrameworkElement)KeyBoardPanel).ActualHeight, parallelPoints12.Item1, parallelPoints12.Item2);
            var left63 = new Point(x22, ((FrameworkElement)KeyBoardPanel).ActualHeight);
            // Path markup: M moves to left46 at the middle finger's base, S draws a smooth curve,
            // C draws cubic curves up one side, L crosses the tip from item2 to left57, and C
            // draws cubic curves down to left63 at the panel bottom.
            text = "M " + GetStr(left46) + " S " + GetStr(left47) + "  " + GetStr(left48) + " C " + GetStr(left49) + "  " + GetStr(left50) + "  " + GetStr(left51) + " C " + GetStr(left52) + "  " + GetStr(left53) + "  " + GetStr(left54) + " C " + GetStr(left55) + "  " + GetStr(left56) + "  " + GetStr(item2) + " L " + GetStr(left57) + " C " + GetStr(left58) + "  " + GetStr(left59) + "  " + GetStr(left60) + " C " + GetStr(left61) + "  " + GetStr(left62) + "  " + GetStr(left63);
            geometryGroup2.Children.Add(Geometry.Parse(text));
            // Each arc is an S curve from one side of the outline to the other: from just left of
            // left54 to just right of left57 for text3, and from left49 to left62 for text4. Its
            // control point sits midway in x and 8 above the far point.
            string text3 = "M " + GetStr(new Point(left54.X - 0.5, left54.Y)) + " S " + GetStr((left54.X + left57.X) / 2.0, left57.Y - 8.0) + " " + GetStr(new Point(left57.X + 0.5, left57.Y));
            var text4 = "M " + GetStr(new Point(left49.X - 0.5, left49.Y)) + " S " + GetStr((left49.X + left62.X) / 2.0, left62.Y - 8.0) + " " + GetStr(new Point(left62.X + 0.5, left62.Y));
            geometryGroup3.Children.Add(Geometry.Parse(text3));
            geometryGroup3.Children.Add(Geometry.Parse(text4));
            // Both paths are replaced together, so the arcs always match the outline drawn in the
            // same call.
            _leftRingLinesPath.Data = geometryGroup3;
            _leftRingPath.Data = geometryGroup2;
            // Only the outline's stroke depends on rest state and the colour setting; the arcs
            // path keeps whatever stroke it already has.
            if (isRest || !ShowFingerLineColors)
            {
                _leftRingPath.Stroke = _fingerLineBrush;
                _leftRingPath.StrokeThickness = 1.0;
            }
            else
            {
                _leftRingPath.Stroke = _leftRingBrush;
                _leftRingPath.StrokeThickness = 2.0;
            }
        }
        catch (Exception exception5)
        {
            // A failure in the default branch is also logged and switches the style to Cartoon.
            LogUtils.Log(exception5);
            FingersPreviewType = FingerPreviewTypes.Cartoon;
        }
    }
}

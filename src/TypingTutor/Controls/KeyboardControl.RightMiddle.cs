/*
 * Draws the right middle finger guide over the on-screen keyboard, from a base on the bottom edge
 * of KeyBoardPanel beside _rightMiddleRestKey up to the centre of a given key. DrawRightMiddle
 * picks a rendering by FingersPreviewType. Cartoon draws a Bezier outline into _rightMiddlePath.
 * Skeleton and Robot size, place and rotate three images for palm, lower finger and upper finger.
 * XRay does both the images and an outline. The default branch draws an outline plus two crease
 * curves into _rightMiddleLinesPath. Every position is derived from key margins and actual sizes,
 * and outlines are built as WPF path markup through GetStr and Geometry.Parse. A failure in any
 * non-Cartoon branch is logged and switches FingersPreviewType to Cartoon.
 */
using System;
using System.Security.RightsManagement;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Effects;
using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    /// <summary>
    /// Interaction logic for KeyboardControl.xaml
    /// </summary>
    public partial class KeyboardControl : UserControl
    {
        /// <summary>
        /// Lays the right middle finger over the given key. When isRest is true, Cartoon and the
        /// default branch use _fingerLineBrush at thickness 1, and the image modes use opacity 0.5
        /// instead of 0.8. Coordinates come from ActualWidth, ActualHeight and Margin, so the key
        /// and the panel must already have been laid out for the result to land in the right place.
        /// </summary>
        private void DrawRightMiddle(KeyControl key, bool isRest = false)
        {
            // Returns with nothing redrawn, leaving any earlier geometry and images as they were,
            // when no rest key is set or previews are turned off.
            if (_rightMiddleRestKey == null || FingersPreviewType == FingerPreviewTypes.None)
                return;
            // ringWidth is half the middle width and sets the base point's offset and the outline
            // offsets in the non-Cartoon branches. With a middle width of 30 it is 15.
            double middleWidth = GetMiddleWidth();
            double ringWidth = middleWidth / 2;
            // Gap from the target key's bottom edge down to the panel's bottom edge. Example:
            // panel height 300, key top 100 and key height 50 give 150.
            double keyHeight = KeyBoardPanel.ActualHeight - key.Margin.Top - key.ActualHeight;
            // Only the Cartoon, XRay and default branches fill this string, and each parses it
            // with Geometry.Parse.
            string path = "";
            if (FingersPreviewType == FingerPreviewTypes.Cartoon)
            {
                // Centre of the target key in panel coordinates: its margin plus half its actual
                // width and height.
                double xKey = key.Margin.Left + key.ActualWidth / 2;
                double yKey = key.Margin.Top + key.ActualHeight / 2;

                #region 绘制手指形状
                // pt1 to pt3 share one x, which is middleWidth to the right of the rest key's
                // right edge. pt1 is on the bottom edge, and pt2 and pt3 are raised by
                // keyHeight/1.8 and keyHeight/1.4. Example: rest key left 400 and width 50,
                // middleWidth 30, panel 300 and keyHeight 150 give x 480 at y 300, 216.7 and
                // 192.9.
                Point pt1 = new(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.ActualWidth + middleWidth, KeyBoardPanel.ActualHeight);

                Point pt2 = new(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.ActualWidth + middleWidth, KeyBoardPanel.ActualHeight - keyHeight / 1.8);

                Point pt3 = new(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.ActualWidth + middleWidth, KeyBoardPanel.ActualHeight - keyHeight / 1.4);

                // The bottom-right corner of the target key ends the first cubic segment, so the
                // right side of the finger climbs from the base to the key.
                Point pt4 = new(key.Margin.Left + key.ActualWidth, key.Margin.Top + key.ActualHeight);

                // pt5 to pt7 round the fingertip. They sit half a middle width either side of the
                // key centre, and pt6 is raised a quarter of the key height as the middle point.
                Point pt5 = new(xKey + middleWidth / 2, yKey);
                Point pt6 = new(xKey, yKey - key.ActualHeight / 4);
                Point pt7 = new(xKey - middleWidth / 2, yKey);

                // One middle width left of the key's right edge, on its bottom line; this starts
                // the left side of the finger back down.
                Point pt8 = new(key.Margin.Left + key.ActualWidth - middleWidth, key.Margin.Top + key.ActualHeight);

                // pt9 and pt10 pull the left side toward the rest key's right edge. With the
                // numbers above, pt9.X is 450 + 20 - 30 = 440 and pt10.X is 446, both at the
                // raised heights used for pt3 and pt2.
                Point pt9 = new(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.ActualWidth + (middleWidth / 1.5) - middleWidth, KeyBoardPanel.ActualHeight - keyHeight / 1.4);

                Point pt10 = new(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.ActualWidth - 4, KeyBoardPanel.ActualHeight - keyHeight / 1.8);

                // Closes the base on the bottom edge at the rest key's right edge, so the base
                // runs from x 450 to pt1 at 480, one middle width wide.
                Point pt11 = new(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.ActualWidth, KeyBoardPanel.ActualHeight);

                // In path markup, M moves to pt1, each C takes two control points and an end point
                // for a cubic Bezier, and L draws a straight line. The three C segments are the
                // right side, the tip and the left side; adding or reordering points changes which
                // act as controls and which as ends.
                path = "M " + GetStr(pt1) + " C " + GetStr(pt2) + "  " + GetStr(pt3) + "  " + GetStr(pt4) +
                    " C " + GetStr(pt5) + "  " + GetStr(pt6) + "  " + GetStr(pt7) +
                    " C" + GetStr(pt8) + "  " + GetStr(pt9) + "  " + GetStr(pt10) +
                    " L " + GetStr(pt11);

                #endregion
                // The Cartoon shape has no crease lines, so any lines left by the default mode are
                // cleared before the outline is set.
                _rightMiddleLinesPath.Data = null;
                _rightMiddlePath.Data = Geometry.Parse(path);

                // A rest drawing, or finger colours turned off, gets the shared thin brush;
                // otherwise the finger's own brush at thickness 2.
                if (isRest || !ShowFingerLineColors)
                {
                    _rightMiddlePath.Stroke = _fingerLineBrush;
                    _rightMiddlePath.StrokeThickness = 1;
                }
                else
                {
                    _rightMiddlePath.Stroke = _rightMiddleBrush;
                    _rightMiddlePath.StrokeThickness = 2;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.Skeleton)
            {
                // This branch leaves _rightMiddlePath untouched and lays three images end to end
                // along a jointed centre line from the base point up to the key centre.
                try
                {
                    double xKey = key.Margin.Left + key.ActualWidth / 2;
                    double yKey = key.Margin.Top + key.ActualHeight / 2;

                    Point keyCentPoint = new(xKey, yKey);

                    // Base point on the bottom edge, ringWidth to the right of the rest key's
                    // right edge; this branch reads the rest key's Width for that edge.
                    Point pt1 = new(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.Width + ringWidth, KeyBoardPanel.ActualHeight);

                    Point midCentPoint = new((pt1.X + keyCentPoint.X) / 2, (pt1.Y + keyCentPoint.Y) / 2);

                    // topOfPalm is the base-to-key midpoint moved 20 right, and topCentPoint is
                    // the midpoint of the key centre and topOfPalm moved 10 right, giving the
                    // finger two bends. Example: base (465, 300) and key centre (300, 125) give
                    // topOfPalm (402.5, 212.5) and topCentPoint (361.25, 168.75).
                    Point topOfPalm = new((pt1.X + keyCentPoint.X) / 2 + 20, (pt1.Y + keyCentPoint.Y) / 2);

                    Point topCentPoint = new((keyCentPoint.X + topOfPalm.X) / 2 + 10, (keyCentPoint.Y + topOfPalm.Y) / 2);

                    #region 手掌

                    // Each image covers one segment: its width is the length from GetLength, and
                    // its angle comes from GetAngle, both given the segment's upper point first.
                    double palmLength = GetLength(topOfPalm, pt1);
                    double palmAngle = GetAngle(topOfPalm, pt1);

                    // The palm image is the widest; the two finger images are 5 and 10 narrower,
                    // so the shape tapers toward the key.
                    _rightMiddleImage1.Width = palmLength;
                    _rightMiddleImage1.Height = middleWidth;
                    Canvas.SetLeft(_rightMiddleImage1, topOfPalm.X);
                    // Subtracting half the height puts the image's vertical middle, not its top
                    // edge, on the segment's start point.
                    Canvas.SetTop(_rightMiddleImage1, topOfPalm.Y - _rightMiddleImage1.Height / 2);

                    // RotatedImage gets the angle with 0 and half the height, which is the image's
                    // left-middle point, the same spot that was placed on the start point.
                    RotatedImage(_rightMiddleImage1, palmAngle, 0, _rightMiddleImage1.Height / 2);
                    #endregion

                    #region 指尖到指根

                    double pointerLength = GetLength(topCentPoint, topOfPalm);
                    double pointerAngle = GetAngle(topCentPoint, topOfPalm);

                    _rightMiddleImage2.Width = pointerLength;
                    _rightMiddleImage2.Height = middleWidth - 5;
                    Canvas.SetLeft(_rightMiddleImage2, topCentPoint.X);
                    Canvas.SetTop(_rightMiddleImage2, topCentPoint.Y - _rightMiddleImage2.Height / 2);

                    RotatedImage(_rightMiddleImage2, pointerAngle, 0, _rightMiddleImage2.Height / 2);
                    #endregion

                    #region 指根到Key上侧中心点
                    double fingerLength = GetLength(keyCentPoint, topCentPoint);
                    double fingerAngle = GetAngle(keyCentPoint, topCentPoint);

                    _rightMiddleImage3.Width = fingerLength;
                    _rightMiddleImage3.Height = middleWidth - 10;
                    Canvas.SetLeft(_rightMiddleImage3, keyCentPoint.X);
                    Canvas.SetTop(_rightMiddleImage3, keyCentPoint.Y - _rightMiddleImage3.Height / 2);

                    RotatedImage(_rightMiddleImage3, fingerAngle, 0, _rightMiddleImage3.Height / 2);
                    #endregion

                    #region 调整透明度
                    // Rest drawings are fainter than active ones, 0.5 against 0.8, on all three
                    // images alike.
                    if (isRest)
                    {
                        //将图像不透明度设置为50%
                        _rightMiddleImage1.Opacity = 0.5;
                        _rightMiddleImage2.Opacity = 0.5;
                        _rightMiddleImage3.Opacity = 0.5;
                    }
                    else
                    {
                        //将图像不透明度设置为80%
                        _rightMiddleImage1.Opacity = 0.8;
                        _rightMiddleImage2.Opacity = 0.8;
                        _rightMiddleImage3.Opacity = 0.8;
                    }
                    #endregion
                }
                catch (Exception ex)
                {
                    // This call draws nothing further after a failure; later calls take the
                    // Cartoon branch because the mode is changed here.
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.XRay)
            {
                try
                {
                    // XRay sets the three images as Skeleton does, then builds the same outline as
                    // the default mode and stores it in _rightMiddlePath as a group.
                    GeometryGroup mainGroup = new();
                    // Images here are two-thirds of the middle width. With a middle width of 30
                    // the three heights are 20, 15 and 10, narrower than in Skeleton.
                    var fingerWidth = middleWidth / 1.5;

                    double xKey = key.Margin.Left + key.ActualWidth / 2;
                    double yKey = key.Margin.Top + key.ActualHeight / 2;

                    Point keyCentPoint = new(xKey, yKey);

                    Point pt1 = new(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.Width + ringWidth, KeyBoardPanel.ActualHeight);

                    Point midCentPoint = new((pt1.X + keyCentPoint.X) / 2, (pt1.Y + keyCentPoint.Y) / 2);

                    Point topOfPalm = new((pt1.X + keyCentPoint.X) / 2 + 20, (pt1.Y + keyCentPoint.Y) / 2);

                    Point topCentPoint = new((keyCentPoint.X + topOfPalm.X) / 2 + 10, (keyCentPoint.Y + topOfPalm.Y) / 2);

                    #region 手掌

                    double palmLength = GetLength(topOfPalm, pt1);
                    double palmAngle = GetAngle(topOfPalm, pt1);

                    _rightMiddleImage1.Width = palmLength;
                    _rightMiddleImage1.Height = fingerWidth;
                    Canvas.SetLeft(_rightMiddleImage1, topOfPalm.X);
                    Canvas.SetTop(_rightMiddleImage1, topOfPalm.Y - _rightMiddleImage1.Height / 2);

                    RotatedImage(_rightMiddleImage1, palmAngle, 0, _rightMiddleImage1.Height / 2);
                    #endregion

                    #region 指尖到指根
                    //根据手指的几何求手指的长度和方向


                    double pointerLength = GetLength(topCentPoint, topOfPalm);
                    double pointerAngle = GetAngle(topCentPoint, topOfPalm);

                    _rightMiddleImage2.Width = pointerLength;
                    _rightMiddleImage2.Height = fingerWidth - 5;
                    Canvas.SetLeft(_rightMiddleImage2, topCentPoint.X);
                    Canvas.SetTop(_rightMiddleImage2, topCentPoint.Y - _rightMiddleImage2.Height / 2);

                    RotatedImage(_rightMiddleImage2, pointerAngle, 0, _rightMiddleImage2.Height / 2);

                    #endregion

                    #region 指根到Key上侧中心点
                    double fingerLength = GetLength(keyCentPoint, topCentPoint);
                    double fingerAngle = GetAngle(keyCentPoint, topCentPoint);

                    _rightMiddleImage3.Width = fingerLength;
                    _rightMiddleImage3.Height = fingerWidth - 10;
                    Canvas.SetLeft(_rightMiddleImage3, keyCentPoint.X);
                    Canvas.SetTop(_rightMiddleImage3, keyCentPoint.Y - _rightMiddleImage3.Height / 2);

                    RotatedImage(_rightMiddleImage3, fingerAngle, 0, _rightMiddleImage3.Height / 2);

                    #endregion

                    #region 调整透明度
                    if (isRest)
                    {
                        //将图像不透明度设置为50%
                        _rightMiddleImage1.Opacity = 0.5;
                        _rightMiddleImage2.Opacity = 0.5;
                        _rightMiddleImage3.Opacity = 0.5;
                    }
                    else
                    {
                        //将图像不透明度设置为80%
                        _rightMiddleImage1.Opacity = 0.8;
                        _rightMiddleImage2.Opacity = 0.8;
                        _rightMiddleImage3.Opacity = 0.8;
                    }
                    #endregion
                    #region 手
                    ////求手掌直线上对应的坐标
                    var topOfPalmPoint = GetParallelPoints(pt1, topOfPalm, ringWidth);
                    // Outline start: the pair GetParallelPoints returns for the base-to-palm
                    // segment at ringWidth has its first point's x dropped onto the bottom edge.
                    // topOfPalmPt2 takes the x GetX gives for a height 2 above the bottom against
                    // that pair, and serves as the S control point.
                    Point topOfPalmPt1 = new(topOfPalmPoint.Item1.X, KeyBoardPanel.ActualHeight);
                    double topOfPalmPt2X = GetX(KeyBoardPanel.ActualHeight - 2, topOfPalmPoint.Item1, topOfPalmPoint.Item2);
                    Point topOfPalmPt2 = new(topOfPalmPt2X, KeyBoardPanel.ActualHeight - 2);
                    double topOfPalmPt1X = GetX(KeyBoardPanel.ActualHeight - 20, topOfPalmPoint.Item1, topOfPalmPoint.Item2);

                    Point topOfPalme = new((topOfPalmPoint.Item1.X + topOfPalmPoint.Item2.X) / 2, (topOfPalmPoint.Item1.Y + topOfPalmPoint.Item2.Y) / 2);
                    ////求指尖直线坐标
                    double shizi1x = GetX(topOfPalmPoint.Item2.Y + 8, topOfPalmPoint.Item1, topOfPalmPoint.Item2);
                    // shiziPt1 is 8 below the pair's second point along the same pair, and
                    // shiziPt11 is that point itself; with zhigenPt2 they form the next cubic
                    // segment.
                    Point shiziPt1 = new(shizi1x, topOfPalmPoint.Item2.Y + 8);
                    Point shiziPt11 = new(topOfPalmPoint.Item2.X, topOfPalmPoint.Item2.Y);

                    ////求指根直线坐标
                    var zhigen = GetParallelPoints(topOfPalm, topCentPoint, ringWidth - 1.5);
                    // The zhigen pair uses ringWidth - 1.5 around the palm-to-joint segment. The
                    // points 8 above its first point and 8 below its second become control points,
                    // and its second point is an end point.
                    double zhigenPt2x = GetX(zhigen.Item1.Y - 8, zhigen.Item1, zhigen.Item2);
                    Point zhigenPt2 = new(zhigenPt2x, zhigen.Item1.Y - 8);
                    double zhigen4x = GetX(zhigen.Item2.Y + 8, zhigen.Item1, zhigen.Item2);
                    Point zhigenPt4 = new(zhigen4x, zhigen.Item2.Y + 8);
                    Point zhigenPt41 = new(zhigen.Item2.X, zhigen.Item2.Y);

                    ////求指关节直线坐标
                    var zhifengenVerticalPoints = GetParallelPoints(topCentPoint, keyCentPoint, ringWidth - 2.5);

                    // The zhifengen pairs use ringWidth - 2.5, so the outline narrows step by step
                    // toward the key.
                    double zhifengenVerticalPointsPt2x = GetX(zhifengenVerticalPoints.Item1.Y - 8, zhifengenVerticalPoints.Item1, zhifengenVerticalPoints.Item2);
                    Point zhifengenVerticalPointsPt2 = new(zhifengenVerticalPointsPt2x, zhigen.Item2.Y - 8);

                    Point zhifengenVerticalPointsPt3 = new(zhifengenVerticalPoints.Item2.X, zhifengenVerticalPoints.Item2.Y);

                    // This point is 5 above the key centre, read against the joint-to-key line
                    // with no offset, and acts as a control point at the tip.
                    Point zhifengenTransverseLinesPt4 = new(GetX(keyCentPoint.Y - 5, topCentPoint, keyCentPoint), keyCentPoint.Y - 5);

                    // Same segment passed in reverse order, key centre first. Its first point is
                    // an end point, and the points derived from its second point carry the outline
                    // onward.
                    var zhifengenTransverseLinesPoints = GetParallelPoints(keyCentPoint, topCentPoint, ringWidth - 2.5);
                    Point zhifengenTransverseLinesPt1 = zhifengenTransverseLinesPoints.Item1;
                    Point zhifengenTransverseLinesPt2 = new(GetX(zhifengenTransverseLinesPoints.Item2.Y - 8, zhifengenTransverseLinesPoints.Item1, zhifengenTransverseLinesPoints.Item2), zhifengenTransverseLinesPoints.Item2.Y - 8);
                    Point zhifengenTransverseLinesPt3 = new(zhifengenTransverseLinesPoints.Item2.X, zhifengenTransverseLinesPoints.Item2.Y);

                    #region Finger
                    // The return side reuses the joint-to-palm and palm-to-base segments with the
                    // order of their points swapped from the first side, giving the controls that
                    // bring the outline back toward the base.
                    var fingerZhifengenVerticalPoints = GetParallelPoints(topCentPoint, topOfPalm, ringWidth - 1.5);
                    Point fingerZhifengenVerticalPt1 = new(GetX(fingerZhifengenVerticalPoints.Item1.Y + 8, fingerZhifengenVerticalPoints.Item1, fingerZhifengenVerticalPoints.Item2), fingerZhifengenVerticalPoints.Item1.Y + 8);
                    Point fingerZhifengenVerticalPt2 = new(GetX(fingerZhifengenVerticalPoints.Item2.Y - 8, fingerZhifengenVerticalPoints.Item1, fingerZhifengenVerticalPoints.Item2), fingerZhifengenVerticalPoints.Item2.Y - 8);
                    Point fingerZhifengenVerticalPt3 = new(fingerZhifengenVerticalPoints.Item2.X, fingerZhifengenVerticalPoints.Item2.Y);

                    var fingerZhifengenTransverseLinesPoints = GetParallelPoints(topOfPalm, pt1, ringWidth);
                    Point fingerZhifengenTransverseLinesPt1 = new(GetX(fingerZhifengenTransverseLinesPoints.Item1.Y + 8, fingerZhifengenTransverseLinesPoints.Item1, fingerZhifengenTransverseLinesPoints.Item2), fingerZhifengenTransverseLinesPoints.Item1.Y + 8);
                    Point fingerZhifengenTransverseLinesPt2 = new(GetX(KeyBoardPanel.ActualHeight - 8, fingerZhifengenTransverseLinesPoints.Item1, fingerZhifengenTransverseLinesPoints.Item2), fingerZhifengenTransverseLinesPoints.Item2.Y - 8);

                    #endregion

                    // The outline ends on the bottom edge at the right edge of _rightIndexRestKey
                    // plus GetRingWidth().
                    Point fingerEndPoint = new(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth + GetRingWidth(), KeyBoardPanel.ActualHeight);

                    // In path markup, S is a smooth cubic that takes one control point and one end
                    // point and mirrors its first control from the previous segment, and each C
                    // takes two controls and an end. The segments run up one side, round the tip
                    // and back down; the order of points fixes which act as controls.
                    path =
                        "M " + GetStr(topOfPalmPt1) + " S " + GetStr(topOfPalmPt2) + "  " + GetStr(topOfPalme) +
                        " C " + GetStr(shiziPt1) + "  " + GetStr(shiziPt11) + "  " + GetStr(zhigenPt2) +
                        " C " + GetStr(zhigenPt4) + "  " + GetStr(zhigenPt41) + "  " + GetStr(zhifengenVerticalPointsPt2) +
                        " C " + GetStr(zhifengenVerticalPointsPt3) + "  " + GetStr(zhifengenTransverseLinesPt4) + "  " + GetStr(zhifengenTransverseLinesPt1) +
                        " C " + GetStr(zhifengenTransverseLinesPt2) + "  " + GetStr(zhifengenTransverseLinesPt3) + "  " + GetStr(fingerZhifengenVerticalPt1) +
                        " C " + GetStr(fingerZhifengenVerticalPt2) + "  " + GetStr(fingerZhifengenVerticalPt3) + "  " + GetStr(fingerZhifengenTransverseLinesPt1) +
                        " S " + GetStr(fingerZhifengenTransverseLinesPt2) + "  " + GetStr(fingerEndPoint);

                    // The outline is wrapped in a GeometryGroup, matching the form the default
                    // branch assigns.
                    mainGroup.Children.Add(Geometry.Parse(path));
                    #endregion

                    // Only the outline data is replaced; this branch sets no stroke and does not
                    // touch _rightMiddleLinesPath.
                    _rightMiddlePath.Data = mainGroup;
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else if (FingersPreviewType == FingerPreviewTypes.Robot)
            {
                // Robot repeats the Skeleton layout at the full middle width, but the two finger
                // images are 4 longer than their segments, so neighbouring parts overlap at the
                // joints.
                try
                {
                    double xKey = key.Margin.Left + key.ActualWidth / 2;
                    double yKey = key.Margin.Top + key.ActualHeight / 2;

                    Point keyCentPoint = new(xKey, yKey);

                    Point pt1 = new(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.Width + ringWidth, KeyBoardPanel.ActualHeight);

                    Point midCentPoint = new((pt1.X + keyCentPoint.X) / 2, (pt1.Y + keyCentPoint.Y) / 2);

                    Point topOfPalm = new((pt1.X + keyCentPoint.X) / 2 + 20, (pt1.Y + keyCentPoint.Y) / 2);

                    Point topCentPoint = new((keyCentPoint.X + topOfPalm.X) / 2 + 10, (keyCentPoint.Y + topOfPalm.Y) / 2);

                    #region 手掌

                    double palmLength = GetLength(topOfPalm, pt1);
                    double palmAngle = GetAngle(topOfPalm, pt1);

                    _rightMiddleImage1.Width = palmLength;
                    _rightMiddleImage1.Height = middleWidth;
                    Canvas.SetLeft(_rightMiddleImage1, topOfPalm.X);
                    Canvas.SetTop(_rightMiddleImage1, topOfPalm.Y - _rightMiddleImage1.Height / 2);

                    RotatedImage(_rightMiddleImage1, palmAngle, 0, _rightMiddleImage1.Height / 2);
                    #endregion

                    #region 指尖到指根

                    double pointerLength = GetLength(topCentPoint, topOfPalm);
                    double pointerAngle = GetAngle(topCentPoint, topOfPalm);

                    // The extra 4 runs past the joint beyond the segment's lower point, because
                    // the image is anchored at topCentPoint.
                    _rightMiddleImage2.Width = pointerLength + 4;
                    _rightMiddleImage2.Height = middleWidth - 5;
                    Canvas.SetLeft(_rightMiddleImage2, topCentPoint.X);
                    Canvas.SetTop(_rightMiddleImage2, topCentPoint.Y - _rightMiddleImage2.Height / 2);

                    RotatedImage(_rightMiddleImage2, pointerAngle, 0, _rightMiddleImage2.Height / 2);
                    #endregion

                    #region 指根到Key上侧中心点
                    double fingerLength = GetLength(keyCentPoint, topCentPoint);
                    double fingerAngle = GetAngle(keyCentPoint, topCentPoint);

                    _rightMiddleImage3.Width = fingerLength + 4;
                    _rightMiddleImage3.Height = middleWidth - 10;
                    Canvas.SetLeft(_rightMiddleImage3, keyCentPoint.X);
                    Canvas.SetTop(_rightMiddleImage3, keyCentPoint.Y - _rightMiddleImage3.Height / 2);

                    RotatedImage(_rightMiddleImage3, fingerAngle, 0, _rightMiddleImage3.Height / 2);
                    #endregion

                    #region 调整透明度
                    if (isRest)
                    {
                        //将图像不透明度设置为50%
                        _rightMiddleImage1.Opacity = 0.5;
                        _rightMiddleImage2.Opacity = 0.5;
                        _rightMiddleImage3.Opacity = 0.5;
                    }
                    else
                    {
                        //将图像不透明度设置为80%
                        _rightMiddleImage1.Opacity = 0.8;
                        _rightMiddleImage2.Opacity = 0.8;
                        _rightMiddleImage3.Opacity = 0.8;
                    }
                    #endregion
                }
                catch (Exception ex)
                {
                    // Same fallback as Skeleton: the error is logged and later draws use Cartoon.
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }
            else
            {
                try
                {
                    // Any other mode lands here. The outline goes into mainGroup, and two crease
                    // curves go into linesGroup for _rightMiddleLinesPath.
                    GeometryGroup mainGroup = new();
                    GeometryGroup linesGroup = new();

                    double xKey = key.Margin.Left + key.ActualWidth / 2;
                    double yKey = key.Margin.Top + key.ActualHeight / 2;

                    Point keyCentPoint = new(xKey, yKey);

                    Point pt1 = new(_rightMiddleRestKey.Margin.Left + _rightMiddleRestKey.Width + ringWidth, KeyBoardPanel.ActualHeight);

                    Point midCentPoint = new((pt1.X + keyCentPoint.X) / 2, (pt1.Y + keyCentPoint.Y) / 2);

                    Point topOfPalm = new((pt1.X + keyCentPoint.X) / 2 + 20, (pt1.Y + keyCentPoint.Y) / 2);

                    Point topCentPoint = new((keyCentPoint.X + topOfPalm.X) / 2 + 10, (keyCentPoint.Y + topOfPalm.Y) / 2);

                    #region 手
                    ////求手掌直线上对应的坐标
                    var topOfPalmPoint = GetParallelPoints(pt1, topOfPalm, ringWidth);
                    // Outline points from here to the path string are computed exactly as in the
                    // XRay branch, so a change to one shape needs the same change in the other.
                    Point topOfPalmPt1 = new(topOfPalmPoint.Item1.X, KeyBoardPanel.ActualHeight);
                    double topOfPalmPt2X = GetX(KeyBoardPanel.ActualHeight - 2, topOfPalmPoint.Item1, topOfPalmPoint.Item2);
                    Point topOfPalmPt2 = new(topOfPalmPt2X, KeyBoardPanel.ActualHeight - 2);
                    double topOfPalmPt1X = GetX(KeyBoardPanel.ActualHeight - 20, topOfPalmPoint.Item1, topOfPalmPoint.Item2);

                    Point topOfPalme = new((topOfPalmPoint.Item1.X + topOfPalmPoint.Item2.X) / 2, (topOfPalmPoint.Item1.Y + topOfPalmPoint.Item2.Y) / 2);
                    ////求指尖直线坐标
                    double shizi1x = GetX(topOfPalmPoint.Item2.Y + 8, topOfPalmPoint.Item1, topOfPalmPoint.Item2);
                    Point shiziPt1 = new(shizi1x, topOfPalmPoint.Item2.Y + 8);
                    Point shiziPt11 = new(topOfPalmPoint.Item2.X, topOfPalmPoint.Item2.Y);

                    ////求指根直线坐标
                    var zhigen = GetParallelPoints(topOfPalm, topCentPoint, ringWidth - 1.5);
                    double zhigenPt2x = GetX(zhigen.Item1.Y - 8, zhigen.Item1, zhigen.Item2);
                    Point zhigenPt2 = new(zhigenPt2x, zhigen.Item1.Y - 8);
                    double zhigen4x = GetX(zhigen.Item2.Y + 8, zhigen.Item1, zhigen.Item2);
                    Point zhigenPt4 = new(zhigen4x, zhigen.Item2.Y + 8);
                    Point zhigenPt41 = new(zhigen.Item2.X, zhigen.Item2.Y);

                    ////求指关节直线坐标
                    var zhifengenVerticalPoints = GetParallelPoints(topCentPoint, keyCentPoint, ringWidth - 2.5);

                    double zhifengenVerticalPointsPt2x = GetX(zhifengenVerticalPoints.Item1.Y - 8, zhifengenVerticalPoints.Item1, zhifengenVerticalPoints.Item2);
                    Point zhifengenVerticalPointsPt2 = new(zhifengenVerticalPointsPt2x, zhigen.Item2.Y - 8);

                    Point zhifengenVerticalPointsPt3 = new(zhifengenVerticalPoints.Item2.X, zhifengenVerticalPoints.Item2.Y);

                    Point zhifengenTransverseLinesPt4 = new(GetX(keyCentPoint.Y - 5, topCentPoint, keyCentPoint), keyCentPoint.Y - 5);

                    var zhifengenTransverseLinesPoints = GetParallelPoints(keyCentPoint, topCentPoint, ringWidth - 2.5);
                    Point zhifengenTransverseLinesPt1 = zhifengenTransverseLinesPoints.Item1;
                    Point zhifengenTransverseLinesPt2 = new(GetX(zhifengenTransverseLinesPoints.Item2.Y - 8, zhifengenTransverseLinesPoints.Item1, zhifengenTransverseLinesPoints.Item2), zhifengenTransverseLinesPoints.Item2.Y - 8);
                    Point zhifengenTransverseLinesPt3 = new(zhifengenTransverseLinesPoints.Item2.X, zhifengenTransverseLinesPoints.Item2.Y);

                    #region Finger
                    var fingerZhifengenVerticalPoints = GetParallelPoints(topCentPoint, topOfPalm, ringWidth - 1.5);
                    Point fingerZhifengenVerticalPt1 = new(GetX(fingerZhifengenVerticalPoints.Item1.Y + 8, fingerZhifengenVerticalPoints.Item1, fingerZhifengenVerticalPoints.Item2), fingerZhifengenVerticalPoints.Item1.Y + 8);
                    Point fingerZhifengenVerticalPt2 = new(GetX(fingerZhifengenVerticalPoints.Item2.Y - 8, fingerZhifengenVerticalPoints.Item1, fingerZhifengenVerticalPoints.Item2), fingerZhifengenVerticalPoints.Item2.Y - 8);
                    Point fingerZhifengenVerticalPt3 = new(fingerZhifengenVerticalPoints.Item2.X, fingerZhifengenVerticalPoints.Item2.Y);

                    var fingerZhifengenTransverseLinesPoints = GetParallelPoints(topOfPalm, pt1, ringWidth);
                    Point fingerZhifengenTransverseLinesPt1 = new(GetX(fingerZhifengenTransverseLinesPoints.Item1.Y + 8, fingerZhifengenTransverseLinesPoints.Item1, fingerZhifengenTransverseLinesPoints.Item2), fingerZhifengenTransverseLinesPoints.Item1.Y + 8);
                    Point fingerZhifengenTransverseLinesPt2 = new(GetX(KeyBoardPanel.ActualHeight - 8, fingerZhifengenTransverseLinesPoints.Item1, fingerZhifengenTransverseLinesPoints.Item2), fingerZhifengenTransverseLinesPoints.Item2.Y - 8);

                    #endregion

                    // The outline ends on the bottom edge at the right edge of _rightIndexRestKey
                    // plus GetRingWidth(), as in XRay.
                    Point fingerEndPoint = new(_rightIndexRestKey.Margin.Left + _rightIndexRestKey.ActualWidth + GetRingWidth(), KeyBoardPanel.ActualHeight);

                    path =
                        "M " + GetStr(topOfPalmPt1) + " S " + GetStr(topOfPalmPt2) + "  " + GetStr(topOfPalme) +
                        " C " + GetStr(shiziPt1) + "  " + GetStr(shiziPt11) + "  " + GetStr(zhigenPt2) +
                        " C " + GetStr(zhigenPt4) + "  " + GetStr(zhigenPt41) + "  " + GetStr(zhifengenVerticalPointsPt2) +
                        " C " + GetStr(zhifengenVerticalPointsPt3) + "  " + GetStr(zhifengenTransverseLinesPt4) + "  " + GetStr(zhifengenTransverseLinesPt1) +
                        " C " + GetStr(zhifengenTransverseLinesPt2) + "  " + GetStr(zhifengenTransverseLinesPt3) + "  " + GetStr(fingerZhifengenVerticalPt1) +
                        " C " + GetStr(fingerZhifengenVerticalPt2) + "  " + GetStr(fingerZhifengenVerticalPt3) + "  " + GetStr(fingerZhifengenTransverseLinesPt1) +
                        " S " + GetStr(fingerZhifengenTransverseLinesPt2) + "  " + GetStr(fingerEndPoint);

                    // The outline is parsed once and becomes the only child of mainGroup.
                    mainGroup.Children.Add(Geometry.Parse(path));

                    // The knuckle crease is a smooth curve across the finger, from
                    // zhifengenVerticalPointsPt2 to zhifengenTransverseLinesPt2. Each end is moved
                    // 0.5 outward, and the control point sits midway in x and 15 above the second
                    // end. GetStr is called here with a separate x and y.
                    string knuckleLine = "M " + GetStr(new Point(zhifengenVerticalPointsPt2.X - 0.5, zhifengenVerticalPointsPt2.Y)) +
                        " S " + GetStr((zhifengenVerticalPointsPt2.X + zhifengenTransverseLinesPt2.X) / 2, zhifengenTransverseLinesPt2.Y - 15) +
                        " " + GetStr(new Point(zhifengenTransverseLinesPt2.X + 0.5, zhifengenTransverseLinesPt2.Y));
                    // The root crease runs the same way across the finger root, from shiziPt1 to
                    // fingerZhifengenTransverseLinesPt1, with its control point 10 above the
                    // latter.
                    string rootLine = "M " + GetStr(new Point(shiziPt1.X - 0.5, shiziPt1.Y)) +
                        " S " + GetStr((shiziPt1.X + fingerZhifengenTransverseLinesPt1.X) / 2, fingerZhifengenTransverseLinesPt1.Y - 10) +
                        " " + GetStr(new Point(fingerZhifengenTransverseLinesPt1.X + 0.5, fingerZhifengenTransverseLinesPt1.Y));

                    linesGroup.Children.Add(Geometry.Parse(knuckleLine));
                    linesGroup.Children.Add(Geometry.Parse(rootLine));
                    #endregion

                    // Crease lines and outline go to two separate Path objects; the Cartoon branch
                    // clears the lines path, so both are set here on every default draw.
                    _rightMiddleLinesPath.Data = linesGroup;
                    _rightMiddlePath.Data = mainGroup;

                    // Same stroke rule as Cartoon: thin shared brush for a rest drawing or with
                    // colours off, otherwise the finger's brush at thickness 2.
                    if (isRest || !ShowFingerLineColors)
                    {
                        _rightMiddlePath.Stroke = _fingerLineBrush;
                        _rightMiddlePath.StrokeThickness = 1;
                    }
                    else
                    {
                        _rightMiddlePath.Stroke = _rightMiddleBrush;
                        _rightMiddlePath.StrokeThickness = 2;
                    }
                }
                catch (Exception ex)
                {
                    // Any failure in building or parsing the outline is logged, and the mode falls
                    // back to Cartoon for later draws.
                    LogUtils.Log(ex);
                    FingersPreviewType = FingerPreviewTypes.Cartoon;
                }
            }

        }
    }
}

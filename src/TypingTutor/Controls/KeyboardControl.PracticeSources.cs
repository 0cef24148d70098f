/*
 * Sets up the finger-guide visuals of the keyboard control by changing the control's own fields in
 * place. It gives all ten per-finger line paths one shared stroke brush and width, then builds two
 * left-to-right gradient brushes. Next it sizes and half-fades three images for each finger, and
 * it calls AddFingerPath only when a finger preview type is selected. Gradient stops are appended
 * with Add rather than replaced, so each call of SetPracticeSources adds another full set of stops
 * to both brushes.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace TypingTutor.Controls
{
  public partial class KeyboardControl : UserControl, INotifyPropertyChanged
  {
    /// <summary>
    /// Does all brush, path and image setup before the conditional AddFingerPath call, so those
    /// fields are already configured by the time it runs. It ends by making the control
    /// non-focusable.
    /// </summary>
    private void SetPracticeSources()
    {
      // All ten paths are given the same _fingerLinesBrush object instead of a copy each, so one
      // change to that brush's properties later shows on every finger's lines at once. Each path
      // gets the same 2.0 stroke thickness.
      _leftPinkyLinesPath.Stroke = _fingerLinesBrush;
      _leftPinkyLinesPath.StrokeThickness = 2.0;
      _leftRingLinesPath.Stroke = _fingerLinesBrush;
      _leftRingLinesPath.StrokeThickness = 2.0;
      _leftMiddleLinesPath.Stroke = _fingerLinesBrush;
      _leftMiddleLinesPath.StrokeThickness = 2.0;
      _leftIndexLinesPath.Stroke = _fingerLinesBrush;
      _leftIndexLinesPath.StrokeThickness = 2.0;
      _leftThumbLinesPath.Stroke = _fingerLinesBrush;
      _leftThumbLinesPath.StrokeThickness = 2.0;
      _rightPinkyLinesPath.Stroke = _fingerLinesBrush;
      _rightPinkyLinesPath.StrokeThickness = 2.0;
      _rightRingLinesPath.Stroke = _fingerLinesBrush;
      _rightRingLinesPath.StrokeThickness = 2.0;
      _rightMiddleLinesPath.Stroke = _fingerLinesBrush;
      _rightMiddleLinesPath.StrokeThickness = 2.0;
      _rightIndexLinesPath.Stroke = _fingerLinesBrush;
      _rightIndexLinesPath.StrokeThickness = 2.0;
      _rightThumbLinesPath.Stroke = _fingerLinesBrush;
      _rightThumbLinesPath.StrokeThickness = 2.0;

      // The start and end points are relative to the painted element's bounds, so (0, 0.5) to (1,
      // 0.5) runs the gradient horizontally across its full width. BurlyWood at both edges and
      // Moccasin at offset 0.5 give a lighter band down the middle. An opacity of 0.6 lets
      // whatever is underneath show through.
      _fingerBrush.StartPoint = new Point(0, 0.5);
      _fingerBrush.EndPoint = new Point(1, 0.5);
      _fingerBrush.GradientStops.Add(new GradientStop(Colors.BurlyWood, 0.0));
      _fingerBrush.GradientStops.Add(new GradientStop(Colors.Moccasin, 0.5));
      _fingerBrush.GradientStops.Add(new GradientStop(Colors.BurlyWood, 1.0));
      _fingerBrush.Opacity = 0.6;

      // The five stops alternate dark and light across the width: Black at 0, 0.6 and 1.0,
      // DarkGray at 0.25 and White at 0.75. This gives two lighter bands, with the brightest one
      // right of centre. For example, the colour at offset 0.125 is halfway between Black and
      // DarkGray, and at 0.675 it is halfway between Black and White.
      _xrayBrush.StartPoint = new Point(0, 0.5);
      _xrayBrush.EndPoint = new Point(1, 0.5);
      _xrayBrush.GradientStops.Add(new GradientStop(Colors.Black, 0.0));
      _xrayBrush.GradientStops.Add(new GradientStop(Colors.DarkGray, 0.25));
      _xrayBrush.GradientStops.Add(new GradientStop(Colors.Black, 0.6));
      _xrayBrush.GradientStops.Add(new GradientStop(Colors.White, 0.75));
      _xrayBrush.GradientStops.Add(new GradientStop(Colors.Black, 1.0));
      _xrayBrush.Opacity = 0.6;

      // Each of the thirty images, three per finger, gets identical settings. Stretch.Fill with
      // Width 5 and Height 1 scales any source to that 5:1 box without keeping its aspect ratio,
      // so a 100×100 source is drawn 5 units wide and 1 unit high. Opacity 0.5 draws it half
      // transparent.
      _leftPinkyImage1.Stretch = Stretch.Fill;
      _leftPinkyImage1.Width = 5;
      _leftPinkyImage1.Height = 1;
      _leftPinkyImage1.Opacity = 0.5;
      _leftPinkyImage2.Stretch = Stretch.Fill;
      _leftPinkyImage2.Width = 5;
      _leftPinkyImage2.Height = 1;
      _leftPinkyImage2.Opacity = 0.5;
      _leftPinkyImage3.Stretch = Stretch.Fill;
      _leftPinkyImage3.Width = 5;
      _leftPinkyImage3.Height = 1;
      _leftPinkyImage3.Opacity = 0.5;
      _leftRingImage1.Stretch = Stretch.Fill;
      _leftRingImage1.Width = 5;
      _leftRingImage1.Height = 1;
      _leftRingImage1.Opacity = 0.5;
      _leftRingImage2.Stretch = Stretch.Fill;
      _leftRingImage2.Width = 5;
      _leftRingImage2.Height = 1;
      _leftRingImage2.Opacity = 0.5;
      _leftRingImage3.Stretch = Stretch.Fill;
      _leftRingImage3.Width = 5;
      _leftRingImage3.Height = 1;
      _leftRingImage3.Opacity = 0.5;
      _leftMiddleImage1.Stretch = Stretch.Fill;
      _leftMiddleImage1.Width = 5;
      _leftMiddleImage1.Height = 1;
      _leftMiddleImage1.Opacity = 0.5;
      _leftMiddleImage2.Stretch = Stretch.Fill;
      _leftMiddleImage2.Width = 5;
      _leftMiddleImage2.Height = 1;
      _leftMiddleImage2.Opacity = 0.5;
      _leftMiddleImage3.Stretch = Stretch.Fill;
      _leftMiddleImage3.Width = 5;
      _leftMiddleImage3.Height = 1;
      _leftMiddleImage3.Opacity = 0.5;
      _leftIndexImage1.Stretch = Stretch.Fill;
      _leftIndexImage1.Width = 5;
      _leftIndexImage1.Height = 1;
      _leftIndexImage1.Opacity = 0.5;
      _leftIndexImage2.Stretch = Stretch.Fill;
      _leftIndexImage2.Width = 5;
      _leftIndexImage2.Height = 1;
      _leftIndexImage2.Opacity = 0.5;
      _leftIndexImage3.Stretch = Stretch.Fill;
      _leftIndexImage3.Width = 5;
      _leftIndexImage3.Height = 1;
      _leftIndexImage3.Opacity = 0.5;
      _leftThumbImage1.Stretch = Stretch.Fill;
      _leftThumbImage1.Width = 5;
      _leftThumbImage1.Height = 1;
      _leftThumbImage1.Opacity = 0.5;
      _leftThumbImage2.Stretch = Stretch.Fill;
      _leftThumbImage2.Width = 5;
      _leftThumbImage2.Height = 1;
      _leftThumbImage2.Opacity = 0.5;
      _leftThumbImage3.Stretch = Stretch.Fill;
      _leftThumbImage3.Width = 5;
      _leftThumbImage3.Height = 1;
      _leftThumbImage3.Opacity = 0.5;
      _rightPinkyImage1.Stretch = Stretch.Fill;
      _rightPinkyImage1.Width = 5;
      _rightPinkyImage1.Height = 1;
      _rightPinkyImage1.Opacity = 0.5;
      _rightPinkyImage2.Stretch = Stretch.Fill;
      _rightPinkyImage2.Width = 5;
      _rightPinkyImage2.Height = 1;
      _rightPinkyImage2.Opacity = 0.5;
      _rightPinkyImage3.Stretch = Stretch.Fill;
      _rightPinkyImage3.Width = 5;
      _rightPinkyImage3.Height = 1;
      _rightPinkyImage3.Opacity = 0.5;
      _rightRingImage1.Stretch = Stretch.Fill;
      _rightRingImage1.Width = 5;
      _rightRingImage1.Height = 1;
      _rightRingImage1.Opacity = 0.5;
      _rightRingImage2.Stretch = Stretch.Fill;
      _rightRingImage2.Width = 5;
      _rightRingImage2.Height = 1;
      _rightRingImage2.Opacity = 0.5;
      _rightRingImage3.Stretch = Stretch.Fill;
      _rightRingImage3.Width = 5;
      _rightRingImage3.Height = 1;
      _rightRingImage3.Opacity = 0.5;
      _rightMiddleImage1.Stretch = Stretch.Fill;
      _rightMiddleImage1.Width = 5;
      _rightMiddleImage1.Height = 1;
      _rightMiddleImage1.Opacity = 0.5;
      _rightMiddleImage2.Stretch = Stretch.Fill;
      _rightMiddleImage2.Width = 5;
      _rightMiddleImage2.Height = 1;
      _rightMiddleImage2.Opacity = 0.5;
      _rightMiddleImage3.Stretch = Stretch.Fill;
      _rightMiddleImage3.Width = 5;
      _rightMiddleImage3.Height = 1;
      _rightMiddleImage3.Opacity = 0.5;
      _rightIndexImage1.Stretch = Stretch.Fill;
      _rightIndexImage1.Width = 5;
      _rightIndexImage1.Height = 1;
      _rightIndexImage1.Opacity = 0.5;
      _rightIndexImage2.Stretch = Stretch.Fill;
      _rightIndexImage2.Width = 5;
      _rightIndexImage2.Height = 1;
      _rightIndexImage2.Opacity = 0.5;
      _rightIndexImage3.Stretch = Stretch.Fill;
      _rightIndexImage3.Width = 5;
      _rightIndexImage3.Height = 1;
      _rightIndexImage3.Opacity = 0.5;
      _rightThumbImage1.Stretch = Stretch.Fill;
      _rightThumbImage1.Width = 5;
      _rightThumbImage1.Height = 1;
      _rightThumbImage1.Opacity = 0.5;
      _rightThumbImage2.Stretch = Stretch.Fill;
      _rightThumbImage2.Width = 5;
      _rightThumbImage2.Height = 1;
      _rightThumbImage2.Opacity = 0.5;
      _rightThumbImage3.Stretch = Stretch.Fill;
      _rightThumbImage3.Width = 5;
      _rightThumbImage3.Height = 1;
      _rightThumbImage3.Opacity = 0.5;

      // With FingerPreviewTypes.None, no finger path is added and only the styling above takes
      // effect.
      if (FingersPreviewType != FingerPreviewTypes.None)
      {
        AddFingerPath();
      }

      // With Focusable set to false, clicking or tabbing cannot move keyboard focus onto this
      // control itself.
      Focusable = false;
    }
  }
}

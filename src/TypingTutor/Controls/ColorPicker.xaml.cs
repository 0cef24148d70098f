/*
 * A WPF color picker control. A dropdown popup offers three ways to choose: a list of every named
 * `Colors` value, a hue slider beside a saturation/value canvas, and red, green and blue sliders.
 * `SelectedColor` is the working color whose ARGB hex is shown. `Value` is the committed color,
 * copied from `SelectedColor` on confirm and then raised through `ColorChanged`. A hue, canvas or
 * RGB edit recomputes `SelectedColor` and pushes it to the other views. The canvas position is
 * kept normalized in `_currentColorPosition`, and hue is read from the spectrum slider inverted as
 * 360 minus its value.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using Color = System.Windows.Media.Color;
using TypingTutor.Utils;

namespace TypingTutor.Controls;

public partial class ColorPicker : UserControl
{
	/// <summary>
	/// The metadata default is one list shared by every instance, but the constructor assigns each
	/// instance its own list.
	/// </summary>
	public static readonly DependencyProperty ColorListProperty =
		DependencyProperty.Register("ColorList", typeof(List<Color>), typeof(ColorPicker),
		new FrameworkPropertyMetadata(new List<Color>(),
		FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
		(PropertyChangedCallback)OnColorListChanged));

	/// <summary>
	/// The committed color. It changes only when a selection is confirmed, and it seeds
	/// `SelectedColor` when the popup opens.
	/// </summary>
	public static readonly DependencyProperty ValueProperty =
		DependencyProperty.Register("Value", typeof(Color), typeof(ColorPicker),
			new FrameworkPropertyMetadata(Colors.White,
			FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
			(PropertyChangedCallback)OnValueChanged));

	/// <summary>
	/// The working color that the canvas, hue and RGB controls edit. Its change callback refreshes
	/// the hex text.
	/// </summary>
	public static readonly DependencyProperty SelectedColorProperty =
		DependencyProperty.Register("SelectedColor", typeof(Color), typeof(ColorPicker),
			new FrameworkPropertyMetadata(Colors.White,
			FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
			(PropertyChangedCallback)OnSelectedColorChanged));

	/// <summary>
	/// Set true by `Button_Click`; cleared after a confirm, a list pick or a removal.
	/// </summary>
	public static readonly DependencyProperty DropDownProperty =
		DependencyProperty.Register("DropDown", typeof(bool), typeof(ColorPicker),
			new FrameworkPropertyMetadata(false,
			FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
			(PropertyChangedCallback)OnVDropDownChanged));

	/// <summary>
	/// The change callback applies this visibility directly to `colorRemoveButton`.
	/// </summary>
	public static readonly DependencyProperty RemoveVisibilityProperty =
		DependencyProperty.Register("RemoveVisibility", typeof(Visibility), typeof(ColorPicker),
			new FrameworkPropertyMetadata(Visibility.Collapsed,
			FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
			(PropertyChangedCallback)OnVisibilityChanged));

	public static readonly DependencyProperty PathDataProperty =
		DependencyProperty.Register("PathData", typeof(Geometry), typeof(ColorPicker),
			new FrameworkPropertyMetadata(null,
			FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
			(PropertyChangedCallback)OnPathDataChanged));

	public static readonly DependencyProperty ImageWithProperty =
		DependencyProperty.Register("ImageWith", typeof(double), typeof(ColorPicker),
			new FrameworkPropertyMetadata((double)14,
			FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
			(PropertyChangedCallback)OnImageWithChanged));

	public static readonly DependencyProperty ImageHeightProperty =
		DependencyProperty.Register("ImageHeight", typeof(double), typeof(ColorPicker),
			new FrameworkPropertyMetadata((double)14,
			FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
			(PropertyChangedCallback)OnImageHeightChanged));

	public static readonly DependencyProperty ImageVisiblityProperty =
		DependencyProperty.Register("ImageVisiblity", typeof(Visibility), typeof(ColorPicker),
			new FrameworkPropertyMetadata(Visibility.Collapsed,
			FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
			(PropertyChangedCallback)OnImageVisiblityChanged));

	/// <summary>
	/// Canvas point in the unit square, where X is saturation and Y is one minus value. The start
	/// (0,0) maps to S=0, V=1, which is white.
	/// </summary>
	private Point? _currentColorPosition = new Point(0, 0);
	/// <summary>
	/// Shared with `colorShadeSelector` in `CreateSpectrum`, so setting X and Y here moves the
	/// marker.
	/// </summary>
	private readonly TranslateTransform _shadeSelectorTransform = new();
	private LinearGradientBrush? _pickerBrush;

	public ColorPicker()
	{
		InitializeComponent();

		// `Colors` exposes only static properties, so `GetValue(null, null)` reads each named
		// color; ordering by name keeps the list alphabetical.
		IEnumerable<Color> colorsPropertyColors =
		typeof(Colors)
			.GetProperties()
			.Cast<System.Reflection.PropertyInfo>()
			.OrderBy(property => property.Name)
			.Select(property => (Color)property.GetValue(null, null)!);

		ColorList = colorsPropertyColors.ToList();

		CreateSpectrum();
	}

	public event EventHandler<Color>? ColorChanged;
	public event EventHandler? RemoveColor;

	public List<Color> ColorList
	{
		get => (List<Color>)GetValue(ColorListProperty);
		set => SetValue(ColorListProperty, value);
	}
	private static void OnColorListChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e) => (obj as ColorPicker)!.ColorList = (List<Color>)e.NewValue;

	public Color Value
	{
		get => (Color)GetValue(ValueProperty);
		set => SetValue(ValueProperty, value);
	}
	private static void OnValueChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e) => (obj as ColorPicker)!.Value = (Color)e.NewValue;

	public Color SelectedColor
	{
		get => (Color)GetValue(SelectedColorProperty);
		set => SetValue(SelectedColorProperty, value);
	}
	private static void OnSelectedColorChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
	{
		var f = (obj as ColorPicker)!;
		var color = (Color)e.NewValue;
		// Formats alpha, red, green and blue as two hex digits each, so opaque red gives
		// #FFFF0000.
		f.hexaTextBlock.Text = $"#{color.A:X2}{color.R:X2}{color.G:X2}{color.B:X2}";
	}

	public bool DropDown
	{
		get => (bool)GetValue(DropDownProperty);
		set => SetValue(DropDownProperty, value);
	}
	private static void OnVDropDownChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e) => (obj as ColorPicker)!.DropDown = (bool)e.NewValue;

	public Visibility RemoveVisibility
	{
		get => (Visibility)GetValue(RemoveVisibilityProperty);
		set => SetValue(RemoveVisibilityProperty, value);
	}
	private static void OnVisibilityChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e) => (obj as ColorPicker)!.colorRemoveButton.Visibility = (Visibility)e.NewValue;

	public Geometry PathData
	{
		get => (Geometry)GetValue(PathDataProperty);
		set => SetValue(PathDataProperty, value);
	}
	private static void OnPathDataChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
	{
		var f = (obj as ColorPicker)!;
		Geometry newValue = (Geometry)e.NewValue;
		f.PathData = newValue;
	}

	public double ImageWith
	{
		get => (double)GetValue(ImageWithProperty);
		set => SetValue(ImageWithProperty, value);
	}
	private static void OnImageWithChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
	{
		var f = (obj as ColorPicker)!;
		double newValue = (double)e.NewValue;
		f.ImageWith = newValue;
	}

	public double ImageHeight
	{
		get => (double)GetValue(ImageHeightProperty);
		set => SetValue(ImageHeightProperty, value);
	}
	private static void OnImageHeightChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
	{
		var f = (obj as ColorPicker)!;
		double newValue = (double)e.NewValue;
		f.ImageHeight = newValue;
	}

	public Visibility ImageVisiblity
	{
		get => (Visibility)GetValue(ImageVisiblityProperty);
		set => SetValue(ImageVisiblityProperty, value);
	}
	private static void OnImageVisiblityChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
	{
		var f = (obj as ColorPicker)!;
		Visibility newValue = (Visibility)e.NewValue;
		f.ImageVisiblity = newValue;
	}

	private void CreateSpectrum()
	{
		// Create a new LinearGradientBrush for the spectrum
		_pickerBrush = new LinearGradientBrush
		{
			StartPoint = new Point(0.5, 0),
			EndPoint = new Point(0.5, 1),
			ColorInterpolationMode = ColorInterpolationMode.SRgbLinearInterpolation
		};

		// Generate the colours from the hue spectrum
		List<Color> colorsSpectrum = ColorUtilities.GenerateHsvSpectrum();

		// Spreads the stops evenly. With 7 colors the offset is 1/6, giving stops at 0, 0.1667, …
		// 1. This needs at least two colors.
		double offset = 1.0d / (colorsSpectrum.Count - 1);

		int i = 0;
		for (; i < colorsSpectrum.Count; i++)
		{
			_pickerBrush.GradientStops.Add(new GradientStop(colorsSpectrum[i], i * offset));
		}

		// Pins the last stop to exactly 1 so accumulated rounding in `i * offset` can't leave the
		// bottom edge short.
		_pickerBrush.GradientStops[i - 1].Offset = 1;

		// The gradient runs from top (0.5,0) to bottom (0.5,1) over the rectangle.
		spectrumRectanle.Fill = _pickerBrush;
		colorShadeSelector.RenderTransform = _shadeSelectorTransform;
	}

	/// <summary>
	/// Brings every view in line with one color. The hue slider must move first because
	/// `SetCanvasSliderColor` reads it. That call briefly computes `SelectedColor` from the old
	/// canvas point and writes it to the RGB controls. `SetColorCanvasPosition` then recomputes the
	/// color at the new point, and `SetRGBValues` restores the exact input RGB.
	/// </summary>
	private void SetColorSliderPosion(Color? color)
	{
		HsvColor hsv = ColorUtilities.ConvertRgbToHsv(color!.Value.R, color.Value.G, color.Value.B);

		SetColorSliderPosion(hsv);
		SetCanvasSliderColor();
		SetColorCanvasPosition(hsv);
		SetRGBValues(color);
	}

	/// <summary>
	/// Hue is stored inverted on the slider: hue 0 (red) puts it at 360, hue 120 at 240.
	/// </summary>
	private void SetColorSliderPosion(HsvColor hsv) => spectrumSlider.Value = 360.0d - hsv.H;

	public void SetColorCanvasPosition(Color? color)
	{
		if (color is null || !color.HasValue) return;

		HsvColor hsv = ColorUtilities.ConvertRgbToHsv(color.Value.R, color.Value.G, color.Value.B);
		SetColorCanvasPosition(hsv);
	}

	private void SetColorCanvasPosition(HsvColor hsv)
	{
		// Saturation maps to X and value to an inverted Y. For example, S=0.5 and V=0.8 give (0.5,
		// 0.2).
		Point p = new(hsv.S, 1 - hsv.V);
		_currentColorPosition = p;

		// Uses the declared Width/Height and a fixed 5-unit shift, whereas the mouse path uses
		// actual size and half the selector's size.
		_shadeSelectorTransform.X = p.X * shadeCanvas.Width - 5.0d;
		_shadeSelectorTransform.Y = p.Y * shadeCanvas.Height - 5.0d;

		// Overwrites `SelectedColor` with the HSV round-trip of the input, so it may differ
		// slightly from the original RGB.
		CalculateColor(p);
	}

	/// <summary>
	/// Takes a point in canvas pixels. For a 200×100 canvas, a press at (250,-10) clamps to
	/// (200,0), the marker is centred there, and the point normalizes to (1,0), which is full
	/// saturation and value.
	/// </summary>
	private void UpdateShadePositionAndColor(Point p, bool calculateColor)
	{
		// Returns without effect if the named elements are not yet set.
		if (shadeCanvas == null || colorShadeSelector == null) return;

		if (p.Y < 0) p.Y = 0;
		if (p.X < 0) p.X = 0;

		if (p.X > shadeCanvas.ActualWidth) p.X = shadeCanvas.ActualWidth;
		if (p.Y > shadeCanvas.ActualHeight) p.Y = shadeCanvas.ActualHeight;

		_shadeSelectorTransform.X = p.X - colorShadeSelector.Width / 2;
		_shadeSelectorTransform.Y = p.Y - colorShadeSelector.Height / 2;

		p.X /= shadeCanvas.ActualWidth;
		p.Y /= shadeCanvas.ActualHeight;
		_currentColorPosition = p;

		if (calculateColor) CalculateColor(p);
	}

	private void CalculateColor(Point p)
	{
		if (spectrumSlider == null) return;

		// The hue comes from the inverted slider, and the initializer replaces the placeholder S
		// and V of 1 with the canvas point.
		HsvColor hsv = new(360.0d - spectrumSlider.Value, 1, 1)
		{
			S = p.X,
			V = 1 - p.Y
		};

		SelectedColor = ColorUtilities.ConvertHsvToRgb(hsv.H, hsv.S, hsv.V);
	}

	/// <summary>
	/// Commits the working color, notifies listeners and closes the dropdown, the same as the
	/// select button.
	/// </summary>
	private void SelectListColor() 
	{
		Value = SelectedColor;

		ColorChanged?.Invoke(this, Value);
		DropDown = false;
	}

	private void SetRGBValues(Color? color)
	{
		this.redSlider.Value = color!.Value.R;
		this.greenSlider.Value = color.Value.G;
		this.blueSlider.Value = color.Value.B;

		redTextBlock.Text = color.Value.R.ToString();
		greenTextBlock.Text = color.Value.G.ToString();
		blueTextBlock.Text = color.Value.B.ToString();
	}

	private void SetRGBColor()
	{
		// `Convert.ToInt32` rounds halves to even, so 127.5 becomes 128 and 128.5 also becomes
		// 128. Values outside 0–255 make `Convert.ToByte` throw.
		int r = Convert.ToInt32(redSlider.Value);
		int g = Convert.ToInt32(greenSlider.Value);
		int b = Convert.ToInt32(blueSlider.Value);

		redTextBlock.Text = r.ToString();
		greenTextBlock.Text = g.ToString();
		blueTextBlock.Text = b.ToString();

		var color = Color.FromRgb(Convert.ToByte(r), Convert.ToByte(g), Convert.ToByte(b));

		SelectedColor = color;

		// Moves the hue slider and canvas marker to match the RGB choice. This replaces
		// `SelectedColor` with its HSV round-trip.
		SetColorSliderPosion(SelectedColor);
	}

	//Events
	private void Button_Click(object sender, RoutedEventArgs e)
	{
		if (DropDown)
		{
			DropDown = false;
		}
		else
		{
			// Starts editing from the committed color so an earlier unconfirmed edit doesn't carry
			// over. The list box gets focus so Enter works via `PreviewKeyUp`.
			SelectedColor = Value;
			DropDown = true;
			ColorsPopup.Focus();
			ColorsListBox.Focus();
		}
	}

	private void ColorSelecteButton_Click(object sender, RoutedEventArgs e)
	{
		Value = SelectedColor;

		ColorChanged?.Invoke(this, Value);
		DropDown = false;
	}

	/// <summary>
	/// Re-raises the current committed color without opening the popup.
	/// </summary>
	private void ColorButton_Click(object sender, RoutedEventArgs e) => ColorChanged?.Invoke(this, Value);
	private void ColorsListBox_MouseLeftButtonUp(object sender, MouseButtonEventArgs e) => SelectListColor();
	private void ColorsListBox_PreviewKeyUp(object sender, KeyEventArgs e)
	{
		if (e.Key == Key.Enter) SelectListColor();
	}
	private void RemoveColorButton_Click(object sender, RoutedEventArgs e)
	{
		RemoveColor?.Invoke(this, new EventArgs());
		DropDown = false;
	}

	/// <summary>
	/// Capturing the mouse keeps move and up events coming when the pointer leaves the canvas; the
	/// clamping keeps the marker inside.
	/// </summary>
	private void ShadeCanvas_MouseDown(object sender, MouseButtonEventArgs e)
	{
		Point p = e.GetPosition(shadeCanvas);
		UpdateShadePositionAndColor(p, true);
		shadeCanvas.CaptureMouse();
		e.Handled = true;
	}

	private void ShadeCanvas_MouseMove(object sender, MouseEventArgs e)
	{
		// Only drags with the left button update the color, and the RGB controls follow live.
		if (e.LeftButton == MouseButtonState.Pressed)
		{
			Point p = e.GetPosition(shadeCanvas);
			UpdateShadePositionAndColor(p, true);
			SetRGBValues(SelectedColor);
			Mouse.Synchronize();
		}
	}

	private void ShadeCanvas_MouseUp(object sender, MouseButtonEventArgs e)
	{
		shadeCanvas.ReleaseMouseCapture();
		SetRGBValues(SelectedColor);
	}

	/// <summary>
	/// Fills the shading rectangle with the pure hue at full saturation and value, then recomputes
	/// the color at the stored canvas point.
	/// </summary>
	private void SetCanvasSliderColor()
	{
		var color = ColorUtilities.ConvertHsvToRgb(360.0d - spectrumSlider.Value, 1, 1);
		ColorShadingRectangle.Fill = new SolidColorBrush(color);

		// Never null here, since the field starts at (0,0) and is only ever assigned points.
		CalculateColor(_currentColorPosition!.Value);
		SetRGBValues(SelectedColor);
	}

	private void SpectrumSlider_DragCompleted(object sender, System.Windows.Controls.Primitives.DragCompletedEventArgs e) => SetCanvasSliderColor();
	private void SpectrumSlider_DragDelta(object sender, System.Windows.Controls.Primitives.DragDeltaEventArgs e) => SetCanvasSliderColor();
	private void SpectrumSlider_MouseUp(object sender, MouseButtonEventArgs e) => SetCanvasSliderColor();

	// This is call when the tab is changed to RGB Tabe
	private void TabControl_SelectionChanged(object sender, SelectionChangedEventArgs e)
	{
		// `SelectionChanged` also bubbles up from inner selectors such as the list box. The
		// `e.Source` check limits this to the tab control, and index 1 is the second tab.
		if (e.Source is TabControl && tabControl.SelectedIndex == 1)
		{
			SetColorSliderPosion(SelectedColor);
		}
	}

	private void RGBSlider_DragCompleted(object sender, System.Windows.Controls.Primitives.DragCompletedEventArgs e) => SetRGBColor();
	private void RGBSlider_MouseUp(object sender, MouseButtonEventArgs e) => SetRGBColor();
	private void RGBSlider_DragDelta(object sender, System.Windows.Controls.Primitives.DragDeltaEventArgs e) => SetRGBColor();

	/// <summary>
	/// Runs after `Button_Click` copies `Value` into `SelectedColor`, so the controls open showing
	/// the committed color.
	/// </summary>
	private void ColorsPopup_Opened(object sender, EventArgs e) => SetColorSliderPosion(SelectedColor);
}

/*
 * Simulates a typewriter sheet. A TextBox filled with spaces forms a fixed grid of character
 * cells, and a PaperCanvas layered over it draws typed characters as TypeItems at their cell
 * rectangles. InitializePaper measures how many spaces fit on a line and how many lines fit on the
 * page, then caches the blank sheet so that LoadPaper and LoadTyped can reuse it. The key handlers
 * keep the caret within the margins and make each printable key overwrite one cell instead of
 * inserting. They raise Typed on key down and on key up, and the _keyDown flag pairs the two.
 * Ribbon type and strength set the brush and weight that new items capture.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using TypingTutor.Utils;

namespace TypingTutor.Controls
{
	/// <summary>
	/// One glyph drawn on the canvas. Index is the caret position when the glyph was typed. The
	/// Location of Rect is where the glyph is drawn.
	/// </summary>
	public class TypeItem
	{
		public int Index { get; set; }
		public string Char { get; set; } = " ";
		public Rect Rect { get; set; }
		public Brush Foreground { get; set; }
		public Typeface Typeface { get; set; }
	}

	/// <summary>
	/// Payload of Typed. IsDown and IsUp tell a key press from its release. IsPress and IsHit are
	/// set only on key downs that pass the margin check. IsHit is left off for Space, Tab, Back and
	/// CapsLock. IsBell marks the bell column. IsCapsOn is reported only on key up.
	/// </summary>
	public class TypeArgs
	{
		public Key Key { get; set; }
		public bool IsHit { get; set; } = false;
		public bool IsPress { get; set; } = false;
		public bool IsBell { get; set; } = false;
		public bool IsDown { get; set; } = false;
		public bool IsUp { get; set; } = false;
		public bool IsCapsOn { get; set; } = false;
	}

	/// <summary>
	/// Draws TypeItems in list order, so a later item paints over an earlier one in the same cell.
	/// Whiteout relies on this.
	/// </summary>
	public class PaperCanvas : Canvas
	{
		public static readonly DependencyProperty FontFamilyProperty =
			DependencyProperty.Register("FontFamily", typeof(FontFamily), typeof(PaperCanvas),
				new FrameworkPropertyMetadata(new FontFamily("Courier New"), FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

		public static readonly DependencyProperty FontSizeProperty =
			DependencyProperty.Register("FontSize", typeof(double), typeof(PaperCanvas),
				new FrameworkPropertyMetadata(18.0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

		public FontFamily FontFamily
		{
			get => (FontFamily)GetValue(FontFamilyProperty);
			set => SetValue(FontFamilyProperty, value);
		}

		public double FontSize
		{
			get => (double)GetValue(FontSizeProperty);
			set => SetValue(FontSizeProperty, value);
		}

		public List<TypeItem> TypeItems { get; set; } = new List<TypeItem>();

		protected override void OnRender(DrawingContext dc)
		{
			base.OnRender(dc);
			foreach (var item in TypeItems)
			{
				// Each item keeps its own typeface and brush, but the size comes from the canvas
				// FontSize at render time.
				var text = new FormattedText(item.Char, CultureInfo.CurrentCulture, FlowDirection.LeftToRight, item.Typeface, FontSize, item.Foreground, VisualTreeHelper.GetDpi(this).PixelsPerDip);
				dc.DrawText(text, item.Rect.Location);
			}
		}
	}

	public partial class PaperControl : UserControl
	{
		public event RoutedEventHandler SelectionChanged
		{
			add { paperTextBox.SelectionChanged += value; }
			remove { paperTextBox.SelectionChanged -= value; }
		}

		public event EventHandler<TypeArgs> Typed;

		/// <summary>
		/// Set by a non-modifier key down that reaches the typing path, and cleared on key up.
		/// While it is set, further key downs such as auto-repeat are swallowed.
		/// </summary>
		private bool _keyDown = false;
		private Brush _defaultForeground = Brushes.DimGray;
		/// <summary>
		/// Stays empty until InitializePaper has measured a sheet. LoadPaper and LoadTyped test it
		/// to decide whether to measure or reuse the sheet.
		/// </summary>
		private string _blankText = string.Empty;

		public Size CharSize { get; set; } = new Size(8, 18);
		public double LeftMargin { get; set; } = 10;
		public double RightMargin { get; set; } = 10;
		public int LineSpace { get; set; } = 1;
		/// <summary>
		/// Column offsets from the start of the line. SetTab keeps the list sorted so that MoveTab
		/// can take the first entry greater than the caret column.
		/// </summary>
		public List<int> Tabs { get; set; } = new List<int>();

		private RibbonTypes _tapeType = RibbonTypes.Black;
		private int _strength = 2;
		private bool _isWhiteOutOn = false;
		private Cursor penCursor = Cursors.Pen;

		public PaperControl()
		{
			InitializeComponent();
			// Saves the text box's own brush so that strength 2 on a black ribbon can restore it.
			_defaultForeground = paperTextBox.Foreground;

			try
			{
				using var stream = Application.GetResourceStream(
					new Uri("pack://application:,,,/TypingTutor;component/Images/Cursors/Pen.cur")).Stream;

				penCursor = new Cursor(stream);
			}
			catch (Exception ex)
			{
				LogUtils.Log(ex);
				penCursor = Cursors.Pen;
			}
		}

		public string Text
		{
			get => paperTextBox.Text;
			set => paperTextBox.Text = value;
		}

		public List<TypeItem> TypeItems
		{
			get => paperCanvas.TypeItems;
			set => paperCanvas.TypeItems = value;
		}

		#region Tape and Strength
		public RibbonTypes RibbonType
		{
			get => _tapeType;
			set
			{
				_tapeType = value;
				SetTapeStength();
			}
		}

		public int Strength
		{
			get => _strength;
			set
			{
				_strength = value;
				SetTapeStength();
			}
		}
		#endregion

		public bool IsReturnOn { get; set; } = false;
		public bool IsArrowsOn { get; set; } = false;
		public bool IsTypeoverOn { get; set; } = false;

		#region MARGINS RIBBONSTRENGTH
		/// <summary>
		/// Sets the control's Foreground and FontWeight. Only items created afterwards capture
		/// them, so glyphs already on the page keep their colour. Strength 3 gives the darkest
		/// colour and any value other than 2 or 3 gives the lightest.
		/// </summary>
		private void SetTapeStength()
		{
			if (_tapeType == RibbonTypes.Black)
			{
				if (Strength == 3)
					Foreground = Brushes.Black;
				else if (Strength == 2)
					Foreground = _defaultForeground;
				else
					Foreground = Brushes.Gray;
			}
			else if (_tapeType == RibbonTypes.Red)
			{
				if (Strength == 3)
					Foreground = Brushes.DarkRed;
				else if (Strength == 2)
					Foreground = Brushes.Red;
				else
					Foreground = Brushes.Orange;
			}
			else if (_tapeType == RibbonTypes.Stencil)
			{
				Foreground = Brushes.Transparent;
			}

			if (Strength == 3)
				FontWeight = FontWeights.Bold;
			else if (Strength == 2)
				FontWeight = FontWeights.Normal;
			else
				FontWeight = FontWeights.Normal;
		}
		#endregion

		public bool IsPaperLoading { get; set; } = false;
		public bool IsChanged { get; set; } = false;
		public bool MarginRelease { get; set; } = false;
		public int LineCount { get; set; } = 0;
		/// <summary>
		/// Number of spaces that fit on one line, measured by InitializePaper.
		/// </summary>
		public int FullLineLength { get; private set; } = 0;
		public int LineLength => LineEnd - LineStart;
		public int LineStart { get; private set; } = 0;
		public int LineEnd { get; private set; } = 0;
		public int SelectionStart { get => paperTextBox.SelectionStart; set => paperTextBox.SelectionStart = value; }
		public Rect SelectionStartRect => paperTextBox.GetRectFromCharacterIndex(paperTextBox.SelectionStart);

		/// <summary>
		/// The line index is clamped into range, so callers always get a valid line even when the
		/// text box reports an index out of range.
		/// </summary>
		public int CurrentLine
		{
			get
			{
				var current = paperTextBox.GetLineIndexFromCharacterIndex(paperTextBox.SelectionStart);
				if (current >= paperTextBox.LineCount)
					current = paperTextBox.LineCount - 1;
				else if (current < 0)
					current = 0;
				return current;
			}
		}

		public int SelectionLineStart
		{
			get
			{
				var line = CurrentLine;
				var start = GetLineStart(line);
				return start;
			}
		}

		/// <summary>
		/// Column of the caret within its line. For example, if the line starts at index 84 and the
		/// caret is at 94, the result is 10.
		/// </summary>
		public int SelectionCharStart
		{
			get
			{
				var start = SelectionLineStart;
				var charpos = SelectionStart - start;
				return charpos;
			}
		}

		public bool IsWhiteOutOn
		{
			get => _isWhiteOutOn;
			set
			{
				_isWhiteOutOn = value;
				if (_isWhiteOutOn)
				{
					paperTextBox.Cursor = penCursor;
				}
				else
				{
					paperTextBox.Cursor = Cursors.Arrow;
				}
			}
		}

		/// <summary>
		/// ContextIdle priority delays the focus call until pending input and layout work has run,
		/// so focus returns after a move finishes.
		/// </summary>
		public void SetFocusAsync() => Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ContextIdle, new Action(() => paperTextBox.Focus()));

		public void Invalidate() => paperCanvas.InvalidateVisual();

		public void SetFocus() => paperTextBox.Focus();

		public void InitializeProperties() => CharSize = GetCharSize();

		/// <summary>
		/// Measures a five-character sample and divides its width by 5. This gives one cell width
		/// only when the font is monospaced. The height is the line height.
		/// </summary>
		private Size GetCharSize()
		{
			var ft = new FormattedText("Ws 2;", CultureInfo.CurrentCulture, FlowDirection.LeftToRight, new Typeface(paperTextBox.FontFamily, paperTextBox.FontStyle, paperTextBox.FontWeight, paperTextBox.FontStretch), paperTextBox.FontSize, Brushes.Black, new NumberSubstitution(), 1.0);
			var charSize = new Size((double)ft.Width / 5, (double)ft.Height);
			return charSize;
		}

		public void SetMargins()
		{
			LineStart = paperTextBox.GetCharacterIndexFromPoint(new Point(LeftMargin, 0), true);
			// The right margin is hit-tested at the control's Width property, so Width must be set
			// for LineEnd to be meaningful.
			LineEnd = paperTextBox.GetCharacterIndexFromPoint(new Point(Width - RightMargin, 0), true);
		}

		/// <summary>
		/// While margin release is on, the allowed span widens to the whole line, from column 0 to
		/// FullLineLength.
		/// </summary>
		private int GetMarginStartChar() => MarginRelease ? 0 : LineStart;
		private int GetMarginEndtChar() => MarginRelease ? FullLineLength : LineEnd;

		private int GetLineStart(int line)
		{
			if (line >= paperTextBox.LineCount)
				line = paperTextBox.LineCount - 1;
			else if (line < 0)
				line = 0;
			var start = paperTextBox.GetCharacterIndexFromLineIndex(line);
			return start;
		}

		private void MoveTab()
		{
			int index = SelectionCharStart;
			// FirstOrDefault returns 0 when no tab lies past the caret. The check below then fails
			// and the caret stays where it is.
			var tab = Tabs.FirstOrDefault(x => x > index); // return first tab 
			if (tab > index && tab < FullLineLength)
			{
				int pos = SelectionLineStart + tab;
				paperTextBox.SelectionStart = pos;
			}
		}

		public void SetTab()
		{
			// A caret at index 0 and a column past the line are ignored. A column already in the
			// list can be added again.
			if (SelectionStart < 1)
				return;
			var charStart = SelectionCharStart;
			if (charStart >= FullLineLength)
				return;

			Tabs.Add(charStart);
			Tabs.Sort();
		}

		public void ClearTabs() => Tabs.Clear();

		public void ClearPaper()
		{
			paperTextBox.Text = string.Empty;
			paperCanvas.TypeItems.Clear();
			paperCanvas.InvalidateVisual();
			// The control stays hidden until StartPaper makes it visible again.
			Visibility = Visibility.Hidden;
		}

		public void InitializePaper()
		{
			IsPaperLoading = true;
			try
			{
				ClearPaper();
				CharSize = GetCharSize();

				var text = string.Empty;
				while (CanAddChar())
				{
					paperTextBox.Text += " ";
					paperTextBox.SelectionStart = paperTextBox.Text.Length;
				}

				text = paperTextBox.Text;
				FullLineLength = text.Length;

				SetMargins();

				LineCount = 1;

				// Repeats the measured line, joined by newlines, while CanAddLine finds room for
				// another row. Every row then has FullLineLength cells.
				while (true)
				{
					paperTextBox.SelectionStart = paperTextBox.Text.Length;
					if (!CanAddLine()) break;
					LineCount++;
					paperTextBox.Text += Environment.NewLine;
					paperTextBox.Text += text;
				}

				_blankText = paperTextBox.Text;
			}
			finally
			{
				IsChanged = false;
				IsPaperLoading = false;
				// Runs even if measuring throws, so the loading flag is cleared and the paper is
				// shown either way.
				StartPaper();
			}
		}

		public void LoadPaper()
		{
			ClearPaper();
			if (string.IsNullOrEmpty(_blankText))
			{
				InitializePaper();
			}
			else
			{
				paperTextBox.Text = _blankText;
				StartPaper();
			}
		}

		public void LoadTyped(string text)
		{
			ClearPaper();
			if (string.IsNullOrEmpty(_blankText))
			{
				InitializePaper();
			}
			else
			{
				paperTextBox.Text = _blankText;
			}

			// Line endings are normalised so that a split on \n works. RemoveEmptyEntries drops
			// blank input lines, so they do not leave empty rows.
			text = text.Replace("\r\n", "\n").Replace("\r", "\n");
			var allLines = text.Split("\n".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);

			// split long lines
			int line = 0;
			foreach (var l in allLines)
			{
				if (line >= LineCount)
					break;

				// Input lines wider than the margins wrap into chunks. For example, with
				// LineLength 60 a 130-character line fills three rows with 60, 60 and 10
				// characters.
				var longLine = SplitString(l, LineLength);
				foreach (var ln in longLine)
				{
					int linePos = paperTextBox.GetCharacterIndexFromLineIndex(line);
					// Replaces exactly as many spaces as it writes, starting at the left margin,
					// so the line keeps its length and the grid stays aligned.
					paperTextBox.Select(linePos + LineStart, ln.Length);
					paperTextBox.SelectedText = ln;
					line++;
					// Once the sheet has no rows left, any remaining input is dropped.
					if (line >= LineCount)
						break;
				}
			}

			LoadCanvasText();
			StartPaper();
		}

		public List<string> SplitString(string text, int size)
		{
			if (string.IsNullOrEmpty(text) || size < 1)
				return null;

			// The chunk count is the ceiling of length divided by size, and the last chunk takes
			// the remainder. For example, 10 characters with size 4 give chunks of 4, 4 and 2.
			return Enumerable.Range(0, (text.Length + size - 1) / size).Select(i => text.Substring(i * size, Math.Min(size, text.Length - i * size))).ToList();
		}

		private void LoadCanvasText()
		{
			paperTextBox.SelectionStart = 0;
			// Builds canvas items for the non-whitespace characters found from index 1 onward.
			// They use the current ribbon brush and weight.
			for (int i = 1; i < paperTextBox.Text.Length; i++)
			{
				var t = paperTextBox.Text.Substring(i, 1);
				if (!string.IsNullOrWhiteSpace(t))
				{
					var rect = paperTextBox.GetRectFromCharacterIndex(i);
					var ti = new TypeItem
					{
						Index = i,
						Char = paperTextBox.Text.Substring(i, 1),
						Rect = rect,
						Typeface = new Typeface(FontFamily, FontStyle, FontWeight, FontStretch),
						Foreground = Foreground
					};
					paperCanvas.TypeItems.Add(ti);
				}
			}
			paperCanvas.InvalidateVisual();
		}

		public void StartPaper()
		{
			SetMargins();
			// Puts the caret at the left margin of the second row, line index 1.
			paperTextBox.SelectionStart = GetLineStart(1) + LineStart;
			Visibility = Visibility.Visible;
			paperTextBox.Focus();
		}

		public void RemovePaper() => ClearPaper();

		private bool CanAddChar()
		{
			var line = CurrentLine;
			var text = paperTextBox.GetLineText(line);
			text = text.TrimEnd('\r').TrimEnd('\n');
			var textLength = text.Length;
			var pos = GetLineStart(line) + textLength;
			var rect = paperTextBox.GetRectFromCharacterIndex(pos);
			// Estimates the line width from the character count as a second bound alongside the
			// measured caret X. A negative X means there is no usable layout and also stops the
			// loop.
			var linew = textLength * CharSize.Width + paperTextBox.Padding.Left;
			if ((rect.X > Width) || (linew > Width) || rect.X < 0)
				return false;

			return true;
		}

		private bool CanAddLine()
		{
			// A line can be added only while the caret sits on the last line.
			if (CurrentLine != paperTextBox.LineCount - 1)
				return false;

			var rect = paperTextBox.GetRectFromCharacterIndex(paperTextBox.SelectionStart);
			var yTop = paperTextBox.LineCount * CharSize.Height + paperTextBox.Padding.Top;
			var yPad = paperTextBox.Padding.Bottom + CharSize.Height;
			// Leaves room for one more row plus the bottom padding. For example, with ActualHeight
			// 400, row height 18 and zero padding the limit is 382: 21 lines give 378 and pass,
			// while 22 lines give 396 and stop.
			if ((rect.Y >= (paperTextBox.ActualHeight - yPad)) || (yTop > (paperTextBox.ActualHeight - yPad)) || rect.Y < 0)
				return false;

			return true;
		}

		/// <summary>
		/// Returns 1 when the key may act, 0 at the bell column five cells before the right margin,
		/// and -1 when blocked. The 0 case still lets typing proceed. For example, with a line
		/// start of 84 and LineEnd 70, endp is 154: the caret at 149 returns 0, 150 to 153 return
		/// 1, and 154 returns -1. Backspace checks only the left margin.
		/// </summary>
		private int CanType(Key key)
		{
			var line = CurrentLine;
			var start = GetLineStart(line);
			var startp = start + GetMarginStartChar();
			var endp = start + GetMarginEndtChar();
			if (key == Key.Back)
			{
				if (SelectionStart > startp)
					return 1;
			}
			else
			{
				if (SelectionStart == endp - 5) // SOUND BEFORE MARGIN
					return 0;

				if (SelectionStart < endp)
					return 1;
			}

			return -1;
		}

		public bool MoveUp(bool play = false)
		{
			try
			{
				var line = CurrentLine;
				if (line <= 0)
					return false;

				var start = GetLineStart(line);
				var offset = SelectionStart - start;
				var rect = SelectionStartRect;

				// The column offset is kept, and GetLineStart clamps the target row into range.
				start = GetLineStart(line - LineSpace);
				paperTextBox.SelectionStart = start + offset;

				return true;
			}
			finally
			{
				SetFocusAsync();
			}
		}

		public bool MoveDown(bool play = false)
		{
			try
			{
				var line = CurrentLine;
				// Refuses the move when fewer than LineSpace rows lie below the current line.
				if (line >= paperTextBox.LineCount - LineSpace)
					return false;

				var start = GetLineStart(line);
				var offset = SelectionStart - start;
				var rect = SelectionStartRect;

				start = GetLineStart(line + LineSpace);
				paperTextBox.SelectionStart = start + offset;

				return true;
			}
			finally
			{
				SetFocusAsync();
			}

		}

		public bool MoveLeft(bool play = false)
		{
			try
			{
				var line = CurrentLine;
				var start = GetLineStart(line);
				var start0 = start + GetMarginStartChar();
				if (SelectionStart > start0)
				{
					SelectionStart--;
					return true;
				}
				return false;
			}
			finally
			{
				SetFocusAsync();
			}
		}

		public bool MoveRight(bool play = false)
		{
			try
			{
				var line = CurrentLine;
				var start = GetLineStart(line);
				// The caret stops one cell before the right margin column, or one cell before the
				// end of the line under margin release.
				var end0 = start + GetMarginEndtChar() - 1;
				if (SelectionStart < end0)
				{
					SelectionStart++;
					return true;
				}

				return false;
			}
			finally
			{
				SetFocusAsync();
			}
		}

		private void RiseTypedEvent(TypeArgs e)
		{
			if (Typed != null)
				Typed(this, e);
		}

		/// <summary>
		/// Acts as a toggle: the first call turns margin release on and the next turns it off.
		/// </summary>
		public void SetMarginRelese()
		{
			if (!MarginRelease)
				MarginRelease = true;
			else
				ReleaseMarginRelease();
		}

		public void ReleaseMarginRelease()
		{
			if (MarginRelease)
				MarginRelease = false;
		}

		/// <summary>
		/// Runs before the text box applies the input, so Index and Rect describe the cell being
		/// typed into. Without typeover, a second item is added for the same cell, so glyphs
		/// overstrike as on a typewriter.
		/// </summary>
		private void PaperTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
		{
			var item = new TypeItem
			{
				Index = paperTextBox.SelectionStart,
				Char = e.Text,
				Rect = SelectionStartRect,
				Typeface = new Typeface(FontFamily, FontStyle, FontWeight, FontStretch),
				Foreground = Foreground
			};

			if (IsTypeoverOn)
			{
				// buscar
				var ti = paperCanvas.TypeItems.FirstOrDefault(x => x.Index == paperTextBox.SelectionStart);
				if (ti != null)
					ti.Char = item.Char;
				else
					paperCanvas.TypeItems.Add(item);
			}
			else
			{
				paperCanvas.TypeItems.Add(item);
			}

			paperCanvas.InvalidateVisual();
		}

		private void PaperTextBox_SelectionChanged(object sender, RoutedEventArgs e)
		{
		}

		private void PaperTextBox_PreviewKeyDown(object sender, KeyEventArgs e)
		{

			// Swallows repeats until the matching key up clears the flag.
			if (_keyDown)
			{
				e.Handled = true;
				return;
			}

			var CanTy = CanType(e.Key);
			// Blocked keys and the listed navigation keys never reach the text box. They are only
			// reported through Typed with IsDown.
			if (CanTy == -1
				|| e.Key == Key.Return
				|| e.Key == Key.Down
				|| e.Key == Key.Up
				|| e.Key == Key.Left
				|| e.Key == Key.Right
				|| e.Key == Key.Delete
				|| e.Key == Key.PageDown
				|| e.Key == Key.PageUp
				|| e.Key == Key.Home
				|| e.Key == Key.End
				|| e.Key == Key.Escape)
			{
				if (e.Key == Key.Escape)
				{
					SetMarginRelese();
				}
				RiseTypedEvent(new TypeArgs { Key = e.Key, IsDown = true });
				e.Handled = true;
				return;
			}

			// act key down to prevent multiple process at key up 
			if (e.Key != Key.LeftShift
				&& e.Key != Key.RightShift
				&& e.Key != Key.LeftAlt
				&& e.Key != Key.RightAlt
				&& e.Key != Key.System
				&& e.Key != Key.LeftCtrl
				&& e.Key != Key.RightCtrl
				)
			{
				_keyDown = true;
			}

			var play = false;
			if (CanTy == 0)
			{
				play = true;
			}

			// Modifier keys raise no key-down event and do not set _keyDown, so they produce no
			// key-up event either.
			if (e.Key == Key.Space || e.Key == Key.Tab || e.Key == Key.Back || e.Key == Key.CapsLock)
			{
				RiseTypedEvent(new TypeArgs { Key = e.Key, IsDown = true, IsPress = true, IsBell = play });
			}
			else if (e.Key != Key.LeftShift && e.Key != Key.RightShift && e.Key != Key.LeftAlt
				&& e.Key != Key.RightAlt
				&& e.Key != Key.System
				&& e.Key != Key.LeftCtrl
				&& e.Key != Key.RightCtrl)
			{
				RiseTypedEvent(new TypeArgs { Key = e.Key, IsDown = true, IsHit = true, IsPress = true, IsBell = play });
			}

			// Space, Tab and Back only move the caret, so the cells under it are left unchanged.
			if (e.Key == Key.Space)
			{
				SelectionStart++;
				e.Handled = true;
				return;
			}

			if (e.Key == Key.Tab)
			{
				MoveTab();
				e.Handled = true;
				return;
			}

			if (e.Key == Key.Back)
			{
				MoveLeft(false);
				e.Handled = true;
				return;
			}

			// char selection
			if (SelectionStart < Text.Length)
			{
				// A stencil ribbon skips the cell without changing the text.
				if (RibbonType == RibbonTypes.Stencil)
				{
					paperTextBox.SelectionStart++;
					e.Handled = true;
					return;
				}
				else
				{
					// Selecting the cell makes the following text input replace one space instead
					// of inserting, so the line does not grow and the grid does not shift.
					paperTextBox.Select(paperTextBox.SelectionStart, 1);
				}
			}
			else
			{
				if (RibbonType == RibbonTypes.Stencil)
				{
					paperTextBox.SelectionStart++;
					e.Handled = true;
				}
			}
		}

		private void PaperTextBox_PreviewKeyUp(object sender, KeyEventArgs e)
		{
			if (_keyDown)
			{
				_keyDown = false;
				var capsOn = false;
				// On key up the Down flag is clear, so Toggled alone means Caps Lock was just
				// switched on.
				if (e.Key == Key.CapsLock && Keyboard.GetKeyStates(Key.CapsLock) == KeyStates.Toggled)
				{
					capsOn = true;
				}
				RiseTypedEvent(new TypeArgs { Key = e.Key, IsUp = true, IsCapsOn = capsOn });
			}
		}

		private void PaperTextBox_PreviewMouseDown(object sender, MouseButtonEventArgs e)
		{
			// With whiteout on, a click adds a white copy of the clicked glyph over it.
			if (IsWhiteOutOn)
			{
				var index = paperTextBox.GetCharacterIndexFromPoint(e.GetPosition(paperTextBox), true);
				if (index < 0 || index >= paperTextBox.Text.Length)
					return;

				var rect = paperTextBox.GetRectFromCharacterIndex(index);
				var ch = paperTextBox.Text.Substring(index, 1);
				// Clicks on a space are ignored.
				if (string.IsNullOrWhiteSpace(ch))
				{
					e.Handled = true;
					return;
				}

				var item = new TypeItem
				{
					Char = ch,
					Rect = rect,
					Typeface = new Typeface(FontFamily, FontStyle, FontWeight, FontStretch),
					Foreground = Brushes.White
				};

				paperCanvas.TypeItems.Add(item);
				paperCanvas.InvalidateVisual();
			}

			// Every mouse down is marked handled, so clicks never move the caret.
			e.Handled = true;
		}

		private void UserControl_GotFocus(object sender, RoutedEventArgs e)
		{
			// Forwards focus to the inner text box.
			SetFocus();
		}
	}
}

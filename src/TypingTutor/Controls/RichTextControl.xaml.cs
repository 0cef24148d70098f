/*
 * Wraps a Windows Forms RichTextBox (RTFBox) so WPF code can edit and style rich text through it.
 * WPF dependency properties for back color, fore color and scroll bars push each new value into
 * the box from their change callbacks, and GetColor converts between WPF and System.Drawing colors
 * in both directions. Most other properties, methods and events forward straight to the box, while
 * the font-style setters build a new Font because Font objects are immutable. CopyFormat and
 * PasteFormat form a one-shot format painter: CopyFormat captures a font and colors, and the next
 * mouse-up applies them to the selection and clears them.
 */
using System;
using System.Drawing;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Media;
using Forms = System.Windows.Forms;
using Color = System.Windows.Media.Color;
using FontStyle = System.Drawing.FontStyle;
using HorizontalAlignment = System.Windows.Forms.HorizontalAlignment;

namespace TypingTutor.Controls;

/// <summary>
/// Interaction logic for RichTextControl.xaml
/// </summary>
public partial class RichTextControl
{
    /// <summary>
    /// Inside the class the names FontStyle and HorizontalAlignment find the inherited WPF
    /// properties before the file's aliases; these point them at the values the aliases name.
    /// </summary>
    private new static class FontStyle
    {
        /// <summary>
        /// Mirror the System.Drawing.FontStyle values so the Font constructors below can combine
        /// them with |, for example Bold | Italic.
        /// </summary>
        public const System.Drawing.FontStyle Regular = System.Drawing.FontStyle.Regular, Bold = System.Drawing.FontStyle.Bold,
            Italic = System.Drawing.FontStyle.Italic, Underline = System.Drawing.FontStyle.Underline;
    }

    /// <summary>
    /// Used by the three Selection*Align properties for their comparisons and assignments against
    /// SelectionAlignment.
    /// </summary>
    private new static class HorizontalAlignment
    {
        public const Forms.HorizontalAlignment Left = Forms.HorizontalAlignment.Left, Center = Forms.HorizontalAlignment.Center,
            Right = Forms.HorizontalAlignment.Right;
    }

    #region Properties

    /// <summary>
    /// Font captured by CopyFormat. A non-null value means a format paste is pending, and
    /// PasteFormat sets it back to null, so one CopyFormat feeds at most one paste.
    /// </summary>
    private Font _copyFont;
    /// <summary>
    /// Text color captured along with _copyFont. After a paste it is reset to the box's ForeColor.
    /// </summary>
    private System.Drawing.Color _copyForeColor;
    /// <summary>
    /// Highlight color captured along with _copyFont. After a paste it is reset to the box's
    /// BackColor.
    /// </summary>
    private System.Drawing.Color _copyBackColor;

    /// <summary>
    /// HideSelection = false keeps the selection highlighted while focus is elsewhere, such as on a
    /// toolbar button. AcceptsTab makes Tab insert a tab character instead of moving focus. White
    /// is set here because the BackColor callback does not run for the property's default value.
    /// </summary>
    public RichTextControl()
    {
        InitializeComponent();
        RTFBox.HideSelection = false;
        RTFBox.AcceptsTab = true;
        RTFBox.BackColor = GetColor(Colors.White);
    }

    /// <summary>
    /// Defaults to white and binds two-way by default. OnBackColorChanged forwards each later value
    /// to the hosted box.
    /// </summary>
    public static readonly DependencyProperty BackColorProperty =
        DependencyProperty.Register(nameof(BackColor), typeof(Color), typeof(RichTextControl),
            new FrameworkPropertyMetadata(Colors.White, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                OnBackColorChanged));

    public Color BackColor
    {
        get => (Color)GetValue(BackColorProperty);
        set => SetValue(BackColorProperty, value);
    }

    /// <summary>
    /// Converts the WPF color with GetColor for the box. It also paints the WPF Background with the
    /// same color, so any area of the host the box does not cover matches it.
    /// </summary>
    private static void OnBackColorChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
    {
        if (e.NewValue == null) return;
        var backColor = (Color)e.NewValue;
        var richTextControl = obj as RichTextControl;
        if (richTextControl != null) richTextControl.RTFBox.BackColor = richTextControl.GetColor(backColor);
        richTextControl.Background = new SolidColorBrush(backColor);
    }

    /// <summary>
    /// The default of white is never pushed, because the callback only runs when the value changes.
    /// The box keeps its own text color until a value is assigned.
    /// </summary>
    public static readonly DependencyProperty ForeColorProperty =
        DependencyProperty.Register(nameof(ForeColor), typeof(Color), typeof(RichTextControl),
            new FrameworkPropertyMetadata(Colors.White, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                OnForeColorChanged));

    public Color ForeColor
    {
        get => (Color)GetValue(ForeColorProperty);
        set => SetValue(ForeColorProperty, value);
    }

    /// <summary>
    /// Converts the new WPF color to System.Drawing and sets it as the whole box's ForeColor.
    /// Per-selection colors are handled by SelectionColor.
    /// </summary>
    private static void OnForeColorChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
    {
        if (e.NewValue == null) return;
        var foreColor = (Color)e.NewValue;
        var richTextControl = obj as RichTextControl;
        if (richTextControl != null) richTextControl.RTFBox.ForeColor = richTextControl.GetColor(foreColor);
    }

    /// <summary>
    /// The default None is never forwarded, so the box keeps its own scroll-bar setting until a
    /// value is assigned.
    /// </summary>
    public static readonly DependencyProperty ScrollBarsProperty =
        DependencyProperty.Register(nameof(ScrollBars), typeof(RichTextBoxScrollBars), typeof(RichTextControl),
            new FrameworkPropertyMetadata(RichTextBoxScrollBars.None, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                OnScrollBarsChanged));

    public RichTextBoxScrollBars ScrollBars
    {
        get => (RichTextBoxScrollBars)GetValue(ScrollBarsProperty);
        set => SetValue(ScrollBarsProperty, value);
    }

    private static void OnScrollBarsChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
    {
        if (e.NewValue == null) return;
        var scrollBars = (RichTextBoxScrollBars)e.NewValue;
        ((RichTextControl)obj).RTFBox.ScrollBars = scrollBars;
    }
    /// <summary>
    /// Gives callers the inner RichTextBox for members this wrapper does not forward.
    /// </summary>
    public RichTextBox RTFControl => RTFBox;

    public string Text
    {
        get => RTFBox.Text;
        // Normalizes line endings to "\n". "\r\n" must be replaced before a lone "\r", otherwise
        // each "\r\n" would become "\n\n". For example, "a\r\nb\rc" becomes "a\nb\nc".
        set => RTFBox.Text = value.Replace("\r\n", "\n")
            .Replace("\r", "\n");
    }

    public string Rtf
    {
        get => RTFBox.Rtf;
        set => RTFBox.Rtf = value;
    }


    public bool ReadOnly
    {
        get => RTFBox.ReadOnly;
        set => RTFBox.ReadOnly = value;
    }

    public bool ShortcutsEnabled
    {
        get => RTFBox.ShortcutsEnabled;
        set => RTFBox.ShortcutsEnabled = value;
    }

    /// <summary>
    /// Reads and writes the whole box's font family. The setter builds a new Font that keeps the
    /// current size and style.
    /// </summary>
    public string FontFamily
    {
        get => RTFBox.Font.FontFamily.Name;
        set => RTFBox.Font = new Font(value, RTFBox.Font.Size, RTFBox.Font.Style);
    }

    public double FontSize
    {
        // Font.Size is a float, so the getter widens it to double and the setter narrows the value
        // back to float.
        get => Convert.ToDouble(RTFBox.Font.Size);
        set => RTFBox.Font = new Font(RTFBox.Font.FontFamily, (float)value, RTFBox.Font.Style);
    }

    /// <summary>
    /// The setter rebuilds the box-wide Font and carries over only the Italic and Underline flags
    /// while adding or removing Bold. For example, an Italic|Underline font with value true becomes
    /// Bold|Italic|Underline.
    /// </summary>
    public bool FontBold
    {
        get => RTFBox.Font.Bold;
        set
        {
            if (value)
            {
                if (RTFBox.Font.Underline && RTFBox.Font.Italic)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Bold | FontStyle.Italic | FontStyle.Underline);
                else if (RTFBox.Font.Underline)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Bold | FontStyle.Underline);
                else if (RTFBox.Font.Italic)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Bold | FontStyle.Italic);
                else RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                    RTFBox.Font.Size, FontStyle.Bold);
            }
            else
            {
                // The final branch passes no style, which gives a Regular font.
                if (RTFBox.Font.Underline && RTFBox.Font.Italic)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Italic | FontStyle.Underline);
                else if (RTFBox.Font.Underline)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Underline);
                else if (RTFBox.Font.Italic)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Italic);
                else RTFBox.Font = new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size);
            }
        }
    }

    /// <summary>
    /// Same pattern as FontBold, but Italic is toggled while Bold and Underline are carried over.
    /// </summary>
    public bool FontItalic
    {
        get => RTFBox.Font.Italic;
        set
        {
            if (value)
            {
                if (RTFBox.Font.Underline && RTFBox.Font.Bold)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Bold | FontStyle.Italic | FontStyle.Underline);
                else if (RTFBox.Font.Underline)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Italic | FontStyle.Underline);
                else if (RTFBox.Font.Bold)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Bold | FontStyle.Italic);
                else RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                    RTFBox.Font.Size, FontStyle.Italic);
            }
            else
            {
                if (RTFBox.Font.Underline && RTFBox.Font.Bold)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Bold | FontStyle.Underline);
                else if (RTFBox.Font.Underline)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Underline);
                else if (RTFBox.Font.Bold)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, FontStyle.Bold);
                else RTFBox.Font = new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size);
            }
        }
    }

    /// <summary>
    /// Same pattern as FontBold, but Underline is toggled while Bold and Italic are carried over.
    /// </summary>
    public bool FontUnderline
    {
        get => RTFBox.Font.Underline;
        set
        {
            if (value)
            {
                if (RTFBox.Font.Bold && RTFBox.Font.Italic)
                    RTFBox.Font =
                        new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size,
                            FontStyle.Bold | FontStyle.Italic | FontStyle.Underline);
                else if (RTFBox.Font.Bold)
                    RTFBox.Font =
                        new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, FontStyle.Bold | FontStyle.Underline);
                else if (RTFBox.Font.Italic)
                    RTFBox.Font =
                        new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, FontStyle.Italic | FontStyle.Underline);
                else RTFBox.Font = new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, FontStyle.Underline);
            }
            else
            {
                if (RTFBox.Font.Bold && RTFBox.Font.Italic)
                    RTFBox.Font =
                        new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, FontStyle.Italic | FontStyle.Bold);
                else if (RTFBox.Font.Bold)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, FontStyle.Bold);
                else if (RTFBox.Font.Italic)
                    RTFBox.Font = new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, FontStyle.Italic);
                else RTFBox.Font = new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size);
            }
        }
    }

    public int SelectionStart
    {
        get => RTFBox.SelectionStart;
        set => RTFBox.SelectionStart = value;
    }

    /// <summary>
    /// Assigning replaces the selected text, or inserts at the caret when nothing is selected.
    /// </summary>
    public string SelectedText
    {
        get => RTFBox.SelectedText;
        set
        {
            if (RTFBox.SelectedText != null)
                RTFBox.SelectedText = value;
        }
    }

    public int SelectionLength
    {
        get => RTFBox.SelectionLength;
        set => RTFBox.SelectionLength = value;
    }

    /// <summary>
    /// Converts with GetColor on both get and set, so callers only ever see WPF colors.
    /// </summary>
    public Color SelectionBackColor
    {
        get => GetColor(RTFBox.SelectionBackColor);
        set => RTFBox.SelectionBackColor = GetColor(value);
    }

    public Color SelectionColor
    {
        get => GetColor(RTFBox.SelectionColor);
        set => RTFBox.SelectionColor = GetColor(value);
    }

    /// <summary>
    /// The Windows Forms default control back color, converted to a WPF color.
    /// </summary>
    public Color DefaultBackColor => GetColor(Forms.Control.DefaultBackColor);

    /// <summary>
    /// Resets the selection's highlight to the Windows Forms default back color, not to this
    /// control's BackColor.
    /// </summary>
    public void RemoveBackColor()
    {
        RTFBox.SelectionBackColor = Forms.Control.DefaultBackColor;
    }

    /// <summary>
    /// Resets the selection's text to the Windows Forms default fore color, not to this control's
    /// ForeColor.
    /// </summary>
    public void RemoveForeColor()
    {
        RTFBox.SelectionColor = Forms.Control.DefaultForeColor;
    }

    /// <summary>
    /// SelectionFont is null when the selection spans more than one font. In that case the getter
    /// reports "Arial", and the setter uses the box font's size and style, giving the whole
    /// selection one uniform size and style.
    /// </summary>
    public string SelectionFontFamily
    {
        get
        {
            if (RTFBox.SelectionFont != null) return RTFBox.SelectionFont.FontFamily.Name;
            return "Arial";
        }
        set
        {
            if (RTFBox.SelectionFont != null)
                RTFBox.SelectionFont =
                    new Font(value, RTFBox.SelectionFont.Size, RTFBox.SelectionFont.Style);
            else
                RTFBox.SelectionFont = new Font(value, RTFBox.Font.Size, RTFBox.Font.Style);
        }
    }

    /// <summary>
    /// For a selection with mixed fonts, the getter reports the box font's size. The setter keeps
    /// the box font's family and style for the new font.
    /// </summary>
    public double SelectionFontSize
    {
        get
        {
            if (RTFBox.SelectionFont != null) return Convert.ToDouble(RTFBox.SelectionFont.Size);
            return Convert.ToDouble(RTFBox.Font.Size);
        }
        set
        {
            if (RTFBox.SelectionFont != null)
                RTFBox.SelectionFont =
                    new Font(RTFBox.SelectionFont.FontFamily, (float)value, RTFBox.SelectionFont.Style);
            else
                RTFBox.SelectionFont =
                    new Font(RTFBox.Font.FontFamily, (float)value, RTFBox.Font.Style);
        }
    }

    /// <summary>
    /// Turns bullets on or off for the paragraphs that the selection touches.
    /// </summary>
    public bool Bullet
    {
        get => RTFBox.SelectionBullet;
        set => RTFBox.SelectionBullet = value;
    }

    /// <summary>
    /// The getter returns true for a bold selection font. Otherwise it falls back to the whole
    /// box's Bold flag, so a selection with mixed fonts reports the box's setting.
    /// </summary>
    public bool SelectionFontBold
    {
        get
        {
            if (RTFBox.SelectionFont != null && RTFBox.SelectionFont.Bold) return true;
            return RTFBox.Font.Bold;
        }
        set
        {
            // The style starts as Regular or Bold and is ORed with whichever Italic and Underline
            // flags already apply. For example, value false on a Bold|Underline selection gives
            // Regular|Underline, which is Underline.
            var fontStyle = FontStyle.Regular;
            if (value) fontStyle = FontStyle.Bold;
            if (RTFBox.SelectionFont != null)
            {
                if (RTFBox.SelectionFont.Underline && RTFBox.SelectionFont.Italic)
                    RTFBox.SelectionFont = new Font(RTFBox.SelectionFont.FontFamily,
                        RTFBox.SelectionFont.Size, fontStyle | FontStyle.Italic | FontStyle.Underline);
                else if (RTFBox.SelectionFont.Underline)
                    RTFBox.SelectionFont = new Font(RTFBox.SelectionFont.FontFamily,
                        RTFBox.SelectionFont.Size, fontStyle | FontStyle.Underline);
                else if (RTFBox.SelectionFont.Italic)
                    RTFBox.SelectionFont =
                        new Font(RTFBox.SelectionFont.FontFamily, RTFBox.SelectionFont.Size, fontStyle | FontStyle.Italic);
                else RTFBox.SelectionFont =
                    new Font(RTFBox.SelectionFont.FontFamily, RTFBox.SelectionFont.Size, fontStyle);
            }
            else
            {
                // With mixed fonts there is no selection font to copy, so the family, size and
                // remaining flags come from the box's Font and the whole selection takes that
                // font.
                if (RTFBox.Font.Underline && RTFBox.Font.Italic)
                    RTFBox.SelectionFont =
                        new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, fontStyle | FontStyle.Italic | FontStyle.Underline);
                else if (RTFBox.Font.Underline)
                    RTFBox.SelectionFont = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, fontStyle | FontStyle.Underline);
                else if (RTFBox.Font.Italic)
                    RTFBox.SelectionFont =
                        new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, fontStyle | FontStyle.Italic);
                else RTFBox.SelectionFont = new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, fontStyle);
            }
        }
    }

    /// <summary>
    /// Unlike SelectionFontBold, the getter returns false when SelectionFont is null rather than
    /// consulting the box font.
    /// </summary>
    public bool SelectionFontItalic
    {
        get
        {
            if (RTFBox.SelectionFont != null && RTFBox.SelectionFont.Italic) return true;
            return false;
        }
        set
        {
            // The style starts as Regular or Italic and is combined with the existing Bold and
            // Underline flags, as in SelectionFontBold.
            var fontStyle = FontStyle.Regular;
            if (value) fontStyle = FontStyle.Italic;
            if (RTFBox.SelectionFont != null)
            {
                if (RTFBox.SelectionFont.Underline && RTFBox.SelectionFont.Bold)
                    RTFBox.SelectionFont = new Font(RTFBox.SelectionFont.FontFamily,
                        RTFBox.SelectionFont.Size, fontStyle | FontStyle.Bold | FontStyle.Underline);
                else if (RTFBox.SelectionFont.Underline)
                    RTFBox.SelectionFont = new Font(RTFBox.SelectionFont.FontFamily,
                        RTFBox.SelectionFont.Size, fontStyle | FontStyle.Underline);
                else if (RTFBox.SelectionFont.Bold)
                    RTFBox.SelectionFont =
                        new Font(RTFBox.SelectionFont.FontFamily, RTFBox.SelectionFont.Size, fontStyle | FontStyle.Bold);
                else RTFBox.SelectionFont =
                    new Font(RTFBox.SelectionFont.FontFamily, RTFBox.SelectionFont.Size, fontStyle);
            }
            else
            {
                if (RTFBox.Font.Underline && RTFBox.Font.Bold)
                    RTFBox.SelectionFont = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, fontStyle | FontStyle.Bold | FontStyle.Underline);
                else if (RTFBox.Font.Underline)
                    RTFBox.SelectionFont = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, fontStyle | FontStyle.Underline);
                else if (RTFBox.Font.Bold)
                    RTFBox.SelectionFont =
                        new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, fontStyle | FontStyle.Bold);
                else RTFBox.SelectionFont = new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, fontStyle);
            }
        }
    }

    /// <summary>
    /// The getter returns false for a selection with mixed fonts. The setter combines Regular or
    /// Underline with the existing Bold and Italic flags.
    /// </summary>
    public bool SelectionFontUnderline
    {
        get
        {
            if (RTFBox.SelectionFont != null && RTFBox.SelectionFont.Underline) return true;
            return false;
        }
        set
        {
            var fontStyle = FontStyle.Regular;
            if (value) fontStyle = FontStyle.Underline;
            if (RTFBox.SelectionFont != null)
            {
                if (RTFBox.SelectionFont.Bold && RTFBox.SelectionFont.Italic)
                    RTFBox.SelectionFont = new Font(RTFBox.SelectionFont.FontFamily,
                        RTFBox.SelectionFont.Size, fontStyle | FontStyle.Bold | FontStyle.Italic);
                else if (RTFBox.SelectionFont.Bold)
                    RTFBox.SelectionFont =
                        new Font(RTFBox.SelectionFont.FontFamily, RTFBox.SelectionFont.Size, fontStyle | FontStyle.Bold);
                else if (RTFBox.SelectionFont.Italic)
                    RTFBox.SelectionFont = new Font(RTFBox.SelectionFont.FontFamily,
                        RTFBox.SelectionFont.Size, fontStyle | FontStyle.Italic);
                else RTFBox.SelectionFont =
                    new Font(RTFBox.SelectionFont.FontFamily, RTFBox.SelectionFont.Size, fontStyle);
            }
            else
            {
                if (RTFBox.Font.Bold && RTFBox.Font.Italic)
                    RTFBox.SelectionFont = new Font(RTFBox.Font.FontFamily,
                        RTFBox.Font.Size, fontStyle | FontStyle.Bold | FontStyle.Italic);
                else if (RTFBox.Font.Bold)
                    RTFBox.SelectionFont =
                        new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, fontStyle | FontStyle.Bold);
                else if (RTFBox.Font.Italic)
                    RTFBox.SelectionFont =
                        new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, fontStyle | FontStyle.Italic);
                else RTFBox.SelectionFont = new Font(RTFBox.Font.FontFamily, RTFBox.Font.Size, fontStyle);
            }
        }
    }

    /// <summary>
    /// Setting false does nothing. The alignment only changes when some alignment property is set
    /// to true.
    /// </summary>
    public bool SelectionLeftAlign
    {
        get => RTFBox.SelectionAlignment == HorizontalAlignment.Left;
        set
        {
            if (value) RTFBox.SelectionAlignment = HorizontalAlignment.Left;
        }
    }

    /// <summary>
    /// Setting true centers the selected paragraphs, and setting false leaves the alignment as it
    /// is.
    /// </summary>
    public bool SelectionCenterAlign
    {
        get => RTFBox.SelectionAlignment == HorizontalAlignment.Center;
        set
        {
            if (value)
                RTFBox.SelectionAlignment = HorizontalAlignment.Center;
            else if (RTFBox.SelectionAlignment == HorizontalAlignment.Left)
                RTFBox.SelectionAlignment = HorizontalAlignment.Left;
        }
    }

    /// <summary>
    /// Setting true right-aligns the selected paragraphs, and setting false leaves the alignment as
    /// it is.
    /// </summary>
    public bool SelectionRightAlign
    {
        get => RTFBox.SelectionAlignment == HorizontalAlignment.Right;
        set
        {
            if (value)
                RTFBox.SelectionAlignment = HorizontalAlignment.Right;
            else if (RTFBox.SelectionAlignment == HorizontalAlignment.Left)
                RTFBox.SelectionAlignment = HorizontalAlignment.Left;
        }
    }

    #endregion

    #region Events

    /// <summary>
    /// Handlers attach directly to the inner box, so the sender is the RichTextBox and the
    /// arguments are Windows Forms key arguments.
    /// </summary>
    public event KeyEventHandler KeyUp
    {
        add => RTFBox.KeyUp += value;
        remove => RTFBox.KeyUp -= value;
    }

    public event KeyEventHandler KeyDown
    {
        add => RTFBox.KeyDown += value;
        remove => RTFBox.KeyDown -= value;
    }

    public event KeyPressEventHandler KeyPress
    {
        add => RTFBox.KeyPress += value;
        remove => RTFBox.KeyPress -= value;
    }

    /// <summary>
    /// Forwards the inner box's TextChanged event, so the sender is the RichTextBox.
    /// </summary>
    public event EventHandler TextChanged
    {
        add => RTFBox.TextChanged += value;
        remove => RTFBox.TextChanged -= value;
    }

    /// <summary>
    /// Forwards the inner box's SelectionChanged event, which fires on caret moves as well as
    /// selection changes.
    /// </summary>
    public event EventHandler SelectionChanged
    {
        add => RTFBox.SelectionChanged += value;
        remove => RTFBox.SelectionChanged -= value;
    }

    #endregion

    #region Methods

    /// <summary>
    /// Inserts the image through the clipboard. The image file is placed on the clipboard and then
    /// pasted at the caret, replacing any selection and overwriting whatever the clipboard held
    /// before. Focus then returns to the box.
    /// </summary>
    public void InsertImage(string fileName)
    {
        Forms.Clipboard.SetImage(System.Drawing.Image.FromFile(fileName));
        RTFBox.Paste();
        RTFBox.Focus();
    }

    /// <summary>
    /// Focuses the WPF host first and then the hosted box, so that keystrokes reach the
    /// RichTextBox.
    /// </summary>
    public new void Focus()
    {
        base.Focus();
        RTFBox.Focus();
    }

    /// <summary>
    /// Makes the host unfocusable and the box read-only. Nothing in this class reverses either
    /// change.
    /// </summary>
    public void NoFocus()
    {
        Focusable = false;
        RTFBox.ReadOnly = true;
    }

    /// <summary>
    /// Repaints only the hosted box. The layout and size handlers below call this method.
    /// </summary>
    public new void Refresh()
    {
        RTFBox.Refresh();
    }

    /// <summary>
    /// If the selection has a single font, its font and colors are captured. If SelectionFont is
    /// null because the selection spans mixed fonts, the whole box's font and colors are captured
    /// instead.
    /// </summary>
    public void CopyFormat()
    {
        if (RTFBox.SelectionFont != null)
        {
            _copyFont = RTFBox.SelectionFont;
            _copyForeColor = RTFBox.SelectionColor;
            _copyBackColor = RTFBox.SelectionBackColor;
        }
        else
        {
            _copyFont = RTFBox.Font;
            _copyForeColor = RTFBox.ForeColor;
            _copyBackColor = RTFBox.BackColor;
        }
    }

    /// <summary>
    /// Runs on every mouse-up but acts only while a captured font is pending. The format is applied
    /// only if the mouse-up leaves a non-empty selection, yet the pending state is cleared either
    /// way, so a plain click without selecting cancels the paste.
    /// </summary>
    public void PasteFormat()
    {
        if (_copyFont != null)
        {
            if (RTFBox.SelectionLength > 0)
            {
                RTFBox.SelectionFont = _copyFont;
                RTFBox.SelectionColor = _copyForeColor;
                RTFBox.SelectionBackColor = _copyBackColor;
            }

            _copyFont = null;
            _copyForeColor = RTFBox.ForeColor;
            _copyBackColor = RTFBox.BackColor;
        }
    }

    #endregion

    #region Public Methods

    /// <summary>
    /// start and length are character positions in the box's text, passed straight to
    /// RichTextBox.Select.
    /// </summary>
    public void Select(int start, int length)
    {
        RTFBox.Select(start, length);
    }

    public void SelectAll()
    {
        RTFBox.SelectAll();
    }

    public void Clear()
    {
        RTFBox.Clear();
    }

    public void Cut()
    {
        RTFBox.Cut();
    }

    public void Copy()
    {
        RTFBox.Copy();
    }

    public void Paste()
    {
        RTFBox.Paste();
    }

    /// <summary>
    /// Each step adds 8 to SelectionIndent, which the RichTextBox measures in pixels.
    /// </summary>
    public void Indent()
    {
        RTFBox.SelectionIndent += 8;
    }

    /// <summary>
    /// Steps back by 8 but never goes below zero. For example, an indent of 16 becomes 8, and an
    /// indent of 5 becomes 0 rather than -3.
    /// </summary>
    public void UnIndent()
    {
        if (RTFBox.SelectionIndent > 8)
            RTFBox.SelectionIndent -= 8;
        else
            RTFBox.SelectionIndent = 0;
    }

    public void Undo()
    {
        RTFBox.Undo();
    }

    public void Redo()
    {
        RTFBox.Redo();
    }

    #endregion

    #region Color Methods

    /// <summary>
    /// Copies the alpha, red, green and blue channels one by one. Together with the overload below,
    /// a round trip between the two color types loses nothing.
    /// </summary>
    public Color GetColor(System.Drawing.Color color)
    {
        return Color.FromArgb(color.A, color.R, color.G, color.B);
    }

    /// <summary>
    /// The reverse conversion, from a WPF color to a System.Drawing color, used when pushing colors
    /// into the box.
    /// </summary>
    public System.Drawing.Color GetColor(Color color)
    {
        return System.Drawing.Color.FromArgb(color.A, color.R, color.G, color.B);
    }

    #endregion

    /// <summary>
    /// Repaints the hosted box each time this handler runs after a WPF layout pass.
    /// </summary>
    private void RichTextControl_LayoutUpdated(object sender, EventArgs e)
    {
        Refresh();
    }

    /// <summary>
    /// Repaints the hosted box whenever the control's size changes.
    /// </summary>
    private void RichTextControl_SizeChanged(object sender, SizeChangedEventArgs e)
    {
        Refresh();
    }

    /// <summary>
    /// A mouse-up ends a selection drag, so any pending copied format is applied to the text just
    /// selected.
    /// </summary>
    private void RTFBox_MouseUp(object sender, MouseEventArgs e)
    {
        PasteFormat();
    }
}

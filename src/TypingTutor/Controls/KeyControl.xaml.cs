/*
 * A WPF user control for one key of an on-screen keyboard that can be styled, highlighted, laid
 * out, selected and stored as XML. Its geometry is kept twice: as absolute Width, Height and
 * Margin, and as percentages of the parent's size, so RePosition can rebuild the absolute layout
 * after the parent is resized. Mouse input on the key button and on four edge handles is raised
 * again as the control's own events for a host to act on, and Select and Deselect show or hide
 * those handles. GetXml writes a key element; SetXml reads one back and also needs left, width,
 * top and height elements, which GetXml does not write.
 */
namespace TypingTutor.Controls {

  using System;
  using System.Globalization;
  using System.Windows;
  using System.Windows.Controls;
  using System.Windows.Media;
  using System.Windows.Media.Imaging;
  using System.Xml;

  public partial class KeyControl : UserControl, IComparable {

    #region Events

    // Normal
    public event RoutedEventHandler MouseClick;
    /// <summary>
    /// These hide the inherited UIElement events with `new`, so only subscribers holding a
    /// KeyControl reference get the preview events raised again by the KeyButton handlers below;
    /// subscribing through a UIElement reference attaches to the base routed event instead.
    /// </summary>
    public new event System.Windows.Input.MouseButtonEventHandler MouseDown;
    public new event System.Windows.Input.MouseEventHandler MouseMove;
    public new event System.Windows.Input.MouseButtonEventHandler MouseUp;

    // selection
    public event System.Windows.Input.MouseButtonEventHandler LeftDown;
    /// <summary>
    /// The Left events pass on the original sender, the handle element, while the Top, Right and
    /// Bottom events pass this control as sender.
    /// </summary>
    public event System.Windows.Input.MouseEventHandler LeftMove;
    public event System.Windows.Input.MouseButtonEventHandler LeftUp;
    public event System.Windows.Input.MouseButtonEventHandler TopDown;
    public event System.Windows.Input.MouseEventHandler TopMove;
    public event System.Windows.Input.MouseButtonEventHandler TopUp;
    public event System.Windows.Input.MouseButtonEventHandler RightDown;
    public event System.Windows.Input.MouseEventHandler RightMove;
    public event System.Windows.Input.MouseButtonEventHandler RightUp;
    public event System.Windows.Input.MouseButtonEventHandler BottomDown;
    public event System.Windows.Input.MouseEventHandler BottomMove;
    public event System.Windows.Input.MouseButtonEventHandler BottomUp;

    #endregion

    #region Private fields

    bool _designMode;
    int _id;
    /// <summary>
    /// Text, KeyName, ToString and CompareTo use "?" until Text is assigned.
    /// </summary>
    string _text = "?";
    string _keyName;
    Fingers _finger = Fingers.None;
    bool _isModifier = false;
    bool _isReturnKey = false;
    /// <summary>
    /// Captured by SetOrginalProperties and written back by UnHighlight.
    /// </summary>
    Brush _originalBackground;
    Brush _originalForeground;

    /// <summary>
    /// Percentages (0 to 100) of the parent's width or height, set by the size and margin methods
    /// and by SetXml, and read by RePosition.
    /// </summary>
    double _relativeLeft;
    double _relativeTop;
    double _relativeWidth;
    double _relativeHeight;

    private string _keyImage;
    private bool _fingerStart;

    #endregion

    #region Constructor

    public KeyControl() {
      this.InitializeComponent();
      // The Tag holds the return key's spacing as a "left,right" string; GetXml stores it as
      // return_space, and SetReturnKeySpace or SetXml replace it.
      this.ReturnKeyButton.Tag = "20,20";
      // Runs after InitializeComponent, so the saved brushes are the ones the XAML gave the
      // button; if the look is changed later, call this again or UnHighlight goes back to these
      // older brushes.
      this.SetOrginalProperties();
    }

    public void SetOrginalProperties() {
      this._originalBackground = this.KeyButton.Background;
      this._originalForeground = this.KeyButton.Foreground;
    }

    #endregion

    #region Style

    public Brush KeyBackground {
      get { return this.KeyButton.Background; }
      set { this.KeyButton.Background = value; }
    }
    public Brush KeyForegroundBrush {
      get { return this.KeyButton.Foreground; }
      set { this.KeyButton.Foreground = value; }
    }
    public FontFamily KeyFontFamily {
      get { return this.KeyButton.FontFamily; }
      set { this.KeyButton.FontFamily = value; }
    }
    public double KeyFontSize {
      get { return this.KeyButton.FontSize; }
      set { this.KeyButton.FontSize = value; }
    }

    #endregion

    #region Highlight and shadow

    /// <summary>
    /// Only the background changes here, but UnHighlight restores both background and foreground,
    /// so a foreground set through KeyForegroundBrush is also reset.
    /// </summary>
    public void Highlight(Brush brush) {
      this.KeyButton.Background = brush;
    }
    public void UnHighlight() {
      this.KeyButton.Background = this._originalBackground;
      this.KeyButton.Foreground = this._originalForeground;
    }

    #endregion

    #region Key info

    public bool DesignMode {
      get { return this._designMode; }
      set { this._designMode = value; }
    }
    public int Id {
      get { return this._id; }
      set { this._id = value; }
    }
    /// <summary>
    /// Falls back to Text when no name is set, so a key with Text "a" and no name reports, and
    /// GetXml writes, "a" as its name.
    /// </summary>
    public string KeyName {
      get {
        if (string.IsNullOrEmpty(this._keyName)) {
          return this.Text;
        } else {
          return this._keyName;
        }
      }
      set { this._keyName = value; }
    }
    public string Text {
      get { return this._text; }
      set {
        this._text = value;
        // Both text boxes get the value, so the label is right whichever button IsReturnKey shows.
        this.buttonTextBox.Text = this._text;
        this.returnButtonTextBox.Text = this._text;
      }
    }
    public Fingers Finger {
      get { return this._finger; }
      set { this._finger = value; }
    }
    public bool FingerStart {
      get { return this._fingerStart; }
      set { this._fingerStart = value; }
    }
    public bool IsReturnKey {
      get { return this._isReturnKey; }
      set {
        // The two buttons are swapped, so only one of them is ever visible.
        this._isReturnKey = value;
        if (this._isReturnKey) {
          this.ReturnKeyButton.Visibility = System.Windows.Visibility.Visible;
          this.KeyButton.Visibility = System.Windows.Visibility.Collapsed;
        } else {
          this.ReturnKeyButton.Visibility = System.Windows.Visibility.Collapsed;
          this.KeyButton.Visibility = System.Windows.Visibility.Visible;
        }
      }
    }
    public bool IsModifier {
      get { return this._isModifier; }
      set { this._isModifier = value; }
    }
    public string KeyImage {
      get { return this._keyImage; }
      set {
        this._keyImage = value;
        if (!string.IsNullOrWhiteSpace(value)) {
          // The value is a file name without extension under Images/Keys in the application's
          // resources, for example "shift" gives .../Images/Keys/shift.png; null or whitespace
          // clears the image.
          this.keyImage.Source = new BitmapImage(new Uri(string.Format("pack://application:,,,/TypingTutor;component/Images/Keys/{0}.png", this._keyImage)));
        } else {
          this.keyImage.Source = null;
        }
      }
    }
    public void SetReturnKeySpace(double returnLeftSpace, double returnRightSpace) {
      // Stores the two numbers as "left,right", for example 10 and 30 become "10,30".
      this.ReturnKeyButton.Tag = returnLeftSpace.ToString() + "," + returnRightSpace.ToString();
    }

    #endregion

    #region Position and size

    public double RelativeLeft {
      get { return this._relativeLeft; }
      set { this._relativeLeft = value; }
    }
    public double RelativeTop {
      get { return this._relativeTop; }
      set { this._relativeTop = value; }
    }
    public double RelativeWidth {
      get { return this._relativeWidth; }
      set { this._relativeWidth = value; }
    }
    public double RelativeHeight {
      get { return this._relativeHeight; }
      set { this._relativeHeight = value; }
    }
    public void SetSize(double width, double height, double parentWidth, double parentHeight) {
      this.SetWidth(width, parentWidth);
      this.SetHeight(height, parentHeight);
    }
    /// <summary>
    /// Widths below zero or wider than the parent are ignored and nothing changes. The percentage
    /// is 100 / parentWidth * width, so 60 in a parent of 600 gives 10; with a parentWidth of 0
    /// only a width of 0 passes and RelativeWidth becomes NaN.
    /// </summary>
    public void SetWidth(double width, double parentWidth) {
      if (width >= 0 && width <= parentWidth) {
        this.Width = width;
        this.RelativeWidth = 100.0 / parentWidth * width;
      }
    }
    /// <summary>
    /// No range check here: 10 percent of 800 sets Width to 80.
    /// </summary>
    public void SetRelativeWidth(double relativeWidth, double parentWidth) {
      this.RelativeWidth = relativeWidth;
      this.Width = parentWidth / 100.0 * relativeWidth;
    }
    /// <summary>
    /// Same rules as SetWidth; unlike SetRelativeHeight it leaves the key image height alone.
    /// </summary>
    public void SetHeight(double height, double parentHeight) {
      if (height >= 0 && height <= parentHeight) {
        this.Height = height;
        this.RelativeHeight = 100.0 / parentHeight * height;
      }
    }
    /// <summary>
    /// Also sizes the key image to a quarter of the key height, so a height of 40 gives an image of
    /// 10; a zero height leaves the image as it was.
    /// </summary>
    public void SetRelativeHeight(double relativeHeight, double parentHeight) {
      this.RelativeHeight = relativeHeight;
      this.Height = parentHeight / 100.0 * relativeHeight;
      if (this.Height > 0) {
        this.keyImage.Height = (this.Height / 100.0) * 25.0;
      }
    }
    /// <summary>
    /// Reads the current Width and Height, so the size must be set first. The right and bottom
    /// margins take up the rest of the parent: parent 600, width 60, left 30 gives a right margin
    /// of 510 and RelativeLeft 5.
    /// </summary>
    public void SetMargin(double left, double top, double parentWidth, double parentHeight) {
      this.Margin = new Thickness(
        left,
        top,
        parentWidth - (this.Width + left),
        parentHeight - (this.Height + top)
        );

      this.RelativeLeft = 100.0 / parentWidth * left;
      this.RelativeTop = 100.0 / parentHeight * top;
    }
    /// <summary>
    /// Percentages become pixels first: 5 percent of 600 gives a left of 30, then the margins are
    /// built as in SetMargin.
    /// </summary>
    public void SetRelativeMargin(double relativeLeft, double relativeTop, double parentWidth, double parentHeight) {
      this.RelativeLeft = relativeLeft;
      this.RelativeTop = relativeTop;

      double l = parentWidth / 100.0 * relativeLeft;
      double t = parentHeight / 100.0 * relativeTop;

      this.Margin = new Thickness(
        l,
        t,
        parentWidth - (this.Width + l),
        parentHeight - (this.Height + t)
        );
    }
    /// <summary>
    /// Width and height must be set before the margin, because SetRelativeMargin reads Width and
    /// Height to compute the right and bottom margins.
    /// </summary>
    public void RePosition(double parentWidth, double parentHeight) {
      this.SetRelativeWidth(this.RelativeWidth, parentWidth);
      this.SetRelativeHeight(this.RelativeHeight, parentHeight);
      this.SetRelativeMargin(this.RelativeLeft, this.RelativeTop, parentWidth, parentHeight);
    }

    #endregion

    /// <summary>
    /// Shows the outline and the four edge handles whose mouse events feed the Left, Top, Right and
    /// Bottom events.
    /// </summary>
    public void Select() {
      this.SelectionRectangle.Visibility = System.Windows.Visibility.Visible;
      this.LeftRectangle.Visibility = System.Windows.Visibility.Visible;
      this.TopRectangle.Visibility = System.Windows.Visibility.Visible;
      this.RightRectangle.Visibility = System.Windows.Visibility.Visible;
      this.BottomRectangle.Visibility = System.Windows.Visibility.Visible;
    }
    public void Deselect() {
      this.SelectionRectangle.Visibility = System.Windows.Visibility.Collapsed;
      this.LeftRectangle.Visibility = System.Windows.Visibility.Collapsed;
      this.TopRectangle.Visibility = System.Windows.Visibility.Collapsed;
      this.RightRectangle.Visibility = System.Windows.Visibility.Collapsed;
      this.BottomRectangle.Visibility = System.Windows.Visibility.Collapsed;
    }

    #region Xml

    /// <summary>
    /// The element is created in the given document but not attached; the caller appends it.
    /// Booleans are written by bool.ToString as "True" or "False", which bool.Parse in SetXml reads
    /// back, and the finger as its enum name.
    /// </summary>
    public XmlElement GetXml(XmlDocument xKeyboardDoc) {
      XmlElement xKey = xKeyboardDoc.CreateElement("key");

      XmlAttribute id = xKeyboardDoc.CreateAttribute("id");
      id.Value = this.Id.ToString();
      xKey.Attributes.Append(id);

      XmlElement Text = xKeyboardDoc.CreateElement("text");
      Text.InnerText = this.Text;
      xKey.AppendChild(Text);

      XmlElement keyName = xKeyboardDoc.CreateElement("key_name");
      keyName.InnerText = this.KeyName;
      xKey.AppendChild(keyName);

      XmlElement finger = xKeyboardDoc.CreateElement("finger");
      finger.InnerText = this.Finger.ToString();
      xKey.AppendChild(finger);

      XmlElement fingerStart = xKeyboardDoc.CreateElement("finger_start");
      fingerStart.InnerText = this.FingerStart.ToString();
      xKey.AppendChild(fingerStart);

      XmlElement yKeyImage = xKeyboardDoc.CreateElement("image");
      yKeyImage.InnerText = this.KeyImage;
      xKey.AppendChild(yKeyImage);

      XmlElement xIsModifier = xKeyboardDoc.CreateElement("modifier");
      xIsModifier.InnerText = this.IsModifier.ToString();
      xKey.AppendChild(xIsModifier);

      XmlElement xIsReturnKey = xKeyboardDoc.CreateElement("return");
      xIsReturnKey.InnerText = this.IsReturnKey.ToString();
      xKey.AppendChild(xIsReturnKey);

      XmlElement xReturnSpace = xKeyboardDoc.CreateElement("return_space");
      // The Tag is set in the constructor, so it holds a string here unless something else has
      // replaced it.
      xReturnSpace.InnerText = this.ReturnKeyButton.Tag.ToString();
      xKey.AppendChild(xReturnSpace);

      return xKey;
    }
    /// <summary>
    /// id, text, left, width, top, height and finger must be present and valid, or a
    /// NullReferenceException or parse exception is thrown partway through, leaving earlier fields
    /// already set. The other elements are optional and keep current values when missing. Only the
    /// relative geometry is set, so RePosition must run to apply it. Numbers are parsed with the
    /// invariant culture, so "12.5" reads the same in every locale.
    /// </summary>
    public void SetXml(XmlNode keyElm) {
      this.Id = int.Parse(keyElm.Attributes["id"].Value);
      XmlNode Text = keyElm.SelectSingleNode("text");
      this.Text = Text.InnerText;

      XmlNode keyName = keyElm.SelectSingleNode("key_name");
      if (keyName != null) {
        this.KeyName = keyName.InnerText;
      }

      XmlNode left = keyElm.SelectSingleNode("left");
      this.RelativeLeft = double.Parse(left.InnerText, CultureInfo.InvariantCulture);

      XmlNode width = keyElm.SelectSingleNode("width");
      this.RelativeWidth = double.Parse(width.InnerText, CultureInfo.InvariantCulture);

      XmlNode top = keyElm.SelectSingleNode("top");
      this.RelativeTop = double.Parse(top.InnerText, CultureInfo.InvariantCulture);

      XmlNode height = keyElm.SelectSingleNode("height");
      this.RelativeHeight = double.Parse(height.InnerText, CultureInfo.InvariantCulture);

      XmlNode fin = keyElm.SelectSingleNode("finger");
      // Enum.Parse here is case-sensitive and needs the exact name that GetXml writes with
      // ToString.
      this.Finger = (Fingers)Enum.Parse(typeof(Fingers), fin.InnerText);

      XmlNode fingerStart = keyElm.SelectSingleNode("finger_start");
      if (fingerStart != null) {
        this.FingerStart = bool.Parse(fingerStart.InnerText);
      }

      XmlNode keyimage = keyElm.SelectSingleNode("image");
      if (keyimage != null) {
        this.KeyImage = keyimage.InnerText;
      }

      XmlNode isModifier = keyElm.SelectSingleNode("modifier");
      if (isModifier != null) {
        this.IsModifier = bool.Parse(isModifier.InnerText);
      }

      // return_space is read only when return is "True"; otherwise the Tag keeps its current
      // value.
      XmlNode isReturnKey = keyElm.SelectSingleNode("return");
      if (isReturnKey != null) {
        this.IsReturnKey = bool.Parse(isReturnKey.InnerText);
        if (this.IsReturnKey) {
          XmlNode returnSpace = keyElm.SelectSingleNode("return_space");
          if (returnSpace != null) {
            this.ReturnKeyButton.Tag = returnSpace.InnerText;
          }
        }
      }
    }

    #endregion

    /// <summary>
    /// Lists and combo boxes showing keys display their label.
    /// </summary>
    public override string ToString() {
      return this.Text;
    }

    #region Event handlers

    /// <summary>
    /// These handlers raise the control's events again with this control as sender, so subscribers
    /// get the KeyControl and not the inner button.
    /// </summary>
    private void KeyButton_Click(object sender, RoutedEventArgs e) {
      if (this.MouseClick != null)
        this.MouseClick(this, e);
    }
    void KeyButton_PreviewMouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e) {
      if (this.MouseDown != null)
        this.MouseDown(this, e);
    }
    void KeyButton_PreviewMouseMove(object sender, System.Windows.Input.MouseEventArgs e) {
      if (this.MouseMove != null)
        this.MouseMove(this, e);
    }
    void KeyButton_PreviewMouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e) {
      if (this.MouseUp != null)
        this.MouseUp(this, e);
    }
    /// <summary>
    /// Unlike the Top, Right and Bottom handlers, the Left handlers pass on the handle as sender.
    /// </summary>
    void Left_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e) {
      if (this.LeftDown != null)
        this.LeftDown(sender, e);
    }
    void Left_MouseMove(object sender, System.Windows.Input.MouseEventArgs e) {
      if (this.LeftMove != null)
        this.LeftMove(sender, e);
    }
    void Left_MouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e) {
      if (this.LeftUp != null)
        this.LeftUp(sender, e);
    }
    void Top_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e) {
      if (this.TopDown != null)
        this.TopDown(this, e);
    }
    void Top_MouseMove(object sender, System.Windows.Input.MouseEventArgs e) {
      if (this.TopMove != null)
        this.TopMove(this, e);
    }
    void Top_MouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e) {
      if (this.TopUp != null)
        this.TopUp(this, e);
    }
    void Right_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e) {
      if (this.RightDown != null)
        this.RightDown(this, e);
    }
    void Right_MouseMove(object sender, System.Windows.Input.MouseEventArgs e) {
      if (this.RightMove != null)
        this.RightMove(this, e);
    }
    void Right_MouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e) {
      if (this.RightUp != null)
        this.RightUp(this, e);
    }
    void Bottom_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e) {
      if (this.BottomDown != null)
        this.BottomDown(this, e);
    }
    void Bottom_MouseMove(object sender, System.Windows.Input.MouseEventArgs e) {
      if (this.BottomMove != null)
        this.BottomMove(this, e);
    }
    void Bottom_MouseUp(object sender, System.Windows.Input.MouseButtonEventArgs e) {
      if (this.BottomUp != null)
        this.BottomUp(this, e);
    }

    private void KeyButton_MouseDoubleClick(object sender, System.Windows.Input.MouseButtonEventArgs e) {
    }

    #endregion

    #region IComparable Members

    /// <summary>
    /// Sorts keys by Text using the culture-sensitive string.Compare; obj must be a KeyControl or
    /// the cast throws InvalidCastException.
    /// </summary>
    public int CompareTo(object obj) {
      KeyControl x = (KeyControl)obj;
      return string.Compare(this.Text, x.Text);
    }

    #endregion
  }
}

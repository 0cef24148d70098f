using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Resources;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Shapes;
using System.Xml;
using TypingTutor.Utils;
using Path = System.Windows.Shapes.Path;

namespace TypingTutor.Controls
{
    /// <summary>
    /// Interaction logic for KeyboardControl.xaml
    /// </summary>
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged
    {
        #region Members

        /// <summary>
        /// Type of keyboard, User, Default (un-modifyable), or Sample
        /// </summary>
        private KeyboardTypes _keyboardType = KeyboardTypes.User;

        /// <summary>
        /// Is numeric, if yes most punctuation symbols are supressed except '.' and '-'
        /// </summary>
        private bool _isNumeric;

        /// <summary>
        /// List of keys on a standard keyboard
        /// </summary>
        private readonly List<Key> keyboardKeys = new List<Key>();

        private Point _position;
        private bool _moveOn;
        /// <summary>
        /// Key controls by integer id. KeyControlsData holds the same kind of pairs for binding,
        /// and nothing here copies one into the other.
        /// </summary>
        private Dictionary<int, KeyControl> _keyControls = new Dictionary<int, KeyControl>();
        /// <summary>
        /// Key characters by string key. KeyCharsData is the bindable list, and nothing here copies
        /// one into the other.
        /// </summary>
        private Dictionary<string, KeyChar> _keyChars = new Dictionary<string, KeyChar>();
        private readonly List<KeyControl> _selectedKeys = new List<KeyControl>();
        /// <summary>
        /// The current key and up to three modifiers shown as highlighted, each drawn with its own
        /// brush from the four highlight brushes below.
        /// </summary>
        private KeyControl? _highlightKey;
        private KeyControl? _highlightModifier;
        private KeyControl? _highlightModifier2;
        private KeyControl? _highlightModifier3;
        private KeyControl? _prevAdded;
        private ObservableCollection<KeyChar> _keyCharsData = new ObservableCollection<KeyChar>();
        private ObservableCollection<KeyValuePair<int, string>> _keyControlsData = new ObservableCollection<KeyValuePair<int, string>>();
        private string _keyboardName;
        /// <summary>
        /// The null-forgiving value only quiets the compiler; the field holds null until
        /// KeyboardLanguage is assigned.
        /// </summary>
        private string _language = null!;
        private string _keyboardFont = "Arial";
        /// <summary>
        /// Kept in step with _keyboardFont by the KeyboardFont setter; both start as Arial.
        /// </summary>
        private FontFamily _keyboardFontFamily = new FontFamily("Arial");
        /// <summary>
        /// Key controls receive this value when KeyboardFontSize is set.
        /// </summary>
        private int _keyboardFontSize = 14;
        private bool _isChanged;
        private bool _isNew;
        private Brush _keyHighlightBrush = Brushes.LimeGreen;
        private Brush _modifierHighlightBrush = Brushes.Pink;
        private Brush _modifier2HighlightBrush = Brushes.Salmon;
        private Brush _modifier3HighlightBrush = Brushes.Orange;

        #region "Finger Rest Keys"

        /// <summary>
        /// Reference to current left pinky rest key
        /// </summary>
        private KeyControl? _leftPinkyRestKey;

        /// <summary>
        /// Reference to current left ring rest key
        /// </summary>
        private KeyControl? _leftRingRestKey;

        /// <summary>
        /// Reference to current left middle rest key
        /// </summary>
        private KeyControl? _leftMiddleRestKey;

        /// <summary>
        /// Reference to current left index rest key
        /// </summary>
        private KeyControl? _leftIndexRestKey;

        /// <summary>
        /// Reference to current left thumb rest key
        /// </summary>
        private KeyControl _leftThumbRestKey;

        /// <summary>
        /// Reference to current right pinky rest key
        /// </summary>
        private KeyControl? _rightPinkyRestKey;

        /// <summary>
        /// Reference to current right ring rest key
        /// </summary>
        private KeyControl? _rightRingRestKey;

        /// <summary>
        /// Reference to current right middle rest key
        /// </summary>
        private KeyControl? _rightMiddleRestKey;

        /// <summary>
        /// Reference to current right index rest key
        /// </summary>
        private KeyControl? _rightIndexRestKey;

        /// <summary>
        /// Reference to current right thumb rest key
        /// </summary>
        private KeyControl? _rightThumbRestKey;

        #endregion
        #region "Finger Paths"

        /// <summary>
        /// Path for standard finger display for left pinky finger
        /// </summary>
        private readonly Path _leftPinkyPath = new Path();
        /// <summary>
        /// Path full keyboard blue prints of left pinky finger
        /// </summary>
        private readonly Path _leftPinkyLinesPath = new Path();
        /// <summary>
        /// Path for standard finger display for left ring finger
        /// </summary>
        private readonly Path _leftRingPath = new Path();
        /// <summary>
        /// Path for full keyboard blue prints of left ring finger
        /// </summary>
        private readonly Path _leftRingLinesPath = new Path();
        /// <summary>
        /// Path for standard finger display for left middle finger
        /// </summary>
        private readonly Path _leftMiddlePath = new Path();
        /// <summary>
        /// Path for full keyboard blue prints of left middle finger
        /// </summary>
        private readonly Path _leftMiddleLinesPath = new Path();
        /// <summary>
        /// Path for standard finger display for left index finger
        /// </summary>
        private readonly Path _leftIndexPath = new Path();
        /// <summary>
        /// Path for full keyboard blue prints of left index finger
        /// </summary>
        private readonly Path _leftIndexLinesPath = new Path();
        /// <summary>
        /// Path for standard finger display for left thumb
        /// </summary>
        private readonly Path _leftThumbPath = new Path();
        /// <summary>
        /// Path for full keyboard blue prints of left thumb
        /// </summary>
        private readonly Path _leftThumbLinesPath = new Path();
        /// <summary>
        /// Path for standard finger display for right pinky finger
        /// </summary>
        private readonly Path _rightPinkyPath = new Path();
        /// <summary>
        /// Path for full keyboard blue prints of right pinky finter
        /// </summary>
        private readonly Path _rightPinkyLinesPath = new Path();
        /// <summary>
        /// Path for standard finger display for right ring finger
        /// </summary>
        private readonly Path _rightRingPath = new Path();
        /// <summary>
        /// Path for full keyboard blue prints of right ring finger
        /// </summary>
        private readonly Path _rightRingLinesPath = new Path();
        /// <summary>
        /// Path for standard finger display for right middle finger
        /// </summary>
        private readonly Path _rightMiddlePath = new Path();
        /// <summary>
        /// Path for full keyboard blue prints of right middle finger
        /// </summary>
        private readonly Path _rightMiddleLinesPath = new Path();
        /// <summary>
        /// Path for standard finger display for right index finger
        /// </summary>
        private readonly Path _rightIndexPath = new Path();
        /// <summary>
        /// Path for full keboard blue prints of right index finger
        /// </summary>
        private readonly Path _rightIndexLinesPath = new Path();
        /// <summary>
        /// Path for standard finger display for right thumb
        /// </summary>
        private readonly Path _rightThumbPath = new Path();
        /// <summary>
        /// Path for full keyboard blue prints of right thumb
        /// </summary>
        private readonly Path _rightThumbLinesPath = new Path();

        #endregion
        #region "Hand Images"

        /// <summary>
        /// First hand image, generally the most discernable representation of the finger
        /// </summary>
        private Image _leftPinkyImage1 = new Image();
        /// <summary>
        /// Second hand image, mostly alternate or generalized image to #1
        /// </summary>
        private Image _leftPinkyImage2 = new Image();
        /// <summary>
        /// Third hand image, for a more anatomically correct image
        /// </summary>
        private Image _leftPinkyImage3 = new Image();
        /// <summary>
        /// First hand image, generally the most discernable representation of the finger
        /// </summary>
        private Image _leftRingImage1 = new Image();
        /// <summary>
        /// Second hand image, mostly alternate or generalized image to #1
        /// </summary>
        private Image _leftRingImage2 = new Image();
        /// <summary>
        /// Third hand image, for a more anatomically correct image
        /// </summary>
        private Image _leftRingImage3 = new Image();
        /// <summary>
        /// First hand image, generally the most discernable representation of the finger
        /// </summary>
        private Image _leftMiddleImage1 = new Image();
        /// <summary>
        /// Second hand image, mostly alternate or generalized image to #1
        /// </summary>
        private Image _leftMiddleImage2 = new Image();
        /// <summary>
        /// Third hand image, for a more anatomically correct image
        /// </summary>
        private Image _leftMiddleImage3 = new Image();
        /// <summary>
        /// First hand image, generally the most discernable representation of the finger
        /// </summary>
        private Image _leftIndexImage1 = new Image();
        /// <summary>
        /// Second hand image, mostly alternate or generalized image to #1
        /// </summary>
        private Image _leftIndexImage2 = new Image();
        /// <summary>
        /// Third hand image, for a more anatomically correct image
        /// </summary>
        private Image _leftIndexImage3 = new Image();
        /// <summary>
        /// First hand image, generally the most discernable representation of the finger
        /// </summary>
        private Image _leftThumbImage1 = new Image();
        /// <summary>
        /// Second hand image, mostly alternate or generalized image to #1
        /// </summary>
        private Image _leftThumbImage2 = new Image();
        /// <summary>
        /// Third hand image, for a more anatomically correct image
        /// </summary>
        private Image _leftThumbImage3 = new Image();
        /// <summary>
        /// First hand image, generally the most discernable representation of the finger
        /// </summary>
        private Image _rightPinkyImage1 = new Image();
        /// <summary>
        /// Second hand image, mostly alternate or generalized image to #1
        /// </summary>
        private Image _rightPinkyImage2 = new Image();
        /// <summary>
        /// Third hand image, for a more anatomically correct image
        /// </summary>
        private Image _rightPinkyImage3 = new Image();
        /// <summary>
        /// First hand image, generally the most discernable representation of the finger
        /// </summary>
        private Image _rightRingImage1 = new Image();
        /// <summary>
        /// Second hand image, mostly alternate or generalized image to #1
        /// </summary>
        private Image _rightRingImage2 = new Image();
        /// <summary>
        /// Third hand image, for a more anatomically correct image
        /// </summary>
        private Image _rightRingImage3 = new Image();
        /// <summary>
        /// First hand image, generally the most discernable representation of the finger
        /// </summary>
        private Image _rightMiddleImage1 = new Image();
        /// <summary>
        /// Second hand image, mostly alternate or generalized image to #1
        /// </summary>
        private Image _rightMiddleImage2 = new Image();
        /// <summary>
        /// Third hand image, for a more anatomically correct image
        /// </summary>
        private Image _rightMiddleImage3 = new Image();
        /// <summary>
        /// First hand image, generally the most discernable representation of the finger
        /// </summary>
        private Image _rightIndexImage1 = new Image();
        /// <summary>
        /// Second hand image, mostly alternate or generalized image to #1
        /// </summary>
        private Image _rightIndexImage2 = new Image();
        /// <summary>
        /// Third hand image, for a more anatomically correct image
        /// </summary>
        private Image _rightIndexImage3 = new Image();
        /// <summary>
        /// First hand image, generally the most discernable representation of the finger
        /// </summary>
        private Image _rightThumbImage1 = new Image();
        /// <summary>
        /// Second hand image, mostly alternate or generalized image to #1
        /// </summary>
        private Image _rightThumbImage2 = new Image();
        /// <summary>
        /// Third hand image, for a more anatomically correct image
        /// </summary>
        private Image _rightThumbImage3 = new Image();

        #endregion
        #region "Finger Brushes and Color Helpers"

        /// <summary>
        /// Base Finger Brush
        /// </summary>
        private readonly LinearGradientBrush _fingerBrush = new LinearGradientBrush();

        /// <summary>
        /// Default finger blue print line brush
        /// </summary>
        private readonly Brush _fingerLineBrush = new SolidColorBrush(Colors.Peru);

        /// <summary>
        /// Default finger blue print lines brush
        /// </summary>
        private readonly Brush _fingerLinesBrush = new SolidColorBrush(Colors.Peru) { Opacity = 0.2 };

        /// <summary>
        /// Xray brush
        /// </summary>
        private readonly LinearGradientBrush _xrayBrush = new LinearGradientBrush();

        #region "Finger and Key Brushes"

        /// <summary>
        /// Left Pinky finger brush
        /// </summary>
        private readonly Brush _leftPinkyBrush = Brushes.Indigo;

        /// <summary>
        /// Left pinky finger key foreground text
        /// </summary>
        private readonly Brush _leftPinkyForeground = Brushes.White;

        /// <summary>
        /// Left ring finger brush
        /// </summary>
        private readonly Brush _leftRingBrush = Brushes.Crimson;

        /// <summary>
        /// Left ring finger key foreground text
        /// </summary>
        private readonly Brush _leftRingForeground = Brushes.White;

        /// <summary>
        /// Left middle finger brush
        /// </summary>
        private readonly Brush _leftMiddleBrush = Brushes.Green;

        /// <summary>
        /// Left middle finger key foreground text
        /// </summary>
        private readonly Brush _leftMiddleForeground = Brushes.White;

        /// <summary>
        /// Left index finger brush
        /// </summary>
        private readonly Brush _leftIndexBrush = Brushes.Yellow;

        /// <summary>
        /// Left index finger key foreground text
        /// </summary>
        private readonly Brush _leftIndexForeground = Brushes.Black;

        /// <summary>
        /// Left thumb finger brush
        /// </summary>
        private readonly Brush _leftThumbBrush = Brushes.Pink;

        /// <summary>
        /// Right pinky finger brush
        /// </summary>
        private readonly Brush _rightPinkyBrush = Brushes.DarkRed;

        /// <summary>
        /// Right pinky finger key foreground text
        /// </summary>
        private readonly Brush _rightPinkyForeground = Brushes.White;

        /// <summary>
        /// Right ring finger brush
        /// </summary>
        private readonly Brush _rightRingBrush = Brushes.DarkGoldenrod;

        /// <summary>
        /// Right ring finger key foreground text
        /// </summary>
        private readonly Brush _rightRingForeground = Brushes.White;

        /// <summary>
        /// Right middle finger brush
        /// </summary>
        private readonly Brush _rightMiddleBrush = Brushes.RoyalBlue;

        /// <summary>
        /// Right middle finger key foreground text
        /// </summary>
        private readonly Brush _rightMiddleForeground = Brushes.White;

        /// <summary>
        /// Right index finger brush
        /// </summary>
        private readonly Brush _rightIndexBrush = Brushes.Salmon;

        /// <summary>
        /// Right index finger key foreground text
        /// </summary>
        private readonly Brush _rightIndexForeground = Brushes.White;

        /// <summary>
        /// Right thumb finger brush
        /// </summary>
        private readonly Brush _rightThumbBrush = Brushes.Aqua;

        /// <summary>
        /// Right thumb finger key foreground text
        /// </summary>
        private readonly Brush _rightThumbForeground = Brushes.White;

        #endregion

        #region "Show Preference Flags"

        /// <summary>
        /// User preference for displaying key colors
        /// </summary>
        private bool _showKeyColors = false;

        /// <summary>
        /// User preference for displaying finger blue prints in keyboard colors
        /// </summary>
        private bool _showFingerLineColors;

        #endregion
        #region "Highlight"

        /// <summary>
        /// Should we highlight a key if the key is pressed in practice mode
        /// </summary>
        private bool _keyHighlight = true;

        #endregion

        /// <summary>
        /// Flag for enabling/disableing the onscreen keyboard
        /// </summary>
        private bool _enabled;

        /// <summary>
        /// Add button label
        /// </summary>
        private string _addLabel = "Add";

        /// <summary>
        /// Update button label
        /// </summary>
        private string _updateLabel = "Update";

        /// <summary>
        /// Local name (used for naming keyboards when copying from other languages)
        /// </summary>
        private string _localName;

        /// <summary>
        /// Indicator of type of line segment creation
        /// </summary>
        private FingerPreviewTypes _fingerPreviewType = FingerPreviewTypes.Default;

        /// <summary>
        /// List of all available keyboard keys in java format (Key.XXXXX)
        /// </summary>
        private readonly List<SampleKey> _sampleKeys = new List<SampleKey>();

        #endregion
        #endregion
        #region Events

        /// <summary>
        /// Property changed event
        /// </summary>
        public event PropertyChangedEventHandler? PropertyChanged;

        /// <summary>
        /// Event raised when the key helper has a finger color change
        /// </summary>
        public event EventHandler<FingerStateArgs>? FingerStateChanged;

        /// <summary>
        /// Event raised when a message occurs
        /// </summary>
        public event EventHandler<MessageItem> MesssageRaised;

        /// <summary>
        /// Event raised when a key is clicked on the keyboard
        /// </summary>
        public event RoutedEventHandler? KeyClick;

        #endregion
        #region Properties

        /// <summary>
        /// Name of keyboard
        /// </summary>
        public string KeyboardName
        {
            get => _keyboardName;

            set
            {
                _keyboardName = value;
                // The name string must match the property name exactly, since bindings match on
                // it.
                OnPropertyChanged("KeyboardName");
            }
        }

        /// <summary>
        /// Local name of keyboard
        /// </summary>
        public string LocalName
        {
            get => _localName;

            set
            {
                _localName = value;
                OnPropertyChanged("LocalName");
            }
        }

        /// <summary>
        /// Language of keyboard
        /// </summary>
        public string KeyboardLanguage
        {
            get => _language;

            set
            {
                _language = value;
                OnPropertyChanged("KeyboardLanguage");
            }
        }

        /// <summary>
        /// The font of the keyboard
        /// </summary>
        public string KeyboardFont
        {
            get => _keyboardFont;

            set
            {
                _keyboardFont = value;
                try
                {
                    // The FontFamily constructor can throw for a name it rejects, such as null.
                    // The catch falls back to Arial while _keyboardFont keeps the requested name,
                    // so KeyboardFont and KeyboardFontFamily can then disagree.
                    KeyboardFontFamily = new FontFamily(_keyboardFont);
                }
                catch
                {
                    KeyboardFontFamily = new FontFamily("Arial");
                }
                // force key control update
                foreach (var key in KeyControls.Values)
                {
                    key.KeyFontFamily = KeyboardFontFamily;
                }
                OnPropertyChanged("KeyboardFont");
            }
        }
        /// <summary>
        /// Keyboard Font Family
        /// </summary>
        public FontFamily KeyboardFontFamily
        {
            get => _keyboardFontFamily;

            set
            {
                _keyboardFontFamily = value;
                OnPropertyChanged("KeyboardFontFamily");
            }
        }

        /// <summary>
        /// Size of font
        /// </summary>
        public int KeyboardFontSize
        {
            get => _keyboardFontSize;

            set
            {
                _keyboardFontSize = value;
                // force key control update
                foreach (var key in KeyControls.Values)
                {
                    key.KeyFontSize = _keyboardFontSize;
                }
                OnPropertyChanged("KeyboardFontSize");
            }
        }

        /// <summary>
        /// User or Default keyboard
        /// </summary>
        public KeyboardTypes KeyboardType
        {
            get => _keyboardType;

            set
            {
                _keyboardType = value;
                OnPropertyChanged("KeyboardType");
            }
        }

        /// <summary>
        /// Is this a numeric keyboard
        /// </summary>
        public bool IsNumeric
        {
            // Only the flag is stored; keys are not re-filtered here when it changes.
            get => _isNumeric;
            set
            {
                _isNumeric = value;
                OnPropertyChanged("IsNumeric");
            }
        }

        /// <summary>
        /// Should we show cue keys
        /// </summary>
        public bool KeyHighlight
        {
            get => _keyHighlight;
            set
            {
                _keyHighlight = value;
                OnPropertyChanged("KeyHighlight");
            }
        }

        /// <summary>
        /// Should we show keys in color or change their colors
        /// </summary>
        public bool ShowKeyColors
        {
            get => _showKeyColors;
            set
            {
                _showKeyColors = value;
                // Keys are recoloured on every set, even when the value is unchanged, and before
                // listeners hear of the change.
                SetKeyColors();
                OnPropertyChanged("ShowKeyColors");
            }
        }

        /// <summary>
        /// How the lines for fingers are previewed
        /// </summary>
        public FingerPreviewTypes FingersPreviewType
        {
            get => _fingerPreviewType;

            set
            {
                // The redraw runs only when the preview type actually changes, but PropertyChanged
                // is raised on every set.
                bool changed = false;
                if (_fingerPreviewType != value)
                {
                    changed = true;
                }

                _fingerPreviewType = value;

                if (changed)
                {
                    // redraw the fingers
                    AddFingerPath();
                    DrawFingers();
                }
                OnPropertyChanged("FingersPreviewType");
            }
        }

        /// <summary>
        /// Should the finger lines be colored in key color or shown in light brown
        /// </summary>
        public bool ShowFingerLineColors
        {
            get => _showFingerLineColors;
            set
            {
                // Only the flag is stored. Unlike ShowKeyColors, nothing is redrawn here, so lines
                // already drawn keep their colours until the next draw.
                _showFingerLineColors = value;
                OnPropertyChanged("ShowFingerLineColors");
            }
        }

        /// <summary>
        /// If the keyboard is being used for design or practice
        /// </summary>
        public bool DesignMode
        {
            get => (bool)GetValue(DesignModeProperty);
            set => SetValue(DesignModeProperty, value);
        }

        /// <summary>
        /// Event fired when the design mode value of keyboard control is changed
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="e"></param>
        private static void OnDesignModeChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
        {
        }

        /// <summary>
        /// Should the keyboard be enabled or disable in view
        /// </summary>
        public bool Enabled
        {
            get => _enabled;
            set
            {
                _enabled = value;

                // IsEnabled follows Enabled only in design mode. In practice mode the flag is
                // stored and announced, but the control's own enabled state is left as it is.
                // DesignMode is read only at this moment, so a later change to DesignMode does not
                // reapply the stored value here.
                if (DesignMode)
                {
                    // allow only in design mode
                    IsEnabled = _enabled;

                    // Disabling in design mode also clears the selection, so a re-enabled keyboard
                    // starts with nothing selected.
                    if (!_enabled)
                    {
                        // deselect
                        DeselectAll();
                    }
                }
                OnPropertyChanged("Enabled");

            }
        }

        /// <summary>
        /// Reference to all key controls created
        /// </summary>
        public Dictionary<int, KeyControl> KeyControls
        {
            get => _keyControls;
            set
            {
                // This and the other collection setters swap the whole instance without raising
                // PropertyChanged, so a binding made earlier keeps showing the previous instance.
                _keyControls = value;
            }
        }

        /// <summary>
        /// Observable collection of KeyControls is more handy for data binding in Design mode
        /// </summary>
        public ObservableCollection<KeyValuePair<int, string>> KeyControlsData
        {
            get => _keyControlsData;
            set
            {
                _keyControlsData = value;
            }
        }

        /// <summary>
        /// Reference to all key characters setup
        /// </summary>
        public Dictionary<string, KeyChar> KeyChars
        {
            get => _keyChars;
            set
            {
                _keyChars = value;
            }
        }

        /// <summary>
        /// Observable collection of KeyChars is more handy for data binding in Design mode
        /// </summary>
        public ObservableCollection<KeyChar> KeyCharsData
        {
            get => _keyCharsData;
            set
            {
                _keyCharsData = value;
            }
        }

        /// <summary>
        /// Has the keyboard changed
        /// </summary>
        public bool IsChanged
        {
            get => _isChanged;
            set
            {
                _isChanged = value;
                OnPropertyChanged("IsChanged");
            }
        }

        /// <summary>
        /// Is this a new keyboard
        /// </summary>
        public bool IsNew
        {
            get => _isNew;
            set
            {
                _isNew = value;
                // Starting a new keyboard clears its name, which raises its own KeyboardName
                // change before IsNew is announced. Setting false leaves the name as it is.
                if (_isNew)
                {
                    KeyboardName = string.Empty;
                }
                OnPropertyChanged("IsNew");
            }
        }


        /// <summary>
        /// The key highlight brush
        /// </summary>
        public Brush KeyHighlightBrush
        {
            get => _keyHighlightBrush;
            set
            {
                // Only the brush is stored; the setter does not repaint any key.
                _keyHighlightBrush = value;
                OnPropertyChanged("KeyHighlightBrush");
            }
        }


        /// <summary>
        /// The modifier highlight brush
        /// </summary>
        public Brush ModifierHighlightBrush
        {
            get => _modifierHighlightBrush;
            set
            {
                _modifierHighlightBrush = value;
                OnPropertyChanged("ModifierHighlightBrush");
            }
        }

        /// <summary>
        /// The second modifier highlight brush
        /// </summary>
        public Brush Modifier2HighlightBrush
        {
            get => _modifier2HighlightBrush;
            set
            {
                _modifier2HighlightBrush = value;
                OnPropertyChanged("Modifier2HighlightBrush");
            }
        }

        /// <summary>
        /// The third modifier highlight brush
        /// </summary>
        public Brush Modifier3HighlightBrush
        {
            get => _modifier3HighlightBrush;
            set
            {
                _modifier3HighlightBrush = value;
                OnPropertyChanged("Modifier3HighlightBrush");
            }
        }

        /// <summary>
        /// Retrieve the current user keyboard images directory
        /// </summary>
        public virtual string ImagesDirectory => System.IO.Path.Combine(FileUtils.GetAppPath(), "Resources", "Keyboard", "Images");

        #endregion
        #region Initialize

        /// <summary>
        /// Constructor
        /// </summary>
        public KeyboardControl()
        {
            // Only the XAML is built here. Mode-specific setup happens in SetModeProperties, which
            // reads DesignMode and so needs DesignMode set before it runs.
            InitializeComponent();
        }
        #endregion
        #region Helpers

        /// <summary>
        /// Set canvas and other design members based on what mode
        /// </summary>
        private void SetModeProperties()
        {
            if (DesignMode)
            {
                SetDesignSources();
            }
            else
            {
                SetPracticeSources();
            }
        }

        /// <summary>
        /// Set the source for design elements
        /// </summary>
        private void SetDesignSources()
        {
            // In design mode the hands panel is hidden and the control can take keyboard focus.
            HandsPanel.Visibility = Visibility.Hidden;
            Focusable = true;

            // set the button labels from the resources
            var updateObj = TryFindResource("StrUpdate");
            // If a resource is missing, that label keeps its default of "Add" or "Update".
            if (updateObj != null)
            {
                _updateLabel = updateObj.ToString()!;
            }
            var addObj = TryFindResource("StrAdd");
            if (addObj != null)
            {
                _addLabel = addObj.ToString()!;
            }

            // fill the keyboard keys combo box and key symbols lists
            foreach (Key key in Enum.GetValues(typeof(Key)))
            {
                keyboardKeys.Add(key);
            }

            // set the combo's default lists
            keyIdComboBox.ItemsSource = keyboardKeys;
            // Fingers are listed in the enum's value order.
            fingerComboBox.ItemsSource = Enum.GetValues(typeof(Fingers)).Cast<Fingers>();
            // KeyImage loads Images/Keys/<name>.png from the program's resources (named in lower
            // case), so only the images compiled in are offered.
            var assembly = typeof(KeyboardControl).Assembly;
            imageComboBox.ItemsSource = new ResourceManager(assembly.GetName().Name + ".g", assembly)
                .GetResourceSet(CultureInfo.InvariantCulture, true, true).Cast<DictionaryEntry>()
                .Select(entry => (string)entry.Key)
                .Where(name => name.StartsWith("images/keys/") && name.EndsWith(".png"))
                .Select(System.IO.Path.GetFileNameWithoutExtension).ToList();

            // The style is looked up once for all buttons; if it is missing, the buttons keep the
            // default button style.
            var buttonStyle = TryFindResource("ButtonStyle");
            foreach (Key key in keyboardKeys)
            {
                // Tag carries the Key so the one shared click handler can tell the buttons apart.
                Button button = new Button
                {
                    Width = 50,
                    Height = 50,
                    Tag = key
                };
                // set content text to key name
                TextBlock txt = new TextBlock()
                {
                    Text = key.ToString(),
                    FontSize = 9,
                    TextAlignment = TextAlignment.Center,
                    TextWrapping = TextWrapping.Wrap,
                    VerticalAlignment = VerticalAlignment.Center,
                    Margin = new Thickness(2, 2, 2, 2)
                };
                button.Content = txt;

                if (buttonStyle != null)
                {
                    button.Style = (Style)buttonStyle;
                }

                button.Click += KeySelectionButton_Click;
                keysWrapPanel.Children.Add(button);
            }
            // load the sample keys
            LoadSampleKeys();

            this.Focusable = true;
        }

        /// <summary>
        /// Load sample key definitions
        /// </summary>
        private void LoadSampleKeys()
        {
            try
            {
                string path = System.IO.Path.Combine(FileUtils.GetAppPath(), "Resources", "Other", "SampleKeys.xml");
                // The key list button is hidden only when the file is missing, not when it is
                // empty or has no key nodes.
                if (File.Exists(path))
                {
                    XmlDocument doc = new XmlDocument();
                    doc.Load(path);
                    // The path is relative to the document, so the root element must be named
                    // samplekeys. XML names are case-sensitive.
                    var keyNodes = doc.SelectNodes("samplekeys/keys/key");
                    if (keyNodes != null)
                    {
                        // The old list is cleared only once the file has loaded and the query has
                        // returned, so a load that throws keeps the previous sample keys.
                        _sampleKeys.Clear();
                        foreach (XmlNode node in keyNodes)
                        {
                            // Nodes without an id attribute are skipped rather than treated as
                            // errors.
                            if (node.Attributes != null && node.Attributes["id"] != null)
                            {
                                SampleKey sampleKey = new SampleKey(node);
                                _sampleKeys.Add(sampleKey);
                            }
                        }
                    }
                }
                else
                {
                    // A missing file whose path contains "cache" in any case is not logged, but
                    // the key list button is hidden either way.
                    if (path.ToLower().IndexOf("cache") < 0)
                    {
                        LogUtils.Log($"Unable find sample keys file {path}");
                    }
                    keyListButton.Visibility = Visibility.Hidden;
                }
            }
            catch (Exception ex)
            {
                // Any failure, such as malformed XML or a SampleKey that throws while being built,
                // is logged and swallowed. The key list button stays visible, and keys added
                // before the failure stay in the list.
                LogUtils.Log(ex);
            }
        }

        #endregion
    }
}

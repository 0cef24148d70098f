/*
 * Turns clicks on an on-screen keyboard into text in a text box, and maps physical key presses
 * through the same layout. When the window loads, it loads the layout and merges each character
 * definition into a per-key mapping. That mapping holds the base text plus the text for one, two
 * or three modifiers, and the modifier keys are collected alongside. Clicking a modifier toggles
 * it into one of three ordered slots shown in the window, and clicking another key inserts the
 * text its mapping gives for those slots at the caret, with backspace and newline treated
 * separately. Physical key presses use at most one held modifier, and mapped keys that yield no
 * text fall through to shortcut gestures kept in a dictionary and dispatched by hand.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Forms = System.Windows.Forms;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using TypingTutor.Controls;
using TypingTutor.Utils;

namespace TypingTutor.Views;

/// <summary>
/// Interaction logic for VirtualView.xaml
/// </summary>
public partial class VirtualView : Window
{
    /// <summary>
    /// Per-key output table keyed by key control id; built once in PopulateVirtuals and read on
    /// every click and key press.
    /// </summary>
    private Dictionary<int, VirtualMapping> _virtualChars = new();
    /// <summary>
    /// Modifier key controls by id, gathered in PopulateVirtuals.
    /// </summary>
    private Dictionary<int, KeyControl> _modifierKeys = new();
    private UserItem? _userItem;
    private CourseItem? _courseItem;
    private KeyboardItem? _keyboard;
    /// <summary>
    /// Three ordered modifier slots: SetModifier fills the first empty one and ClearModifier
    /// empties a slot together with every slot after it, so a later slot is only set while the
    /// earlier ones are.
    /// </summary>
    private KeyControl? _modifier;
    private KeyControl? _modifier2;
    private KeyControl? _modifier3;
    /// <summary>
    /// Whether the key sound plays; read from settings at load and passed to MediaUtils.PlayType on
    /// each click and each key release.
    /// </summary>
    private bool _keySound;
    /// <summary>
    /// Gestures mapped to their commands so HandleKeyDown can match and run them itself; filled by
    /// AddShorcut.
    /// </summary>
    private readonly Dictionary<KeyGesture, RoutedCommand> _keyCommands = new();

    /// <summary>
    /// Only stores the items; nothing is loaded until Window_Loaded calls InitializeProperties.
    /// </summary>
    public VirtualView(UserItem user, CourseItem course, KeyboardItem keyboard)
    {
        InitializeComponent();

        _userItem = user;
        _courseItem = course;
        _keyboard = keyboard;
    }

    /// <summary>
    /// Loads the layout from the keyboard item's location, applies the sound and font-size
    /// settings, and turns off the keyboard control's highlighting, finger preview and colors
    /// before building the mappings. KeyClick is subscribed after PopulateVirtuals, so the first
    /// click already finds the mappings. Any failure is shown to the user and skips the remaining
    /// steps.
    /// </summary>
    private void InitializeProperties()
    {
        try
        {
            this.keyBoard.Load(_keyboard!.Location);
            _keySound = Properties.Settings.Default.PracticeTypeSound;

            this.typeTextBox.FontSize = Properties.Settings.Default.VirtualFontSize;

            keyBoard.KeyHighlight = false;
            keyBoard.FingersPreviewType = KeyboardControl.FingerPreviewTypes.None;
            keyBoard.ShowKeyColors = false;
            keyBoard.ShowFingerLineColors = false;

            PopulateVirtuals();
            this.keyBoard.KeyClick += KeyBoard_KeyClick;

            InitializeShortcutKeys();
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }
    private void InitializeShortcutKeys()
    {
        // Existing bindings are cleared before the Help shortcut is registered, so running this
        // again does not stack bindings.
        this.CommandBindings.Clear();
        AddShorcut("Help", this.HelpButton, HelpButton_Click);
    }

    /// <summary>
    /// Registers a shortcut only when ShortcutUtils yields a gesture for the name; otherwise
    /// nothing happens. CanExecute follows the control's IsEnabled, so a disabled button also
    /// disables its shortcut. The gesture's display text is appended to the tooltip, e.g. a tooltip
    /// "Help" with an F1 gesture becomes "Help F1". Any exception is shown to the user.
    /// </summary>
    private void AddShorcut(string shortcut, Control control, ExecutedRoutedEventHandler executed)
    {
        try
        {
            if (ShortcutUtils.GetGesture(shortcut) != null)
            {
                RoutedCommand routedCommand = new RoutedCommand();
                KeyGesture? keyGesture = ShortcutUtils.GetGesture(shortcut);
                routedCommand.InputGestures.Add(keyGesture!);

                this.CommandBindings.Add(new CommandBinding(routedCommand, executed,
                    (sender, e) => { e.CanExecute = control.IsEnabled; }
                ));

                _keyCommands.Add(keyGesture!, routedCommand);
                control.ToolTip = control.ToolTip?.ToString() + " " + keyGesture!.GetDisplayStringForCulture(CultureInfo.CurrentCulture);
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Converts a Windows Forms virtual key code to a WPF Key through KeyInterop and dispatches it
    /// as a shortcut.
    /// </summary>
    private bool HandleKeyDown(Forms.Keys winKey)
    {
        Key key = KeyInterop.KeyFromVirtualKey((int)winKey);
        return HandleKeyDown(key);
    }

    /// <summary>
    /// Runs the first registered command whose gesture key equals key and whose modifiers equal
    /// Keyboard.Modifiers exactly, e.g. a Ctrl+F gesture matches only while Ctrl alone is held, not
    /// Ctrl+Shift. Returns true when a command ran and false when none matched or anything threw,
    /// so callers can set Handled from the result.
    /// </summary>
    private bool HandleKeyDown(Key key)
    {
        try
        {
            foreach (KeyGesture keyGesture in _keyCommands.Keys)
            {
                if (keyGesture.Key == key && keyGesture.Modifiers == Keyboard.Modifiers)
                {
                    // The window is passed as the target, so the command binding registered on
                    // this window handles it.
                    _keyCommands[keyGesture].Execute(0, this);
                    return true;
                }
            }
            return false;
        }
        catch
        {
            return false;
        }
    }

    /// <summary>
    /// Builds _virtualChars from every KeyChar, then collects the modifier controls; a duplicate
    /// modifier id makes Add throw, which stops the loop and is shown to the user.
    /// </summary>
    private void PopulateVirtuals()
    {
        try
        {
            foreach (KeyChar keyChar in keyBoard.KeyChars.Values)
            {
                AddVitual(keyChar);
            }

            foreach (KeyControl keyControl in keyBoard.KeyControls.Values)
            {
                if (keyControl.IsModifier)
                {
                    _modifierKeys.Add(keyControl.Id, keyControl);
                }
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Merges one KeyChar into the mapping of its key, so several definitions for the same key
    /// share one entry, e.g. "a" with no modifier and "A" with Shift. The slot is chosen by how
    /// many leading modifier ids are positive. A later KeyChar of the same kind overwrites the
    /// earlier text. A key id missing from the layout skips the character; a modifier id missing
    /// from it throws KeyNotFoundException, which is logged and also skips the character.
    /// </summary>
    private void AddVitual(KeyChar keyChar)
    {
        try
        {
            if (!keyBoard.KeyControls.ContainsKey(keyChar.KeyId))
            {
                return;
            }

            KeyControl keyControl = keyBoard.KeyControls[keyChar.KeyId];

            // Only leading ids count: a positive second id with a zero first id falls through to
            // the base text.
            if (keyChar.ModifierId > 0 && keyChar.Modifier2Id > 0 && keyChar.Modifier3Id > 0)
            {
                KeyControl keyControl1 = keyBoard.KeyControls[keyChar.ModifierId];
                KeyControl keyControl2 = keyBoard.KeyControls[keyChar.Modifier2Id];
                KeyControl keyControl3 = keyBoard.KeyControls[keyChar.Modifier3Id];
                if (_virtualChars.ContainsKey(keyControl.Id))
                {
                    _virtualChars[keyControl.Id].KeyText3 = keyChar.KeyText;
                    _virtualChars[keyControl.Id].Modifier31 = keyControl1;
                    _virtualChars[keyControl.Id].Modifier32 = keyControl2;
                    _virtualChars[keyControl.Id].Modifier33 = keyControl3;
                }
                else
                {
                    VirtualMapping virtualMapping = new()
                    {
                        KeyText3 = keyChar.KeyText,
                        Modifier31 = keyControl1,
                        Modifier32 = keyControl2,
                        Modifier33 = keyControl3
                    };
                    _virtualChars.Add(keyControl.Id, virtualMapping);
                }
            }
            else if (keyChar.ModifierId > 0 && keyChar.Modifier2Id > 0)
            {
                KeyControl keyControl1 = keyBoard.KeyControls[keyChar.ModifierId];
                KeyControl keyControl2 = keyBoard.KeyControls[keyChar.Modifier2Id];

                if (_virtualChars.ContainsKey(keyControl.Id))
                {
                    _virtualChars[keyControl.Id].KeyText2 = keyChar.KeyText;
                    _virtualChars[keyControl.Id].Modifier21 = keyControl1;
                    _virtualChars[keyControl.Id].Modifier22 = keyControl2;
                }
                else
                {
                    VirtualMapping virtualMapping = new()
                    {
                        KeyText2 = keyChar.KeyText,
                        Modifier21 = keyControl1,
                        Modifier22 = keyControl2
                    };
                    _virtualChars.Add(keyControl.Id, virtualMapping);
                }
            }
            else if (keyChar.ModifierId > 0)
            {
                KeyControl keyControl1 = keyBoard.KeyControls[keyChar.ModifierId];
                if (_virtualChars.ContainsKey(keyControl.Id))
                {
                    _virtualChars[keyControl.Id].KeyText1 = keyChar.KeyText;
                    _virtualChars[keyControl.Id].Modifier1 = keyControl1;
                }
                else
                {
                    VirtualMapping virtualMapping = new()
                    {
                        KeyText1 = keyChar.KeyText,
                        Modifier1 = keyControl1
                    };
                    _virtualChars.Add(keyControl.Id, virtualMapping);
                }
            }
            else
            {
                if (_virtualChars.ContainsKey(keyControl.Id))
                {
                    _virtualChars[keyControl.Id].KeyText = keyChar.KeyText;
                }
                else
                {
                    VirtualMapping virtualMapping = new()
                    {
                        KeyText = keyChar.KeyText
                    };
                    _virtualChars.Add(keyControl.Id, virtualMapping);
                }
            }
        }
        catch (Exception ex)
        {
            LogUtils.Log(ex);
        }
    }

    /// <summary>
    /// Toggles a clicked modifier: if it already sits in a slot, that slot and the later ones are
    /// cleared, otherwise it goes to the first free slot; with all three filled a new modifier is
    /// ignored.
    /// </summary>
    private void AddModifier(KeyControl keyControl)
    {
        try
        {
            if (!ClearModifier(keyControl))
            {
                SetModifier(keyControl);
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Matches by reference and clears from the slot holding keyControl to the end, e.g. with
    /// Shift, Ctrl, Alt selected, clicking Ctrl leaves only Shift. Returns false when keyControl is
    /// in no slot or clearing throws.
    /// </summary>
    private bool ClearModifier(KeyControl keyControl)
    {
        try
        {
            if (keyControl == _modifier)
            {
                SetModifier(null, 1);
                SetModifier(null, 2);
                SetModifier(null, 3);
                return true;
            }
            else if (keyControl == _modifier2)
            {
                SetModifier(null, 2);
                SetModifier(null, 3);
                return true;
            }
            else if (keyControl == _modifier3)
            {
                SetModifier(null, 3);
                return true;
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
        return false;
    }

    /// <summary>
    /// Puts keyControl in the first empty slot and leaves all slots unchanged if none is empty.
    /// </summary>
    private void SetModifier(KeyControl? keyControl)
    {
        try
        {
            if (_modifier == null)
            {
                SetModifier(keyControl, 1);
            }
            else if (_modifier2 == null)
            {
                SetModifier(keyControl, 2);
            }
            else if (_modifier3 == null)
            {
                SetModifier(keyControl, 3);
            }
        }
        catch (Exception ex)
        {
            LogUtils.Log(ex);
        }
    }

    /// <summary>
    /// Stores keyControl in slot 1, 2 or 3 and updates that slot's border and label: light blue
    /// with "MODIFIER" when empty, lime with the key text in upper case when set. Any other index
    /// does nothing.
    /// </summary>
    private void SetModifier(KeyControl? keyControl, int index)
    {
        if (index == 1)
        {
            _modifier = keyControl;

            if (_modifier == null)
            {
                modifierBoder.Background = Brushes.LightBlue;
                modifierTextBlock.Text = "MODIFIER";
            }
            else
            {
                modifierBoder.Background = Brushes.Lime;
                modifierTextBlock.Text = _modifier.Text.ToUpper();
            }
        }
        else if (index == 2)
        {
            _modifier2 = keyControl;

            if (_modifier2 == null)
            {
                modifier2Boder.Background = Brushes.LightBlue;
                modifier2TextBlock.Text = "MODIFIER";
            }
            else
            {
                modifier2Boder.Background = Brushes.Lime;
                modifier2TextBlock.Text = _modifier2.Text.ToUpper();
            }
        }
        else if (index == 3)
        {
            _modifier3 = keyControl;

            if (_modifier3 == null)
            {
                modifier3Boder.Background = Brushes.LightBlue;
                modifier3TextBlock.Text = "MODIFIER";
            }
            else
            {
                modifier3Boder.Background = Brushes.Lime;
                modifier3TextBlock.Text = _modifier3.Text.ToUpper();
            }
        }
    }

    /// <summary>
    /// Toggles between maximized and normal; a minimized window becomes maximized.
    /// </summary>
    private void AdjustWindowSize()
    {
        if (WindowState == WindowState.Maximized)
        {
            WindowState = WindowState.Normal;
        }
        else
        {
            WindowState = WindowState.Maximized;
        }
    }

    /// <summary>
    /// A double left click toggles maximize and a single left press starts DragMove, which needs
    /// the left button down, so other buttons are ignored.
    /// </summary>
    private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
    {
        if (e.ChangedButton == MouseButton.Left)
        {
            if (e.ClickCount == 2)
            {
                AdjustWindowSize();
            }
            else
            {
                DragMove();
            }
        }
    }

    private void MaximizeButton_Click(object sender, RoutedEventArgs e)
    {
        AdjustWindowSize();
    }

    private void MinimizeButton_Click(object sender, RoutedEventArgs e)
    {
        WindowState = WindowState.Minimized;
    }

    private void CloseButton_Click(object sender, RoutedEventArgs e)
    {
        Close();
    }

    /// <summary>
    /// Opens the context menu attached to the sender, placed below it; nothing happens if no menu
    /// is attached.
    /// </summary>
    private void MenuButton_Click(object sender, RoutedEventArgs e)
    {
        var menuButton = sender as DependencyObject;
        var menu = ContextMenuService.GetContextMenu(menuButton);
        if (menu == null)
        {
            return;
        }
        menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
        menu.PlacementTarget = sender as UIElement;
        menu.IsOpen = true;
    }

    /// <summary>
    /// Marks the event handled after opening the menu so it does not route further.
    /// </summary>
    private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
    {
        MenuButton_Click(sender, e);
        e.Handled = true;
    }

    /// <summary>
    /// Drops the command bindings and the owner as the window closes; exceptions are swallowed and
    /// Cancel is never set, so closing always goes ahead.
    /// </summary>
    private void Window_Closing(object sender, CancelEventArgs e)
    {
        try
        {
            if (this != null)
            {
                this.CommandBindings.Clear();
                this.Owner = null;
            }
        }
        catch
        {
        }
    }
    /// <summary>
    /// Layout, mappings and shortcuts are built here rather than in the constructor.
    /// </summary>
    private void Window_Loaded(object sender, RoutedEventArgs e)
    {
        this.InitializeProperties();
    }

    /// <summary>
    /// Focus returns to the text box after the first render and after each resize, so typed keys
    /// reach it.
    /// </summary>
    private void Window_ContentRendered(object sender, EventArgs e)
    {
        typeTextBox.Focus();
    }

    private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
    {
        typeTextBox.Focus();
    }

    private void HelpButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            HelpView.ShowHelp("Virtual Keyboard");
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Handles a click on the on-screen keyboard: modifier keys only change the slots, and other
    /// keys ask their mapping for the text matching the current slots. Keys with an id of 0 or
    /// less, or without a mapping, are ignored, though the click sound has already played.
    /// </summary>
    private void KeyBoard_KeyClick(object sender, RoutedEventArgs e)
    {
        try
        {
            MediaUtils.PlayType(_keySound);

            KeyControl? keyControl = ((KeyControl)sender);
            if (keyControl == null || keyControl.Id <= 0)
            {
                return;
            }

            if (keyControl.IsModifier)
            {
                AddModifier(keyControl);
                return;
            }
            else if (!_virtualChars.ContainsKey(keyControl.Id))
            {
                return;
            }

            string? text = _virtualChars[keyControl.Id].GetText(_modifier, _modifier2, _modifier3);
            // The text box is focused first because SendKeys sends the backspace to whichever
            // control has focus.
            typeTextBox.Focus();
            if (!string.IsNullOrEmpty(text))
            {
                // Both the control character and its two-character escaped form are accepted, so
                // "\b" and "\\b" both mean backspace, as "\n" and "\\n" both mean newline.
                if (text == "\b" || text == "\\b")
                {
                    Forms.SendKeys.SendWait("{BACKSPACE}");
                }
                else if (text == "\n" || text == "\\n")
                {
                    // Setting SelectedText leaves the inserted text selected; moving the start by
                    // the new line's length and zeroing the length puts the caret after it, e.g.
                    // two characters for "\r\n".
                    typeTextBox.SelectedText = Environment.NewLine;
                    typeTextBox.SelectionStart += Environment.NewLine.Length;
                    typeTextBox.SelectionLength = 0;
                }
                else
                {
                    // A modifier labelled "Capital" in any slot upper-cases the output, e.g. "q"
                    // is inserted as "Q".
                    if ((_modifier != null && _modifier.Text == "Capital") || (_modifier2 != null && _modifier2.Text == "Capital")
                        || (_modifier3 != null && _modifier3.Text == "Capital"))
                    {
                        typeTextBox.SelectedText = text.ToUpper();
                    }
                    else
                    {
                        typeTextBox.SelectedText = text;
                    }
                    // The caret moves one character past the start of the inserted text and the
                    // selection collapses.
                    typeTextBox.SelectionStart += 1;
                    typeTextBox.SelectionLength = 0;
                }
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Maps a physical key press by casting the WPF Key to int, so this path finds mappings only
    /// where key control ids equal Key values. With a single modifier passed, only the base and
    /// one-modifier texts can come back. Backspace and newline texts return without setting
    /// Handled, so the text box acts on the key itself; other texts are inserted and the key marked
    /// handled so its own character is not typed.
    /// </summary>
    private void TypeTextBox_KeyDown(object sender, KeyEventArgs e)
    {
        try
        {
            KeyControl? modifier = null;
            // Only one physical modifier is taken, the first held in the order Shift, Ctrl, Alt.
            // Whichever of them is held goes to the first slot.
            if (System.Windows.Input.Keyboard.IsKeyDown(Key.LeftShift))
            {
                // The indexer throws when the layout has no control with this Key's value, and the
                // error is shown to the user.
                modifier = keyBoard.KeyControls[(int)Key.LeftShift];
            }
            else if (System.Windows.Input.Keyboard.IsKeyDown(Key.RightShift))
            {
                modifier = keyBoard.KeyControls[(int)Key.RightShift];
            }
            else if (System.Windows.Input.Keyboard.IsKeyDown(Key.LeftCtrl))
            {
                modifier = keyBoard.KeyControls[(int)Key.LeftCtrl];
            }
            else if (System.Windows.Input.Keyboard.IsKeyDown(Key.RightCtrl))
            {
                modifier = keyBoard.KeyControls[(int)Key.RightCtrl];
            }
            else if (System.Windows.Input.Keyboard.IsKeyDown(Key.LeftAlt))
            {
                modifier = keyBoard.KeyControls[(int)Key.LeftAlt];
            }
            else if (System.Windows.Input.Keyboard.IsKeyDown(Key.RightAlt))
            {
                modifier = keyBoard.KeyControls[(int)Key.RightAlt];
            }

            // An unmapped key returns before shortcut dispatch, so shortcuts run only for mapped
            // keys that yield empty text.
            if (!_virtualChars.ContainsKey((int)e.Key))
            {
                return;
            }

            string? text = _virtualChars[(int)e.Key].GetText(modifier);
            typeTextBox.Focus();
            if (!string.IsNullOrEmpty(text))
            {
                if (text == "\b" || text == "\\b" || text == "\n" || text == "\\n")
                {
                    return;
                }

                typeTextBox.SelectedText = text;
                typeTextBox.SelectionStart += 1;
                typeTextBox.SelectionLength = 0;
                e.Handled = true;
            }
            else
            {
                e.Handled = HandleKeyDown(e.Key);
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Plays the key sound on every key release in the text box, whether or not the key is mapped.
    /// </summary>
    private void TypeTextBox_KeyUp(object sender, KeyEventArgs e)
    {
        try
        {
            MediaUtils.PlayType(_keySound);
            if (!_virtualChars.ContainsKey((int)e.Key))
            {
                return;
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }


    /// <summary>
    /// Output of one physical key under the modifier combinations recorded by AddVitual: base text,
    /// one-modifier text, and two- and three-modifier texts, each paired with the modifier controls
    /// it needs.
    /// </summary>
    private class VirtualMapping
    {
        public KeyControl? KeyControl { get; set; }

        public string? KeyText { get; set; }

        public string? KeyText1 { get; set; }

        public string? KeyText2 { get; set; }

        public string? KeyText3 { get; set; }

        public KeyControl? Modifier1 { get; set; }

        public KeyControl? Modifier21 { get; set; }

        public KeyControl? Modifier22 { get; set; }

        public KeyControl? Modifier31 { get; set; }

        public KeyControl? Modifier32 { get; set; }

        public KeyControl? Modifier33 { get; set; }

        /// <summary>
        /// Returns the text for the given slot contents, trying three, two and one modifiers by
        /// control id, then the same checks by control text, then the base text. The number of
        /// filled slots must equal the number stored, but order does not matter: stored Ctrl and
        /// Alt match slots Alt then Ctrl. If nothing matches, even with modifiers selected, the
        /// base text is returned; an exception is logged and null returned.
        /// </summary>
        public string? GetText(KeyControl? modifier = null, KeyControl? modifier2 = null, KeyControl? modifier3 = null)
        {
            try
            {
                if (modifier != null && modifier2 != null && modifier3 != null && Modifier31 != null && Modifier32 != null && Modifier33 != null)
                {
                    if ((modifier.Id == Modifier31.Id || modifier.Id == Modifier32.Id || modifier.Id == Modifier33.Id) &&
                        (modifier2.Id == Modifier31.Id || modifier2.Id == Modifier32.Id || modifier2.Id == Modifier33.Id) &&
                        (modifier3.Id == Modifier31.Id || modifier3.Id == Modifier32.Id || modifier3.Id == Modifier33.Id))
                    {
                        return KeyText3;
                    }
                }

                if (modifier != null && modifier2 != null && modifier3 == null && Modifier21 != null && Modifier22 != null)
                {
                    if ((modifier.Id == Modifier21.Id || modifier.Id == Modifier22.Id) && (modifier2.Id == Modifier21.Id || modifier2.Id == Modifier22.Id))
                    {
                        return KeyText2;
                    }
                }

                if (modifier != null && modifier2 == null && modifier3 == null && Modifier1 != null && modifier.Id == Modifier1.Id)
                {
                    return KeyText1;
                }

                // Second pass compares by Text instead of Id, so a different control with the same
                // label can stand in for the stored one.
                if (modifier != null && modifier2 != null && modifier3 != null && Modifier31 != null && Modifier32 != null && Modifier33 != null)
                {
                    if ((modifier.Text == Modifier31.Text || modifier.Text == Modifier32.Text || modifier.Text == Modifier33.Text) &&
                        (modifier2.Text == Modifier31.Text || modifier2.Text == Modifier32.Text || modifier2.Text == Modifier33.Text) &&
                        (modifier3.Text == Modifier31.Text || modifier3.Text == Modifier32.Text || modifier3.Text == Modifier33.Text))
                    {
                        return KeyText3;
                    }
                }

                if (modifier != null && modifier2 != null && modifier3 == null && Modifier21 != null && Modifier22 != null)
                {
                    if ((modifier.Text == Modifier21.Text || modifier.Text == Modifier22.Text) && (modifier2.Text == Modifier21.Text || modifier2.Text == Modifier22.Text))
                    {
                        return KeyText2;
                    }
                }

                if (modifier != null && modifier2 == null && modifier3 == null && Modifier1 != null && modifier.Text == Modifier1.Text)
                {
                    return KeyText1;
                }

                return KeyText;
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
                return null;
            }
        }
    }
}

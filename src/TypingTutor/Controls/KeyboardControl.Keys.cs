using System;
using System.ComponentModel;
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
    /// Keys on the panel (add, update, select, move, delete), the rest keys of the fingers, key
    /// highlighting with its finger, and the geometry the finger drawing uses.
    /// </summary>
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged
    {
        #region keys

        public void ClearAllKeys()
        {
            DeselectAll();
            ClearHighlights();
            KeyBoardPanel.Children.Clear();
            KeyControls.Clear();
            // leaves the (0, "") entry, the "no key" choice for a char's modifiers
            RefreshKeyControlsData();
            _prevAdded = null;
            _leftPinkyRestKey = _leftRingRestKey = _leftMiddleRestKey = _leftIndexRestKey = _leftThumbRestKey = null;
            _rightPinkyRestKey = _rightRingRestKey = _rightMiddleRestKey = _rightIndexRestKey = _rightThumbRestKey = null;
        }

        /// <summary>
        /// Puts the key on the panel under its Id, wires its events, and makes it its finger's rest
        /// key when FingerStart is set. A repeated Id throws before the panel is touched.
        /// </summary>
        public void AddKey(KeyControl control)
        {
            KeyControls.Add(control.Id, control);
            control.DesignMode = DesignMode;
            control.KeyFontFamily = KeyboardFontFamily;
            control.KeyFontSize = KeyboardFontSize;
            control.MouseClick += KeyControl_MouseClick;
            control.MouseDown += KeyControl_MouseDown;
            control.MouseMove += KeyControl_MouseMove;
            control.MouseUp += KeyControl_MouseUp;
            control.MouseDoubleClick += KeyControl_MouseDoubleClick;
            control.LeftDown += KeyControl_LeftDown;
            control.LeftMove += KeyControl_LeftMove;
            control.LeftUp += KeyControl_LeftUp;
            control.TopDown += KeyControl_TopDown;
            control.TopMove += KeyControl_TopMove;
            control.TopUp += KeyControl_TopUp;
            control.RightDown += KeyControl_RightDown;
            control.RightMove += KeyControl_RightMove;
            control.RightUp += KeyControl_RightUp;
            control.BottomDown += KeyControl_BottomDown;
            control.BottomMove += KeyControl_BottomMove;
            control.BottomUp += KeyControl_BottomUp;
            KeyBoardPanel.Children.Add(control);
            _prevAdded = control;
            if (DesignMode)
            {
                KeyControlsData.Add(new System.Collections.Generic.KeyValuePair<int, string>(control.Id, control.Text.Replace(Environment.NewLine, " ")));
            }
            if (control.FingerStart)
            {
                SetRestKey(control);
            }
        }

        /// <summary>
        /// Design mode: a new key from the key popup, the size of the key added (or loaded) before
        /// it and placed to its right (on the next row when the panel is full).
        /// </summary>
        public void AddKey(int id, string text, string name, Fingers finger, bool? fingerStart, string image, bool? modifier, bool? isReturn, double returnLeftSpace, double returnTopSpace)
        {
            if (KeyControls.ContainsKey(id))
            {
                ShowMessage(AppUtils.GetLocalString("StrKey", "Key") + " " + id + " " + AppUtils.GetLocalString("StrAlreadyExists", "already exists"), MessageTypes.Alert);
                return;
            }
            double panelWidth = KeyBoardPanel.ActualWidth;
            double panelHeight = KeyBoardPanel.ActualHeight;
            var control = new KeyControl();
            SetKeyProperties(control, id, text, name, finger, fingerStart, image, modifier, isReturn, returnLeftSpace, returnTopSpace);
            control.SetSize(_prevAdded?.Width ?? panelWidth / 15, _prevAdded?.Height ?? panelHeight / 5, panelWidth, panelHeight);
            double left = _prevAdded == null ? 0 : _prevAdded.Margin.Left + _prevAdded.Width;
            double top = _prevAdded == null ? 0 : _prevAdded.Margin.Top;
            if (left + control.Width > panelWidth)
            {
                left = 0;
                top += control.Height;
            }
            control.SetMargin(left, top, panelWidth, panelHeight);
            AddKey(control);
            SetKeyDefaultColor(control);
            DrawFingers();
        }

        public void UpdateKey(KeyControl control, int id, string text, string name, Fingers finger, bool? fingerStart, string image, bool? modifier, bool? isReturn, double returnLeftSpace, double returnTopSpace)
        {
            if (id != control.Id)
            {
                if (KeyControls.ContainsKey(id))
                {
                    ShowMessage(AppUtils.GetLocalString("StrKey", "Key") + " " + id + " " + AppUtils.GetLocalString("StrAlreadyExists", "already exists"), MessageTypes.Alert);
                    return;
                }
                KeyControls.Remove(control.Id);
                KeyControls.Add(id, control);
            }
            RemoveRestKey(control);
            SetKeyProperties(control, id, text, name, finger, fingerStart, image, modifier, isReturn, returnLeftSpace, returnTopSpace);
            if (control.FingerStart)
            {
                SetRestKey(control);
            }
            RefreshKeyControlsData();
            SetKeyDefaultColor(control);
            DrawFingers();
        }

        private static void SetKeyProperties(KeyControl control, int id, string text, string name, Fingers finger, bool? fingerStart, string image, bool? modifier, bool? isReturn, double returnLeftSpace, double returnTopSpace)
        {
            control.Id = id;
            control.Text = text;
            control.KeyName = name;
            control.Finger = finger;
            control.FingerStart = fingerStart == true;
            control.KeyImage = image;
            control.IsModifier = modifier == true;
            control.IsReturnKey = isReturn == true;
            control.SetReturnKeySpace(returnLeftSpace, returnTopSpace);
        }

        /// <summary>
        /// Design mode: opens the key popup filled from the key, which becomes the one selected
        /// key so that the popup's button updates it. With no key the popup is empty and adds one.
        /// </summary>
        public void EditKey(KeyControl key)
        {
            if (!DesignMode)
            {
                return;
            }
            DeselectAll();
            keySelectTextBox.Text = string.Empty;
            if (key == null)
            {
                keyIdTextBox.Text = keyNameTextBox.Text = keyTextTextBox.Text = imageComboBox.Text = string.Empty;
                fingerComboBox.SelectedItem = Fingers.None;
                fingerStartCheckBox.IsChecked = modifierCheckBox.IsChecked = returnKeyCheckBox.IsChecked = false;
                returnLeftSpaceNumControl.Value = returnTopSpaceNumControl.Value = 20;
                addButton.Content = _addLabel;
            }
            else
            {
                Select(key);
                keyIdTextBox.Text = key.Id.ToString();
                keyNameTextBox.Text = key.KeyName;
                keyTextTextBox.Text = key.Text;
                fingerComboBox.SelectedItem = key.Finger;
                imageComboBox.Text = key.KeyImage;
                fingerStartCheckBox.IsChecked = key.FingerStart;
                modifierCheckBox.IsChecked = key.IsModifier;
                returnKeyCheckBox.IsChecked = key.IsReturnKey;
                // the return key's spaces are kept as "left,top" in the return button's Tag
                var spaces = key.ReturnKeyButton.Tag.ToString().Split(',');
                returnLeftSpaceNumControl.Value = spaces.Length > 0 && double.TryParse(spaces[0], out var left) ? (int)left : 0;
                returnTopSpaceNumControl.Value = spaces.Length > 1 && double.TryParse(spaces[1], out var top) ? (int)top : 0;
                addButton.Content = _updateLabel;
            }
            keyPopup.IsOpen = true;
        }

        public void Select(KeyControl key)
        {
            if (key == null)
            {
                return;
            }
            // Ctrl adds to the selection; a plain click on an unselected key starts a new one.
            if (!_selectedKeys.Contains(key))
            {
                if (!Keyboard.IsKeyDown(Key.LeftCtrl) && !Keyboard.IsKeyDown(Key.RightCtrl))
                {
                    DeselectAll();
                }
                _selectedKeys.Add(key);
            }
            key.Select();
            Focus();
        }

        public void SelectAll()
        {
            foreach (var key in KeyControls.Values.Where(k => !_selectedKeys.Contains(k)))
            {
                _selectedKeys.Add(key);
            }
            foreach (var key in _selectedKeys)
            {
                key.Select();
            }
        }

        public void DeselectAll()
        {
            foreach (var key in _selectedKeys)
            {
                key.Deselect();
            }
            _selectedKeys.Clear();
        }

        public void MoveSelected(double xOffset, double yOffset)
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }
            foreach (var key in _selectedKeys)
            {
                key.SetMargin(key.Margin.Left + xOffset, key.Margin.Top + yOffset, KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
            }
            IsChanged = true;
        }

        public void DeleteSelected()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }
            foreach (var key in _selectedKeys)
            {
                KeyBoardPanel.Children.Remove(key);
                KeyControls.Remove(key.Id);
                RemoveRestKey(key);
                if (_prevAdded == key)
                {
                    _prevAdded = null;
                }
            }
            _selectedKeys.Clear();
            RefreshKeyControlsData();
            DrawFingers();
            IsChanged = true;
        }

        private void SetRestKey(KeyControl key)
        {
            switch (key.Finger)
            {
                case Fingers.LeftPinky: _leftPinkyRestKey = key; break;
                case Fingers.LeftRing: _leftRingRestKey = key; break;
                case Fingers.LeftMiddle: _leftMiddleRestKey = key; break;
                case Fingers.LeftIndex: _leftIndexRestKey = key; break;
                case Fingers.LeftThumb: _leftThumbRestKey = key; break;
                case Fingers.RightPinky: _rightPinkyRestKey = key; break;
                case Fingers.RightRing: _rightRingRestKey = key; break;
                case Fingers.RightMiddle: _rightMiddleRestKey = key; break;
                case Fingers.RightIndex: _rightIndexRestKey = key; break;
                case Fingers.RightThumb: _rightThumbRestKey = key; break;
            }
        }

        private void RemoveRestKey(KeyControl key)
        {
            if (_leftPinkyRestKey == key) _leftPinkyRestKey = null;
            if (_leftRingRestKey == key) _leftRingRestKey = null;
            if (_leftMiddleRestKey == key) _leftMiddleRestKey = null;
            if (_leftIndexRestKey == key) _leftIndexRestKey = null;
            if (_leftThumbRestKey == key) _leftThumbRestKey = null;
            if (_rightPinkyRestKey == key) _rightPinkyRestKey = null;
            if (_rightRingRestKey == key) _rightRingRestKey = null;
            if (_rightMiddleRestKey == key) _rightMiddleRestKey = null;
            if (_rightIndexRestKey == key) _rightIndexRestKey = null;
            if (_rightThumbRestKey == key) _rightThumbRestKey = null;
        }

        private void KeyControl_MouseClick(object sender, RoutedEventArgs e)
        {
            KeyClick?.Invoke(sender, e);
        }

        #endregion keys

        #region chars and highlight

        /// <summary>
        /// The character's entry, or null when this keyboard has none.
        /// </summary>
        public KeyChar GetKeyChar(string keyText)
        {
            return keyText != null && KeyChars.TryGetValue(keyText, out var keyChar) ? keyChar : null;
        }

        public KeyControl GetKeyControl(KeyChar keyChar)
        {
            return KeyControls.TryGetValue(keyChar.KeyId, out var key) ? key : null;
        }

        /// <summary>
        /// Index 0 is the first modifier, 1 the second and 2 the third; null when that modifier is
        /// not set or has no key.
        /// </summary>
        public KeyControl GetModifierKey(KeyChar keyChar, int index)
        {
            int id = index == 0 ? keyChar.ModifierId : index == 1 ? keyChar.Modifier2Id : keyChar.Modifier3Id;
            return id > 0 && KeyControls.TryGetValue(id, out var key) ? key : null;
        }

        public void RemoveChar(KeyChar keyChar)
        {
            KeyChars.Remove(keyChar.KeyText);
            KeyCharsData.Remove(keyChar);
        }

        /// <summary>
        /// Lights the key that types the character and its modifiers (when KeyHighlight is on),
        /// moves the fingers that press them, and raises FingerStateChanged with those keys.
        /// </summary>
        public void HighlightKey(string keyText)
        {
            ClearHighlights();
            var keyChar = GetKeyChar(keyText);
            if (keyChar != null)
            {
                _highlightKey = GetKeyControl(keyChar);
                _highlightModifier = GetModifierKey(keyChar, 0);
                _highlightModifier2 = GetModifierKey(keyChar, 1);
                _highlightModifier3 = GetModifierKey(keyChar, 2);
            }
            if (KeyHighlight)
            {
                _highlightKey?.Highlight(KeyHighlightBrush);
                _highlightModifier?.Highlight(ModifierHighlightBrush);
                _highlightModifier2?.Highlight(Modifier2HighlightBrush);
                _highlightModifier3?.Highlight(Modifier3HighlightBrush);
            }
            if (_highlightKey != null)
            {
                HighlightFinger(_highlightKey);
            }
            if (_highlightModifier != null)
            {
                HighlightFinger(_highlightModifier);
            }
            FingerStateChanged?.Invoke(this, new FingerStateArgs
            {
                Key = _highlightKey,
                ModifierKey = _highlightModifier,
                Modifier2Key = _highlightModifier2,
                Modifier3Key = _highlightModifier3
            });
        }

        /// <summary>
        /// Restores the highlighted keys and puts the fingers back on their rest keys.
        /// </summary>
        public void ClearHighlights()
        {
            _highlightKey?.UnHighlight();
            _highlightModifier?.UnHighlight();
            _highlightModifier2?.UnHighlight();
            _highlightModifier3?.UnHighlight();
            _highlightKey = _highlightModifier = _highlightModifier2 = _highlightModifier3 = null;
            DrawFingers();
        }

        /// <summary>
        /// Draws the finger that types the key reaching for it.
        /// </summary>
        public void HighlightFinger(KeyControl key)
        {
            switch (key.Finger)
            {
                case Fingers.LeftPinky: DrawLeftPinky(key); break;
                case Fingers.LeftRing: DrawLeftRing(key); break;
                case Fingers.LeftMiddle: DrawLeftMiddle(key); break;
                case Fingers.LeftIndex: DrawLeftIndex(key); break;
                case Fingers.LeftThumb: DrawLeftThumb(key); break;
                case Fingers.RightPinky: DrawRightPinky(key); break;
                case Fingers.RightRing: DrawRightRing(key); break;
                case Fingers.RightMiddle: DrawRightMiddle(key); break;
                case Fingers.RightIndex: DrawRightIndex(key); break;
                case Fingers.RightThumb: DrawRightThumb(key); break;
            }
        }

        private void ShowMessage(string message, MessageTypes messageType)
        {
            MesssageRaised?.Invoke(this, new MessageItem(message, messageType));
        }

        #endregion chars and highlight

        #region finger geometry

        /// <summary>
        /// Finger widths follow the key size: a share of the width of an index finger's rest key
        /// (left, else right), 0 before one is known.
        /// </summary>
        private double GetFingerUnit()
        {
            var key = _leftIndexRestKey ?? _rightIndexRestKey;
            return key == null ? 0 : key.ActualWidth;
        }

        private double GetPinkyWidth() => GetFingerUnit() * 0.4;

        private double GetRingWidth() => GetFingerUnit() * 0.45;

        private double GetMiddleWidth() => GetFingerUnit() * 0.5;

        private double GetIndexWidth() => GetFingerUnit() * 0.5;

        private double GetThumbWidth() => GetFingerUnit() * 0.55;

        private static double GetLength(Point p1, Point p2)
        {
            return (p2 - p1).Length;
        }

        /// <summary>
        /// Direction from p1 to p2 in degrees, clockwise from the x axis (screen y grows downward).
        /// </summary>
        private static double GetAngle(Point p1, Point p2)
        {
            return Math.Atan2(p2.Y - p1.Y, p2.X - p1.X) * 180 / Math.PI;
        }

        private static void RotatedImage(Image image, double angle, double centerX, double centerY)
        {
            image.RenderTransform = new RotateTransform(angle, centerX, centerY);
        }

        /// <summary>
        /// The segment p1-p2 moved sideways by offset: to the right of the direction p1 to p2 as
        /// seen on screen, so the reversed segment moves to the other side.
        /// </summary>
        private static (Point, Point) GetParallelPoints(Point p1, Point p2, double offset)
        {
            var direction = p2 - p1;
            if (direction.Length == 0)
            {
                return (p1, p2);
            }
            direction.Normalize();
            var shift = new Vector(-direction.Y, direction.X) * offset;
            return (p1 + shift, p2 + shift);
        }

        /// <summary>
        /// X of the line through a and b at height y (a.X for a horizontal line).
        /// </summary>
        private static double GetX(double y, Point a, Point b)
        {
            if (b.Y == a.Y)
            {
                return a.X;
            }
            return a.X + (y - a.Y) * (b.X - a.X) / (b.Y - a.Y);
        }

        #endregion finger geometry
    }
}

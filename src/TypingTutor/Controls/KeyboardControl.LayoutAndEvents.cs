/*
 * Edits and persists the on-screen keyboard layout: it resizes, aligns, spaces and sizes the
 * selected key controls inside KeyBoardPanel, fits the panel to the control, loads and saves the
 * layout as XML, and handles the mouse, keyboard and popup events that drive these operations.
 * Mouse handlers store a start point in _position on button-down. On each move with the left
 * button held, they pass the delta since that point to SizeSelected or MoveSelected and then store
 * the new point, so each event applies only the latest movement. The editing methods work on
 * _selectedKeys, and the alignment and sizing ones use the first selected key as the reference.
 * Once past their guard they set IsChanged. Key positions are kept in panel pixels while editing
 * and are written to XML as percentages of the panel's current size.
 */
using Microsoft.Win32;
using System;
using System.Threading.Tasks;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Xml;
using System.Globalization;
// using TypingTutor.Engine;
using TypingTutor.Properties;
// using TypingTutor.UI;
using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged
    {
        /// <summary>
        /// Grows or shrinks every selected key by offset pixels on one edge; a positive offset
        /// enlarges it. Moving the left or top edge also shifts the margin by the opposite amount,
        /// so the right or bottom edge stays put. For example, offset 5 on Left turns a key 40 wide
        /// at left 100 into one 45 wide at left 95. Right and Bottom only change the size, because
        /// the margin anchors the left and top edges.
        /// </summary>
        public void SizeSelected(double offset, SizeTypes sizeType)
        {
            // Nothing happens without a selection, outside design mode, or while the control is
            // disabled; a similar guard opens the other editing methods below.
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }

            if (sizeType == SizeTypes.Left)
            {
                foreach (var key in _selectedKeys)
                {
                    // Every set call also receives the panel's current pixel size.
                    key.SetWidth(key.Width + offset, KeyBoardPanel.ActualWidth);
                    // offset * -1 moves the left edge outward by the amount the width grew, so the
                    // right edge stays where it was.
                    key.SetMargin(key.Margin.Left + (offset * -1), key.Margin.Top, KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
                }
            }
            else if (sizeType == SizeTypes.Top)
            {
                foreach (var key in _selectedKeys)
                {
                    key.SetHeight(key.Height + offset, KeyBoardPanel.ActualHeight);
                    // Same idea vertically: the top moves up by the amount the height grew, so the
                    // bottom edge stays fixed.
                    key.SetMargin(key.Margin.Left, key.Margin.Top + (offset * -1), KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
                }
            }
            else if (sizeType == SizeTypes.Right)
            {
                foreach (var key in _selectedKeys)
                {
                    key.SetWidth(key.Width + offset, KeyBoardPanel.ActualWidth);
                }
            }
            else if (sizeType == SizeTypes.Bottom)
            {
                foreach (var key in _selectedKeys)
                {
                    key.SetHeight(key.Height + offset, KeyBoardPanel.ActualHeight);
                }
            }

            IsChanged = true;
        }

        /// <summary>
        /// Gives every selected key the top margin of the first selected key and leaves horizontal
        /// positions alone, so selection order decides which key is the reference.
        /// </summary>
        public void AlighnTops()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }
            var first = _selectedKeys[0];
            foreach (var key in _selectedKeys)
            {
                key.SetMargin(key.Margin.Left, first.Margin.Top, KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
            }
            IsChanged = true;
        }

        /// <summary>
        /// Gives every selected key the first selected key's left margin and keeps each key's top.
        /// </summary>
        public void AlighnLefts()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }
            var first = _selectedKeys[0];
            foreach (var key in _selectedKeys)
            {
                key.SetMargin(first.Margin.Left, key.Margin.Top, KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
            }
            IsChanged = true;
        }

        /// <summary>
        /// Lines bottom edges up on the first key's bottom margin: each key's top becomes the panel
        /// height minus that margin minus the key's own height. For example, on a panel 300 high
        /// with a first-key bottom margin of 50, a key 40 high gets top 210, so its bottom sits 50
        /// from the panel's bottom.
        /// </summary>
        public void AlighnBottoms()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }
            var first = _selectedKeys[0];
            foreach (var key in _selectedKeys)
            {
                key.SetMargin(key.Margin.Left, KeyBoardPanel.ActualHeight - (first.Margin.Bottom + key.Height), KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
            }
            IsChanged = true;
        }

        /// <summary>
        /// Mirrors AlighnBottoms horizontally: on an 800-wide panel with a first-key right margin
        /// of 30, a key 60 wide gets left 710.
        /// </summary>
        public void AlighnRights()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }
            var first = _selectedKeys[0];
            foreach (var key in _selectedKeys)
            {
                key.SetMargin(KeyBoardPanel.ActualWidth - (first.Margin.Right + key.Width), key.Margin.Top, KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
            }
            IsChanged = true;
        }

        /// <summary>
        /// Packs the selected keys edge to edge from left to right in selection order, starting at
        /// the first key's left; vertical positions are untouched. For example, with the first key
        /// at 100 and 40 wide, a second key 50 wide lands at 140 and a third at 190.
        /// </summary>
        public void ConsecutiveHorizontal()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }
            var lastLeft = _selectedKeys[0].Margin.Left;
            foreach (var key in _selectedKeys)
            {
                key.SetMargin(lastLeft, key.Margin.Top, KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
                // Reads back the margin just set, so the next key begins at this key's right edge.
                lastLeft = key.Margin.Left + key.Width;
            }
            IsChanged = true;
        }

        /// <summary>
        /// Stacks the selected keys top to bottom in selection order with no gaps, starting at the
        /// first key's top and keeping each key's left.
        /// </summary>
        public void ConsecutiveVertical()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }
            var lastTop = _selectedKeys[0].Margin.Top;
            foreach (var key in _selectedKeys)
            {
                key.SetMargin(key.Margin.Left, lastTop, KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
                lastTop = key.Margin.Top + key.Height;
            }
            IsChanged = true;
        }

        /// <summary>
        /// Spreads the selected keys evenly across the span they already cover. The gap is the
        /// distance from the leftmost left edge to the rightmost right edge, minus the summed
        /// widths, divided by the number of gaps. Keys are then laid out in selection order from
        /// the first key's left, not from the leftmost one.
        /// </summary>
        public void SameHorizontalSapce()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }

            // min starts high and max at zero so the first key's edges replace them.
            double min = 999999;
            double max = 0;
            double totalWidth = 0;
            foreach (var key in _selectedKeys)
            {
                totalWidth += key.Width;
                if (key.Margin.Left < min)
                {
                    min = key.Margin.Left;
                }
                if (key.Margin.Left + key.Width > max)
                {
                    max = key.Margin.Left + key.Width;
                }
            }

            // For example, three keys 40 wide spanning 100 to 300 give (200 - 120) / 2 = 40 pixels
            // between neighbours.
            var space = (max - min - totalWidth) / (_selectedKeys.Count - 1);

            var lastLeft = _selectedKeys[0].Margin.Left;
            foreach (var key in _selectedKeys)
            {
                key.SetMargin(lastLeft, key.Margin.Top, KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
                lastLeft = key.Margin.Left + key.Width + space;
            }
            IsChanged = true;
        }

        /// <summary>
        /// Vertical counterpart of SameHorizontalSapce: the free height in the covered span is
        /// shared equally between neighbours in selection order.
        /// </summary>
        public void SameVerticalSapce()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }

            double min = 999999;
            double max = 0;
            double totalHeight = 0;
            foreach (var key in _selectedKeys)
            {
                totalHeight += key.Height;
                if (key.Margin.Top < min)
                {
                    min = key.Margin.Top;
                }
                if (key.Margin.Top + key.Height > max)
                {
                    max = key.Margin.Top + key.Height;
                }
            }

            // For example, two keys 30 high spanning 0 to 100 leave a gap of 40.
            var space = (max - min - totalHeight) / (_selectedKeys.Count - 1);

            var lastTop = _selectedKeys[0].Margin.Top;
            foreach (var key in _selectedKeys)
            {
                key.SetMargin(key.Margin.Left, lastTop, KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
                lastTop = key.Margin.Top + key.Height + space;
            }
            IsChanged = true;
        }

        /// <summary>
        /// Copies the first selected key's width to every selected key; left edges stay, so keys
        /// change size toward the right.
        /// </summary>
        public void SameWidth()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }
            var first = _selectedKeys[0];
            foreach (var key in _selectedKeys)
            {
                key.SetWidth(first.Width, KeyBoardPanel.ActualWidth);
            }
            IsChanged = true;
        }
        /// <summary>
        /// Copies the first selected key's height to every selected key; top edges stay, so only
        /// the bottoms move.
        /// </summary>
        public void SameHeight()
        {
            if (_selectedKeys.Count < 1 || !DesignMode)
            {
                return;
            }
            var first = _selectedKeys[0];
            foreach (var key in _selectedKeys)
            {
                key.SetHeight(first.Height, KeyBoardPanel.ActualHeight);
            }
            IsChanged = true;
        }

        /// <summary>
        /// Copies both the width and the height of the first selected key to all selected keys,
        /// keeping their positions.
        /// </summary>
        public void SameSize()
        {
            if (_selectedKeys.Count < 1 || !DesignMode || !Enabled)
            {
                return;
            }
            var first = _selectedKeys[0];
            foreach (var key in _selectedKeys)
            {
                key.SetWidth(first.Width, KeyBoardPanel.ActualWidth);
                key.SetHeight(first.Height, KeyBoardPanel.ActualHeight);
            }
            IsChanged = true;
        }

        /// <summary>
        /// Fits the keyboard panel into the control at a 100:38 width-to-height ratio, then
        /// repositions every key for the new size and redraws the finger overlay. The panel takes
        /// the full width when the matching height fits, otherwise the full height. For example, a
        /// 1000 by 500 control gives a 1000 by 380 panel, and a 1000 by 300 control gives about 789
        /// by 300. When IsNumeric is set the panel sizes are left alone and only keys and fingers
        /// are refreshed.
        /// </summary>
        public async void SetSize()
        {
            if (!IsNumeric)
            {
                // Width:Height = 58:152
                var minWdith = (ActualWidth / 100.0) * 38.0;
                // minWdith is the height a full-width panel needs, 38% of the control's width.
                if (minWdith <= ActualHeight)
                {
                    KeyBoardPanel.Height = minWdith;
                    KeyBoardPanel.Width = ActualWidth;
                }
                else
                {
                    KeyBoardPanel.Height = ActualHeight;
                    KeyBoardPanel.Width = (ActualHeight / 38.0 * 100);
                }

                // The hands overlay always matches the keyboard panel so finger drawings line up
                // with the keys.
                HandsPanel.Width = KeyBoardPanel.Width;
                HandsPanel.Height = KeyBoardPanel.Height;
            }

            // Assumes every child of the panel is a KeyControl, since each is cast with as and
            // used directly.
            foreach (var elem in KeyBoardPanel.Children)
            {
                var key = elem as KeyControl;
                // Keys are placed against the panel's ActualWidth and ActualHeight, which WPF
                // updates on a layout pass rather than when Width and Height are assigned above.
                key.RePosition(KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
            }

            // Fingers are drawn now and again after a 10 ms pause on the UI context, giving
            // pending layout a chance to run before the second drawing.
            DrawFingers();
            await Task.Delay(10);
            DrawFingers();

            // Any highlighted key and modifier are highlighted again on the freshly drawn fingers.
            if (_highlightKey != null)
            {
                HighlightFinger(_highlightKey);
            }
            if (_highlightModifier != null)
            {
                HighlightFinger(_highlightModifier);
            }
        }

        #region Xml

        /// <summary>
        /// Loads a layout from a document with a keyboard root. Its name, local_name and language
        /// attributes must be present; font and fontsize are optional and keep their current values
        /// when absent. Existing keys and chars are cleared and rebuilt in document order from the
        /// keys and chars elements, each key positioned against the panel's current actual size.
        /// Fingers and key colours are then refreshed.
        /// </summary>
        public void SetXml(XmlDocument xKeyboardDoc)
        {
            var xmlNode = xKeyboardDoc.SelectSingleNode("keyboard");
            KeyboardName = xmlNode.Attributes["name"].Value;
            LocalName = xmlNode.Attributes["local_name"].Value;
            KeyboardLanguage = xmlNode.Attributes["language"].Value;
            var font = xmlNode.Attributes["font"];
            if (font != null)
            {
                KeyboardFont = font.Value;
            }

            var fontSize = xmlNode.Attributes["fontsize"];
            if (fontSize != null)
            {
                // fontsize must be an integer string; int.Parse throws otherwise.
                KeyboardFontSize = int.Parse(fontSize.Value);
            }

            // The keys and chars elements are dereferenced directly, so both must exist.
            var xKeys = xKeyboardDoc.SelectSingleNode("keyboard/keys");
            ClearAllKeys();
            foreach (XmlNode xKey in xKeys.ChildNodes)
            {
                var control = new KeyControl();
                control.SetXml(xKey);
                control.RePosition(KeyBoardPanel.ActualWidth, KeyBoardPanel.ActualHeight);
                AddKey(control);
            }

            var xChars = xKeyboardDoc.SelectSingleNode("keyboard/chars");
            ClearChars();
            foreach (XmlNode xChar in xChars.ChildNodes)
            {
                var data = new KeyChar(xChar);
                AddChar(data);
            }

            DrawFingers();
            SetKeyColors();
        }

        /// <summary>
        /// Builds the counterpart of SetXml: a UTF-8 declaration, a keyboard root with five
        /// attributes, a keys element with one child per panel child, and a chars element built
        /// from KeyCharsData. Each key's own XML gets left, width, top and height added as
        /// percentages of the panel's actual size. These are written with the invariant culture so
        /// a decimal point is used in every locale. For example, a key at left 80 and 40 wide on an
        /// 800-pixel panel is stored as left 10 and width 5.
        /// </summary>
        public XmlDocument GetXml()
        {
            var xmlDoc = new XmlDocument();
            var declaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", null);
            // The new document has no element yet, so root is null and InsertBefore with a null
            // reference node appends the declaration; the keyboard element is appended after it.
            var root = xmlDoc.DocumentElement;
            xmlDoc.InsertBefore(declaration, root);

            var keyboard = xmlDoc.CreateElement("keyboard");

            var xName = xmlDoc.CreateAttribute("name");
            xName.Value = KeyboardName;
            keyboard.Attributes.Append(xName);

            var xLocalName = xmlDoc.CreateAttribute("local_name");
            xLocalName.Value = LocalName;
            keyboard.Attributes.Append(xLocalName);

            var xLanguage = xmlDoc.CreateAttribute("language");
            xLanguage.Value = KeyboardLanguage;
            keyboard.Attributes.Append(xLanguage);

            var xFont = xmlDoc.CreateAttribute("font");
            xFont.Value = KeyboardFont;
            keyboard.Attributes.Append(xFont);

            var xFontSize = xmlDoc.CreateAttribute("fontsize");
            xFontSize.Value = KeyboardFontSize.ToString();
            keyboard.Attributes.Append(xFontSize);

            xmlDoc.AppendChild(keyboard);

            var xKeys = xmlDoc.CreateElement("keys");
            keyboard.AppendChild(xKeys);

            var kbWidth = KeyBoardPanel.ActualWidth;
            var kbHeight = KeyBoardPanel.ActualHeight;

            // Percentages need a non-zero panel size. Before layout has measured the panel, its
            // actual size is 0, so saving stops with an exception asking to retry instead of
            // dividing by zero.
            if (kbWidth < 1 || kbHeight < 1)
            {
                throw new ApplicationException("Some reason keyboard size is unexpectedly coming as zero" + Environment.NewLine + "Please retry");
            }

            foreach (var item in KeyBoardPanel.Children)
            {
                var key = item as KeyControl;
                // A key with no rendered size would be saved as 0% wide or high, so it also aborts
                // the save.
                if (key.ActualWidth <= 0 || key.ActualHeight <= 0)
                {
                    throw new ApplicationException("Some reason key size is unexpectedly coming as zero" + Environment.NewLine + "Please retry");
                }
                var xKey = key.GetXml(xmlDoc);

                var xLeft = xmlDoc.CreateElement("left");
                // Left and top come from the margin, while width and height come from the rendered
                // ActualWidth and ActualHeight.
                xLeft.InnerText = (100.0 / kbWidth * key.Margin.Left).ToString(CultureInfo.InvariantCulture);
                xKey.AppendChild(xLeft);

                var xWidth = xmlDoc.CreateElement("width");
                xWidth.InnerText = (100.0 / kbWidth * key.ActualWidth).ToString(CultureInfo.InvariantCulture);
                xKey.AppendChild(xWidth);

                var xTop = xmlDoc.CreateElement("top");
                xTop.InnerText = (100.0 / kbHeight * key.Margin.Top).ToString(CultureInfo.InvariantCulture);
                xKey.AppendChild(xTop);

                var xHeight = xmlDoc.CreateElement("height");
                xHeight.InnerText = (100.0 / kbHeight * key.ActualHeight).ToString(CultureInfo.InvariantCulture);
                xKey.AppendChild(xHeight);

                xKeys.AppendChild(xKey);
            }

            var xChars = xmlDoc.CreateElement("chars");
            keyboard.AppendChild(xChars);

            // Each char entry serializes itself, in the order KeyCharsData holds them.
            foreach (var xChar in KeyCharsData)
            {
                var xCh = xChar.GetXml(xmlDoc);
                xChars.AppendChild(xCh);
            }

            return xmlDoc;
        }

        #endregion Xml

        #region Key Select Popup

        /// <summary>
        /// Returns the first key in keyboardKeys that Keyboard.IsKeyDown reports as down, checking
        /// in list order. A key whose check throws is skipped, and 0 (Key.None) is returned when
        /// none is down.
        /// </summary>
        private Key GetPressedKey()
        {
            foreach (var key in keyboardKeys)
            {
                try
                {
                    if (Keyboard.IsKeyDown(key))
                    {
                        return key;
                    }
                }
                catch
                { }
            }
            return 0;
        }

        /// <summary>
        /// Fills the key editor from a WPF Key: the id box gets the numeric enum value and the name
        /// box its name. The display text is chr when given; otherwise it is the name with Left,
        /// Right, Oem and NumPad removed, so LeftShift becomes Shift and NumPad5 becomes 5. If
        /// _sampleKeys has an entry with the same id, its finger, rest, modifier and return flags
        /// are copied in. An exception leaves the fields partly filled.
        /// </summary>
        private void PopulateKeySelectionFields(Key key, string chr = "")
        {
            try
            {
                keyIdTextBox.Text = ((int)key).ToString();
                keyNameTextBox.Text = key.ToString();
                if (string.IsNullOrWhiteSpace(chr))
                {
                    keyTextTextBox.Text = key.ToString().Replace("Left", "").Replace("Right", "").Replace("Oem", "").Replace("NumPad", "");
                }
                else
                {
                    keyTextTextBox.Text = chr;
                }
                try
                {
                    var sKey = _sampleKeys.FirstOrDefault(a => a.Id == (int)key);
                    if (sKey != null)
                    {
                        // If the sample's Finger string names no Fingers value, finger keeps the
                        // enum's default value.
                        Enum.TryParse(sKey.Finger, out Fingers finger);
                        fingerComboBox.SelectedItem = finger;
                        fingerStartCheckBox.IsChecked = sKey.FingerRest;
                        modifierCheckBox.IsChecked = sKey.Modifier;
                        returnKeyCheckBox.IsChecked = sKey.IsReturn;
                    }
                }
                catch
                { }
                // The display text is selected and focused so the user can type over it at once.
                keyTextTextBox.SelectAll();
                keyTextTextBox.Focus();
            }
            catch
            { }
        }
        #endregion

        #region Events

        private void KeyControl_LeftDown(object sender, MouseButtonEventArgs e)
        {
            // Each edge handle's Down handler stores the start point that the matching Move
            // handler measures from.
            _position = e.GetPosition(KeyBoardPanel);
        }

        private void KeyControl_LeftMove(object sender, MouseEventArgs e)
        {
            if (DesignMode && e.LeftButton == MouseButtonState.Pressed)
            {
                var cur = e.GetPosition(KeyBoardPanel);
                // Left and Top use start minus current, so dragging outward (left or up) gives a
                // positive offset that enlarges the key. Right and Bottom use current minus start
                // for the same effect.
                var diff = _position.X - cur.X;
                SizeSelected(diff, SizeTypes.Left);
                // The stored point advances after every step, so each move applies only the new
                // movement.
                _position = cur;
            }
        }

        private void KeyControl_LeftUp(object sender, MouseButtonEventArgs e)
        {
        }
        private void KeyControl_TopDown(object sender, MouseButtonEventArgs e)
        {
            _position = e.GetPosition(KeyBoardPanel);
        }
        private void KeyControl_TopMove(object sender, MouseEventArgs e)
        {
            if (DesignMode && e.LeftButton == MouseButtonState.Pressed)
            {
                var cur = e.GetPosition(KeyBoardPanel);
                var diff = _position.Y - cur.Y;
                SizeSelected(diff, SizeTypes.Top);
                _position = cur;
            }
        }

        private void KeyControl_TopUp(object sender, MouseButtonEventArgs e)
        {
        }
        private void KeyControl_RightDown(object sender, MouseButtonEventArgs e)
        {
            _position = e.GetPosition(KeyBoardPanel);
        }
        private void KeyControl_RightMove(object sender, MouseEventArgs e)
        {
            if (DesignMode && e.LeftButton == MouseButtonState.Pressed)
            {
                var cur = e.GetPosition(KeyBoardPanel);
                // Dragging right gives a positive offset and widens the selection.
                var diff = cur.X - _position.X;
                SizeSelected(diff, SizeTypes.Right);
                _position = cur;
            }
        }

        private void KeyControl_RightUp(object sender, MouseButtonEventArgs e)
        {
        }
        private void KeyControl_BottomDown(object sender, MouseButtonEventArgs e)
        {
            _position = e.GetPosition(KeyBoardPanel);
        }
        private void KeyControl_BottomMove(object sender, MouseEventArgs e)
        {
            if (DesignMode && e.LeftButton == MouseButtonState.Pressed)
            {
                var cur = e.GetPosition(KeyBoardPanel);
                // Dragging down gives a positive offset and makes the selection taller.
                var diff = cur.Y - _position.Y;
                SizeSelected(diff, SizeTypes.Bottom);
                _position = cur;
            }
        }

        private void KeyControl_BottomUp(object sender, MouseButtonEventArgs e)
        {
        }
        /// <summary>
        /// Selects the clicked key and arms dragging; _moveOn stays set until the mouse is released
        /// or the key is double-clicked.
        /// </summary>
        private void KeyControl_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (DesignMode && e.LeftButton == MouseButtonState.Pressed)
            {
                var key = (sender as KeyControl);
                Select(key);

                _position = e.GetPosition(KeyBoardPanel);
                _moveOn = true;
            }
        }

        private void KeyControl_MouseMove(object sender, MouseEventArgs e)
        {
            // _position.X > -20 rules out the (-50, -50) marker set on mouse up, so movement after
            // release without a new press does not drag from a stale point.
            if (DesignMode && _moveOn && e.LeftButton == MouseButtonState.Pressed && _position.X > -20)
            {
                var cur = e.GetPosition(KeyBoardPanel);
                var xDiff = cur.X - _position.X;
                var yDiff = cur.Y - _position.Y;
                MoveSelected(xDiff, yDiff);
                _position = cur;
            }
        }

        private void KeyControl_MouseUp(object sender, MouseButtonEventArgs e)
        {
            // Parks _position at the off-panel marker that KeyControl_MouseMove checks for.
            _position = new Point(-50, -50);
            // Releasing the right button opens the editor for that key.
            if (e.ChangedButton == MouseButton.Right)
            {
                var key = (sender as KeyControl);
                EditKey(key);
            }

            _moveOn = false;
        }

        /// <summary>
        /// A double-click opens the editor and ends any drag started by the preceding press.
        /// </summary>
        private void KeyControl_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            var key = (sender as KeyControl);
            EditKey(key);
            _moveOn = false;
        }

        /// <summary>
        /// Clicking the panel background clears the selection.
        /// </summary>
        private void KeyBoardPanel_MouseDown(object sender, MouseButtonEventArgs e)
        {
            DeselectAll();
        }

        /// <summary>
        /// Arrow keys nudge the selection by one pixel. When Modifiers equals Shift, the matching
        /// edge grows outward by one; when it equals Alt, the offset is -1. Modifiers is compared
        /// for equality, so any other combination, such as Shift with Control, falls through to the
        /// plain move. Ctrl+A selects every key and Delete removes the selection.
        /// </summary>
        private void UserControl_KeyDown(object sender, KeyEventArgs e)
        {
            if (!DesignMode || !Enabled)
            {
                return;
            }

            if (e.Key == Key.Left)
            {
                if (e.KeyboardDevice.Modifiers == ModifierKeys.Shift)
                {
                    SizeSelected(1, SizeTypes.Left);
                }
                else if (e.KeyboardDevice.Modifiers == ModifierKeys.Alt)
                {
                    SizeSelected(-1, SizeTypes.Left);
                }
                else
                {
                    MoveSelected(-1, 0);
                }
            }
            else if (e.Key == Key.Up)
            {
                if (e.KeyboardDevice.Modifiers == ModifierKeys.Shift)
                {
                    SizeSelected(1, SizeTypes.Top);
                }
                else if (e.KeyboardDevice.Modifiers == ModifierKeys.Alt)
                {
                    SizeSelected(-1, SizeTypes.Top);
                }
                else
                {
                    MoveSelected(0, -1);
                }
            }
            else if (e.Key == Key.Right)
            {
                if (e.KeyboardDevice.Modifiers == ModifierKeys.Shift)
                {
                    SizeSelected(1, SizeTypes.Right);
                }
                else if (e.KeyboardDevice.Modifiers == ModifierKeys.Alt)
                {
                    SizeSelected(-1, SizeTypes.Right);
                }
                else
                {
                    MoveSelected(1, 0);
                }
            }
            else if (e.Key == Key.Down)
            {
                if (e.KeyboardDevice.Modifiers == ModifierKeys.Shift)
                {
                    SizeSelected(1, SizeTypes.Bottom);
                }
                else if (e.KeyboardDevice.Modifiers == ModifierKeys.Alt)
                {
                    SizeSelected(-1, SizeTypes.Bottom);
                }
                else
                {
                    MoveSelected(0, 1);
                }
            }
            else if (e.Key == Key.A && e.KeyboardDevice.Modifiers == ModifierKeys.Control)
            {
                SelectAll();
            }
            else if (e.Key == Key.Delete)
            {
                DeleteSelected();
            }
        }

        private void UserControl_KeyUp(object sender, KeyEventArgs e)
        {
        }

        /// <summary>
        /// Every resize reruns SetSize; because SetSize is async void, this returns before its
        /// delayed finger redraw runs.
        /// </summary>
        private void UserControl_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            SetSize();
        }

        /// <summary>
        /// Commits the key editor. Id, text, name and a finger other than None are required;
        /// otherwise the popup stays open and nothing changes. With nothing selected a new key is
        /// added, otherwise the first selected key is updated. The id box must hold an integer,
        /// because int.Parse throws otherwise.
        /// </summary>
        private void AddButton_Click(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrWhiteSpace(keyIdTextBox.Text) ||
                string.IsNullOrWhiteSpace(keyTextTextBox.Text) ||
                string.IsNullOrWhiteSpace(keyNameTextBox.Text) ||
                fingerComboBox.SelectedItem == null)
            {
                return;
            }
            var finger = (Fingers)fingerComboBox.SelectedItem;
            if (finger == Fingers.None)
            {
                return;
            }

            if (_selectedKeys.Count < 1)
            {
                AddKey
                    (int.Parse(keyIdTextBox.Text), keyTextTextBox.Text, keyNameTextBox.Text, finger,
                    fingerStartCheckBox.IsChecked, imageComboBox.Text, modifierCheckBox.IsChecked,
                    returnKeyCheckBox.IsChecked, (double)returnLeftSpaceNumControl.Value, (double)returnTopSpaceNumControl.Value);
            }
            else
            {
                UpdateKey(_selectedKeys[0], int.Parse(keyIdTextBox.Text), keyTextTextBox.Text, keyNameTextBox.Text,
                    (Fingers)fingerComboBox.SelectedItem, fingerStartCheckBox.IsChecked, imageComboBox.Text, modifierCheckBox.IsChecked,
                    returnKeyCheckBox.IsChecked, returnLeftSpaceNumControl.Value, returnTopSpaceNumControl.Value);
            }

            IsChanged = true;
            // Clears the capture box and closes the editor only after a successful add or update.
            keySelectTextBox.Text = String.Empty;
            keyPopup.IsOpen = false;
        }

        /// <summary>
        /// List buttons carry their Key in Tag; untagged buttons are ignored, and picking one
        /// closes the list popup.
        /// </summary>
        private void KeySelectionButton_Click(object sender, RoutedEventArgs e)
        {
            var button = (Button)sender;
            if (button.Tag == null)
            {
                return;
            }

            PopulateKeySelectionFields((Key)button.Tag);
            keyListPopop.IsOpen = false;
        }

        /// <summary>
        /// Each key release in the capture box fills the editor from that key, using any typed text
        /// as the display text, then clears the box for the next press.
        /// </summary>
        private void KeySelectTextBox_PreviewKeyUp(object sender, KeyEventArgs e)
        {
            PopulateKeySelectionFields(e.Key, keySelectTextBox.Text);
            keySelectTextBox.Text = String.Empty;
        }

        private void KeyIdComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (keyIdComboBox.SelectedItem == null)
            {
                return;
            }
            PopulateKeySelectionFields((Key)keyIdComboBox.SelectedItem);
        }

        /// <summary>
        /// While Ctrl is held, pressing another key writes that key's numeric value into the id
        /// box. The event is marked handled so the key does not also go into the text box.
        /// </summary>
        private void KeyIdTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
            {
                if (e.Key != Key.LeftCtrl && e.Key != Key.RightCtrl)
                {
                    keyIdTextBox.Text = ((int)(e.Key)).ToString();
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Closes the editor popup only when the clicked button has a Tag; exceptions are logged
        /// instead of propagating.
        /// </summary>
        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var button = (Button)sender;
                if (button.Tag != null)
                {
                    keyPopup.IsOpen = false;
                }
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
            }
        }

        private void ClosePopupButton_Click(object sender, RoutedEventArgs e)
        {
            keyPopup.IsOpen = false;
        }

        /// <summary>
        /// In design mode a click on the control outside any key clears the selection.
        /// </summary>
        private void UserControl_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (DesignMode)
            {
                DeselectAll();
            }
        }

        private void KeyListButton_Click(object sender, RoutedEventArgs e)
        {
            keyListPopop.IsOpen = true;
        }

        /// <summary>
        /// Marks mouse-downs inside the popup as handled so they stop bubbling to handlers further
        /// along the route.
        /// </summary>
        private void KeyPopup_MouseDown(object sender, MouseButtonEventArgs e)
        {
            e.Handled = true;
        }

        /// <summary>
        /// Focus goes to the capture box when no key id is filled in yet; otherwise the display
        /// text is selected for editing.
        /// </summary>
        private void KeyPopup_Opened(object sender, EventArgs e)
        {
            if (string.IsNullOrWhiteSpace(keyIdTextBox.Text))
            {
                keySelectTextBox.Focus();
            }
            else
            {
                keyTextTextBox.SelectAll();
                keyTextTextBox.Focus();
            }
        }

        #endregion Events
    }
}

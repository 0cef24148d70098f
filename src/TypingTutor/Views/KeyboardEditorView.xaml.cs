using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using TypingTutor.Controls;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// The keyboard designer: KeyboardControl in design mode, where keys are placed and edited,
    /// with the commands to start, open, save and export a .keyboard file and to line up the
    /// selected keys, and beside it the keyboard's chars, each with the keys that type it.
    /// </summary>
    public partial class KeyboardEditorView : Window
    {
        public KeyboardEditorView()
        {
            InitializeComponent();
            languageComboBox.ItemsSource = LanguageUtils.AllLanguages;
            // A char's key and modifier keys are named and picked from the keyboard's keys.
            keyColumn.ItemsSource = modifierColumn.ItemsSource = modifier2Column.ItemsSource = modifier3Column.ItemsSource = keyboardControl.KeyControlsData;
            charKeyComboBox.ItemsSource = charModifierComboBox.ItemsSource = charModifier2ComboBox.ItemsSource = charModifier3ComboBox.ItemsSource = keyboardControl.KeyControlsData;
            // Refilling the key list (a key updated or deleted) blanks the names in the rows shown:
            // they are shown again once it is refilled.
            keyboardControl.KeyControlsData.CollectionChanged += (sender, e) =>
            {
                if (e.Action == NotifyCollectionChangedAction.Reset)
                    Dispatcher.BeginInvoke(new Action(charsDataGrid.Items.Refresh), DispatcherPriority.Background);
            };
            keyboardControl.New();
        }

        /// <summary>
        /// False when the user cancels; "Yes" saves first.
        /// </summary>
        private bool CheckChanges()
        {
            if (!keyboardControl.IsChanged)
                return true;
            var message = AppUtils.GetLocalString("StrSaveChange", "Do you want to save the changes") + "?";
            var result = MessageView.Show(this, message, MessageTypes.Options);
            if (result == MessageResults.Cancel)
                return false;
            return result != MessageResults.Yes || Save();
        }

        private bool Save()
        {
            var message = keyboardControl.Validate();
            if (!string.IsNullOrEmpty(message))
            {
                MessageView.Show(this, message, MessageTypes.Error);
                return false;
            }
            keyboardControl.Save();
            // The lists in Options and the typing views show the new keyboard.
            KeyboardUtils.LoadKeyboardList();
            return true;
        }

        private void NewButton_Click(object sender, RoutedEventArgs e)
        {
            if (CheckChanges())
                keyboardControl.New();
        }

        private void OpenButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (!CheckChanges())
                    return;
                // The user's keyboards when there are any, else the program's.
                var folder = Path.Combine(FileUtils.GetAppDataPath(), "Keyboards");
                if (!Directory.Exists(folder))
                    folder = Path.Combine(FileUtils.GetAppPath(), "Keyboards");
                var item = new FileDialogItem(FileDialogTypes.Open, "Keyboard|*.keyboard", false, folder);
                if (new FileDialogView(item, this).ShowDialog() == true)
                    keyboardControl.Load(item.FileName);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void SaveButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Save();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ExportButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var item = new FileDialogItem(FileDialogTypes.Folder);
                if (new FileDialogView(item, this).ShowDialog() == true)
                    keyboardControl.Export(item.FileName);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Each key and layout button names in its Tag the KeyboardControl command it runs: adding
        /// a key opens the control's empty key form, the others work on the selected keys.
        /// </summary>
        private void LayoutButton_Click(object sender, RoutedEventArgs e)
        {
            switch ((string)((Button)sender).Tag)
            {
                case "AddKey": keyboardControl.EditKey(null); break;
                case "SelectAll": keyboardControl.SelectAll(); break;
                case "DeleteSelected": keyboardControl.DeleteSelected(); break;
                case "AlighnLefts": keyboardControl.AlighnLefts(); break;
                case "AlighnTops": keyboardControl.AlighnTops(); break;
                case "AlighnRights": keyboardControl.AlighnRights(); break;
                case "AlighnBottoms": keyboardControl.AlighnBottoms(); break;
                case "ConsecutiveHorizontal": keyboardControl.ConsecutiveHorizontal(); break;
                case "ConsecutiveVertical": keyboardControl.ConsecutiveVertical(); break;
                case "SameHorizontalSapce": keyboardControl.SameHorizontalSapce(); break;
                case "SameVerticalSapce": keyboardControl.SameVerticalSapce(); break;
                case "SameWidth": keyboardControl.SameWidth(); break;
                case "SameHeight": keyboardControl.SameHeight(); break;
                case "SameSize": keyboardControl.SameSize(); break;
            }
            keyboardControl.Focus();
        }

        /// <summary>
        /// AddChar tells the user itself (MesssageRaised) when the char is already there.
        /// </summary>
        private void AddCharButton_Click(object sender, RoutedEventArgs e)
        {
            var count = keyboardControl.KeyCharsData.Count;
            keyboardControl.AddChar(charTextBox.Text, GetKeyId(charKeyComboBox), GetKeyId(charModifierComboBox),
                GetKeyId(charModifier2ComboBox), GetKeyId(charModifier3ComboBox));
            if (keyboardControl.KeyCharsData.Count > count)
                keyboardControl.IsChanged = true;
        }

        /// <summary>
        /// The picked key's id; 0 (none) when no key is picked.
        /// </summary>
        private static int GetKeyId(ComboBox comboBox)
        {
            return comboBox.SelectedValue is int id ? id : 0;
        }

        private void RemoveCharButton_Click(object sender, RoutedEventArgs e)
        {
            if (charsDataGrid.SelectedItem is not KeyChar keyChar)
                return;
            keyboardControl.RemoveChar(keyChar.KeyText);
            keyboardControl.IsChanged = true;
        }

        private void KeyboardControl_MesssageRaised(object sender, MessageItem e)
        {
            MessageView.Show(this, e.Message, e.MessageType);
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            e.Cancel = !CheckChanges();
        }
    }
}

using System;
using System.ComponentModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// The keyboard designer: KeyboardControl in design mode, where keys are placed and edited,
    /// with the commands to start, open, save and export a .keyboard file and to line up the
    /// selected keys.
    /// </summary>
    public partial class KeyboardEditorView : Window
    {
        public KeyboardEditorView()
        {
            InitializeComponent();
            languageComboBox.ItemsSource = LanguageUtils.AllLanguages;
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

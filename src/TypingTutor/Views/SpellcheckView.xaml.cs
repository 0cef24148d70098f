/*
 * Walks the WPF spell checker through a copy of the caller's text, one error at a time, in the
 * language named by a language code. Loading starts the search at character 0. Each error found is
 * selected, its suggestions are listed with the first one prefilled as the replacement, and a Find
 * event reports its range. Ignore skips past the error, and Ignore All also tells the checker to
 * ignore that word. Change sends a Replace event with the old range and the new text before
 * rewriting the local copy, then searches on from the end of the new text. The walk ends when no
 * error remains ahead or the index reaches the last character.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Markup;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for SpellcheckView.xaml
    /// </summary>
    public partial class SpellcheckView : Window
    {
        /// <summary>
        /// Character index where the next forward search begins; it moves past each error as that
        /// error is handled.
        /// </summary>
        private int _spellIndex = 0;
        /// <summary>
        /// Error currently shown. It is null before the first find and after Finish, which makes
        /// Next and IgnoreAll return at once.
        /// </summary>
        private SpellingError? _spellingError = null!;
        /// <summary>
        /// Start and length of the current error in spellTextBox; both become -1 after Finish,
        /// which makes Chnage return early.
        /// </summary>
        private int _start = 0;
        private int _lengrh = 0;

        /// <summary>
        /// Raised with Find for each error found and with Replace before each change, carrying
        /// offsets into the text as it stood at that moment. The close button clears it.
        /// </summary>
        public event EventHandler<SpellcheckEventArg>? SpellcheckChange = null!;

        public SpellcheckView(string text, string languageCode)
        {
            InitializeComponent();

            spellTextBox.Text = text;
            spellTextBox.SpellCheck.IsEnabled = true;

            spellTextBox.SpellCheck.IsEnabled = true;

            try
            {
                // The text box language selects the dictionary the spell checker uses. An unknown
                // or malformed code throws, and the error is shown as a toast while the window
                // stays open.
                spellTextBox.Language = XmlLanguage.GetLanguage(languageCode);
                headerTextBox.Text = new CultureInfo(languageCode).DisplayName;
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }

        private void Begin()
        {
            _spellIndex = 0;
            Check();
        }

        private void Finish()
        {
            // -1 marks that no error is current, so a later Change does nothing.
            _start = -1; _lengrh = -1; _spellingError = null;

            spellErrorTextBox.Text = string.Empty;
            changeTextBox.Text = string.Empty;

            suggestionListBox.ItemsSource = null;
            statusTextBlock.Text = "Spell check finished";
            statusTextBlock.Visibility = Visibility.Visible;
        }

        private void Check()
        {
            // Stops when the search point is at or past the last character, or is negative. For a
            // 1-character text the limit is 0, so the walk ends at once; empty text gives a limit
            // of -1.
            if (_spellIndex >= spellTextBox.Text.Length - 1 || _spellIndex < 0)
            {
                Finish();
                return;
            }

            // Returns -1 when no further error lies ahead of _spellIndex.
            int index = spellTextBox.GetNextSpellingErrorCharacterIndex(_spellIndex, LogicalDirection.Forward);

            if (index < 0)
            {
                Finish();
                return;
            }

            _spellingError = spellTextBox.GetSpellingError(index);
            _start = spellTextBox.GetSpellingErrorStart(index);
            _lengrh = spellTextBox.GetSpellingErrorLength(index);

            // Selecting the range highlights the word in the text box, and the error box copies
            // that selected text.
            spellTextBox.Select(_start, _lengrh);
            spellErrorTextBox.Text = spellTextBox.SelectedText;
            suggestionListBox.ItemsSource = _spellingError.Suggestions;

            // Prefills the replacement with the first suggestion, or with an empty string when
            // there are none.
            if (_spellingError.Suggestions != null)
            {
                changeTextBox.Text = _spellingError.Suggestions.FirstOrDefault() ?? string.Empty;
            }

            if (SpellcheckChange != null)
            {
                // Find reports the error range with empty text, so a subscriber can mark the same
                // range in its own copy.
                SpellcheckChange.Invoke(this, new SpellcheckEventArg(SpeccheckTypes.Find, _start, _lengrh, ""));
            }
        }

        private void Next()
        {
            if (_spellingError == null) { return; }

            // Searches on from just past the error: an error at 10 with length 4 resumes at 14.
            _spellIndex = _start + _lengrh;
            Check();
        }

        private void IgnoreAll()
        {
            if (_spellingError == null) { return; }
            // Tells the spell checker to ignore this word from now on, then moves to the next
            // error.
            _spellingError.IgnoreAll();
            Next();
        }

        private void Chnage()
        {
            // No error is current once Finish has run.
            if (_start < 0) { return; }

            if (SpellcheckChange != null)
            {
                spellTextBox.Select(_start, _lengrh);

                // The event goes out before the local replacement, so its start and length still
                // describe the original word.
                SpellcheckChange.Invoke(this, new SpellcheckEventArg(SpeccheckTypes.Replace, _start, _lengrh, changeTextBox.Text));

                spellTextBox.SelectedText = changeTextBox.Text;
            }

            // Resumes right after the replacement text, whatever the old word's length: "teh" at 5
            // changed to "then" resumes at 9.
            _spellIndex = _start + changeTextBox.Text.Length;
            Check();
        }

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
        /// A left double-click toggles maximize, while a single left press drags the window.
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

        private void MaximizeButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            AdjustWindowSize();
        }

        private void MinimizeButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            WindowState = WindowState.Minimized;
        }

        private void CloseButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // Dropping all subscribers stops any further Find or Replace events from reaching them
            // as the window closes.
            if (SpellcheckChange != null)
            {
                SpellcheckChange = null;
            }
            Close();
        }

        private void MenuButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            var contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu == null) { return; }
            contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        /// <summary>
        /// Opens the menu on mouse-up as well and marks the event handled.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        /// <summary>
        /// The first search runs once the window has loaded; any exception is reported in a message
        /// window rather than escaping the handler.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                Begin();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void IgnoreButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Next();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void IgnorAlleButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                IgnoreAll();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ChangeButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Chnage();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// A chosen suggestion becomes the replacement text that Change will use.
        /// </summary>
        private void SuggestionListBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (suggestionListBox.SelectedItem != null)
                {
                    changeTextBox.Text = suggestionListBox.SelectedItem.ToString();
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
    }
}

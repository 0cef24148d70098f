/*
 * Code-behind for a plain-text editor window: it loads and saves .txt files, prints, zooms,
 * indents, changes case, runs regex find and replace, and opens share or mail links built from the
 * text. typeTextBox holds the only copy of the document. _isChanged is set by the TextChanged and
 * SelectionChanged handlers and cleared after a file is read or written, and CheckChanges reads it
 * before New, Open and closing. FindView raises FindReplaceEvent, which goes to FindNext, Replace
 * or ReplaceAll; these share _findRepeat across their recursive wrap-around calls. Window_Loaded
 * applies the saved font, size and wrap settings through InitializeProperties, and Window_Closing
 * writes them back through SaveProperties.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using Microsoft.Win32;
using TypingTutor.Properties;
using TypingTutor.Utils;
using Utils;
using System.IO;
using System.Text.RegularExpressions;
using System.Web;

namespace TypingTutor.Views
{
    /// <summary>
    /// Интерактивная логика для TypingPadView.xaml
    /// </summary>
    public partial class TypingPadView
    {
        #region Fields

        /// <summary>
        /// Set by both the TextChanged and SelectionChanged handlers and reset to false in
        /// Open(string) and Save(string). CheckChanges uses it to decide whether to ask about
        /// saving.
        /// </summary>
        private bool _isChanged = false;
        /// <summary>
        /// True while a search or replace has restarted from the other end of the text after the
        /// user said yes. While it is set, a second miss goes straight to the finished message
        /// instead of asking about wrapping again. The finish branches and the literal-prefix
        /// branch of FindNext reset it.
        /// </summary>
        private bool _findRepeat = false;
        /// <summary>
        /// An empty value means no file is attached, so Save goes to SaveAs. Every change is
        /// mirrored into headerTextBox.
        /// </summary>
        private string _filePath = string.Empty;
        /// <summary>
        /// Both messages are built in InitializeProperties, so they are only set once the window
        /// has loaded.
        /// </summary>
        private string _searchEndOfFileMsg;
        private string _searchFinishedMsg;

        #endregion

        #region Constructors

        public TypingPadView()
        {
            // No settings are applied here; Window_Loaded calls InitializeProperties once the
            // controls exist.
            InitializeComponent();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Applies the stored editor settings and prepares the localized search messages. The font
        /// is applied only if an installed family matches the saved name, so an unknown name keeps
        /// the font set in XAML. A stored size of 0 or less keeps the default size.
        /// </summary>
        private void InitializeProperties()
        {
            // The match is an exact string comparison against FontFamily.Source, and the first
            // match ends the loop; a saved "Consolas" matches only a family whose Source is
            // exactly "Consolas".
            foreach (FontFamily fontFamily in Fonts.SystemFontFamilies)
            {
                if (fontFamily.Source == Settings.Default.TypingPadFont)
                {
                    typeTextBox.FontFamily = fontFamily;
                    break;
                }
            }
            // The size list is filled here so that OpenFont can later select the current size in
            // it.
            fontSizeDropdown.ItemsSource = LanguageUtils.FontSizes;
            if (Settings.Default.TypingPadFontSize > 0)
            {
                typeTextBox.FontSize = Settings.Default.TypingPadFontSize;
            }
            typeTextBox.TextWrapping = Settings.Default.TypingPadTextWrap ? TextWrapping.Wrap : TextWrapping.NoWrap;
            // A question mark is added to the localized text and also to the fallback, so the
            // wrap-around prompt reads as a question.
            _searchEndOfFileMsg = AppUtils.GetLocalString("StrSearchEndOfFile", "End of file reached, continue search from beginning") + "?";
            _searchFinishedMsg = AppUtils.GetLocalString("StrSearchFinished", "Finished search");
            // Focus is queued rather than set directly, because this runs inside the Loaded
            // handler.
            FocusTextBox();
        }

        /// <summary>
        /// Mirror of InitializeProperties: it stores the font family Source, the numeric size and
        /// whether wrapping is on, then persists them. Window_Closing calls it only after the
        /// unsaved-changes question has not been cancelled.
        /// </summary>
        private void SaveProperties()
        {
            Settings.Default.TypingPadFont = typeTextBox.FontFamily.Source;
            Settings.Default.TypingPadFontSize = typeTextBox.FontSize;
            Settings.Default.TypingPadTextWrap = typeTextBox.TextWrapping == TextWrapping.Wrap;
            Settings.Default.Save();
        }

        /// <summary>
        /// Returns false for null or empty text only; text made only of whitespace counts as text.
        /// Most commands use it as a guard, including cut, copy, save-as, print, sharing and find.
        /// </summary>
        private bool HasText()
        {
            if (string.IsNullOrEmpty(typeTextBox.Text))
            {
                return false;
            }
            return true;
        }

        private void FocusTextBox()
        {
            // ContextIdle priority runs the focus call after pending layout and input work on the
            // dispatcher, not in the middle of the event that asked for it.
            Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ContextIdle, (Action)(() =>
            {
                typeTextBox.Focus();
            }));
        }

        /// <summary>
        /// Returns false only when the user cancels, which tells the caller to stop. Yes saves
        /// first; any other answer drops the changes.
        /// </summary>
        private bool CheckChanges()
        {
            if (_isChanged)
            {
                string msg = AppUtils.GetLocalString("StrSaveChange", "Do you want to save the changes") + "?";
                // The answer decides the path: Cancel stops the caller, Yes saves, and any other
                // result goes on without saving.
                MessageResults result = MessageView.Show(this, msg, MessageTypes.Options);
                if (result == MessageResults.Cancel)
                {
                    return false;
                }
                if (result == MessageResults.Yes)
                {
                    // Save may route to SaveAs. If the text is empty or the user dismisses the
                    // file dialog, nothing is written, and this method still returns true.
                    Save();
                }
            }
            return true;
        }

        /// <summary>
        /// Starts an empty, unnamed document after the unsaved-changes check. Clearing _filePath
        /// makes the next Save ask for a file name.
        /// </summary>
        private void New()
        {
            if (!CheckChanges())
            {
                return;
            }
            // If the text was not already empty, this raises TextChanged, which refreshes the
            // counters and sets _isChanged.
            typeTextBox.Text = string.Empty;
            _filePath = string.Empty;
            headerTextBox.Text = _filePath;
        }

        private void Open()
        {
            // FileDialogView writes the chosen path back into this same dialogItem instance, and
            // it is read from there after the dialog closes.
            FileDialogItem dialogItem = new FileDialogItem(FileDialogTypes.Open, "Text File|*.txt|ALL|*.*", false, "");
            // Only a true dialog result opens the file; the unsaved-changes question comes
            // afterwards, inside Open(string).
            if ((bool)new FileDialogView(dialogItem, this).ShowDialog())
            {
                Open(dialogItem.FileName);
            }
        }

        /// <summary>
        /// Shared by the Open dialog and by drag and drop. The current document is checked for
        /// unsaved changes before anything is replaced.
        /// </summary>
        private void Open(string fileName)
        {
            if (!CheckChanges())
            {
                return;
            }
            // The path and header are updated before the file is read.
            _filePath = fileName;
            headerTextBox.Text = _filePath;
            // StreamReader with only a path reads UTF-8 by default and switches encoding when the
            // file starts with a byte-order mark.
            using (StreamReader streamReader = new StreamReader(_filePath))
            {
                typeTextBox.Text = streamReader.ReadToEnd();
            }
            // This has to follow the Text assignment: that assignment raises TextChanged, which
            // sets the flag to true, and this line clears it again.
            _isChanged = false;
        }

        /// <summary>
        /// A document with no path goes through the Save As dialog; otherwise it overwrites the
        /// current file in place.
        /// </summary>
        private void Save()
        {
            if (string.IsNullOrEmpty(_filePath))
            {
                SaveAs();
            }
            else
            {
                Save(_filePath);
            }
        }

        /// <summary>
        /// Returns without a dialog when there is no text. _filePath and the header change only
        /// when the dialog is accepted, so a cancelled dialog keeps the previous path.
        /// </summary>
        private void SaveAs()
        {
            if (!HasText())
            {
                return;
            }

            FileDialogItem dialogItem = new FileDialogItem(FileDialogTypes.Save, "Text File|*.txt|All File|*.*", false, "");
            if ((bool)new FileDialogView(dialogItem, this).ShowDialog())
            {
                _filePath = dialogItem.FileName;
                headerTextBox.Text = _filePath;
                Save(_filePath);
            }
        }

        private void Save(string filePath)
        {
            // WriteAllText replaces any existing file and writes UTF-8 without a byte-order mark.
            File.WriteAllText(filePath, typeTextBox.Text);
            _isChanged = false;
        }

        /// <summary>
        /// The guard only checks that the document has text; the selection itself is handled by
        /// TextBox.Cut.
        /// </summary>
        private void Cut()
        {
            if (!HasText())
            {
                return;
            }
            typeTextBox.Cut();
        }

        private void Copy()
        {
            if (!HasText())
            {
                return;
            }
            typeTextBox.Copy();
        }

        /// <summary>
        /// Has no text guard, since pasting into an empty document is valid.
        /// </summary>
        private void Paste()
        {
            typeTextBox.Paste();
        }

        /// <summary>
        /// Prints the text as a single-paragraph FlowDocument. Page height and width come from the
        /// printer's printable area, and one column spans the full width. If the user chose a page
        /// range, the paginator is replaced by one restricted to that range.
        /// </summary>
        private void Print()
        {
            if (!HasText())
            {
                return;
            }

            // The document is built before the dialog opens, so it reflects the text at the moment
            // Print was clicked.
            FlowDocument fd = new FlowDocument(new Paragraph(new Run(typeTextBox.Text)));

            PrintDialog printDlg = new PrintDialog();
            PrintDialogView printDialogView = new PrintDialogView(printDlg)
            {
                Owner = this
            };
            if ((bool)printDialogView.ShowDialog())
            {
                // flowDoc1 refers to the same object as fd, so the page settings made through fd
                // below also apply to the paginator taken from flowDoc1.
                FlowDocument flowDoc1 = fd;
                fd.PageHeight = printDlg.PrintableAreaHeight;
                fd.PageWidth = printDlg.PrintableAreaWidth;
                // The text box padding is used when AppUtils.IsNull reports the padding as null or
                // when its top value is 0.
                if (AppUtils.IsNull(fd.PagePadding) || fd.PagePadding.Top == 0)
                {
                    fd.PagePadding = typeTextBox.Padding;
                }
                // With no gap and a column width equal to the printable width, each page holds
                // exactly one column instead of the FlowDocument splitting the page into several.
                fd.ColumnGap = 0;
                fd.ColumnWidth = printDlg.PrintableAreaWidth;
                DocumentPaginator dp = ((IDocumentPaginatorSource)flowDoc1).DocumentPaginator;
                // Forces pagination, so PageCount is valid for the range check below.
                dp.ComputePageCount();
                if ((printDlg.PageRangeSelection == PageRangeSelection.UserPages) && (dp.PageCount > 0))
                {
                    // A range is applied only when the user picked specific pages and at least one
                    // page exists. dp is replaced by a PrintDocumentrintPaginator built from it
                    // and printDlg.PageRange.
                    dp = new PrintDocumentrintPaginator(dp, printDlg.PageRange);
                }

                fd.Background = Brushes.White;
                printDlg.PrintDocument(dp, "Talsator's Typing Tutor");
            }
        }

        /// <summary>
        /// Shows the same single-paragraph document in a modal preview window.
        /// </summary>
        private void PrintPreview()
        {
            if (!HasText())
            {
                return;
            }

            // This second guard also rejects text made only of whitespace, which HasText lets
            // through. Print has no such check and would still print that text.
            if (string.IsNullOrWhiteSpace(typeTextBox.Text))
            {
                return;
            }
            PrintPreviewDialogView printPreviewDialogView = new PrintPreviewDialogView(new FlowDocument(new Paragraph(new Run(typeTextBox.Text))))
            {
                Owner = this
            };
            printPreviewDialogView.ShowDialog();
        }

        private void OpenZoom()
        {
            zoomPopup.IsOpen = true;
        }

        /// <summary>
        /// Each step adds 0.25 to both scale axes, e.g. 1.0 becomes 1.25 and then 1.5. Nothing here
        /// sets an upper limit.
        /// </summary>
        private void ZoomIn()
        {
            zoomTransform.ScaleX += 0.25;
            zoomTransform.ScaleY += 0.25;
        }

        /// <summary>
        /// Resets both axes to 1, whatever the earlier zoom steps produced.
        /// </summary>
        private void ZoomActual()
        {
            zoomTransform.ScaleX = 1;
            zoomTransform.ScaleY = 1;
        }

        /// <summary>
        /// Each step subtracts 0.25 with no lower limit; starting at 1.0, four steps reach 0.
        /// </summary>
        private void ZoomOut()
        {
            zoomTransform.ScaleX -= 0.25;
            zoomTransform.ScaleY -= 0.25;
        }

        /// <summary>
        /// Undo and ReDo delegate to the TextBox's own undo history, so file loads and programmatic
        /// edits such as Indent are undone the same way as typing.
        /// </summary>
        private void Undo()
        {
            typeTextBox.Undo();
        }

        private void ReDo()
        {
            typeTextBox.Redo();
        }

        private void Indent()
        {
            if (typeTextBox.SelectionLength < 1)
            {
                return;
            }
            int startIdx = typeTextBox.GetLineIndexFromCharacterIndex(typeTextBox.SelectionStart);
            int endIdx = typeTextBox.GetLineIndexFromCharacterIndex(typeTextBox.SelectionStart + typeTextBox.SelectedText.TrimEnd().Length);
            int selStart = typeTextBox.GetCharacterIndexFromLineIndex(startIdx);
            int selLen = 0;
            for (int i = startIdx; i <= endIdx; i++)
            {
                // The line start is looked up again on each pass, because the spaces inserted on
                // earlier lines shift every later offset.
                int start = typeTextBox.GetCharacterIndexFromLineIndex(i);
                int length = typeTextBox.GetLineLength(i);
                // GetLineLength includes the line break, so the selection covers the whole line
                // including its break.
                typeTextBox.Select(start, length);
                // Assigning SelectedText replaces the selection and leaves the new text selected,
                // so the next line reads the new length, which is 5 characters longer.
                typeTextBox.SelectedText = "     " + typeTextBox.SelectedText;
                selLen += typeTextBox.SelectedText.Length;
            }
            // selLen is the sum of the new line lengths, so this selection spans exactly the
            // indented block.
            typeTextBox.Select(selStart, selLen);
            typeTextBox.Focus();
        }

        /// <summary>
        /// Removes up to five leading spaces or tabs from each line the selection touches. Unlike
        /// Indent, the final selection starts at the original selection start, not at the start of
        /// the first line.
        /// </summary>
        private void UnIndent()
        {
            if (typeTextBox.SelectionLength < 1)
            {
                return;
            }
            int selStart = typeTextBox.SelectionStart;
            int startIdx = typeTextBox.GetLineIndexFromCharacterIndex(selStart);
            int endIdx = typeTextBox.GetLineIndexFromCharacterIndex(typeTextBox.SelectionStart + typeTextBox.SelectedText.TrimEnd().Length);
            int selLen = 0;
            for (int i = startIdx; i <= endIdx; i++)
            {
                int start = typeTextBox.GetCharacterIndexFromLineIndex(i);
                // One character less than the line length, so the last character of the line (part
                // of the break when there is one) stays outside the edited range.
                int length = typeTextBox.GetLineLength(i) - 1;
                typeTextBox.Select(start, length);
                // Five passes, each removing at most one leading space or tab. Example: "\t   x"
                // loses the tab and three spaces in four passes and becomes "x", and the fifth
                // pass changes nothing.
                for (int j = 0; j < 5; j++)
                {
                    if (typeTextBox.SelectedText.StartsWith(" ") || typeTextBox.SelectedText.StartsWith("\t"))
                    {
                        // Each assignment leaves the shortened text selected, so the next pass
                        // tests the new first character.
                        typeTextBox.SelectedText = typeTextBox.SelectedText.Substring(1);
                    }
                }
                selLen += typeTextBox.SelectedText.Length;
            }
            typeTextBox.Select(selStart, selLen);
            typeTextBox.Focus();
        }

        private void Upper()
        {
            if (typeTextBox.SelectionLength < 1)
            {
                return;
            }
            // ToUpper and ToLower use the current culture's casing rules. The replaced text stays
            // selected.
            typeTextBox.SelectedText = typeTextBox.SelectedText.ToUpper();
            typeTextBox.Focus();
        }

        private void Lower()
        {
            if (typeTextBox.SelectionLength < 1)
            {
                return;
            }
            typeTextBox.SelectedText = typeTextBox.SelectedText.ToLower();
            typeTextBox.Focus();
        }

        /// <summary>
        /// Only an explicit true turns wrapping on; an unchecked or indeterminate (null) toggle
        /// gives NoWrap.
        /// </summary>
        private void Wrap()
        {
            if (wrapButton.IsChecked == true)
            {
                typeTextBox.TextWrapping = TextWrapping.Wrap;
            }
            else
            {
                typeTextBox.TextWrapping = TextWrapping.NoWrap;
            }
        }

        private void SpellCheck()
        {
            // Only an explicit false turns spell checking off, so an indeterminate (null) toggle
            // state enables it.
            if (spellButton.IsChecked == false)
            {
                typeTextBox.SpellCheck.IsEnabled = false;
            }
            else
            {
                typeTextBox.SpellCheck.IsEnabled = true;
            }
        }

        /// <summary>
        /// Builds a share link by appending the URL-encoded text to a base URL kept in settings,
        /// then opens it in the browser. UrlEncode turns spaces into '+' and escapes reserved
        /// characters; e.g. "a b&amp;c" is appended as "a+b%26c".
        /// </summary>
        private void Facebook()
        {
            if (!HasText())
            {
                return;
            }
            string url = Settings.Default.URLFacebook;
            string shareText = HttpUtility.UrlEncode(typeTextBox.Text);
            url += shareText;
            StartProcess(url);
        }

        /// <summary>
        /// Same steps as the method above, using a different settings key for the base URL.
        /// </summary>
        private void Twitter()
        {
            if (!HasText())
            {
                return;
            }
            string url = Settings.Default.URLTwitter;
            string shareText = HttpUtility.UrlEncode(typeTextBox.Text);
            url += shareText;
            StartProcess(url);
        }

        /// <summary>
        /// Same steps again, using its own settings key for the base URL.
        /// </summary>
        private void LinkedIn()
        {
            if (!HasText())
            {
                return;
            }
            string url = Settings.Default.URLLinkedIn;
            string shareText = HttpUtility.UrlEncode(typeTextBox.Text);
            url += shareText;
            StartProcess(url);
        }

        private void Email()
        {
            if (!HasText())
            {
                return;
            }
            // Uri.EscapeDataString encodes a space as %20 rather than '+', which mailto bodies
            // need; e.g. "a b&c" becomes "a%20b%26c". Exceptions from this call reach
            // EmailButton_Click and are shown, whereas link opening goes through StartProcess.
            OtherUtils.OpenEmail("mailto:?subject=TypingTutorHelp&body=" + Uri.EscapeDataString(typeTextBox.Text));
        }

        /// <summary>
        /// Any failure to open the browser is logged and not shown to the user, so a share click
        /// that fails looks like nothing happened.
        /// </summary>
        private void StartProcess(string url)
        {
            try
            {
                OtherUtils.OpenBrowser(url);
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
            }
        }

        /// <summary>
        /// FindView is shown modeless with Show, so the user can keep editing while it is open.
        /// Each call opens a new FindView with its own subscription to FindReplaceEvent.
        /// </summary>
        private void FindReplace(bool replace)
        {
            if (!HasText())
            {
                return;
            }
            FindView findView = new FindView(replace)
            {
                Owner = this
            };
            findView.FindReplaceEvent += new EventHandler<FindReplaceArgs>(FindView_FindReplaceEvent);
            findView.Show();
        }

        /// <summary>
        /// Routes each request from FindView by its type. Any other FindReplaceType value is
        /// ignored.
        /// </summary>
        private void FindView_FindReplaceEvent(object sender, FindReplaceArgs e)
        {
            if (e.FindReplaceType == FindReplaceTypes.Find)
            {
                FindNext(e.FindString, e.Down, e.RegularExp, e.WholeWord, e.MatchCase);
            }
            else if (e.FindReplaceType == FindReplaceTypes.Replace)
            {
                Replace(e.FindString, e.ReplaceString, e.Down, e.RegularExp, e.WholeWord, e.MatchCase);
            }
            else if (e.FindReplaceType == FindReplaceTypes.ReplaceAll)
            {
                ReplaceAll(e.FindString, e.ReplaceString, e.Down, e.RegularExp, e.WholeWord, e.MatchCase);
            }
        }

        /// <summary>
        /// Selects the next match of findString. Plain text is escaped with Regex.Escape unless
        /// regularExp is set, and wholeWord wraps the pattern in \b anchors. Searching down starts
        /// at the end of the current selection, so repeated calls step past the previous hit; e.g.
        /// in "cat cat" with 0..3 selected, the search runs on " cat" and selects 4..7. Searching
        /// up runs RightToLeft over the text before the selection, so the nearest earlier match is
        /// found first.
        /// </summary>
        public void FindNext(string findString, bool down, bool regularExp, bool wholeWord, bool matchCase)
        {
            try
            {
                int selStart = typeTextBox.SelectionStart;
                string totStr = string.Empty;
                string pattern = findString;
                if (!regularExp)
                {
                    pattern = Regex.Escape(pattern);
                }
                string expr = pattern;
                if (wholeWord)
                {
                    expr = @"\b" + expr + @"\b";
                }
                Match match = null;
                if (down)
                {
                    // Starting after the selection, not at its start, is what keeps Find Next from
                    // finding the same hit again.
                    selStart += typeTextBox.SelectionLength;
                    totStr = typeTextBox.Text.Substring(selStart, typeTextBox.Text.Length - selStart);
                    if (!matchCase)
                    {
                        match = Regex.Match(totStr, expr, RegexOptions.IgnoreCase);
                    }
                    else
                    {
                        match = Regex.Match(totStr, expr);
                    }
                    if (match.Success)
                    {
                        typeTextBox.SelectionStart = selStart + match.Index;
                        typeTextBox.SelectionLength = match.Length;
                    }
                    else if (!matchCase && !totStr.ToLower().StartsWith(findString.ToLower()) || !totStr.StartsWith(findString))
                    {
                        if (!_findRepeat)
                        {
                            // The wrap-around question is asked once per pass; after a yes,
                            // _findRepeat skips it on the next miss.
                            MessageResults res = MessageView.Show(this, _searchEndOfFileMsg, MessageTypes.Question);
                            if (res == MessageResults.Yes)
                            {
                                // Moves the caret to the start, so the recursive call searches the
                                // whole text from the top.
                                typeTextBox.Select(0, 0);
                                _findRepeat = true;
                                FindNext(findString, down, regularExp, wholeWord, matchCase);
                                return;
                            }
                        }
                        MessageView.Show(this, _searchFinishedMsg, MessageTypes.Message);
                        // Every finished search, up or down, leaves the caret collapsed at the end
                        // of the text.
                        typeTextBox.SelectionStart = typeTextBox.Text.Length;
                        typeTextBox.SelectionLength = 0;
                        _findRepeat = false;
                        return;
                    }
                    else
                    {
                        // Selects findString.Length characters at the point where the remaining
                        // text starts with findString.
                        typeTextBox.SelectionStart = selStart;
                        typeTextBox.SelectionLength = findString.Length;
                        _findRepeat = false;
                        return;
                    }
                }
                else
                {
                    // Searching up looks only at the text before the selection start, so the
                    // current selection is excluded.
                    totStr = typeTextBox.Text.Substring(0, selStart);
                    if (!matchCase)
                    {
                        match = Regex.Match(totStr, expr, RegexOptions.IgnoreCase | RegexOptions.RightToLeft);
                    }
                    else
                    {
                        match = Regex.Match(totStr, expr, RegexOptions.RightToLeft);
                    }
                    if (match.Success)
                    {
                        typeTextBox.SelectionStart = match.Index;
                        typeTextBox.SelectionLength = match.Length;
                    }
                    else if (!matchCase && !totStr.ToLower().StartsWith(findString.ToLower()) || !totStr.StartsWith(findString))
                    {
                        if (!_findRepeat)
                        {
                            MessageResults res = MessageView.Show(this, _searchEndOfFileMsg, MessageTypes.Question);
                            if (res == MessageResults.Yes)
                            {
                                // When wrapping upward, the caret moves to the end, so the
                                // recursive search covers the whole text.
                                typeTextBox.SelectionStart = typeTextBox.Text.Length;
                                typeTextBox.SelectionLength = 0;
                                _findRepeat = true;
                                FindNext(findString, down, regularExp, wholeWord, matchCase);
                                return;
                            }
                        }
                        MessageView.Show(this, _searchFinishedMsg, MessageTypes.Message);
                        typeTextBox.SelectionStart = typeTextBox.Text.Length;
                        typeTextBox.SelectionLength = 0;
                        _findRepeat = false;
                        return;
                    }
                    else
                    {
                        typeTextBox.SelectionStart = 0;
                        typeTextBox.SelectionLength = findString.Length;
                        _findRepeat = false;
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors such as an invalid regular expression when regularExp is set are shown to
                // the user instead of escaping to the event source.
                MessageView.Show(this, ex);
            }
            finally
            {
                // Runs after every path, including the early returns and the recursive call, and
                // brings keyboard focus back from the FindView window to the editor.
                typeTextBox.Focus();
            }
        }

        /// <summary>
        /// Finds the next match the same way FindNext does and overwrites it with replaceString.
        /// Searching down starts after the current selection, so a hit already selected by Find
        /// Next is skipped and the following one is replaced. The replaced text stays selected, so
        /// the next downward call starts after it; e.g. replacing "a" with "aa" in "a a" gives "aa
        /// a" with 0..2 selected, and the next search starts at index 2.
        /// </summary>
        public void Replace(string findString, string replaceString, bool down, bool regularExp, bool wholeWord, bool matchCase)
        {
            try
            {
                int selStart = typeTextBox.SelectionStart;
                string totStr = string.Empty;

                string pattern = findString;
                if (!regularExp)
                {
                    pattern = Regex.Escape(pattern);
                }
                string expr = pattern;
                if (wholeWord)
                {
                    expr = @"\b" + expr + @"\b";
                }
                Match match = null;

                if (down)
                {
                    selStart += typeTextBox.SelectionLength;
                    totStr = typeTextBox.Text.Substring(selStart, typeTextBox.Text.Length - selStart);
                    if (!matchCase)
                    {
                        match = Regex.Match(totStr, expr, RegexOptions.IgnoreCase);
                    }
                    else
                    {
                        match = Regex.Match(totStr, expr);
                    }
                    if (match.Success)
                    {
                        typeTextBox.SelectionStart = selStart + match.Index;
                        typeTextBox.SelectionLength = match.Length;
                        ReplaceText(typeTextBox.SelectionStart, typeTextBox.SelectionLength, replaceString);
                    }
                    else if (!matchCase)
                    {
                        if (!totStr.ToLower().StartsWith(findString.ToLower()))
                        {
                            if (!_findRepeat)
                            {
                                MessageResults res = MessageView.Show(this, _searchEndOfFileMsg, MessageTypes.Question);
                                if (res == MessageResults.Yes)
                                {
                                    // After a yes the search restarts from the top through
                                    // recursion; _findRepeat prevents a second question if that
                                    // pass also misses.
                                    typeTextBox.Select(0, 0);
                                    _findRepeat = true;
                                    Replace(findString, replaceString, down, regularExp, wholeWord, matchCase);
                                    return;
                                }
                            }
                            MessageView.Show(this, _searchFinishedMsg, MessageTypes.Message);

                            typeTextBox.SelectionStart = typeTextBox.Text.Length;
                            typeTextBox.SelectionLength = 0;
                            _findRepeat = false;
                            return;
                        }
                        // Replaces findString.Length characters at the start of the remaining text
                        // when it begins with findString.
                        typeTextBox.SelectionStart = selStart;
                        typeTextBox.SelectionLength = findString.Length;
                        ReplaceText(typeTextBox.SelectionStart, typeTextBox.SelectionLength, replaceString);
                    }
                    else
                    {
                        if (!totStr.StartsWith(findString))
                        {
                            if (!_findRepeat)
                            {
                                MessageResults res = MessageView.Show(this, _searchEndOfFileMsg, MessageTypes.Question);
                                if (res == MessageResults.Yes)
                                {
                                    typeTextBox.Select(0, 0);
                                    _findRepeat = true;
                                    Replace(findString, replaceString, down, regularExp, wholeWord, matchCase);
                                    return;
                                }
                            }
                            MessageView.Show(this, _searchFinishedMsg, MessageTypes.Message);

                            typeTextBox.SelectionStart = typeTextBox.Text.Length;
                            typeTextBox.SelectionLength = 0;
                            _findRepeat = false;
                            return;
                        }
                        typeTextBox.SelectionStart = selStart;
                        typeTextBox.SelectionLength = findString.Length;
                        ReplaceText(typeTextBox.SelectionStart, typeTextBox.SelectionLength, replaceString);
                    }
                }
                else
                {
                    // The upward search covers only the text before the selection start, scanned
                    // RightToLeft.
                    totStr = typeTextBox.Text.Substring(0, selStart);
                    if (!matchCase)
                    {
                        match = Regex.Match(totStr, expr, RegexOptions.IgnoreCase | RegexOptions.RightToLeft);
                    }
                    else
                    {
                        match = Regex.Match(totStr, expr, RegexOptions.RightToLeft);
                    }
                    if (match.Success)
                    {
                        typeTextBox.SelectionStart = match.Index;
                        typeTextBox.SelectionLength = match.Length;
                        ReplaceText(typeTextBox.SelectionStart, typeTextBox.SelectionLength, replaceString);
                    }
                    else if (!matchCase)
                    {
                        if (!totStr.ToLower().StartsWith(findString.ToLower()))
                        {
                            if (!_findRepeat)
                            {
                                MessageResults res = MessageView.Show(this, _searchEndOfFileMsg, MessageTypes.Question);
                                if (res == MessageResults.Yes)
                                {
                                    // Wrapping upward moves the caret to the end before the
                                    // recursive call.
                                    typeTextBox.Select(typeTextBox.Text.Length, 0);
                                    _findRepeat = true;
                                    Replace(findString, replaceString, down, regularExp, wholeWord, matchCase);
                                    return;
                                }
                            }
                            MessageView.Show(this, _searchFinishedMsg, MessageTypes.Message);

                            typeTextBox.SelectionStart = typeTextBox.Text.Length;
                            typeTextBox.SelectionLength = 0;
                            _findRepeat = false;
                            return;
                        }
                        // The upward fallback replaces findString.Length characters at index 0.
                        typeTextBox.SelectionStart = 0;
                        typeTextBox.SelectionLength = findString.Length;
                        ReplaceText(typeTextBox.SelectionStart, typeTextBox.SelectionLength, replaceString);
                    }
                    else
                    {
                        if (!totStr.StartsWith(findString))
                        {
                            if (!_findRepeat)
                            {
                                MessageResults res = MessageView.Show(this, _searchEndOfFileMsg, MessageTypes.Question);
                                if (res == MessageResults.Yes)
                                {
                                    typeTextBox.Select(typeTextBox.Text.Length, 0);
                                    _findRepeat = true;
                                    Replace(findString, replaceString, down, regularExp, wholeWord, matchCase);
                                    return;
                                }
                            }
                            MessageView.Show(this, _searchFinishedMsg, MessageTypes.Message);
                            typeTextBox.SelectionStart = typeTextBox.Text.Length;
                            typeTextBox.SelectionLength = 0;
                            _findRepeat = false;
                            return;
                        }
                        typeTextBox.SelectionStart = 0;
                        typeTextBox.SelectionLength = findString.Length;
                        ReplaceText(typeTextBox.SelectionStart, typeTextBox.SelectionLength, replaceString);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Replaces every match in one direction's scope without wrapping or asking anything: down
        /// covers from the end of the selection to the end of the text, and up covers from index 0
        /// to the selection start. The scope is taken as a string snapshot, all matches are found
        /// in it first, and they are then written back with offsets corrected for earlier
        /// replacements.
        /// </summary>
        public void ReplaceAll(string findString, string replaceString, bool down, bool regularExpr, bool wholeWord, bool matchCase)
        {
            try
            {
                int selStart = typeTextBox.SelectionStart;
                int len = typeTextBox.Text.Length - typeTextBox.SelectionStart;
                string pattern = findString;
                if (!regularExpr)
                {
                    pattern = Regex.Escape(pattern);
                }
                string expr = pattern;
                if (wholeWord)
                {
                    expr = @"\b" + expr + @"\b";
                }
                string sel = string.Empty;
                if (down)
                {
                    // For a downward scope this selects from the end of the current selection to
                    // the end of the text, so SelectedText can read the scope.
                    selStart += typeTextBox.SelectionLength;
                    len = typeTextBox.Text.Length - selStart;
                    typeTextBox.SelectionStart = selStart;
                    typeTextBox.SelectionLength = len;
                }
                else
                {
                    // For an upward scope this selects from 0 to the old selection start.
                    selStart = 0;
                    len = typeTextBox.SelectionStart;
                    typeTextBox.SelectionStart = selStart;
                    typeTextBox.SelectionLength = len;
                }
                // An empty scope, such as a caret at the end when searching down, ends the call
                // with the caret moved to the scope start.
                if (typeTextBox.SelectionLength < 1)
                {
                    return;
                }
                sel = typeTextBox.SelectedText;
                // The selection collapses to the scope start, and that offset is the base added to
                // each match index in the snapshot.
                typeTextBox.Select(typeTextBox.SelectionStart, 0);

                if (string.IsNullOrEmpty(sel))
                {
                    return;
                }

                MatchCollection matches = null;
                if (!matchCase)
                {
                    matches = Regex.Matches(sel, expr, RegexOptions.IgnoreCase);
                }
                else
                {
                    matches = Regex.Matches(sel, expr);
                }

                // Match indexes refer to sel, so the scope start is passed in to turn them into
                // positions in the text box.
                ReplaceText(typeTextBox.SelectionStart, matches, replaceString);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Applies the matches in order. Each replacement shifts later text by replaceString.Length
        /// - match.Length, and adjust accumulates that shift. Example: base 10, matches at 0 and 5
        /// of length 3, replacement of length 5: the first goes at 10, adjust becomes 2, and the
        /// second goes at 10 + 5 + 2 = 17.
        /// </summary>
        private void ReplaceText(int selStart, MatchCollection matches, string replaceString)
        {
            int adjust = 0;
            foreach (Match match in matches)
            {
                ReplaceText(selStart + match.Index + adjust, match.Length, replaceString);
                adjust += replaceString.Length - match.Length;
            }
        }

        /// <summary>
        /// replaceString is inserted literally, so regex group references such as $1 are not
        /// expanded. The inserted text stays selected.
        /// </summary>
        private void ReplaceText(int selStart, int selLen, string replaceString)
        {
            typeTextBox.Select(selStart, selLen);
            typeTextBox.SelectedText = replaceString;
        }

        /// <summary>
        /// Moves both dropdowns to the current font before the popup opens. If that changes their
        /// selection, the SelectionChanged handlers run and reapply the same font and size, which
        /// leaves the text box unchanged.
        /// </summary>
        private void OpenFont()
        {
            fontDropdown.SelectedValue = typeTextBox.FontFamily.Source;
            fontSizeDropdown.SelectedValue = typeTextBox.FontSize;

            fontPopup.IsOpen = true;
        }

        private void SetFont()
        {
            if (fontDropdown.SelectedItem == null)
            {
                return;
            }
            // Builds the family from the selected value's string form.
            typeTextBox.FontFamily = new FontFamily(fontDropdown.SelectedValue.ToString());
        }

        private void SetFontSize()
        {

            if (fontSizeDropdown.SelectedItem == null)
            {
                return;
            }
            // Parses the selected value's string form back to a double, using the current culture.
            typeTextBox.FontSize = double.Parse(fontSizeDropdown.SelectedValue.ToString());
        }

        /// <summary>
        /// Checks the toggles in a fixed order, center before right, with left as the fallback. The
        /// click handlers below make the toggles exclusive before calling this.
        /// </summary>
        private void Align()
        {
            if (alighnCenterButton.IsChecked == true)
            {
                typeTextBox.TextAlignment = TextAlignment.Center;
            }
            else if (alighnRightButton.IsChecked == true)
            {
                typeTextBox.TextAlignment = TextAlignment.Right;
            }
            else
            {
                typeTextBox.TextAlignment = TextAlignment.Left;
            }
        }

        /// <summary>
        /// Toggles between maximized and normal, whatever state was set before.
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
        #endregion

        #region Event Handlers


        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // DragMove only works while the left button is held, so other buttons are ignored. A
            // left double click toggles maximize instead of dragging.
            if (e.ChangedButton == MouseButton.Left)
                if (e.ClickCount == 2)
                {
                    AdjustWindowSize();
                }
                else
                {
                    DragMove();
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
        /// Opens the button's own context menu directly below it, so a normal click shows the menu.
        /// A button with no context menu does nothing.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            var contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu == null)
            {
                return;
            }
            contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            // Marking the event handled stops the mouse-up from bubbling to parent elements after
            // the menu is opened.
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // Settings are applied here rather than in the constructor, because the window and its
            // dropdowns are fully loaded by this point.
            InitializeProperties();
        }

        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                // Cancel on the save question keeps the window open. Otherwise settings are saved
                // before the bindings and owner are released; any failure is swallowed so closing
                // proceeds.
                if (!CheckChanges())
                {
                    e.Cancel = true;
                    return;
                }
                SaveProperties();
                if (this != null)
                {
                    CommandBindings.Clear();
                    Owner = null;
                }
            }
            catch { }
        }

        /// <summary>
        /// This handler and the click handlers after it each wrap one command in a try/catch that
        /// shows the exception in a message window, so a failing command does not reach the
        /// dispatcher.
        /// </summary>
        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                HelpView.ShowHelp("TypingPad");
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void NewButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                New();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void OpenButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Open();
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

        private void SaveAsButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                SaveAs();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void CutButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Cut();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void CopyButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Copy();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void PasteButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Paste();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void IndentButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Indent();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void UnIndentButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                UnIndent();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void UndoButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Undo();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void RedoButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ReDo();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void SpellcheckButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                SpellCheck();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void PrintButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Print();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void PrintPreviewButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                PrintPreview();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ZoomButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                OpenZoom();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ZoomInButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ZoomIn();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ZoomActaulButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ZoomActual();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ZoomOutButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ZoomOut();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void FacebookButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Facebook();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TwitterButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Twitter();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void UpperButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Upper();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void LowerButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Lower();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void LinkedInButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                LinkedIn();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void EmailButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Email();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void FinedButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                FindReplace(false);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void ReplaceButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                FindReplace(true);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void FontButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                OpenFont();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void FontDropdown_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                SetFont();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void FontSizeDropdown_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                SetFontSize();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void AlignLeftButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The three toggles are made exclusive before Align runs, because Align gives
                // center priority over right.
                alighnLeftButton.IsChecked = true;
                alighnCenterButton.IsChecked = false;
                alighnRightButton.IsChecked = false;

                Align();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void AlignCenterButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                alighnLeftButton.IsChecked = false;
                alighnCenterButton.IsChecked = true;
                alighnRightButton.IsChecked = false;

                Align();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void AlignRightButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                alighnLeftButton.IsChecked = false;
                alighnCenterButton.IsChecked = false;
                alighnRightButton.IsChecked = true;

                Align();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void WrapButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Wrap();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TypeTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {
                // Also refreshes the character count and line count; LineCount reflects the
                // current wrapping and font.
                _isChanged = true;
                charsTextBlock.Text = typeTextBox.Text.Length.ToString();
                lineTextBlock.Text = typeTextBox.LineCount.ToString();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TypeTextBox_SelectionChanged(object sender, RoutedEventArgs e)
        {
            try
            {
                // Moving the caret or changing the selection also sets _isChanged, so CheckChanges
                // will ask about saving even if only the selection moved.
                _isChanged = true;
                charPosTextBlock.Text = typeTextBox.SelectionStart.ToString();
                // The character position is shown 0-based from SelectionStart, and the line number
                // is shown 1-based.
                linePosTextBlock.Text = (typeTextBox.GetLineIndexFromCharacterIndex(typeTextBox.SelectionStart) + 1).ToString();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TypeTextBox_Drop(object sender, DragEventArgs e)
        {
            try
            {
                if (e.Data.GetDataPresent(DataFormats.FileDrop))
                {
                    string[] files = (string[])e.Data.GetData(DataFormats.FileDrop);
                    // Only the first dropped file is opened; the others are ignored. Opening still
                    // goes through the unsaved-changes check.
                    Open(files[0]);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private void TypeTextBox_PreviewDragOver(object sender, DragEventArgs e)
        {
            try
            {
                // Marking the preview drag-over as handled keeps the TextBox's own drag handling
                // from rejecting file data, so TypeTextBox_Drop receives dropped files.
                e.Handled = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #endregion
    }
}

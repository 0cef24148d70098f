/*
 * Shows a user's typing progress in a WPF window: charts of words per minute and accuracy,
 * per-character and per-finger error counts, and a text summary with recommended targets. The
 * constructor only stores the user and keyboard. Window_Loaded fills the localized label strings.
 * Window_ContentRendered then calls LoadMeasures, which fetches the metrics once and passes them
 * through the chart, error and recommendation methods. The labels must exist before
 * PopulateRecomendation builds its text, and DrawErrorsChart must fill _errors before
 * PopulateErrors and PopulateFingerErrors read it. Most steps catch exceptions and show them
 * through MessageView.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using TypingTutor.Controls;
using TypingTutor.Utils;

namespace TypingTutor.Views;

/// <summary>
/// Interaction logic for ProgressView.xaml
/// </summary>
public partial class ProgressView : Window
{
    #region Private Members

    private UserItem _userItem;
    private KeyboardItem _keyboard;
    private UserMetric _userMetric;
    /// <summary>
    /// Per-character error rows, filled by DrawErrorsChart and bound to errorsListBox;
    /// PopulateErrors reads it again on every resize of the list box.
    /// </summary>
    private readonly List<Error> _errors = new();

    /// <summary>
    /// Reference figures printed beside the user's own averages. They are not used when the
    /// recommended targets are worked out.
    /// </summary>
    private double _averageWpm = 40.0;
    private double _averageAccuracy = 93.0;
    private double _averageKpm = 170.0;

    /// <summary>
    /// Label prefixes for the summary text; they stay null until InitializeProperties runs from
    /// Window_Loaded.
    /// </summary>
    private string _yourAvgWpmText;
    private string _avgWpmText;
    private string _reconAvgWpmText;
    private string _yourAccText;
    private string _accText;
    private string _reconAccText;
    private string _yourAvgKpmText;
    private string _avgKpmText;
    private string _reconAvgKpmText;

    #endregion

    #region Constructors

    /// <summary>
    /// Stores its arguments and loads nothing; metrics are read only once the window has rendered.
    /// </summary>
    public ProgressView(UserItem user, KeyboardItem keyboard)
    {
        this.InitializeComponent();

        _userItem = user;
        _keyboard = keyboard;
    }

    #endregion

    #region Private Methods

    private void InitializeProperties()
    {
        // Each call pairs a resource key with the English wording of the same label.
        _yourAvgWpmText = AppUtils.GetLocalString("StrYourAvgWpm", "Your average word per minute: ");
        _avgWpmText = AppUtils.GetLocalString("StrAvgWpm", "Average typist word per minute: ");
        _reconAvgWpmText = AppUtils.GetLocalString("StrReconAvgWpm", "Recomended word per minute for you at this stage: ");
        _yourAccText = AppUtils.GetLocalString("StrYourAcc", "Your average accuracy: ");
        _accText = AppUtils.GetLocalString("StrAcc", "Average typist accuracy: ");
        _reconAccText = AppUtils.GetLocalString("StrReconAcc", "Recomended accuracy for you at this stage: ");
        _yourAvgKpmText = AppUtils.GetLocalString("StrYourAvgKpm", "Your average key-strokes per minute: ");
        _avgKpmText = AppUtils.GetLocalString("StrAvgKpm", "Average typist key-strokes per minute: ");
        _reconAvgKpmText = AppUtils.GetLocalString("StrReconAvgKpm", "Recomended key-strokes per minute for you at this stage: ");
    }

    private void LoadMeasures()
    {
        // Metrics are fetched once here, and every method called after it reads _userMetric; each
        // returns early when the metric or its list is null or empty.
        _userMetric = UserUtils.GetMetrics(_userItem);
        DrawWPMChart();
        DrawAccuracyChart();
        DrawErrorsChart();
        PopulateRecomendation();
    }

    private void DrawWPMChart()
    {
        try
        {
            if (_userMetric == null || _userMetric.Wpms == null || _userMetric.Wpms.Count < 1)
                return;

            // Rounds the highest value up to a multiple of 10: a maximum of 43.2 gives ceil(4.32)
            // = 5, so 50, and with an interval of 5 the ticks run 0, 5, …, 50. Math.Max keeps the
            // interval at least 1; when every value is 0, maxWpm is 0 and an interval of 0 would
            // never advance the loop.
            var maxWpm = Convert.ToInt32(Math.Ceiling(_userMetric.Wpms.Max() / 10.0)) * 10;
            var interval = Math.Max(maxWpm / 10, 1);

            var yAxisItems = new List<double>();
            for (var i = 0; i <= maxWpm; i += interval)
                yAxisItems.Add(i);

            // X labels run from 0 to the number of values, one more than the data: three values
            // give "0", "1", "2", "3".
            var xAxisItems = new List<string>();
            for (var i = 0; i < _userMetric.Wpms.Count; i++)
                xAxisItems.Add(i.ToString());
            xAxisItems.Add(xAxisItems.Count.ToString());

            wpmChart.YItems = yAxisItems;
            wpmChart.XItems = xAxisItems;
            wpmChart.DataItems = _userMetric.Wpms;

            wpmChart.DrawChart();
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    private void DrawAccuracyChart()
    {
        try
        {
            if (_userMetric == null || _userMetric.Accuracies == null || _userMetric.Accuracies.Count < 1)
                return;

            // Fixed Y axis from 0 to 100 in steps of 10 (11 ticks), whatever the data holds.
            var yAxisItems = new List<double>();
            for (var i = 0.0; i < 110; i += 10.0)
                yAxisItems.Add(i);

            var xAxisItems = new List<string>();
            for (var i = 0; i < _userMetric.Accuracies.Count; i++)
                xAxisItems.Add(i.ToString());
            xAxisItems.Add(xAxisItems.Count.ToString());

            accuracyChart.YItems = yAxisItems;
            accuracyChart.XItems = xAxisItems;
            accuracyChart.DataItems = _userMetric.Accuracies;

            accuracyChart.DrawChart();
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    private void DrawErrorsChart()
    {
        try
        {
            if (_userMetric == null || _userMetric.Erros == null || _userMetric.Erros.Count < 1)
                return;

            // Every entry in Erros is a string, and its characters are pooled before counting:
            // entries "ab" and "a" give a:2 and b:1.
            var totalErrors = new List<char>();
            foreach (var item in _userMetric.Erros)
            {
                totalErrors.AddRange(item.ToCharArray());
            }

            var keyGroups = totalErrors.GroupBy(i => i);
            foreach (var item in keyGroups)
            {
                _errors.Add(new Error(item.Key.ToString(), item.Count()));
            }

            PopulateErrors();
            PopulateFingerErrors();
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    private void PopulateErrors()
    {
        if (_errors != null && _errors.Count > 0)
        {
            // Scales the bars so that the character with the most errors fills the list width
            // minus 100 px. At a width of 400 and a maximum of 6, unit is 50, so a character with
            // 3 errors gets a Width of 150. Before layout, or at a width of 100 or less, the
            // default of 5 is kept.
            var maxErrors = _errors.OrderByDescending(i => i.Count).First();
            var unit = 5.0;
            if (!double.IsNaN(errorsListBox.ActualWidth) && errorsListBox.ActualWidth > 100.0)
            {
                unit = (errorsListBox.ActualWidth - 100) / maxErrors.Count;
            }

            foreach (var item in _errors)
            {
                item.Unit = unit;
            }
        }

        // A List<T> raises no change notifications, so Items.Refresh is what makes the list show
        // new rows and recomputed widths.
        errorsListBox.ItemsSource = _errors;
        errorsListBox.Items.Refresh();
    }

    private void PopulateFingerErrors()
    {
        try
        {
            // The control is never displayed. It is loaded with the keyboard layout only so that
            // characters can be mapped to keys and fingers.
            var keyboardControl = new KeyboardControl();
            keyboardControl.Load(_keyboard.Location);

            var fingers = new List<KeyValuePair<string, int>>();

            foreach (var item in _errors)
            {
                // Characters that the layout cannot map are skipped and count toward no finger.
                var keyChar = keyboardControl.GetKeyChar(item.Char);
                if (keyChar != null)
                {
                    var key = keyboardControl.GetKeyControl(keyChar);
                    fingers.Add(new KeyValuePair<string, int>(key.Finger.ToString(), item.Count));
                    // When the character also needs a second modifier, its error count is charged
                    // again to the finger of the key that GetModifierKey(keyChar, 1) returns.
                    if (keyChar.Modifier2Id > 0)
                    {
                        var modifier2Key = keyboardControl.GetModifierKey(keyChar, 1);
                        fingers.Add(new KeyValuePair<string, int>(modifier2Key.Finger.ToString(), item.Count));
                    }
                }
            }

            // Sums the counts per finger name. A finger with no errors leaves its text box
            // unchanged, and names not listed below are ignored.
            foreach (var item in fingers.GroupBy(t => t.Key).Select(t => new { t.Key, Count = t.Sum(u => u.Value) }).ToList())
            {
                if (item.Key == "LeftPinky")
                {
                    leftPinkyTextBox.Text = item.Count.ToString();
                }
                else if (item.Key == "LeftRing")
                {
                    leftRingTextBox.Text = item.Count.ToString();
                }
                else if (item.Key == "LeftMiddle")
                {
                    leftMiddleTextBox.Text = item.Count.ToString();
                }
                else if (item.Key == "LeftIndex")
                {
                    leftIndexTextBox.Text = item.Count.ToString();
                }
                else if (item.Key == "LeftThumb")
                {
                    leftThumbTextBox.Text = item.Count.ToString();
                }
                else if (item.Key == "RightPinky")
                {
                    rightPinkyTextBox.Text = item.Count.ToString();
                }
                else if (item.Key == "RightRing")
                {
                    rightRingTextBox.Text = item.Count.ToString();
                }
                else if (item.Key == "RightMiddle")
                {
                    rightMiddleTextBox.Text = item.Count.ToString();
                }
                else if (item.Key == "RightIndex")
                {
                    rightIndexTextBox.Text = item.Count.ToString();
                }
                else if (item.Key == "RightThumb")
                {
                    rightThumbTextBox.Text = item.Count.ToString();
                }
            }
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    private void PopulateRecomendation()
    {
        try
        {
            // Without metrics the summary text is left as it is.
            if (_userMetric == null)
                return;

            var text = string.Empty;

            // Each of the three sections appears only when its list has values. The average is sum
            // divided by count, and "N1" formats it with one decimal in the current culture.
            if (_userMetric.Wpms != null && _userMetric.Wpms.Count >= 1)
            {
                double sum = 0;
                foreach (var item in _userMetric.Wpms)
                {
                    sum += item;
                }
                var yourAvgWpm = sum / _userMetric.Wpms.Count;

                text += _yourAvgWpmText + yourAvgWpm.ToString("N1") + Environment.NewLine;
                text += _avgWpmText + _averageWpm.ToString("N1") + Environment.NewLine;

                // A target is proposed only below 50, as the average plus 10: 32.4 gives "42.4
                // wpm". At 50 or above the target is "None".
                if (yourAvgWpm < 50)
                {
                    text += _reconAvgWpmText + (yourAvgWpm + 10).ToString("N1") + " wpm" + Environment.NewLine;
                }
                else
                {
                    text += _reconAvgWpmText + "None" + Environment.NewLine;
                }
            }

            if (_userMetric.Accuracies != null && _userMetric.Accuracies.Count >= 1)
            {
                double sum = 0;
                foreach (var item in _userMetric.Accuracies)
                {
                    sum += item;
                }
                var yourAvgAcc = sum / _userMetric.Accuracies.Count;

                text += _yourAccText + yourAvgAcc.ToString("N1") + Environment.NewLine;
                text += _accText + _averageAccuracy.ToString("N1") + Environment.NewLine;

                // The threshold here is 90: an average accuracy of 85 gives a target of "95.0 %".
                if (yourAvgAcc < 90)
                {
                    text += _reconAccText + (yourAvgAcc + 10).ToString("N1") + " %" + Environment.NewLine;
                }
                else
                {
                    text += _reconAccText + "None" + Environment.NewLine;
                }
            }

            if (_userMetric.Kpms != null && _userMetric.Kpms.Count >= 1)
            {
                double sum = 0;
                foreach (var item in _userMetric.Kpms)
                {
                    sum += item;
                }
                var yourAvgKpm = sum / _userMetric.Kpms.Count;

                text += _yourAvgKpmText + yourAvgKpm.ToString("N1") + Environment.NewLine;
                text += _avgKpmText + _averageKpm.ToString("N1") + Environment.NewLine;

                // Uses the same threshold of 50 and step of +10 as words per minute, not a
                // threshold scaled to the key-stroke average.
                if (yourAvgKpm < 50)
                {
                    text += _reconAvgKpmText + (yourAvgKpm + 10).ToString("N1") + " kpm" + Environment.NewLine;
                }
                else
                {
                    text += _reconAvgKpmText + "None" + Environment.NewLine;
                }
            }

            measuresTextBlock.Text = text;
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    /// <summary>
    /// Toggles between maximized and normal; both a title-bar double-click and the maximize button
    /// use it.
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

    #region Events Handlers

    private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
    {
        // Left button clicked
        if (e.ChangedButton == MouseButton.Left)
        {
            // Left button double clicked
            if (e.ClickCount == 2)
            {
                AdjustWindowSize();
            }
            // Single left button clicked
            else
            {
                // DragMove needs the left button to be down, which the ChangedButton check above
                // ensures.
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
        this.WindowState = WindowState.Minimized;
    }

    private void CloseButton_Click(object sender, RoutedEventArgs e)
    {
        Close();
    }

    private void MenuButton_Click(object sender, RoutedEventArgs e)
    {
        // Opens the button's own context menu on a left click, placed below the button.
        ContextMenu ctxMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
        if (ctxMenu == null)
        {
            return;
        }

        ctxMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
        ctxMenu.PlacementTarget = sender as UIElement;
        ctxMenu.IsOpen = true;
    }

    private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
    {
        MenuButton_Click(sender, e);
        // Marks the event handled so that elements further up do not react to the same mouse-up.
        e.Handled = true;
    }

    private void Window_Closing(object sender, CancelEventArgs e)
    {
        try
        {
            // Detaches the window from its owner while it closes; any exception is swallowed so
            // that closing goes on.
            if (this != null)
            {
                this.Owner = null;
            }
        }
        catch
        {
        }
    }

    private void Window_Loaded(object sender, RoutedEventArgs e)
    {
        // Loaded comes before ContentRendered, so the labels are ready before LoadMeasures builds
        // the summary text.
        this.InitializeProperties();
    }

    private void Window_ContentRendered(object sender, EventArgs e)
    {
        try
        {
            // Runs after the first render, when errorsListBox has a real ActualWidth for sizing
            // the bars.
            this.LoadMeasures();
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    private void HelpButton_Click(object sender, RoutedEventArgs e)
    {
        HelpView.ShowHelp("Progress");
    }

    private void MeasuresButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            HelpView.ShowHelp("Measures");
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    private void SuggestionsButton_Click(object sender, RoutedEventArgs e)
    {
        try
        {
            suggessionsPopup.IsOpen = true;
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    private void ErrorsListBox_SizeChanged(object sender, SizeChangedEventArgs e)
    {
        try
        {
            // Only recomputes the bar units for the current width; the error rows themselves are
            // not rebuilt.
            this.PopulateErrors();
        }
        catch (Exception ex)
        {
            MessageView.Show(this, ex);
        }
    }

    #endregion

    #endregion

    #region Private Classes

    /// <summary>
    /// One row per character that had errors, used as a list-box item.
    /// </summary>
    private class Error
    {
        public Error(string chr, int cnt)
        {
            Char = chr;
            Count = cnt;
        }

        public string Char { get; set; }

        /// <summary>
        /// Shows whitespace characters as readable names, such as a space as "Space".
        /// </summary>
        public string CharName => Char.Replace(" ", "Space").Replace("\t", "Tab").Replace("\r\n", "Return").Replace("\n", "Return");

        public int Count { get; set; }

        public double Unit { get; set; } = 5.0;

        /// <summary>
        /// Bar length in pixels: 3 errors at a unit of 50 give 150.
        /// </summary>
        public double Width => Count * Unit;

        /// <summary>
        /// Row label such as "a :  3".
        /// </summary>
        public string Text => Char + " :  " + Count.ToString();
    }

    #endregion
}

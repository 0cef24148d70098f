/*
 * Shows a validation error next to an input. Setting Message to non-empty text makes the control
 * visible, opens a tooltip with that text below the path element, and plays the "Blinker"
 * storyboard if one was found. The storyboard's completion closes the tooltip. Assigning TextBox
 * or ComboBox subscribes to that control's text or selection changes, and any such change clears
 * the message and collapses the control. The On flag records whether the error is shown, and Show
 * and Clear act only on a change of that state.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Media.Animation;

namespace TypingTutor.Controls
{
    public partial class ErrorProvider : UserControl
    {
        /// <summary>
        /// Red is the default brush; BindsTwoWayByDefault makes a binding on this and the other
        /// properties here push changes back to the source without an explicit Mode.
        /// </summary>
        public static readonly DependencyProperty ErrorBrushProperty =
            DependencyProperty.Register("ErrorBrush", typeof(Brush), typeof(ErrorProvider),
            new FrameworkPropertyMetadata(null) { DefaultValue = Brushes.Red, BindsTwoWayByDefault = true });

        public static readonly DependencyProperty TextBoxProperty =
            DependencyProperty.Register("TextBox", typeof(TextBox), typeof(ErrorProvider),
            new FrameworkPropertyMetadata(null) { BindsTwoWayByDefault = true, PropertyChangedCallback = OnTextBoxChanged });

        public static readonly DependencyProperty ComboBoxProperty =
            DependencyProperty.Register("ComboBox", typeof(ComboBox), typeof(ErrorProvider),
            new FrameworkPropertyMetadata(null) { BindsTwoWayByDefault = true, PropertyChangedCallback = OnComboBoxChanged });

        public static readonly DependencyProperty MessageProperty =
            DependencyProperty.Register("Message", typeof(string), typeof(ErrorProvider),
            new FrameworkPropertyMetadata(null) { BindsTwoWayByDefault = true, PropertyChangedCallback = OnMessageChanged, DefaultValue = "Invalid Value" });

        /// <summary>
        /// Holds the "Blinker" storyboard if the constructor's lookup found one; when null, Show
        /// opens the tooltip with no animation.
        /// </summary>
        private Storyboard _storyboard;

        public ErrorProvider()
        {
            InitializeComponent();

            // Find resource
            var resource = TryFindResource("Blinker");
            // TryFindResource searches this element's resources, then its ancestors and the
            // application resources, and returns null instead of throwing when the key is absent.
            if (resource != null)
            {
                _storyboard = (Storyboard)resource;
                _storyboard.Completed += Storyboard_Completed;
            }
        }

        /// <summary>
        /// Show runs only while this is false and Clear only while it is true, so repeated calls of
        /// either do nothing.
        /// </summary>
        public bool On { get; set; }

        public Brush ErrorBrush
        {
            get { return (Brush)GetValue(ErrorBrushProperty); }
            set { SetValue(ErrorBrushProperty, value); }
        }

        public TextBox TextBox
        {
            get { return (TextBox)GetValue(TextBoxProperty); }
            set { SetValue(TextBoxProperty, value); }
        }
        private static void OnTextBoxChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
        {
            // When the target textbox changes, hook to the TextChanged event
            if (e.NewValue == null)
                return;

            // Each assignment adds a TextChanged handler to the new text box, so any edit of its
            // text clears the error.
            var textBox = (TextBox)e.NewValue;
            if (obj != null)
            {
                var errorProvider = obj as ErrorProvider;
                textBox.TextChanged += errorProvider.TextBox_TextChanged;
            }
        }

        public ComboBox ComboBox
        {
            get { return (ComboBox)GetValue(ComboBoxProperty); }
            set { SetValue(ComboBoxProperty, value); }
        }
        private static void OnComboBoxChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
        {
            // When the target combobox changes, hook to the SelectionChanged event
            if (e.NewValue == null)
                return;

            var comboBox = (ComboBox)e.NewValue;
            var errorProvider = obj as ErrorProvider;
            comboBox.SelectionChanged += errorProvider.ComboBox_SelectionChanged;
        }

        public string Message
        {
            get { return (string)GetValue(MessageProperty); }
            set { SetValue(MessageProperty, value); }
        }
        private static void OnMessageChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
        {
            // When the message is changed, we might need to hide or show our control.

            if (e.NewValue == null)
                return;

            // A null Message returns above without hiding anything, so only an empty string clears
            // the error. For example, "" while shown calls Clear, and "Required" while hidden
            // calls Show.
            var message = (string)e.NewValue;
            var errorProvider = obj as ErrorProvider;

            if (String.IsNullOrEmpty(message))
            {
                // Hide the error provider if message is null or empty.
                errorProvider.Clear();
            }
            else
            {
                // If message is not null or empty, show the error provider.
                errorProvider.Show();
            }
        }

        // Clear the control (only if the control is visible so we don't override)
        private void Clear()
        {
            if (On)
            {
                toolTip.IsOpen = false;
                // Assigning Message re-enters OnMessageChanged, which calls Clear again while On
                // is still true; that inner pass assigns the same empty value, which raises no
                // further change, and completes the hide before control returns here.
                Message = string.Empty;
                toolTipTextBlock.Text = string.Empty;
                this.Visibility = Visibility.Collapsed;
                On = false;
            }
        }

        // Show the control (only if the control is hidden so we don't override)
        private void Show()
        {
            if (!On)
            {
                On = true;
                this.Visibility = Visibility.Visible;
                ShowToolTip();
                // Begin replays the blink each time the error appears; its Completed handler
                // closes the tooltip but leaves the control visible and On true, so the error
                // stays until cleared.
                if (_storyboard != null)
                    _storyboard.Begin();
            }
        }

        // After the storyboard is completed, close the tooltip
        private void Storyboard_Completed(object sender, EventArgs e)
        {
            this.toolTip.IsOpen = false;
        }

        private void ShowToolTip()
        {
            // With an empty Message no tooltip opens; otherwise it is anchored below the path
            // element.
            if (!string.IsNullOrEmpty(this.Message))
            {
                this.toolTipTextBlock.Text = this.Message;
                this.toolTip.PlacementTarget = this.path;
                this.toolTip.Placement = PlacementMode.Bottom;
                this.toolTip.IsOpen = true;
            }
        }

        /// <summary>
        /// Respond to ComboBox SelectionChanged event
        /// </summary>
        private void ComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Any selection change clears the error, even one to another invalid item; Message
            // must be set again to show it.
            Clear();
        }

        /// <summary>
        /// Respond to TextBox TextChanged event
        /// </summary>
        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            Clear();
        }
    }
}

/*
 * A user control whose displayed text, caption and caption font size are WPF dependency
 * properties, so bindings, styles or XAML can set them; when unset they read "00:00:00",
 * "DURATION" and 11.
 */
using System.Windows.Controls;
using System.Windows;

namespace TypingTutor.Controls
{
    /// <summary>
    /// Interaction logic for DigitalControl.xaml
    /// </summary>
    public partial class DigitalControl : UserControl
    {
        public DigitalControl()
        {
            InitializeComponent(); 
        }

        /// <summary>
        /// The wrapper only forwards to GetValue/SetValue; bindings and XAML set the value through
        /// the dependency property directly, so logic placed in this setter would be skipped.
        /// </summary>
        public string Text
        {
            get { return (string)GetValue(TextProperty); }
            set { SetValue(TextProperty, value); }
        }

        public string LableText
        {
            get { return (string)GetValue(LableTextProperty); }
            set { SetValue(LableTextProperty, value); }
        }

        public int LabelFontSize
        {
            get { return (int)GetValue(LabelFontSizeProperty); }
            set { SetValue(LabelFontSizeProperty, value); }
        }

        private static void OnPropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs args)
        {

        }

        /// <summary>
        /// The registered name must match the wrapper name for bindings to resolve it; the metadata
        /// default is what Text returns until something sets it.
        /// </summary>
        public static readonly DependencyProperty TextProperty =
            DependencyProperty.Register("Text", typeof(string), typeof(DigitalControl), new PropertyMetadata("00:00:00", OnPropertyChanged));

        public static readonly DependencyProperty LableTextProperty =
            DependencyProperty.Register("LableText", typeof(string), typeof(DigitalControl), new PropertyMetadata("DURATION", OnPropertyChanged));

        public static readonly DependencyProperty LabelFontSizeProperty =
            DependencyProperty.Register("LabelFontSize", typeof(int), typeof(DigitalControl), new PropertyMetadata(11, OnPropertyChanged));

    }
}

/*
 * Shows an animated speaker figure that reads SpeakerText aloud through a SpeechUtils instance.
 * The labels and the male or female picture come from that instance's voice name, language and
 * gender. The constructor subscribes to the speaker's start, progress and completion events, then
 * loads a GIF chosen by gender, which animates only while speech is under way. Speech begins when
 * the window content is first rendered, after the figure is centred in the canvas. Progress text
 * is mirrored into the chat box and re-raised to this window's own SpeakProgress subscribers, and
 * closing stops speech and detaches the owner.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Speech.Synthesis;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using TypingTutor.Controls;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for SpeakerView.xaml
    /// </summary>
    public partial class SpeakerView : Window
    {
        /// <summary>
        /// Single speech engine for the window's lifetime; its Name, Language and Gender drive the
        /// labels, the pictures and the GIF choice.
        /// </summary>
        private SpeechUtils _speaker = new SpeechUtils();
        private string _speakerText = "";
        /// <summary>
        /// Null until LoadSpeaker creates it, which is why the speech handlers check it first.
        /// </summary>
        private GifImage? _speakerImage;

        /// <summary>
        /// Re-raised from the speaker's progress event with this window as sender, so an owner can
        /// follow the words as they are spoken.
        /// </summary>
        public event EventHandler<SpeakProgressEventArgs>? SpeakProgress;

        public SpeakerView(Window owner)
        {
            InitializeComponent();

            Owner = owner;

            InitializeProperties();
        }

        private void InitializeProperties()
        {
            voiceTextBlock.Text = _speaker.Name;
            languageTextBlock.Text = _speaker.Language;

            // Any gender value other than exactly "Male" shows the female picture.
            if (_speaker.Gender == "Male")
            {
                maleImage.Visibility = Visibility.Visible;
                femaleImage.Visibility = Visibility.Collapsed;
            }
            else
            {
                maleImage.Visibility = Visibility.Collapsed;
                femaleImage.Visibility = Visibility.Visible;
            }

            // Wires the speaker's events to the animation and text handlers below.
            _speaker.SpeakStarted += Speaker_SpeakStarted;
            _speaker.SpeakCompleted += Speaker_SpeakCompleted;
            _speaker.SpeakProgress += Speaker_SpeakProgress;

            LoadSpeaker();
        }

        private void Speaker_SpeakProgress(object? sender, SpeakProgressEventArgs e)
        {
            chatTextBox.Text = e.Text;

            if (SpeakProgress != null)
            {
                SpeakProgress(this, e);
            }
        }

        /// <summary>
        /// Text read by Speak. Setting it does not start speech, so it must be set before the
        /// content renders or followed by a call to Speak.
        /// </summary>
        public string SpeakerText
        {
            get { return _speakerText; }
            set { _speakerText = value; }
        }

        private void LoadSpeaker()
        {
            // Susan.gif is the default, matching the female picture for any gender other than
            // "Male".
            string filename = "Susan.gif";
            if (_speaker.Gender == "Male")
            {
                filename = "George.gif";
            }
            string imagePath = Path.Combine(FileUtils.GetAppPath(), "Resources", "Images", filename);

            _speakerImage = new GifImage()
            {
                GifSource = imagePath,
                IsAutoStart = true,
                Width = 110,
                Height = 160,
                Visibility = Visibility.Visible
            };

            // IsAutoStart would set the figure moving at once; stopping it here keeps it still
            // until Speaker_SpeakStarted runs.
            _speakerImage.StopAnimation();

            canvas.Children.Add(_speakerImage);

            // Called from the constructor, before layout, when ActualWidth and ActualHeight are
            // still 0, so this placement is provisional. Window_ContentRendered repositions the
            // figure once real sizes exist.
            SetPosition();
        }

        /// <summary>
        /// Centres the figure using actual sizes: a canvas 300 wide and an image 110 wide give left
        /// = (300 - 110) / 2 = 95.
        /// </summary>
        private void SetPosition()
        {
            //set the left to center
            double left = (canvas.ActualWidth - _speakerImage.ActualWidth) / 2;
            Canvas.SetLeft(_speakerImage, left);

            //set the top to center
            double top = (canvas.ActualHeight - _speakerImage.ActualHeight) / 2;
            Canvas.SetTop(_speakerImage, top);
        }

        /// <summary>
        /// Does nothing for null, empty or whitespace text. Otherwise it first stops any speech and
        /// animation in progress, so a new call restarts from the beginning.
        /// </summary>
        public void Speak()
        {
            if (!string.IsNullOrWhiteSpace(SpeakerText))
            {
                StopSpeak();
                _speaker.Speak(SpeakerText);
            }
        }

        public void StopSpeak()
        {
            if (_speakerImage != null)
            {
                _speakerImage.StopAnimation();
            }
            _speaker.Stop();
        }

        private void Speaker_SpeakCompleted(object? sender, SpeakCompletedEventArgs e)
        {
            if (_speakerImage != null)
            {
                // Dispatcher.Invoke runs the animation change on the window's UI thread, whichever
                // thread the speaker raises the event on.
                Dispatcher.Invoke(new Action(() =>
                {
                    _speakerImage.StopAnimation();
                }));
            }
        }

        private void Speaker_SpeakStarted(object? sender, SpeakStartedEventArgs e)
        {
            if (_speakerImage != null)
            {
                Dispatcher.Invoke(new Action(() =>
                {
                    _speakerImage.StartAnimation();
                }));
            }
        }

        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                DragMove();
            }
        }

        /// <summary>
        /// Opens the button's attached context menu just below it; a button without a menu is
        /// ignored.
        /// </summary>
        private void MenuButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            var contextMenu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (contextMenu == null) { return; }
            contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            contextMenu.PlacementTarget = sender as UIElement;
            contextMenu.IsOpen = true;
        }

        /// <summary>
        /// Opens the same menu on mouse-up and marks the event handled so it travels no further up
        /// the element tree.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        /// <summary>
        /// Stops speech and the animation before closing and drops the owner reference. Exceptions
        /// are swallowed so the close goes ahead.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                StopSpeak();
                if (this != null)
                {
                    Owner = null;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// ContentRendered fires once the canvas has real sizes, so the figure is re-centred here
        /// before SpeakerText is spoken.
        /// </summary>
        private void Window_ContentRendered(object sender, EventArgs e)
        {
            SetPosition();
            Speak();
        }

        private void CloseButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            Close();
        }
    }
}

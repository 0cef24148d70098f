/*
 * Shows a welcome window with a slideshow of image, header and text slides, built from image files
 * found under the app's Resources/Images folder, plus one clickable dot per slide.
 * InitializeProperties builds the slide list, shows the first slide directly and starts a
 * six-second timer. Each timer tick, Prev/Next click or dot click changes _imageIndex and calls
 * SetSliterItem, which wraps the index and runs the transition storyboards, using AnimateText for
 * the header. Any manual navigation stops the timer, and nothing in this class starts it again. On
 * closing, the startup checkbox value is written to settings only if it differs from the value
 * read at open.
 */
using TypingTutor.Properties;
using TypingTutor.Utils;
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Imaging;
using System.Windows.Shapes;
using System.Windows.Threading;
using Path = System.IO.Path;

#pragma warning disable CA1416

namespace TypingTutor.Views
{
    public partial class WelcomeView : Window, IComponentConnector
    {
        /// <summary>
        /// One slide; its Ellipse is the indicator dot that belongs to it, and Ellipse_MouseDown
        /// finds the slide by comparing that dot's reference with the clicked sender.
        /// </summary>
        private class SliderListItem
        {
            /// <summary>
            /// Passed to AnimateText and applied to both header text blocks when this slide becomes
            /// current.
            /// </summary>
            public double HeaderFontSize { get; set; } = 32;
            public double TextFontSize { get; set; } = 14;
            public SliderListItem(BitmapImage image, string header, string text, Ellipse ellipse)
            {
                Image = image;
                Header = header;
                Text = text;
                Ellipse = ellipse;
            }

            public BitmapImage Image { get; set; }
            public string Header { get; set; }
            public string Text { get; set; }
            public Ellipse Ellipse { get; set; }
        }


        /// <summary>
        /// Slides in display order; positions here are the values _imageIndex takes and match the
        /// order of the dots in circlesList.
        /// </summary>
        private readonly List<SliderListItem> _sliderList = new();
        /// <summary>
        /// Drives automatic advance every six seconds; Window_Closing stops it and sets it to null.
        /// </summary>
        protected DispatcherTimer _nextTimer = new();
        /// <summary>
        /// Setting value captured at open so Window_Closing can skip saving when the user did not
        /// change the checkbox.
        /// </summary>
        private bool _prevStartupCheck;
        /// <summary>
        /// Current slide position; increments and decrements can briefly leave it at Count or -1,
        /// and SetSliterItem wraps it back into range before indexing.
        /// </summary>
        private int _imageIndex;

        public WelcomeView()
        {
            InitializeComponent();
            InitializeProperties();
        }

        /// <summary>
        /// Each slide is added only if its image file exists, so the list holds between zero and
        /// five slides in the fixed order Welcome, Settings, Share, Create, Schools.
        /// </summary>
        private void InitializeProperties()
        {
            NormaliseWindow();
            _prevStartupCheck = Settings.Default.ShowWelcomeAtStartup;
            startupCheckBox.IsChecked = _prevStartupCheck;

            // Resolves to <app path>/Resources/Images/Welcome.png; the header and text come from
            // localized strings, with the given English text as fallback.
            var path = Path.Combine(FileUtils.GetAppPath(), "Resources", "Images", "Welcome.png");
            if (File.Exists(path))
            {
                var image = new BitmapImage(new Uri(path));
                var header = AppUtils.GetLocalString("StrWelcomeHeader", "Welcome to most advanced and cool Typing Tutor ever");
                var text = AppUtils.GetLocalString("StrWelcomeText", "Full suite is free for every one");
                _sliderList.Add(new SliderListItem(image, header, text, GetEllipse()));
            }

            // Settings
            path = Path.Combine(FileUtils.GetAppPath(), "Resources", "Images", "Settings.png");
            if (File.Exists(path))
            {
                var image = new BitmapImage(new Uri(path));
                var header = AppUtils.GetLocalString("StrWelcomeSettingsHeader", "Configure the way you want");
                var text = AppUtils.GetLocalString("StrWelcomeSettingsText", "You can change audio, visual, language, course and keyboard settings in options");
                _sliderList.Add(new SliderListItem(image, header, text, GetEllipse()));
            }

            // Share
            path = Path.Combine(FileUtils.GetAppPath(), "Resources", "Images", "Share.png");
            if (File.Exists(path))
            {
                var image = new BitmapImage(new Uri(path));
                var header = AppUtils.GetLocalString("StrWelcomeShareHeader", "Share and Win");
                var text = AppUtils.GetLocalString("StrWelcomeShareText", "We give out small tokens for selected people who creates Youtube videos and shares typing tutor on social media");
                _sliderList.Add(new SliderListItem(image, header, text, GetEllipse()));
            }

            // Create
            path = Path.Combine(FileUtils.GetAppPath(), "Resources", "Images", "Create.png");
            if (File.Exists(path))
            {
                var image = new BitmapImage(new Uri(path));
                var header = AppUtils.GetLocalString("StrWelcomeCreateHeader", "Unleash your creativity and intelligence");
                var text = AppUtils.GetLocalString("StrWelcomeCreateText", "Create you own keyboard and courses for you needs and share with us");
                _sliderList.Add(new SliderListItem(image, header, text, GetEllipse()));
            }

            // Schools
            var path1 = Path.Combine(FileUtils.GetAppPath(), "Resources", "Images", "Schools.png");
            if (File.Exists(path1))
            {
                var image = new BitmapImage(new Uri(path1));
                var header = AppUtils.GetLocalString("StrWelcomeSchoolsHeader", "Essential tool for your computer training");
                var text = AppUtils.GetLocalString("StrWelcomeSchoolsText", "Most popular and suitable free typing tutor for training institutes or schools");
                _sliderList.Add(new SliderListItem(image, header, text, GetEllipse()));
            }

            // Dots are gathered in slide order, so dot i in circlesList always belongs to slide i.
            var list = new List<Ellipse>();
            foreach (var item in _sliderList)
            {
                list.Add(item.Ellipse);

            }

            circlesList.ItemsSource = list;

            // The first slide is shown without animation and its dot highlighted; with no slides
            // these controls are left untouched.
            if (_sliderList.Count > 0)
            {
                image.Source = _sliderList[0].Image;
                headerTextBlock.Text = _sliderList[0].Header;
                textTextBlock.Text = _sliderList[0].Text;
                _sliderList[0].Ellipse.StrokeThickness = 1.5;
                _sliderList[0].Ellipse.Opacity = 1;
            }

            // Six-second interval between automatic slide changes.
            _nextTimer.Interval = new TimeSpan(0, 0, 6);
            _nextTimer.Tick += NextTimer_Tick;
            _nextTimer.Start();
        }

        /// <summary>
        /// Only adjusts a normal-state window: a side larger than the primary screen is cut to the
        /// screen size minus 20, and a side under 200 is reset to 640 wide or 480 high. Example:
        /// width 2000 on a 1920 screen becomes 1900.
        /// </summary>
        private void NormaliseWindow()
        {
            if (WindowState != WindowState.Maximized && WindowState != WindowState.Minimized)
            {
                if (Width > SystemParameters.PrimaryScreenWidth)
                {
                    Width = SystemParameters.PrimaryScreenWidth - 20;
                }

                if (Height > SystemParameters.PrimaryScreenHeight)
                {
                    Height = SystemParameters.PrimaryScreenHeight - 20;
                }

                if (Width < 200)
                {
                    Width = 640;
                }

                if (Height < 200)
                {
                    Height = 480;
                }
            }
        }

        /// <summary>
        /// Builds a 12x12 dot in its unselected look (no stroke, opacity 0.5); SetSliterItem marks
        /// the selected one with stroke 1.5 and opacity 1. The fill is the SelectedBackgroundBrush
        /// resource if found, otherwise black.
        /// </summary>
        private Ellipse GetEllipse()
        {
            var ellipse = new Ellipse()
            {
                Height = 12,
                Width = 12,
                Margin = new Thickness(4, 0, 4, 0),
                StrokeThickness = 0,
                Opacity = 0.5
            };

            var oBrush = TryFindResource("SelectedBackgroundBrush");
            if (oBrush != null)
            {
                ellipse.Fill = (Brush)oBrush;
            }
            else
            {
                ellipse.Fill = Brushes.Black;
            }

            ellipse.Stroke = Brushes.Cyan;
            ellipse.Cursor = Cursors.Hand;
            ellipse.MouseDown += Ellipse_MouseDown;
            return ellipse;
        }

        /// <summary>
        /// Wraps the index (with five slides, 5 becomes 0 and -1 becomes 4), highlights only the
        /// current dot, animates the header, then runs one storyboard: the image fades out over the
        /// first second, swaps source at one second, and fades back in over the next second while
        /// the body text is typed out.
        /// </summary>
        private void SetSliterItem()
        {
            try
            {
                if (_imageIndex >= _sliderList.Count)
                {
                    _imageIndex = 0;
                }
                else if (_imageIndex < 0)
                {
                    _imageIndex = _sliderList.Count - 1;
                }

                foreach (var item in _sliderList)
                {
                    item.Ellipse.StrokeThickness = 0;
                    item.Ellipse.Opacity = 0.5;
                }

                _sliderList[_imageIndex].Ellipse.StrokeThickness = 1.5;
                _sliderList[_imageIndex].Ellipse.Opacity = 1;

                AnimateText(_sliderList[_imageIndex].Header, _sliderList[_imageIndex].HeaderFontSize);

                // Length of the fade-out and the start time of the source swap, the typing and the
                // fade-in.
                double totalSeconds = 1;
                var myStoryboard = new Storyboard();
                var opacityAnimation = new DoubleAnimation(1, 0, TimeSpan.FromSeconds(totalSeconds))
                {
                    BeginTime = TimeSpan.FromSeconds(0)
                };

                Storyboard.SetTarget(opacityAnimation, image);
                Storyboard.SetTargetProperty(opacityAnimation, new PropertyPath(OpacityProperty));
                myStoryboard.Children.Add(opacityAnimation);

                var objectAnimation = new ObjectAnimationUsingKeyFrames()
                {
                    BeginTime = TimeSpan.FromSeconds(totalSeconds)
                };

                // Key time zero is relative to the animation's one-second BeginTime, so the source
                // changes just as the image reaches opacity 0.
                var frame = new DiscreteObjectKeyFrame(_sliderList[_imageIndex].Image, KeyTime.FromTimeSpan(TimeSpan.Zero));
                objectAnimation.KeyFrames.Add(frame);
                Storyboard.SetTarget(objectAnimation, image);
                Storyboard.SetTargetProperty(objectAnimation, new PropertyPath(Image.SourceProperty));
                myStoryboard.Children.Add(objectAnimation);


                var stringAnimation = new StringAnimationUsingKeyFrames()
                {
                    BeginTime = TimeSpan.FromSeconds(totalSeconds),
                };
                var text = _sliderList[_imageIndex].Text;
                var time = TimeSpan.FromSeconds(0);
                // Each frame shows one more character, 10 ms apart: for a 40-character text the
                // first character appears at 1 s and the whole text at 1.39 s. An empty text adds
                // no frames.
                for (var i = 0; i < text.Length; i++)
                {
                    var frm = new DiscreteStringKeyFrame(text[..(i + 1)], KeyTime.FromTimeSpan(time));
                    stringAnimation.KeyFrames.Add(frm);
                    time += TimeSpan.FromMilliseconds(10);
                }
                Storyboard.SetTarget(stringAnimation, textTextBlock);
                Storyboard.SetTargetProperty(stringAnimation, new PropertyPath(TextBlock.TextProperty));
                myStoryboard.Children.Add(stringAnimation);

                var opacityAnimation2 = new DoubleAnimation(0, 1, TimeSpan.FromSeconds(1))
                {
                    BeginTime = TimeSpan.FromSeconds(totalSeconds)
                };

                Storyboard.SetTarget(opacityAnimation2, image);
                Storyboard.SetTargetProperty(opacityAnimation2, new PropertyPath(OpacityProperty));
                myStoryboard.Children.Add(opacityAnimation2);
                // Starting with image as the containing object lets the storyboard drive the image
                // and textTextBlock targets set above.
                myStoryboard.Begin(image);

            }
            catch (Exception exception)
            {
                _nextTimer.Stop();
                MessageView.Show(this, exception);
            }
        }

        /// <summary>
        /// The outgoing header is copied to headerOldTextBlock and the new one placed in
        /// headerTextBlock. Over one second the new header slides down from Y -100 to 0 while the
        /// old one, greyed to silver, slides from 0 to 90. Fresh transforms are assigned on every
        /// call, so each animation starts from these fixed positions.
        /// </summary>
        private void AnimateText(string header, double fontSize)
        {
            try
            {
                var meStoryBoard = new Storyboard()
                {
                    Duration = TimeSpan.FromSeconds(2),
                };

                // Must run before headerTextBlock is overwritten, or the old header would be lost.
                headerOldTextBlock.Text = headerTextBlock.Text;
                headerTextBlock.Text = header;

                headerOldTextBlock.FontSize = fontSize;
                headerTextBlock.FontSize = fontSize;

                headerOldTextBlock.Foreground = Brushes.Silver;
                headerTextBlock.VerticalAlignment = VerticalAlignment.Bottom;
                headerTextBlock.Margin = new Thickness(0, 0, 0, 0);
                headerOldTextBlock.VerticalAlignment = VerticalAlignment.Bottom;
                headerTextBlock.Margin = new Thickness(0, 0, 0, 0);


                var translateTransform = new TranslateTransform(0, -100);
                var transformGroup = new TransformGroup();
                transformGroup.Children.Add(translateTransform);
                headerTextBlock.RenderTransformOrigin = new Point(0.5, 0.5);
                headerTextBlock.RenderTransform = transformGroup;

                var yAnimation = new DoubleAnimationUsingKeyFrames
                {
                    BeginTime = TimeSpan.FromSeconds(0)
                };
                var easingDoubleKeyFrame = new EasingDoubleKeyFrame(0, KeyTime.FromTimeSpan(TimeSpan.FromSeconds(1)));
                yAnimation.KeyFrames.Add(easingDoubleKeyFrame);
                Storyboard.SetTarget(yAnimation, headerTextBlock);
                // The path walks RenderTransform, then Children[0] of the TransformGroup, then
                // TranslateTransform.Y; it resolves only because the group just assigned holds the
                // translate transform at index 0.
                Storyboard.SetTargetProperty(yAnimation, new PropertyPath("(0).(1)[0].(2)", RenderTransformProperty, TransformGroup.ChildrenProperty, TranslateTransform.YProperty));
                Storyboard.SetTargetName(yAnimation, "headerTextBlock");
                meStoryBoard.Children.Add(yAnimation);

                var oldtranslateTransform = new TranslateTransform(0, 0);
                var oldtransformGroup = new TransformGroup();
                oldtransformGroup.Children.Add(oldtranslateTransform);
                headerOldTextBlock.RenderTransformOrigin = new Point(0.5, 0.5);
                headerOldTextBlock.RenderTransform = oldtransformGroup;

                var yoldAnimation = new DoubleAnimationUsingKeyFrames
                {
                    BeginTime = TimeSpan.FromSeconds(0)
                };

                // Moves the old header 90 units down while the new one comes in from above.
                var oldeasingDoubleKeyFrame = new EasingDoubleKeyFrame(90, KeyTime.FromTimeSpan(TimeSpan.FromSeconds(1)));
                yoldAnimation.KeyFrames.Add(oldeasingDoubleKeyFrame);
                Storyboard.SetTarget(yoldAnimation, headerOldTextBlock);
                Storyboard.SetTargetProperty(yoldAnimation, new PropertyPath("(0).(1)[0].(2)", RenderTransformProperty, TransformGroup.ChildrenProperty, TranslateTransform.YProperty));
                Storyboard.SetTargetName(yoldAnimation, "headerOldTextBlock");
                meStoryBoard.Children.Add(yoldAnimation);
                meStoryBoard.Begin();
            }
            catch (Exception exception)
            {
                // A failure stops automatic advance so the error is not raised again on every
                // tick.
                _nextTimer.Stop();
                Toast.Show(exception);
            }
        }


        /// <summary>
        /// Opens the help view at its Privacy topic.
        /// </summary>
        private void OpenPrivacyStatement()
        {
            HelpView.ShowHelp("Privacy");
        }



        /// <summary>
        /// Advances one slide; going past the last slide is turned back to the first by
        /// SetSliterItem.
        /// </summary>
        private void NextTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                _imageIndex++;
                SetSliterItem();
            }
            catch (Exception exception)
            {
                _nextTimer.Stop();
                MessageView.Show(this, exception);
            }
        }

        /// <summary>
        /// Maximized goes to Normal; any other state, minimized included, goes to Maximized.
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

        /// <summary>
        /// A left double-click on the custom title bar toggles maximize; a single left press drags
        /// the window, which DragMove allows only while the left button is down.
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

        private void MaximizeButton_Click(object sender, RoutedEventArgs e)
        {
            AdjustWindowSize();
        }

        private void MinimizeButton_Click(object sender, RoutedEventArgs e)
        {
            WindowState = WindowState.Minimized;
        }

        /// <summary>
        /// Close sits in finally, so the window closes even if focusing the owner throws.
        /// </summary>
        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (Owner is not null)
                {
                    Owner.Focus();
                }
            }
            catch (Exception exception)
            {
                Toast.Show(exception);
            }
            finally
            {
                Close();
            }
        }

        /// <summary>
        /// Opens the context menu attached to the clicked element, placed below it; if no menu is
        /// attached, nothing happens.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            var menu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (menu is null)
            {
                return;
            }

            menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            menu.PlacementTarget = sender as UIElement;
            menu.IsOpen = true;
        }

        /// <summary>
        /// Mouse-up also opens the menu; marking it handled stops the event from routing further.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        /// <summary>
        /// Stops and releases the timer so no tick runs after closing, saves the startup preference
        /// only when changed, and clears Owner. Any exception is swallowed and the close is not
        /// cancelled.
        /// </summary>
        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                _nextTimer.Stop();
                _nextTimer = null;
                var startup = AppUtils.GetCheckedValue(startupCheckBox);
                if (_prevStartupCheck != startup)
                {
                    Settings.Default.ShowWelcomeAtStartup = startup;
                    Settings.Default.Save();
                }

                if (this is not null)
                {
                    Owner = null;
                }
            }
            catch
            {
                // ignored
            }
        }

        /// <summary>
        /// Finds the slide owning the clicked dot by reference, stops automatic advance and shows
        /// that slide.
        /// </summary>
        private void Ellipse_MouseDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                var ellipse = (Ellipse)sender;
                for (var i = 0; i < _sliderList.Count; i++)
                {
                    if (_sliderList[i].Ellipse == ellipse)
                    {
                        _nextTimer.Stop();
                        _imageIndex = i;
                        SetSliterItem();
                    }
                }
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        /// <summary>
        /// Stops automatic advance and steps back; from the first slide the index becomes -1 and
        /// wraps to the last.
        /// </summary>
        private void PrevButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _nextTimer.Stop();
                _imageIndex--;
                SetSliterItem();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        /// <summary>
        /// Stops automatic advance and steps forward; from the last slide the index wraps to the
        /// first.
        /// </summary>
        private void NextButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _nextTimer.Stop();
                _imageIndex++;
                SetSliterItem();
            }
            catch (Exception exception)
            {
                MessageView.Show(this, exception);
            }
        }

        private void OpenPrivacy_Click(object sender, RoutedEventArgs e)
        {
            OpenPrivacyStatement();
        }
    }
}

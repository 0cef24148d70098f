/*
 * Turns a PaperControl (paperTextBox) and the drawn typewriter parts around it into an interactive
 * typewriter window. At load, InitializeProperties restores margins, tabs and power state from
 * application settings and wires paper events; at close, SaveProperties writes them back. Key
 * events raised by the paper through Typed drive sounds, the key-button and type-bar animation,
 * the margin release and the carriage return. Mouse drags on the rollers, carriage releases,
 * return lever, margin pointers and switches are turned into paper moves or paper settings.
 * SetPosition re-centres the paper and its carriage parts on every selection change. Removed pages
 * become TypedTextItem snapshots in a tray, from which they can be viewed, deleted, saved as text
 * or image, or printed.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Markup;
using System.Windows.Media;
using System.Windows.Media.Effects;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using TypingTutor.Controls;
using TypingTutor.Utils;
using Path = System.Windows.Shapes.Path;

namespace TypingTutor.Views
{
    /// <summary>
    /// Interaction logic for TypewriterView.xaml
    /// </summary>
    public partial class TypewriterView : Window
    {
        /// <summary>
        /// Only the XAML tree is built here. Settings, event wiring and positioning run later from
        /// Window_Loaded through InitializeProperties, when layout sizes such as the ActualWidth
        /// values read by SetPosition are available.
        /// </summary>
        public TypewriterView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Drives the keyboard carriage return: CarriageReturnEnter starts it, and each tick moves
        /// the carriage one step with MoveLeft until that returns false. The interval and the Tick
        /// handler are only set in InitializeProperties.
        /// </summary>
        DispatcherTimer _carriageReturnTimer = new DispatcherTimer();
        /// <summary>
        /// Pointer position over rollerGrid where the last roller step was taken. It is reset after
        /// each step so that every further step needs another full character height of travel.
        /// </summary>
        Point _rollerStartPoint;
        bool _rollerOn;
        /// <summary>
        /// True between a carriage-release mouse down and mouse up. _carriageReleasePoint holds the
        /// viewGrid position of the last horizontal step taken during that drag.
        /// </summary>
        bool _carriageReleaseOn;
        Point _carriageReleasePoint;
        /// <summary>
        /// Start point of a margin-pointer drag in marginPointerGrid coordinates. The left and
        /// right pointers share it, because only one pointer can be dragged at a time.
        /// </summary>
        Point _marginStartPoint;
        /// <summary>
        /// Set while the return lever is held with the mouse. _carriageReturnPoint.X only ever
        /// grows during a drag, so only rightward travel beyond the furthest point so far moves the
        /// carriage.
        /// </summary>
        bool _carriageReturnOn;
        Point _carriageReturnPoint;
        /// <summary>
        /// Set for the duration of NobUp or NobDown; a call that finds it already set returns at
        /// once.
        /// </summary>
        bool _isNobScrolling;
        /// <summary>
        /// Key buttons pushed by PressKeyButton since the last key-up. ReleaseKeyButton pops the
        /// stack until it is empty.
        /// </summary>
        Stack<Button> _downButtons = new Stack<Button>();
        /// <summary>
        /// Makes the scroll sound play only once per lever drag: it is set on mouse down and
        /// cleared by the first move that actually moves the carriage, or by mouse up.
        /// </summary>
        bool isCarriageReturnStart;
        /// <summary>
        /// Last button shown as pressed, so that a different next key can release it first and only
        /// one key button appears down at a time.
        /// </summary>
        Button _prevButton = null;
        /// <summary>
        /// Set only by SaveText, to the most recent text file written.
        /// </summary>
        string _filePath = string.Empty;
        /// <summary>
        /// Runs once from Window_Loaded. The order matters: pointer positions are restored before
        /// SetMargins reads them, and the events are wired before InitializePaper and SetPosition
        /// run.
        /// </summary>
        private void InitializeProperties()
        {
            try
            {
                // A saved window position can be off-screen, for example after a monitor change.
                // Negative Top or Left values are pulled back to zero so the window stays
                // reachable.
                if (Top < 0)
                {
                    Top = 0;
                }
                if (Left < 0)
                {
                    Left = 0;
                }

                InitializeCursors();
                string margins = Properties.Settings.Default.TypewriterMargins;
                // The saved form is "left,right", for example "30,45". That puts the left pointer
                // at Margin.Left 30 and the right pointer at Margin.Right 45. A string without a
                // comma after its first character, or one that splits into any count other than
                // two, leaves the pointers where the layout put them.
                if (!string.IsNullOrWhiteSpace(margins) && margins.IndexOf(",") > 0)
                {
                    List<string> sMargins = margins.Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
                    if (sMargins.Count == 2)
                    {
                        //left
                        leftMarginPointerPath.Margin = new Thickness(double.Parse(sMargins[0]), leftMarginPointerPath.Margin.Top, 0, 0);
                        //right
                        rightMarginPointerPath.Margin = new Thickness(0, rightMarginPointerPath.Margin.Top, double.Parse(sMargins[1]), 0);
                    }
                }
                // Turns the pointer positions into paper margins. With the example above, the
                // paper gets a LeftMargin of 40 and a RightMargin of 55.
                SetMargins();
                string tabs = Properties.Settings.Default.TypewriterTabs;
                if (!string.IsNullOrWhiteSpace(tabs))
                {
                    // Saved tabs are comma-separated integers, for example "8, 16, 24". They
                    // replace the paper's existing tabs entirely; entries are trimmed before
                    // int.Parse. A blank setting keeps whatever tabs the paper starts with.
                    List<string> sTabs = tabs.Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
                    if (sTabs.Count > 0)
                    {
                        paperTextBox.Tabs.Clear();
                        foreach (string t in sTabs)
                        {
                            paperTextBox.Tabs.Add(int.Parse(t.Trim()));
                        }
                    }
                }

                // Checking the toggle raises its Checked event. When the setting is false, the
                // toggle is left in the state the XAML gives it.
                if (Properties.Settings.Default.TypewriterPowerOn)
                {
                    powerToggleButton.IsChecked = true;
                }
                // The timer and its Tick handler are configured only here, so a carriage return
                // started before this point has nothing to drive it.
                _carriageReturnTimer.Interval = TimeSpan.FromMilliseconds(1);
                _carriageReturnTimer.Tick += CarriageReturnTimer_Tick;
                // These subscriptions connect the paper to the window. Typed carries every key
                // event the paper reports, and SelectionChanged keeps the carriage positioned. The
                // four on-screen arrow keys are wired to the roll handlers here rather than in
                // XAML.
                paperTextBox.Typed += PaperTextBox_Typed;
                paperTextBox.SelectionChanged += PaperTextBox_SelectionChanged;
                upKey.Click += RollUpButton_Click;
                downKey.Click += RollDownButton_Click;
                leftKey.Click += RollLeftButton_Click;
                rightKey.Click += RollRightButton_Click;
                InitializePaper();
                SetPosition();
                SetFocusAsync();
            }
            catch (Exception ex)
            {
                // A parse failure or any other exception lands here. The steps after the failing
                // one are skipped, and that includes the event wiring and positioning further
                // down.
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Loads four custom cursors from the application's packed resources and assigns them to
        /// the draggable parts: a hand for switches and pointers, move for the return lever,
        /// horizontal for the carriage releases, and vertical for the rollers.
        /// </summary>
        private void InitializeCursors()
        {
            try
            {
                Cursor hand = new Cursor(Application.GetResourceStream(new Uri("pack://application:,,,/TypingTutor;component/Images/Cursors/Hand.cur")).Stream);
                Cursor move = new Cursor(Application.GetResourceStream(new Uri("pack://application:,,,/TypingTutor;component/Images/Cursors/Move.cur")).Stream);
                Cursor horizontal = new Cursor(Application.GetResourceStream(new Uri("pack://application:,,,/TypingTutor;component/Images/Cursors/Horizontal.cur")).Stream);
                Cursor vertical = new Cursor(Application.GetResourceStream(new Uri("pack://application:,,,/TypingTutor;component/Images/Cursors/Vertical.cur")).Stream);

                pressSwitchButton.Cursor = hand;
                leftMarginPointerPath.Cursor = hand;
                rightMarginPointerPath.Cursor = hand;
                lineSpaceSlider.Cursor = hand;
                paperReleasePath.Cursor = hand;
                clearTabsButton.Cursor = hand;
                setTabsButton.Cursor = hand;
                pressSwitchButton.Cursor = hand;
                ribbonSelectionButton.Cursor = hand;
                carriageReturnPath.Cursor = move;
                leftCarriageReleasePath.Cursor = horizontal;
                leftCarriageReleasePath2.Cursor = horizontal;
                rightCarriageReleasePath.Cursor = horizontal;
                rightCarriageReleasePath.Cursor = horizontal;
                rightRoller.Cursor = vertical;
                leftRoller.Cursor = vertical;
            }
            catch (Exception ex)
            {
                // If any of the four cursors fails to load, none of the custom ones is used; the
                // error is logged and every part falls back to the standard hand cursor.
                LogUtils.Log(ex);
                pressSwitchButton.Cursor = Cursors.Hand;
                leftMarginPointerPath.Cursor = Cursors.Hand;
                rightMarginPointerPath.Cursor = Cursors.Hand;
                lineSpaceSlider.Cursor = Cursors.Hand;
                paperReleasePath.Cursor = Cursors.Hand;
                clearTabsButton.Cursor = Cursors.Hand;
                setTabsButton.Cursor = Cursors.Hand;
                pressSwitchButton.Cursor = Cursors.Hand;
                ribbonSelectionButton.Cursor = Cursors.Hand;
                carriageReturnPath.Cursor = Cursors.Hand;
                leftCarriageReleasePath.Cursor = Cursors.Hand;
                leftCarriageReleasePath2.Cursor = Cursors.Hand;
                rightCarriageReleasePath.Cursor = Cursors.Hand;
                rightCarriageReleasePath.Cursor = Cursors.Hand;
                rightRoller.Cursor = Cursors.Hand;
                leftRoller.Cursor = Cursors.Hand;
            }
        }

        /// <summary>
        /// Called from Window_Closing. Margins are written as "left,right" from the pointer
        /// offsets, which is the format InitializeProperties reads back.
        /// </summary>
        private void SaveProperties()
        {
            try
            {
                Properties.Settings.Default.TypewriterMargins = leftMarginPointerPath.Margin.Left.ToString() + "," + rightMarginPointerPath.Margin.Right.ToString();
                // Tabs are joined with commas, matching the parser in InitializeProperties. An
                // empty string is saved when there are none, so the next start keeps the paper's
                // default tabs.
                if (paperTextBox.Tabs.Count > 0)
                {
                    Properties.Settings.Default.TypewriterTabs = string.Join(",", paperTextBox.Tabs);
                }
                else
                {
                    Properties.Settings.Default.TypewriterTabs = string.Empty;
                }
                // This is the only Save call shown. Options written to the settings earlier in the
                // session, such as the font and the return, arrows and typeover switches, are
                // persisted here at close.
                Properties.Settings.Default.Save();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Loads a blank sheet into paperTextBox; any failure is reported to the user in a message.
        /// </summary>
        private void InitializePaper(bool paly = false)
        {
            try
            {
                paperTextBox.LoadPaper();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Feeds a fresh sheet from the paper tray. It only acts when no paper is showing, that is,
        /// after RemovePaper has hidden it.
        /// </summary>
        private void New(bool play = true)
        {
            try
            {
                // A visible sheet with only whitespace is already blank, so nothing happens. A
                // visible sheet with text must be removed first, and the user is told so with a
                // localized message.
                if (paperTextBox.Visibility == Visibility.Visible && string.IsNullOrEmpty(paperTextBox.Text.Trim()))
                {
                    return;
                }
                else if (paperTextBox.Visibility == Visibility.Visible)
                {
                    string message = AppUtils.GetLocalString("StrRemovePaper", "Please remove the paper");
                    MessageView.Show(this, message, MessageTypes.Message);
                    return;
                }
                // Plays the roll sound before loading the sheet, so the sound accompanies the
                // paper feed.
                MediaUtils.PlayRoll(true);
                paperTextBox.LoadPaper();
            }
            catch (Exception ex)
            {
                MessageView.Show(this,ex);
            }
            finally
            {
                SetFocusAsync();
            }
        }
        /// <summary>
        /// Lets the user pick a file, reads all of it and loads its text onto the paper as
        /// already-typed content, with the roll sound. Cancelling the dialog does nothing.
        /// </summary>
        private void OpenFile()
        {
            try
            {
                FileDialogItem fileItem = new FileDialogItem(FileDialogTypes.Open,"Text File|*.txt|ALL|*.*",false);

                if (new FileDialogView(fileItem, this).ShowDialog() == true)
                {
                    // StreamReader reads with UTF-8 by default and honours a byte-order mark. The
                    // reader is disposed before the method returns, even when LoadTyped throws.
                    using (StreamReader reader = new StreamReader(fileItem.FileName))
                    {
                        string text = reader.ReadToEnd();

                        MediaUtils.PlayRoll(true);
                        paperTextBox.LoadTyped(text);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Each of these three helpers runs a blocking sound call on the thread pool so the UI
        /// thread keeps processing input. Callers do not wait for the sound to finish.
        /// </summary>
        private async void PlayBell()
        {
            await Task.Run(() =>
            {
                MediaUtils.PlayBellSync();
            });
        }
        private async void PlayReturn()
        {
            await Task.Run(() =>
            {
                MediaUtils.PlayReturn();
            });
        }
        private async void PlayScroll()
        {
            await Task.Run(() =>
            {
                MediaUtils.PlayScroll();
            });
        }
        /// <summary>
        /// Moves the paper so that the caret sits at a fixed spot over the typewriter body, then
        /// places the roller, margins, releases, bail and return lever relative to the paper's new
        /// left edge. It runs on every selection change.
        /// </summary>
        private void SetPosition()
        {
            try
            {
                // Skipped while the paper is loading, because the caret rectangle and the sizes
                // are not settled yet.
                if (paperTextBox.IsPaperLoading)
                {
                    return;
                }
                typewriterBodyImage.TransformToAncestor(this).Transform(new Point(0, 0));
                viewGrid.TransformToAncestor(this).Transform(new Point(0, 0));
                // offsetWidth is the empty space on each side of the centred body image, and
                // instrumentsWidth is half the body. For example, a 1200-wide viewGrid and an
                // 800-wide body give an offset of 200 and an instrumentsWidth of 400.
                double offsetWidth = ((viewGrid.ActualWidth - typewriterBodyImage.ActualWidth) / 2);
                double instrumentsWidth = (typewriterBodyImage.ActualWidth / 2);
                // The caret line is meant to end up one character height above the body image's
                // top margin. Subtracting caret.Y in the top calculation lifts the paper by one
                // line for each line the caret moves down.
                double topMarignTypeBody = typewriterBodyImage.Margin.Top - paperTextBox.CharSize.Height;
                Rect caretPosition = paperTextBox.SelectionStartRect;
                // Places the caret's centre at the horizontal middle of the body. Continuing the
                // example with caret X 100 and character width 10: left = 400 - 105 + 200 = 495,
                // and 495 + 105 = 600, which is the middle of 1200.
                double left = instrumentsWidth - (caretPosition.X + paperTextBox.CharSize.Width / 2) + offsetWidth;//we have to center to instrument body
                double top = topMarignTypeBody - caretPosition.Y;
                paperTextBox.Margin = new Thickness(left, top, 0, 15);
                // Centres the roller over the paper. For example, a roller 700 wide over a paper
                // 600 wide starts 50 to the left of the paper.
                rollerGrid.Margin = new Thickness(left - (rollerGrid.ActualWidth - paperTextBox.ActualWidth) / 2, rollerGrid.Margin.Top, 0, 0);
                // The margin scale, the two carriage releases and the paper release are placed at
                // fixed pixel offsets from the roller's left edge, so they travel with the
                // carriage. The knobs share the roller's margin exactly.
                marginsGrid.Margin = new Thickness(rollerGrid.Margin.Left + 70, marginsGrid.Margin.Top, 0, 0);
                rightCarriageReleaseGrid.Margin = new Thickness(rollerGrid.Margin.Left + rollerGrid.Width - 75, rightCarriageReleaseGrid.Margin.Top, 0, 0);
                leftCarriageReleaseGrid.Margin = new Thickness(rollerGrid.Margin.Left - 15, leftCarriageReleaseGrid.Margin.Top, 0, 0);
                paperReleaseGrid.Margin = new Thickness(rollerGrid.Margin.Left + rollerGrid.Width - 100, paperReleaseGrid.Margin.Top, 0, 0);
                rollerNobsGrid.Margin = rollerGrid.Margin;
                paperBail.Margin = new Thickness(left - (paperBail.ActualWidth - paperTextBox.ActualWidth) / 2, paperBail.Margin.Top, 0, 0);

                //carriage return
                carriageReturnPath.Margin = new Thickness(left - carriageReturnPath.Width - 26, carriageReturnPath.Margin.Top, 0, 0);
                // The return lever is placed to the left of the paper using its own width plus 26,
                // and its screw sits 46 to the right of the lever's left edge.
                carriageReturnScrew.Margin = new Thickness(carriageReturnPath.Margin.Left + 46, carriageReturnScrew.Margin.Top, 0, 0);
            }
            catch (Exception ex)
            {
                // Errors here are reported with a Toast instead of a modal MessageView.
                Toast.Show(ex);
            }
            finally
            {
                SetFocusAsync();
            }
        }
        /// <summary>
        /// Each paper margin is the matching pointer offset plus 10. For example, a left pointer at
        /// 30 gives the paper a LeftMargin of 40. paperTextBox.SetMargins then applies the new
        /// values.
        /// </summary>
        void SetMargins()
        {
            try
            {
                paperTextBox.LeftMargin = leftMarginPointerPath.Margin.Left + 10;
                paperTextBox.RightMargin = rightMarginPointerPath.Margin.Right + 10;
                paperTextBox.SetMargins();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Makes the Escape key button show the paper's MarginRelease state: pressed while the
        /// release is on, released otherwise. It does not change the state itself.
        /// </summary>
        private void PressMarginRelease()
        {
            try
            {
                if (paperTextBox.MarginRelease)
                {
                    PressButton(EscapeKey);
                }
                else
                {
                    ReleaseButton(EscapeKey);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// With the caret at position zero there is nowhere to put a tab, so the request is
        /// ignored; otherwise the paper sets a tab at the caret.
        /// </summary>
        private void SetTab()
        {
            try
            {
                if (paperTextBox.SelectionStart < 1)
                {
                    return;
                }
                paperTextBox.SetTab();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void ClearTabs()
        {
            try
            {
                paperTextBox.ClearTabs();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// Animates the on-screen keyboard for one key press. Escape only syncs the margin-release
        /// key. Other keys press their button, and a hit also shows the type bar swinging from the
        /// basket toward the key's column.
        /// </summary>
        private void PressKeyButton(Key key, bool hit = true)
        {
            try
            {
                if (key == Key.Escape)
                {
                    PressMarginRelease();
                    return;
                }

                Button button = GetKeyButton(key);
                // Space, Tab and Backspace get their button pressed but no type bar, since they
                // strike nothing.
                if (key != Key.Space && key != Key.Tab && key != Key.Back)
                {
                    if (hit)
                    {
                        // Only a hit lowers the ribbon to 160. ReleaseKeyButton puts it back to
                        // 205 and hides the type bar parts shown here.
                        ribbonImage.Margin = new Thickness(ribbonImage.Margin.Left, 160, 0, 0);
                        typeBarHead.Visibility = Visibility.Visible;
                        typeBarNeck.Visibility = Visibility.Visible;
                        typeBarStalk.Visibility = Visibility.Visible;
                        typeBar.Visibility = Visibility.Visible;
                    }

                    if (button != null)
                    {
                        // d is the key's grid column scaled by keysGrid width divided by 13.5. For
                        // example, a width of 1080 gives 80 per column: column 3 gives d = 240,
                        // left of the half-width 540, so the stalk leans 40 to the left; column 7
                        // gives d = 560 and leans right. When d equals the half-width, X2 is left
                        // unchanged.
                        double c = Convert.ToDouble(Grid.GetColumn(button));
                        double w = keysGrid.ActualWidth;
                        double d = w / 13.5 * c;
                        double viewHalf = w / 2;
                        if (d < viewHalf)
                        {
                            typeBarStalk.X2 = typeBarStalk.X1 - 40;
                        }
                        else if (d > viewHalf)
                        {
                            typeBarStalk.X2 = typeBarStalk.X1 + 40;
                        }
                        // X2 above is computed from the X1 left by the previous release, normally
                        // 534. X1 and the Y values are then reset to the stalk's fixed top points.
                        typeBarStalk.X1 = 534;
                        typeBarStalk.Y1 = 36;
                        typeBarStalk.Y2 = 50;

                        typeBar.Y1 = 50;
                        typeBar.Y2 = 400;
                        // The bar runs from the end of the stalk down to the key's x position d.
                        typeBar.X1 = typeBarStalk.X2;
                        typeBar.X2 = d;
                    }
                }

                if (button != null)
                {
                    // Releasing a different previous button first keeps a single key button down
                    // during fast typing. The stack still records every press, for
                    // ReleaseKeyButton.
                    if (_prevButton != null && _prevButton != button)
                    {
                        ReleaseButton(_prevButton);
                    }
                    PressButton(button);
                    _downButtons.Push(button);
                    _prevButton = button;
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }
        /// <summary>
        /// Resets the type bar to its hidden, straight rest position at x 534 and lifts the ribbon
        /// back to 205, then releases the key's own button and any buttons recorded on the stack.
        /// </summary>
        private void ReleaseKeyButton(Key key)
        {
            try
            {
                ribbonImage.Margin = new Thickness(ribbonImage.Margin.Left, 205, 0, 0);
                typeBarHead.Visibility = Visibility.Collapsed;
                typeBarNeck.Visibility = Visibility.Collapsed;
                typeBarStalk.Visibility = Visibility.Collapsed;
                typeBar.Visibility = Visibility.Collapsed;
                typeBarStalk.X1 = 534;
                typeBarStalk.Y1 = 38;
                typeBarStalk.X2 = 534;
                typeBarStalk.Y2 = 50;
                typeBar.X1 = 534;
                typeBar.Y1 = 50;
                typeBar.X2 = 534;
                typeBar.Y2 = 400;

                Button button = GetKeyButton(key);
                if (button != null)
                {
                    ReleaseButton(button);
                }
                // Pops until the stack is empty. Each popped button is released only when
                // AppUtils.IsNull on its Margin returns true, and a failure releasing one button
                // does not stop the loop.
                while (_downButtons.Count > 0)
                {
                    Button prevButton = _downButtons.Pop();
                    if (prevButton != null && AppUtils.IsNull(prevButton.Margin))
                    {
                        try
                        {
                            ReleaseButton(prevButton);
                        }
                        catch
                        {
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
            finally
            {
                SetFocusAsync();
            }
        }
        /// <summary>
        /// A pressed button's top margin goes from 4 to 22, which moves it down on screen.
        /// ReleaseButton below restores 4 and 20. Left and right margins are kept, so a button's
        /// horizontal place never changes.
        /// </summary>
        private void PressButton(Button button)
        {
            button.Margin = new Thickness(button.Margin.Left, 22, button.Margin.Right, 12);
        }
        private void ReleaseButton(Button button)
        {
            button.Margin = new Thickness(button.Margin.Left, 4, button.Margin.Right, 20);
        }
        /// <summary>
        /// Maps a WPF key to its on-screen button: Space, Tab, Backspace, both Shifts, letters, the
        /// colon key, comma, period, digits and the four arrows. Callers must handle null, which is
        /// returned for any other key, including Enter and Escape.
        /// </summary>
        private Button GetKeyButton(Key key)
        {
            try
            {
                if (key == Key.Space)
                {
                    return spaceKey;
                }
                else if (key == Key.Tab)
                {
                    return tabKey;
                }
                else if (key == Key.Back)
                {
                    return backKey;
                }
                else
                if (key == Key.LeftShift)
                {
                    return leftShiftKey;
                }
                else if (key == Key.RightShift)
                {
                    return rightShiftKey;
                }
                else if (key == Key.Q)
                {
                    return QKey;
                }
                else if (key == Key.W)
                {
                    return WKey;
                }
                else if (key == Key.E)
                {
                    return EKey;
                }
                else if (key == Key.R)
                {
                    return RKey;
                }
                else if (key == Key.T)
                {
                    return TKey;
                }
                else if (key == Key.Y)
                {
                    return YKey;
                }
                else if (key == Key.U)
                {
                    return UKey;
                }
                else if (key == Key.I)
                {
                    return IKey;
                }
                else if (key == Key.O)
                {
                    return OKey;
                }
                else if (key == Key.P)
                {
                    return PKey;
                }
                else if (key == Key.A)
                {
                    return AKey;
                }
                else if (key == Key.S)
                {
                    return SKey;
                }
                else if (key == Key.D)
                {
                    return DKey;
                }
                else if (key == Key.F)
                {
                    return FKey;
                }
                else if (key == Key.G)
                {
                    return GKey;
                }
                else if (key == Key.H)
                {
                    return HKey;
                }
                else if (key == Key.J)
                {
                    return JKey;
                }
                else if (key == Key.K)
                {
                    return KKey;
                }
                else if (key == Key.L)
                {
                    return LKey;
                }
                else if (key == Key.Oem1)
                {
                    return colonKey;
                }
                else if (key == Key.OemSemicolon)
                {
                    return colonKey;
                }
                else if (key == Key.Z)
                {
                    return ZKey;
                }
                else if (key == Key.X)
                {
                    return XKey;
                }
                else if (key == Key.C)
                {
                    return CKey;
                }
                else if (key == Key.V)
                {
                    return VKey;
                }
                else if (key == Key.B)
                {
                    return BKey;
                }
                else if (key == Key.N)
                {
                    return NKey;
                }
                else if (key == Key.M)
                {
                    return MKey;
                }
                else if (key == Key.OemComma)
                {
                    return commaKey;
                }
                else if (key == Key.OemPeriod)
                {
                    return dotKey;
                }
                else if (key == Key.D1)
                {
                    return oneKey;
                }
                else if (key == Key.D2)
                {
                    return twoKey;
                }
                else if (key == Key.D3)
                {
                    return threeKey;
                }
                else if (key == Key.D4)
                {
                    return foureKey;
                }
                else if (key == Key.D5)
                {
                    return fiveKey;
                }
                else if (key == Key.D6)
                {
                    return sixKey;
                }
                else if (key == Key.D7)
                {
                    return sevenKey;
                }
                else if (key == Key.D8)
                {
                    return eightKey;
                }
                else if (key == Key.D9)
                {
                    return nineKey;
                }
                else if (key == Key.D0)
                {
                    return zeroKey;
                }
                else if (key == Key.Left)
                {
                    return leftKey;
                }
                else if (key == Key.Right)
                {
                    return rightKey;
                }
                else if (key == Key.Down)
                {
                    return downKey;
                }
                else if (key == Key.Up)
                {
                    return upKey;
                }
                // Any key not listed above has no button, so PressKeyButton and ReleaseKeyButton
                // skip the button steps for it.
                return null;
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
                return null;
            }
        }
        /// <summary>
        /// Starts a carriage return. The lever tilts 10 degrees about its top-left corner, and the
        /// paper feeds one line with MoveDown at the start of the return.
        /// </summary>
        private void CarriageReturnDown()
        {
            try
            {
                RotateTransform rotateTransform = new RotateTransform(-10, 0, 0);
                carriageReturnPath.RenderTransform = rotateTransform;
                // Capturing the mouse keeps the lever's move and up events coming even after the
                // pointer leaves the lever during a drag.
                carriageReturnPath.CaptureMouse();
                MoveDown();
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
        }
        /// <summary>
        /// Ends a return by undoing the tilt and capture from CarriageReturnDown and handing focus
        /// back to the paper.
        /// </summary>
        private void CarriageReturnUp()
        {
            try
            {
                carriageReturnPath.RenderTransform = null;
                carriageReturnPath.ReleaseMouseCapture();
            }
            catch (Exception ex)
            {
                Toast.Show(ex);
            }
            finally
            {
                SetFocusAsync();
            }
        }

        /// <summary>
        /// Keyboard carriage return, active only while the return option is on. The order is:
        /// sound, clear the margin release and sync its key, tilt the lever and feed a line, then
        /// let the timer run the carriage back step by step.
        /// </summary>
        private void CarriageReturnEnter()
        {
            try
            {
                if (!paperTextBox.IsReturnOn)
                {
                    return;
                }
                PlayReturn();
                paperTextBox.ReleaseMarginRelease();
                PressMarginRelease();
                CarriageReturnDown();
                MediaUtils.PlayEnter();
                _carriageReturnTimer.Start();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Each tick moves the carriage one step. When MoveLeft returns false, the return is over,
        /// so the timer stops and the lever comes back up.
        /// </summary>
        private void CarriageReturnTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                if (!MoveLeft(false))
                {
                    _carriageReturnTimer.Stop();
                    CarriageReturnUp();
                }
            }
            catch (Exception ex)
            {
                // The timer is stopped before logging, so one error cannot repeat on every tick.
                _carriageReturnTimer.Stop();
                LogUtils.Log(ex);
            }
        }
        /// <summary>
        /// MoveUp, MoveDown, MoveLeft and MoveRight wrap the paper's moves with an optional roll or
        /// scroll sound. They return the paper's result, return false after showing any error, and
        /// always give focus back to the paper.
        /// </summary>
        private bool MoveUp(bool play = false)
        {
            try
            {
                MediaUtils.PlayRoll(play);
                return paperTextBox.MoveUp();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
                return false;
            }
            finally
            {
                SetFocusAsync();
            }
        }
        private bool MoveDown(bool play = false)
        {
            try
            {
                MediaUtils.PlayRoll(play);
                return paperTextBox.MoveDown();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
                return false;
            }
            finally
            {
                SetFocusAsync();
            }
        }
        private bool MoveLeft(bool play = false)
        {
            try
            {
                MediaUtils.PlayScroll(play);
                return paperTextBox.MoveLeft();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
                return false;
            }
            finally
            {
                SetFocusAsync();
            }
        }
        private bool MoveRight( bool play = false)
        {
            try
            {
                MediaUtils.PlayScroll(play);
                return paperTextBox.MoveRight();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
                return false;
            }
            finally
            {
                SetFocusAsync();
            }
        }
        /// <summary>
        /// Saves the paper shown in the view popup (viewTextBox), not the live sheet. Nothing
        /// happens when that paper has no visible text.
        /// </summary>
        private void SaveAs()
        {
            try
            {
                if (string.IsNullOrWhiteSpace(viewTextBox.Text))
                {
                    return;
                }
                FileDialogItem fileItem = new FileDialogItem(FileDialogTypes.Save, "Text File|*.txt|PNG File|*.png| JPEG File | *.jpeg",false);

                if (new FileDialogView(fileItem) { Owner = this}.ShowDialog() == true)
                {
                    
                    // The extension chosen in the dialog decides the format: .txt writes the text,
                    // while .png, .jpeg or .jpg writes a rendered image. Any other extension
                    // writes nothing.
                    if (fileItem.FileName.ToLower().EndsWith(".txt"))
                    {
                        SaveText(fileItem.FileName, viewTextBox);
                    }
                    else if (fileItem.FileName.ToLower().EndsWith(".png")
                        || fileItem.FileName.ToLower().EndsWith(".jpeg")
                        || fileItem.FileName.ToLower().EndsWith(".jpg"))
                    {
                        SaveImage(fileItem.FileName, viewTextBox);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
            finally
            {
                SetFocusAsync();
            }
        }
        private void SaveText(string fileName, PaperControl textBox)
        {
            try
            {
                // Overwrites the target file with the control's Text; File.WriteAllText writes
                // UTF-8 without a byte-order mark.
                _filePath = fileName;
                //get text
                File.WriteAllText(_filePath, textBox.Text);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void SaveImage(string fileName, PaperControl paperControl)
        {
            try
            {
                // Renders the control at its Width and Height, not its ActualWidth and
                // ActualHeight, at 96 DPI, so one pixel equals one device-independent unit. For
                // example, a 600 by 800 paper becomes a 600 by 800 image.
                RenderTargetBitmap bmpImage = new RenderTargetBitmap((int)paperControl.Width, (int)paperControl.Height, 96, 96, PixelFormats.Default);
                bmpImage.Render(paperControl);
                if (fileName.ToLower().EndsWith(".png"))
                {
                    BitmapEncoder encoder = new PngBitmapEncoder();
                    encoder.Frames.Add(BitmapFrame.Create(bmpImage));
                    using (Stream stm = File.Create(fileName))
                    {
                        encoder.Save(stm);
                    }
                }
                else if (fileName.ToLower().EndsWith(".jpg") || fileName.ToLower().EndsWith(".jpeg"))
                {
                    BitmapEncoder encoder = new JpegBitmapEncoder();
                    encoder.Frames.Add(BitmapFrame.Create(bmpImage));
                    using (Stream stm = File.Create(fileName))
                    {
                        encoder.Save(stm);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Sets the ribbon from the row the ribbon switch was dragged to: row 0 is black, 1 is red
        /// and 2 is stencil. Any other row leaves the ribbon as it was.
        /// </summary>
        private void SetRibbon()
        {
            try
            {
                int row = Grid.GetRow(ribbonSelectionButton);
                if (row == 0)
                {
                    paperTextBox.RibbonType = RibbonTypes.Black;
                }
                else if (row == 1)
                {
                    paperTextBox.RibbonType = RibbonTypes.Red;
                }
                else if (row == 2)
                {
                    paperTextBox.RibbonType = RibbonTypes.Stencil;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Sets the typing strength from the switch row, from strongest at the top: row 0 gives 3,
        /// row 1 gives 2 and row 2 gives 1.
        /// </summary>
        private void SetStrength()
        {
            try
            {
                int row = Grid.GetRow(pressSwitchButton);
                if (row == 0)
                {
                    paperTextBox.Strength = 3;
                }
                else if (row == 1)
                {
                    paperTextBox.Strength = 2;
                }
                else if (row == 2)
                {
                    paperTextBox.Strength = 1;
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Stores a snapshot of the current paper as a small card in the saved-paper tray. The
        /// card's Tag holds the TypedTextItem that OpenTypedPapers and DeletePaper read back.
        /// </summary>
        void AddToTray()
        {
            try
            {
                TypedTextItem typedTextItem = new TypedTextItem(paperTextBox);
                Thickness margin = new Thickness();
                // Each new card is offset 3 right and 3 down from the last child, so the cards fan
                // out: the first sits at 0,0, the second at 3,3 and the third at 6,6.
                if (savedPaperGrid.Children.Count > 0)
                {
                    UIElement lastElement = savedPaperGrid.Children[savedPaperGrid.Children.Count - 1];
                    if (lastElement is FrameworkElement element)
                    {
                        margin = new Thickness(element.Margin.Left + 3, element.Margin.Top + 3, 0, 0);
                    }
                }

                Border border = new Border()
                {
                    Width = 90,
                    Height = 120,
                    Background = Brushes.White,
                    BorderBrush= Brushes.DimGray,
                    BorderThickness = new Thickness(0.5),
                    Margin = margin,
                    Tag = typedTextItem,
                    Child = new TextBlock()
                    {
                        Text = "Typed Paper",
                        Foreground = Brushes.Gray,
                        FontWeight = FontWeights.Bold,
                        Width = 50,
                        VerticalAlignment = VerticalAlignment.Center,
                        HorizontalAlignment = HorizontalAlignment.Center,
                        TextAlignment = TextAlignment.Center,
                        TextWrapping = TextWrapping.Wrap
                    }
                };

                savedPaperGrid.Children.Add(border);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Prints the paper shown in the view popup through a preview dialog; nothing happens when
        /// that paper has no visible text.
        /// </summary>
        private void Print()
        {
            try
            {
                if (string.IsNullOrWhiteSpace(viewTextBox.Text))
                {
                    return;
                }

                FlowDocument doc = GetFlowDocument();

                new PrintPreviewDialogView(doc) { Owner = this }.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageView.Show(this,ex);
            }
            finally
            {
                SetFocusAsync();
            }
        }
        /// <summary>
        /// Builds a one-paragraph, left-aligned document. The typeface, size, weight, style and
        /// padding come from the live paper, while the text comes from viewTextBox.
        /// </summary>
        private FlowDocument GetFlowDocument()
        {
            FlowDocument doc = new FlowDocument
            {
                FontFamily = paperTextBox.FontFamily,
                FontSize = paperTextBox.FontSize,
                FontWeight =  paperTextBox.FontWeight,
                FontStyle = paperTextBox.FontStyle,
                PagePadding = paperTextBox.Padding
            };
            Paragraph paragraph = new Paragraph();
            paragraph.TextAlignment = TextAlignment.Left;
            paragraph.Inlines.Add(new Run(viewTextBox.Text));
            doc.Blocks.Add(paragraph);

            return doc;
        }
        /// <summary>
        /// SetFocusAsync and SetFocus both delegate to the paper; most handlers call the async form
        /// so keyboard input goes back to the paper after mouse work.
        /// </summary>
        private void SetFocusAsync()
        {
            paperTextBox.SetFocusAsync();
        }
        private void SetFocus()
        {
            paperTextBox.SetFocus();
        }
        /// <summary>
        /// Opening is queued at ContextIdle priority, so it happens after higher-priority
        /// dispatcher work already pending, such as the input event currently being handled.
        /// </summary>
        private void OpenPopup(Popup popup)
        {
            Dispatcher.BeginInvoke(DispatcherPriority.ContextIdle, new Action(() =>
            {
                popup.IsOpen = true;
            }));
        }

        #region paper
        /// <summary>
        /// Shows a snapshot of the live paper in the view popup. viewTextBox.Tag is left as it was.
        /// </summary>
        private void ViewPaper()
        {
            TypedTextItem typedTextItem = new TypedTextItem(paperTextBox);
            typedTextItem.GetPaperControl(viewTextBox);
            viewPaperPopup.IsOpen = true;
        }
        /// <summary>
        /// A sheet with only whitespace is not removed. Otherwise the snapshot is taken first,
        /// because RemovePaper changes the control that AddToTray reads.
        /// </summary>
        private void RemovePaper()
        {
            try
            {
                if (string.IsNullOrWhiteSpace(paperTextBox.Text))
                {
                    return;
                }
                AddToTray();
                paperTextBox.RemovePaper();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Rebuilds the spread of saved papers from the tray every time it opens. Each card becomes
        /// an enlarged text thumbnail that opens in the view popup when clicked.
        /// </summary>
        private void OpenTypedPapers()
        {
            try
            {
                if (savedPaperGrid.Children.Count < 1)
                {
                    return;
                }
                // One Random per rebuild gives each thumbnail a tilt from -30 up to 29 degrees,
                // since the upper bound of Next is exclusive.
                Random random = new Random();
                typedPapersWrapPanel.Children.Clear();
                foreach (UIElement element in savedPaperGrid.Children)
                {
                    if (element is Border)
                    {
                        TypedTextItem item = (TypedTextItem)(element as Border).Tag;
                        TextBlock tBlock = item.GetTextBlock();
                        // The thumbnail's font is doubled before the Viewbox scales it into the
                        // 200 by 300 frame. The TextBlock's Tag carries the snapshot for
                        // ViewTextBox_MouseDown.
                        tBlock.FontSize = tBlock.FontSize * 2;
                        tBlock.MouseUp += ViewTextBox_MouseDown;
                        tBlock.Tag = item;
                        Viewbox viewbox = new Viewbox()
                        {
                            Width = 200,
                            Height = 300,
                            Child = tBlock,
                            Effect = new DropShadowEffect()
                            {
                                ShadowDepth = 2,
                                BlurRadius = 2,
                                Color = Colors.DimGray,
                                Direction = 45,
                                Opacity = 0.8,
                            },
                            RenderTransform = new RotateTransform(random.Next(-30, 30), 0, 0)
                        };
                        typedPapersWrapPanel.Children.Add(viewbox);
                    }
                }
                // Children that are not Border cards are skipped, so only tray cards are shown.
                OpenPopup(typedPapersPopup);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Removes the tray card whose Tag is this exact snapshot instance, using reference
        /// comparison.
        /// </summary>
        private void DeletePaper(TypedTextItem typedTextItem)
        {
            try
            {
                foreach (UIElement element in savedPaperGrid.Children)
                {
                    if (element is Border)
                    {
                        TypedTextItem item = (TypedTextItem)(element as Border).Tag;

                        if (typedTextItem == item)
                        {
                            savedPaperGrid.Children.Remove(element);
                            // Leaving the loop right after Remove matters: continuing to enumerate
                            // a collection that has just been changed would throw.
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        #endregion

        #region nobs
        /// <summary>
        /// Animates both knobs as if turning up: each gradient stop shifts by 0.1 and the mark
        /// strip moves down by 2. The left knob copies every value from the right one.
        /// </summary>
        private void NobUp()
        {
            try
            {
                if (_isNobScrolling)
                {
                    return;
                }
                _isNobScrolling = true;
                // Each offset wraps once it is already at 1 or above, so an offset can pass 1 for
                // one step. For example, 0.95 goes to 1.05 and then to 0.
                if (rightNobStop1.Offset >= 1)
                {
                    rightNobStop1.Offset = 0;
                }
                else
                {
                    rightNobStop1.Offset += 0.1;
                }
                if (rightNobStop2.Offset >= 1)
                {
                    rightNobStop2.Offset = 0;
                }
                else
                {
                    rightNobStop2.Offset += 0.1;
                }
                if (rightNobStop3.Offset >= 1)
                {
                    rightNobStop3.Offset = 0;
                }
                else
                {
                    rightNobStop3.Offset += 0.1;
                }
                if (rightNobStop4.Offset >= 1)
                {
                    rightNobStop4.Offset = 0;
                }
                else
                {
                    rightNobStop4.Offset += 0.1;
                }
                if (rightNobStop5.Offset >= 1)
                {
                    rightNobStop5.Offset = 0;
                }
                else
                {
                    rightNobStop5.Offset += 0.1;
                }

                leftNobStop1.Offset = rightNobStop1.Offset;
                leftNobStop2.Offset = rightNobStop2.Offset;
                leftNobStop3.Offset = rightNobStop3.Offset;
                leftNobStop4.Offset = rightNobStop4.Offset;
                leftNobStop5.Offset = rightNobStop5.Offset;
                // The marks cycle through tops 15, 17, 19, 21, 23 and 25, then jump back to 15.
                if (rightNobMarksGrid.Margin.Top < 25)
                {
                    rightNobMarksGrid.Margin = new Thickness(rightNobMarksGrid.Margin.Left, rightNobMarksGrid.Margin.Top + 2, rightNobMarksGrid.Margin.Right, rightNobMarksGrid.Margin.Bottom);
                }
                else
                {
                    rightNobMarksGrid.Margin = new Thickness(rightNobMarksGrid.Margin.Left, 15, rightNobMarksGrid.Margin.Right, rightNobMarksGrid.Margin.Bottom);
                }
                leftNobMarksGrid.Margin = rightNobMarksGrid.Margin;
                _isNobScrolling = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// The mirror of NobUp: stops shift by -0.1 and wrap to 1 once they reach 0 or below, and
        /// the marks move up by 2.
        /// </summary>
        private void NobDown()
        {
            try
            {
                if (_isNobScrolling)
                {
                    return;
                }
                _isNobScrolling = true;
                if (rightNobStop1.Offset <= 0)
                {
                    rightNobStop1.Offset = 1;
                }
                else
                {
                    rightNobStop1.Offset -= 0.1;
                }
                if (rightNobStop2.Offset <= 0)
                {
                    rightNobStop2.Offset = 1;
                }
                else
                {
                    rightNobStop2.Offset -= 0.1;
                }
                if (rightNobStop3.Offset <= 0)
                {
                    rightNobStop3.Offset = 1;
                }
                else
                {
                    rightNobStop3.Offset -= 0.1;
                }
                if (rightNobStop4.Offset <= 0)
                {
                    rightNobStop4.Offset = 1;
                }
                else
                {
                    rightNobStop4.Offset -= 0.1;
                }
                if (rightNobStop5.Offset <= 0)
                {
                    rightNobStop5.Offset = 1;
                }
                else
                {
                    rightNobStop5.Offset -= 0.1;
                }

                leftNobStop1.Offset = rightNobStop1.Offset;
                leftNobStop2.Offset = rightNobStop2.Offset;
                leftNobStop3.Offset = rightNobStop3.Offset;
                leftNobStop4.Offset = rightNobStop4.Offset;
                leftNobStop5.Offset = rightNobStop5.Offset;
                // The marks cycle through tops 15, 13, 11, 9, 7 and 5, then jump back to 15.
                if (rightNobMarksGrid.Margin.Top > 5)
                {
                    rightNobMarksGrid.Margin = new Thickness(rightNobMarksGrid.Margin.Left, rightNobMarksGrid.Margin.Top - 2, rightNobMarksGrid.Margin.Right, rightNobMarksGrid.Margin.Bottom);
                }
                else
                {
                    rightNobMarksGrid.Margin = new Thickness(rightNobMarksGrid.Margin.Left, 15, rightNobMarksGrid.Margin.Right, rightNobMarksGrid.Margin.Bottom);
                }
                leftNobMarksGrid.Margin = rightNobMarksGrid.Margin;
                _isNobScrolling = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        #endregion

        #region options
        /// <summary>
        /// Powering on lights the lamp, enables the option switches and restores their saved
        /// states. It also fills the typeface choices and preselects the saved font and size.
        /// </summary>
        private void PowerOn()
        {
            try
            {
                MediaUtils.PlayTap();
                powerPath.Fill = Brushes.Lime;
                powerOptionsGrid.IsEnabled = true;
                typefacesGrid.Opacity = 1;
                powerLineGrid.Visibility = Visibility.Visible;
                returnCheckBox.IsChecked = Properties.Settings.Default.TypewriterReturn;
                arrowsCheckBox.IsChecked = Properties.Settings.Default.TypewriterArrows;
                typeoverCheckBox.IsChecked = Properties.Settings.Default.TypewriterTypeover;

                // Three fixed font names are offered. GetFontFamily resolves "1942 report" from a
                // resource, not from an installed font.
                this.fontComboBox.ItemsSource = new string[] { "Courier New", "Consolas", "1942 report" };
                this.fontSizeComboBox.ItemsSource = LanguageUtils.FontSizes;

                // With no saved font, the paper's current family, by its first family name, is
                // preselected.
                if (string.IsNullOrEmpty(Properties.Settings.Default.TypewriterFont))
                {
                    string fontName = paperTextBox.FontFamily.FamilyNames.First().Value;
                    this.fontComboBox.SelectedValue = fontName;
                }
                else
                {
                    this.fontComboBox.SelectedValue = Properties.Settings.Default.TypewriterFont;
                }
                // A saved size below 2 counts as unset, and the paper's own size is used instead.
                // Convert.ToInt32 rounds to even, so 12.5 becomes 12.
                if (Properties.Settings.Default.TypewriterFontSize < 2)
                {
                    this.fontSizeComboBox.SelectedValue = Convert.ToInt32(paperTextBox.FontSize);
                }
                else
                {
                    this.fontSizeComboBox.SelectedValue = Convert.ToInt32(Properties.Settings.Default.TypewriterFontSize);
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Powering off grays the lamp, unchecks the three option boxes, disables the options and
        /// dims the typeface panel.
        /// </summary>
        private void PowerOff()
        {
            try
            {
                MediaUtils.PlayTap();
                powerPath.Fill = Brushes.Gray;
                returnCheckBox.IsChecked = false;
                arrowsCheckBox.IsChecked = false;
                typeoverCheckBox.IsChecked = false;
                powerOptionsGrid.IsEnabled = false;
                typefacesGrid.Opacity = 0.5;
                powerLineGrid.Visibility = Visibility.Hidden;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Shows the return key and moves the tab key from the middle row into column 13 of the
        /// number row.
        /// </summary>
        private void ReturnOn()
        {
            try
            {
                paperTextBox.IsReturnOn = true;
                returnKey.Visibility = Visibility.Visible;
                //tab key
                midKeysGrid.Children.Remove(tabKey);
                // The tab key must be removed from its old grid before it is added to the other
                // one, because an element can have only one parent panel.
                numKeysGrid.Children.Add(tabKey);
                Grid.SetColumn(tabKey, 13);
                // Column 13 widens to 0.8* and column 0 narrows to 0.2*. ReturnOff sets both back
                // to 0.5*, so the two columns always share one star between them.
                numKeysGrid.ColumnDefinitions[13].Width = new GridLength(0.8, GridUnitType.Star);
                numKeysGrid.ColumnDefinitions[0].Width = new GridLength(0.2, GridUnitType.Star);

                Properties.Settings.Default.TypewriterReturn = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Reverses ReturnOn: it hides the return key, returns the tab key to column 12 of the
        /// middle row and saves the option as off.
        /// </summary>
        private void ReturnOff()
        {
            try
            {
                paperTextBox.IsReturnOn = false;
                returnKey.Visibility = Visibility.Collapsed;
                //tab key
                numKeysGrid.Children.Remove(tabKey);
                midKeysGrid.Children.Add(tabKey);
                Grid.SetColumn(tabKey, 12);
                numKeysGrid.ColumnDefinitions[13].Width = new GridLength(0.5, GridUnitType.Star);
                numKeysGrid.ColumnDefinitions[0].Width = new GridLength(0.5, GridUnitType.Star);

                Properties.Settings.Default.TypewriterReturn = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// ArrowsOn and ArrowsOff switch the paper's arrow handling and the four on-screen arrow
        /// keys together, and save the option.
        /// </summary>
        private void ArrowsOn()
        {
            try
            {
                paperTextBox.IsArrowsOn = true;
                leftKey.Visibility = Visibility.Visible;
                rightKey.Visibility = Visibility.Visible;
                downKey.Visibility = Visibility.Visible;
                upKey.Visibility = Visibility.Visible;

                Properties.Settings.Default.TypewriterArrows = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void ArrowsOff()
        {
            try
            {
                paperTextBox.IsArrowsOn = false;
                // Hidden, unlike the Collapsed used for the return key, keeps the arrow keys'
                // space in the layout, so the other keys do not move.
                leftKey.Visibility = Visibility.Hidden;
                rightKey.Visibility = Visibility.Hidden;
                downKey.Visibility = Visibility.Hidden;
                upKey.Visibility = Visibility.Hidden;

                Properties.Settings.Default.TypewriterArrows = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// TypeoverOn and TypeoverOff set the paper's typeover mode and record it in the settings.
        /// </summary>
        private void TypeoverOn()
        {
            try
            {
                paperTextBox.IsTypeoverOn = true;
                Properties.Settings.Default.TypewriterTypeover = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void TypeoverOff()
        {
            try
            {
                paperTextBox.IsTypeoverOn = false;
                Properties.Settings.Default.TypewriterTypeover = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        #endregion
        #region typebars
        /// <summary>
        /// Typebars can only be changed with no text on a visible sheet. The message is built from
        /// two localized strings, each with an English default.
        /// </summary>
        private void OpenTypefaces()
        {
            try
            {
                if (paperTextBox.Visibility == Visibility.Visible && !string.IsNullOrEmpty(paperTextBox.Text.Trim()))
                {
                    string message = AppUtils.GetLocalString("StrRemovePaper", "Please remove the paper");
                    message += " " + AppUtils.GetLocalString("StrToChangeTypebars", " to change the typebars");
                    MessageView.Show(this, message, MessageTypes.Message);
                    return;
                }
                typebarsPopup.IsOpen = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Applies the typeface chosen in the popup. The paper is rebuilt only when the name or
        /// size actually differs, and the choice is recorded either way before the popup closes.
        /// </summary>
        private void SetTypeface()
        {
            try
            {
                if (this.fontComboBox.SelectedValue == null || this.fontSizeComboBox.SelectedValue == null)
                {
                    return;
                }
                string fontName = (string)this.fontComboBox.SelectedValue;
                FontFamily fontFamily = GetFontFamily(fontName);
                // The size combo's selected value is unboxed as an int, so its items must be boxed
                // ints. Any other type throws InvalidCastException, which the catch reports.
                double fontSize = Convert.ToDouble((int)this.fontSizeComboBox.SelectedValue);
                // The name is compared with the paper's first family name, so re-confirming the
                // same font and size does not reinitialize the paper.
                if (fontName != paperTextBox.FontFamily.FamilyNames.First().Value
                    || fontSize != paperTextBox.FontSize)
                {
                    paperTextBox.FontFamily = fontFamily;
                    paperTextBox.FontSize = fontSize;
                    //refresh paper
                    paperTextBox.InitializePaper();
                }

                // These settings reach disk only when SaveProperties runs at close.
                Properties.Settings.Default.TypewriterFont = fontName;
                Properties.Settings.Default.TypewriterFontSize = fontSize;

                typebarsPopup.IsOpen = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Previews the combo selections in typefaceTextblock without touching the paper. It does
        /// nothing until both a font and a size are selected.
        /// </summary>
        private void SelectTypeface()
        {
            try
            {
                if (this.fontComboBox.SelectedValue == null || this.fontSizeComboBox.SelectedValue == null)
                {
                    return;
                }
                string fontName = (string)this.fontComboBox.SelectedValue;
                FontFamily fontFamily = GetFontFamily(fontName);
                double fontSize = Convert.ToDouble((int)this.fontSizeComboBox.SelectedValue);
                typefaceTextblock.Text = "Selected typeface " + fontName;
                typefaceTextblock.FontFamily = fontFamily;
                typefaceTextblock.FontSize = fontSize;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Resolves a typeface name and never returns null: Courier New is used whenever the lookup
        /// gives nothing or throws.
        /// </summary>
        private FontFamily GetFontFamily(string fontName)
        {
            try
            {
                FontFamily fontFamily = null;
                // "1942 report" is looked up as the resource key "1942Report". TryFindResource
                // returns null when the key is missing, which the check below catches.
                if (fontName == "1942 report")
                {
                    fontFamily = (FontFamily)TryFindResource("1942Report");
                }
                else
                {
                    fontFamily = new FontFamily(fontName);
                }
                if (fontFamily == null)
                {
                    fontFamily = new FontFamily("Courier New");
                }
                return fontFamily;
            }
            catch (Exception ex)
            {
                // A resource that exists but is not a FontFamily makes the cast throw. The error
                // is shown and Courier New is returned instead.
                MessageView.Show(this, ex);
                return new FontFamily("Courier New");
            }
        }
        #endregion

        /// <summary>
        /// Toggles between maximized and normal; a minimized window becomes maximized.
        /// </summary>
        private void AdjustWindowSize()
        {
            if (this.WindowState == WindowState.Maximized)
            {
                this.WindowState = WindowState.Normal;
            }
            else 
            {
                this.WindowState = WindowState.Maximized;
            }
        }
        /// <summary>
        /// On the custom title bar, a left double-click toggles maximize and a single left press
        /// drags the window. DragMove needs the left button down, which the check guarantees.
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
                    this.DragMove();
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
        /// <summary>
        /// Opens the sender's context menu just below it. A sender without a context menu is
        /// ignored.
        /// </summary>
        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            ContextMenu menu = ContextMenuService.GetContextMenu(sender as DependencyObject);
            if (menu == null)
                return;

            menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
            menu.PlacementTarget = sender as UIElement;
            menu.IsOpen = true;
        }
        /// <summary>
        /// The event is marked handled so it does not travel further up the tree once the menu has
        /// opened.
        /// </summary>
        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }



        /// <summary>
        /// Initialization waits for Loaded so that layout sizes exist for SetPosition.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            InitializeProperties();
        }

        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {

        }
        /// <summary>
        /// Saves settings and detaches the window's command bindings and owner. Every exception is
        /// swallowed here so closing is never blocked.
        /// </summary>
        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                SaveProperties();
                if (this != null)
                {
                    this.CommandBindings.Clear();
                    this.Owner = null;
                }

            }
            catch
            { 
            
            }
        }
       
        private void OptionsButton_Click(object sender, RoutedEventArgs e)
        {

        }

        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                HelpView.ShowHelp("Typewriter");
            }
            catch (Exception ex)
            {
                MessageView.Show(this,ex);
            }
        }

        /// <summary>
        /// Any caret movement on the paper moves the carriage and the parts around it.
        /// </summary>
        private void PaperTextBox_SelectionChanged(object sender, RoutedEventArgs e)
        {
            SetPosition();
        }
        /// <summary>
        /// Central handler for the paper's key events. Down events play one sound, animate the key,
        /// and run margin release, carriage return or arrow moves; up events release the key
        /// animation.
        /// </summary>
        private void PaperTextBox_Typed(object sender, TypeArgs e)
        {
            if (e.IsDown)
            {
                // The sounds are chosen by priority: the bell wins over a hit, and a hit wins over
                // a plain press. Among presses, Space gets the spacebar sound and every other key
                // a tap.
                if (e.IsBell)
                {
                    PlayBell();
                }
                else if (e.IsHit)
                {
                    MediaUtils.PlayType();
                }
                else if (e.IsPress)
                {
                    if(e.Key == Key.Space)
                    {
                        MediaUtils.PlaySpacebar();
                    }
                    else
                    {
                        MediaUtils.PlayTap();
                    }
                }

                // Only presses animate a key button. IsHit decides whether the type bar swings
                // too.
                if (e.IsPress)
                {
                    PressKeyButton(e.Key, e.IsHit);
                }

                // Escape only syncs the margin-release key's look here, and both Enter and Return
                // start a keyboard carriage return.
                if (e.Key == Key.Escape)
                {
                    PressMarginRelease();
                }
                else if (e.Key == Key.Enter || e.Key == Key.Return)
                {
                    CarriageReturnEnter();
                }

                if (paperTextBox.IsArrowsOn)
                {
                    // The arrow keys act only while the arrows option is on. Up feeds the paper
                    // with MoveDown and turns the knobs up, Down does the reverse, and Left and
                    // Right move the carriage with sound.
                    if (e.Key == Key.Up)
                    {
                        MoveDown(true);
                        NobUp();
                    }
                    else if (e.Key == Key.Down)
                    {
                        MoveUp(true);
                        NobDown();
                    }
                    else if (e.Key == Key.Left)
                    {
                        MoveLeft(true);
                    }
                    else if (e.Key == Key.Right)
                    {
                        MoveRight(true);
                    }
                }
            }
            else if (e.IsUp)
            {
                // On key-up, the Caps key stays pressed while caps is on, a Caps Lock release with
                // caps off lifts it, and any other key-up goes to ReleaseKeyButton.
                if (e.IsCapsOn)
                {
                    PressButton(CapsKey);
                }
                else if (e.Key == Key.Capital)
                {
                    ReleaseButton(CapsKey);
                }
                else
                {
                    ReleaseKeyButton(e.Key);
                }
            }
        }
        /// <summary>
        /// Opens a clicked thumbnail in the view popup. The snapshot is stored in viewTextBox.Tag
        /// so that DeltePaperButton_Click knows which tray card to remove.
        /// </summary>
        private void ViewTextBox_MouseDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                TypedTextItem item = (TypedTextItem)((TextBlock)sender).Tag;
                viewTextBox.Tag = item;
                item.GetPaperControl(viewTextBox);
                typedPapersPopup.IsOpen = false;
                viewPaperPopup.IsOpen = true;
                viewPaperPopup.Focus();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Clicks on the machine body send focus back to the paper.
        /// </summary>
        private void Base_MouseUp(object sender, MouseButtonEventArgs e)
        {
            SetFocusAsync();
        }

        /// <summary>
        /// Starts a mouse drag of the return lever. It runs the same margin-release reset and
        /// lever-down line feed as the keyboard path, but the carriage then moves only as the mouse
        /// moves, not by timer.
        /// </summary>
        private void CariiageReturn_MouseDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                PlayReturn();
                paperTextBox.ReleaseMarginRelease();
                PressMarginRelease();
                _carriageReturnOn = true;
                _carriageReturnPoint = e.GetPosition(viewGrid);
                CarriageReturnDown();
                isCarriageReturnStart = true;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Moves the carriage back during a lever drag. Each move event that goes further right
        /// than any earlier point moves exactly one step, however far the pointer went.
        /// </summary>
        private void CariiageReturn_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                if (_carriageReturnOn && e.LeftButton == MouseButtonState.Pressed)
                {
                    Point p = e.GetPosition(viewGrid);
                    // For example, from a start X of 100: moving to 103 steps and records 103,
                    // moving back to 101 does nothing, and moving to 104 steps again.
                    if (p.X > _carriageReturnPoint.X)
                    {
                       
                        _carriageReturnPoint.X = p.X;
                        MoveLeft();
                        // The scroll sound plays only on the first step of each drag.
                        if(isCarriageReturnStart)
                        {
                            PlayScroll();
                            isCarriageReturnStart = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Ends the lever drag and resets its flags.
        /// </summary>
        private void CariiageReturn_MouseUp(object sender, MouseButtonEventArgs e)
        {
            try
            {
                _carriageReturnOn = false;
                CarriageReturnUp();
                isCarriageReturnStart = false;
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

        /// <summary>
        /// For the Escape key button, a click toggles the paper's margin release and then syncs the
        /// key's look.
        /// </summary>
        private void ControlButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Button button = (Button)sender;
                if (button == EscapeKey)
                {
                    if (paperTextBox.MarginRelease)
                    {
                        paperTextBox.MarginRelease = false;
                    }
                    else
                    {
                        paperTextBox.MarginRelease = true;
                    }
                    PressMarginRelease();
                }
                ReleaseButton(button);
                SetFocusAsync();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// The on-screen arrow keys wired in InitializeProperties move the paper without sound or
        /// knob animation. Unlike the keyboard arrows, Up here calls MoveUp.
        /// </summary>
        private void RollUpButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MoveUp();
                SetFocusAsync();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void RollDownButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MoveDown();
                SetFocusAsync();

            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void RollLeftButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MoveLeft();
                SetFocusAsync();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void RollRightButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MoveRight();
                SetFocusAsync();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        #region Roller
        /// <summary>
        /// Starts a roller drag. There is no mouse capture, so move events arrive only while the
        /// pointer stays over the roller.
        /// </summary>
        private void LeftRoller_MouseDown(object sender, MouseButtonEventArgs e)
        {
            _rollerStartPoint = e.GetPosition(rollerGrid);
            _rollerOn = true;
        }
        private void LeftRoller_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                if (_rollerOn && e.LeftButton == MouseButtonState.Pressed)
                {
                    Point p = e.GetPosition(rollerGrid);
                    // Every full character height of vertical drag turns the roller one line:
                    // dragging down calls MoveUp and NobUp, dragging up calls MoveDown and
                    // NobDown. For example, with a height of 18, moving from Y 50 to 69 steps once
                    // and makes 69 the new start.
                    if (p.Y - _rollerStartPoint.Y > paperTextBox.CharSize.Height)
                    {
                        _rollerStartPoint = p;
                        MoveUp(true);
                        NobUp();
                    }
                    else if (_rollerStartPoint.Y - p.Y > paperTextBox.CharSize.Height)
                    {
                        _rollerStartPoint = p;
                        MoveDown(true);
                        NobDown();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Ends the roller drag; later moves are ignored until the next mouse down.
        /// </summary>
        private void LeftRoller_MouseUp(object sender, MouseButtonEventArgs e)
        {
            _rollerOn = false;
        }
        #endregion

        #region Carriage Releases
        /// <summary>
        /// Starts a carriage-release drag. The release's parent grid skews to look pressed: the
        /// right grid by 5 degrees, any other by -5 degrees about its right edge.
        /// </summary>
        private void CarriageRelease_MouseDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                _carriageReleaseOn = true;
                _carriageReleasePoint = e.GetPosition(viewGrid);
                Path path = (Path)sender;
                try
                {
                    Grid grid = VisualTreeHelper.GetParent(path) as Grid;

                    SkewTransform skewTransform = new SkewTransform();
                    // If the parent is not a Grid, grid is null and the skew throws. The inner
                    // catch ignores that so the drag still starts.
                    if (grid == rightCarriageReleaseGrid)
                    {
                        skewTransform.AngleY = 5;
                    }
                    else
                    {
                        skewTransform.CenterX = grid.ActualWidth;
                        skewTransform.AngleY = -5;
                    }

                    grid.RenderTransform = skewTransform;
                }
                catch
                {
                }

                // Capture keeps the drag alive after the pointer leaves the small release path.
                path.CaptureMouse();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void CarriageRelease_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                if (_carriageReleaseOn && e.LeftButton == MouseButtonState.Pressed)
                {
                    Point p = e.GetPosition(viewGrid);
                    // Every full character width of horizontal drag moves the carriage one step:
                    // to the right calls MoveLeft, to the left calls MoveRight. Smaller jitter
                    // does nothing.
                    if (p.X - _carriageReleasePoint.X > paperTextBox.CharSize.Width)
                    {
                        _carriageReleasePoint = p;
                        MoveLeft();
                    }
                    else if (_carriageReleasePoint.X - p.X > paperTextBox.CharSize.Width)
                    {
                        _carriageReleasePoint = p;
                        MoveRight();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Clears the skew on both release grids, because the handler does not track which one was
        /// pressed, and ends the drag and capture.
        /// </summary>
        private void CarriageRelease_MouseUp(object sender, MouseButtonEventArgs e)
        {
            try
            {
                rightCarriageReleaseGrid.RenderTransform = null;
                _carriageReleaseOn = false;
                try
                {
                    rightCarriageReleaseGrid.RenderTransform = null;
                    leftCarriageReleaseGrid.RenderTransform = null;
                }
                catch
                {
                }
                ((Path)sender).ReleaseMouseCapture();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        #endregion

        #region paper release
        /// <summary>
        /// Skews the paper-release lever while it is held down.
        /// </summary>
        private void PaperRelese_MouseDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                SkewTransform skewTransform = new SkewTransform();
                skewTransform.AngleY = 5;
                paperReleasePath.RenderTransform = skewTransform;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Releasing the lever restores it and opens its context menu through MenuButton_MouseUp.
        /// </summary>
        private void PaperRelese_MouseUp(object sender, MouseButtonEventArgs e)
        {
            paperReleasePath.RenderTransform = null;
            MenuButton_MouseUp(sender, e);
        }
        private void ViewPaperButton_Click(object sender, RoutedEventArgs e)
        {
            ViewPaper();
        }
        private void RemovePaperButton_Click(object sender, RoutedEventArgs e)
        {
            RemovePaper();
        }
        #endregion
        #region margin
        /// <summary>
        /// Starts a drag of the left margin pointer and captures the mouse.
        /// </summary>
        private void LeftMarginPointerPath_MouseDown(object sender, MouseButtonEventArgs e)
        {
            _marginStartPoint = e.GetPosition(marginPointerGrid);
            leftMarginPointerPath.CaptureMouse();
        }
        private void LeftMarginPointerPath_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                if (e.LeftButton == MouseButtonState.Pressed)
                {
                    Point p = e.GetPosition(marginPointerGrid);
                    double diff = p.X - _marginStartPoint.X;
                    double left = leftMarginPointerPath.Margin.Left + diff;
                    // A step is applied only when the new offset stays strictly between 0 and 200.
                    // A rejected step does not advance _marginStartPoint, so the pointer waits
                    // until the mouse comes back. For example, from 195 a +7 step, giving 202, is
                    // dropped.
                    if (left > 0 && left < 200)
                    {
                        _marginStartPoint = p;
                        if (left > 200)
                        {
                            left = 200;
                        }
                        else if (left < 0)
                        {
                            left = 0;
                        }
                        leftMarginPointerPath.Margin = new Thickness(left, 0, 0, 0);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// The paper's margins are updated only when the drag ends, not during it.
        /// </summary>
        private void LeftMarginPointerPath_MouseUp(object sender, MouseButtonEventArgs e)
        {
            leftMarginPointerPath.ReleaseMouseCapture();
            SetMargins();
        }
        private void RightMarginPointerPath_MouseDown(object sender, MouseButtonEventArgs e)
        {
            _marginStartPoint = e.GetPosition(marginPointerGrid);
            rightMarginPointerPath.CaptureMouse();
        }
        /// <summary>
        /// The right pointer is measured from the right edge, so moving the mouse right makes its
        /// right margin smaller. It uses the same strict 0 to 200 range as the left pointer.
        /// </summary>
        private void RightMarginPointerPath_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                if (e.LeftButton == MouseButtonState.Pressed)
                {
                    Point p = e.GetPosition(marginPointerGrid);
                    double diff = p.X - _marginStartPoint.X;
                    double right = rightMarginPointerPath.Margin.Right - diff;
                    if (right > 0 && right < 200)
                    {
                        _marginStartPoint = p;
                        if (right > 200)
                        {
                            right = 200;
                        }
                        else if (right < 0)
                        {
                            right = 0;
                        }
                        rightMarginPointerPath.Margin = new Thickness(0, 0, right, 0);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void RightMarginPointerPath_MouseUp(object sender, MouseButtonEventArgs e)
        {
            rightMarginPointerPath.ReleaseMouseCapture();
            SetMargins();
        }
        #endregion

        #region new
        /// <summary>
        /// Only warns while a sheet is visible; the line space itself is set by the slider.
        /// </summary>
        private void LineSpaceBorder_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (paperTextBox.Visibility == Visibility.Visible)
            {
                Toast.Show("Please remove the paper to set line space",false);
                return;
            }
        }
        private void LineSpaceSlider_ValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            // ValueChanged can fire while the XAML is still loading, before paperTextBox is
            // assigned. The cast truncates the value, so 1.7 becomes 1.
            if (paperTextBox != null)
            {
                paperTextBox.LineSpace = (int)e.NewValue;
            }
        }
        /// <summary>
        /// Hides the load hint and asks New for a sheet, which may refuse while paper is still in
        /// the machine.
        /// </summary>
        private void LoadPaper_MouseDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                loadPaperBorder.Visibility = Visibility.Hidden;
                New();
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// The load hint shows only while the pointer is over the new-paper tray.
        /// </summary>
        private void NewPaperTrayGrid_MouseEnter(object sender, MouseEventArgs e)
        {
            loadPaperBorder.Visibility = Visibility.Visible;
        }
        private void NewPaperTrayGrid_MouseLeave(object sender, MouseEventArgs e)
        {
            loadPaperBorder.Visibility = Visibility.Hidden;
        }
        private void ClearTabsButton_Click(object sender, RoutedEventArgs e)
        {
            ClearTabs();
        }
        private void SetTabsButton_Click(object sender, RoutedEventArgs e)
        {
            SetTab();
        }
        /// <summary>
        /// Captures the mouse so the switch keeps getting moves while it is dragged between rows.
        /// </summary>
        private void RibbonSelectionButton_MouseDown(object sender, MouseButtonEventArgs e)
        {
            ribbonSelectionButton.CaptureMouse();
        }
        private void RibbonSelectionButton_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                if (e.LeftButton == MouseButtonState.Pressed)
                {
                    Point p = e.GetPosition(ribbonSelectGrid);
                    // The pointer's Y in ribbonSelectGrid picks a row: below 20 is row 0, between
                    // 20 and 40 is row 1, above 40 is row 2. Exactly 20 or 40 leaves the row
                    // unchanged.
                    if (p.Y < 20)
                    {
                        Grid.SetRow(ribbonSelectionButton, 0);
                    }
                    else if (p.Y > 20 && p.Y < 40)
                    {
                        Grid.SetRow(ribbonSelectionButton, 1);
                    }
                    else if (p.Y > 40)
                    {
                        Grid.SetRow(ribbonSelectionButton, 2);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// The ribbon type is applied only on release, from whatever row the drag ended on.
        /// </summary>
        private void RibbonSelectionButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            ribbonSelectionButton.ReleaseMouseCapture();
            SetRibbon();
        }
        private void PressSwitchButton_MouseDown(object sender, MouseButtonEventArgs e)
        {
            pressSwitchButton.CaptureMouse();
        }
        /// <summary>
        /// Uses the same row bands as the ribbon switch, measured in strenghthGrid. The strength is
        /// applied on mouse up through SetStrength.
        /// </summary>
        private void PressSwitchButton_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                if (e.LeftButton == MouseButtonState.Pressed)
                {
                    Point p = e.GetPosition(strenghthGrid);
                    if (p.Y < 20)
                    {
                        Grid.SetRow(pressSwitchButton, 0);
                    }
                    else if (p.Y > 20 && p.Y < 40)
                    {
                        Grid.SetRow(pressSwitchButton, 1);
                    }
                    else if (p.Y > 40)
                    {
                        Grid.SetRow(pressSwitchButton, 2);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        private void PressSwitchButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            pressSwitchButton.ReleaseMouseCapture();
            SetStrength();
        }
        /// <summary>
        /// Deletes the tray card for the paper in the view popup. It needs the snapshot stored in
        /// viewTextBox.Tag and does nothing without one.
        /// </summary>
        private void DeltePaperButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (viewTextBox.Tag == null)
                {
                    return;
                }
                TypedTextItem item = (TypedTextItem)viewTextBox.Tag;
                DeletePaper(item);
                viewPaperPopup.IsOpen = false;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }
        /// <summary>
        /// Merely hovering over the saved-paper tray rebuilds and opens the spread of papers; an
        /// empty tray shows nothing.
        /// </summary>
        private void SavedPaperTrayGrid_MouseEnter(object sender, MouseEventArgs e)
        {
            OpenTypedPapers();
        }
        private void CloseViewPopupButton_Click(object sender, RoutedEventArgs e)
        {
            viewPaperPopup.IsOpen = false;
        }
        private void CloseTypePaperPopupButton_Click(object sender, RoutedEventArgs e)
        {
            typedPapersPopup.IsOpen = false;
        }
        /// <summary>
        /// Re-raises the mouse event on the thumb. Thumb_DragDelta then moves the view popup by
        /// each drag change.
        /// </summary>
        private void Thumb_MouseDown(object sender, MouseButtonEventArgs e)
        {
            thumb.RaiseEvent(e);
        }

        private void Thumb_DragDelta(object sender, System.Windows.Controls.Primitives.DragDeltaEventArgs e)
        {
            this.viewPaperPopup.HorizontalOffset += e.HorizontalChange;
            this.viewPaperPopup.VerticalOffset += e.VerticalChange;
        }
        /// <summary>
        /// Forces the view control to redraw with the content loaded just before it opened.
        /// </summary>
        private void ViewPaperPopup_Opened(object sender, EventArgs e)
        {
            viewTextBox.Invalidate();
        }

        /// <summary>
        /// Focus returns to the paper synchronously whenever a popup closes.
        /// </summary>
        private void Popup_Closed(object sender, EventArgs e)
        {
            SetFocus();
        }
        /// <summary>
        /// The white-out button switches the paper's white-out mode on while it is checked and off
        /// when it is unchecked.
        /// </summary>
        private void WhiteOutButton_Checked(object sender, RoutedEventArgs e)
        {
            paperTextBox.IsWhiteOutOn = true;
        }
        private void WhiteOutButton_Unchecked(object sender, RoutedEventArgs e)
        {
            paperTextBox.IsWhiteOutOn = false;
        }


        /// <summary>
        /// The option check boxes and the power toggle forward to their On and Off methods, which
        /// also record the choice in the settings.
        /// </summary>
        private void ReturnCheckBox_Checked(object sender, RoutedEventArgs e)
        {
            ReturnOn();
        }
        private void ReturnCheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            ReturnOff();
        }
        private void ArrowsCheckBox_Checked(object sender, RoutedEventArgs e)
        {
            ArrowsOn();
        }
        private void ArrowsCheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            ArrowsOff();
        }
        private void PowerToggleButton_Checked(object sender, RoutedEventArgs e)
        {
            PowerOn();
        }
        private void PowerToggleButton_Unchecked(object sender, RoutedEventArgs e)
        {
            PowerOff();
        }
        private void TypeoverCheckBox_Checked(object sender, RoutedEventArgs e)
        {
            TypeoverOn();
        }
        private void TypeoverCheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            TypeoverOff();
        }
        /// <summary>
        /// Opens the typebar popup, which refuses while the sheet holds text; OK applies the choice
        /// and changing the font only previews it.
        /// </summary>
        private void TypefacesButton_Click(object sender, RoutedEventArgs e)
        {
            OpenTypefaces();
        }
        private void TypebarsOkButton_Click(object sender, RoutedEventArgs e)
        {
            SetTypeface();
        }
        private void FontComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            SelectTypeface();
        }
        private void OpenFileButton_Click(object sender, RoutedEventArgs e)
        {
            OpenFile();
        }
        #endregion

        /// <summary>
        /// An in-memory snapshot of one typed paper, used for tray cards, thumbnails and the view
        /// popup. It keeps text, typed items, font size and weight, and size, but not the font
        /// family.
        /// </summary>
        private class TypedTextItem
        {
            public TypedTextItem()
            { 
            }
            /// <summary>
            /// The list of typed items is a new list filled from the paper's items, so later
            /// changes to the paper's own list do not alter this snapshot. Padding is not copied
            /// and stays zero unless set.
            /// </summary>
            public TypedTextItem(PaperControl paperControl)
            {
                this.Text = paperControl.Text;
                this.TypeItems.AddRange(paperControl.TypeItems);

                this.FontSize = paperControl.FontSize;
                this.FontWeight = paperControl.FontWeight;
                this.Width = paperControl.Width;
                this.Height = paperControl.Height;
                this.Text = paperControl.Text;
            }
            public string Text { get; set; }
            public List<TypeItem> TypeItems { get; set; } = new List<TypeItem>();
            public Thickness Padding { get; set; }
            public double FontSize { get; set; }
            public FontWeight FontWeight { get; set; }
            public double Width { get; set; }
            public double Height { get; set; }

            /// <summary>
            /// Writes the snapshot onto the given control, or onto a new one when none is given.
            /// The control keeps its own font family.
            /// </summary>
            public PaperControl GetPaperControl(PaperControl textBox = null)
            {
                if (textBox == null)
                {
                    textBox = new PaperControl();
                }
                textBox.Text = Text;
                // The control receives this snapshot's list object itself, not a copy.
                textBox.TypeItems = TypeItems;
                textBox.FontSize = FontSize;
                textBox.FontWeight = FontWeight;
                textBox.Width = Width;
                textBox.Height = Height;
                textBox.BorderThickness = new Thickness(0.5);
                textBox.BorderBrush = Brushes.DimGray;
                return textBox;
            }
            /// <summary>
            /// Builds a plain-text, unwrapped thumbnail sized to the original paper, on a white
            /// background.
            /// </summary>
            public TextBlock GetTextBlock()
            {
                TextBlock textBlock = new TextBlock()
                {
                    Padding = Padding,
                    FontSize = FontSize,
                    Width = Width,
                    Height = Height,
                    TextWrapping = TextWrapping.NoWrap,
                    Text = Text,
                    Background = Brushes.White
                };
                return textBlock;
            }
        }
    }
}

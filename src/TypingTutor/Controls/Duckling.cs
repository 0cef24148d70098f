/*
 * Runs a one-target typing game in which a duck carrying a random word rises from the bottom of a
 * water-backed canvas toward a randomly chosen height, and typing that word shoots it. The run
 * timer calls Move, which lifts the duck a step per tick; when it passes _maxTop the word is
 * scored as missed, and the stop timer later calls MoveStart to launch the next duck. WordTest
 * compares the typed word with Words, which MoveStart fills with the current duck's word, then
 * calls Hit. Hit swaps in a shrinking dead-duck animation and launches a new duck a second later
 * if the game is still running.
 */
using System;
using System.IO;
using System.Media;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
namespace TypingTutor.Controls
{
    /// <summary>
    /// Builds its whole scene in Initialize, which the constructor calls, so it takes over the grid
    /// and canvas passed in: the grid's children are replaced and its background is set.
    /// </summary>
    public class Duckling : GameBase
    {
        private TextBlock _textBlock;
        private GifImage _duckImage;
        private GifImage _duckDeadImage;
        private Image _bushesImage;
        private Image _bushesTopImage;
        /// <summary>
        /// Millisecond bounds for the run timer (one climb step) and the stop timer (the wait
        /// before the next duck); SetSpeed places each interval between its bounds by Level.
        /// </summary>
        private int _runTimerMax = 60;
        private int _runTimerMin = 3;
        private int _stopTimerMax = 6000;
        private int _stopTimerMin = 400;
        /// <summary>
        /// Horizontal range for the duck's left edge and the playfield height, both refreshed by
        /// ResizeGame and read by MoveStart.
        /// </summary>
        private double _gameWidth;
        private double _gameHight;
        /// <summary>
        /// Canvas top the duck climbs to, so a smaller value means higher on screen; MoveStart
        /// picks it afresh, and Move and Start compare against it.
        /// </summary>
        private double _maxTop;
        public static SoundPlayer _duckPlayer;
        private SoundPlayer _bombPlayer;

        public Duckling(Grid grid, Canvas canvas, string[] words)
        {
            _grid = grid;
            _canvas = canvas;
            _gameWords = words;
            Initialize();
        }

        public override string CaretData => "M8.5,5A1.5,1.5 0 0,0 7,6.5A1.5,1.5 0 0,0 8.5,8A1.5,1.5 0 0,0 10,6.5A1.5,1.5 0 0,0 8.5,5M10,2A5,5 0 0,1 15,7C15,8.7 14.15,10.2 12.86,11.1C14.44,11.25 16.22,11.61 18,12.5C21,14 22,12 22,12C22,12 21,21 15,21H9C9,21 4,21 4,16C4,13 7,12 6,10C2,10 2,6.5 2,6.5C3,7 4.24,7 5,6.65C5.19,4.05 7.36,2 10,2Z";

        public override void Initialize()
        {
            // Stop runs before any element exists here; its null check on _duckImage keeps it from
            // hiding elements on this first call.
            Stop();

            _duckPlayer = new SoundPlayer();
            _duckPlayer.SoundLocation = Path.Combine(SoundsDirectory, "Duck.wav");
            _duckPlayer.Load();

            _bombPlayer = new SoundPlayer();
            _bombPlayer.SoundLocation = Path.Combine(SoundsDirectory, "DuckCry.wav");
            _bombPlayer.Load();

            var bushesImageSource = new BitmapImage(new Uri(Path.Combine(ImagesDirectory, "Bushes.png")));
            _bushesImage = new Image { Source = bushesImageSource, StretchDirection = StretchDirection.UpOnly };

            var bushesTopImageSource = new BitmapImage(new Uri(Path.Combine(ImagesDirectory, "BushesTop.png")));
            _bushesTopImage = new Image { Source = bushesTopImageSource, StretchDirection = StretchDirection.UpOnly, Opacity = 0.8 };

            _duckImage = new GifImage
            {
                GifSource = Path.Combine(ImagesDirectory, "Duck.gif"),
                Width = 165,
                Height = 165,
                IsAutoStart = true,
                Visibility = Visibility.Hidden
            };

            _duckDeadImage = new GifImage
            {
                GifSource = Path.Combine(ImagesDirectory, "DuckDead.gif"),
                Width = 165,
                Height = 165,
                IsAutoStart = false,
                Visibility = Visibility.Hidden
            };

            _textBlock = new TextBlock
            {
                FontSize = 18,
                Foreground = Brushes.Lime,
                TextAlignment = TextAlignment.Center,
                Visibility = Visibility.Hidden
            };

            // Grid children draw in the order added, so the bushes sit behind the canvas and the
            // semi-transparent top bushes sit over it, letting the rising duck come out from
            // behind the foliage.
            _grid.Children.Clear();

            _bushesImage.VerticalAlignment = VerticalAlignment.Bottom;
            _grid.Children.Add(_bushesImage);
            _grid.Children.Add(_canvas);

            // The transparent canvas lets the grid's water brush show through; each tile covers a
            // quarter of the grid and is mirrored against its neighbours.
            _canvas.Background = Brushes.Transparent;
            var imagebrush = new ImageBrush(new BitmapImage(new Uri(System.IO.Path.Combine(ImagesDirectory, "Water.png"))))
            {
                ViewportUnits = BrushMappingMode.RelativeToBoundingBox,
                Viewport = new Rect(0, 0, 0.5, 0.5),
                TileMode = TileMode.FlipXY,
            };
            _grid.Background = imagebrush;

            _bushesTopImage.VerticalAlignment = VerticalAlignment.Bottom;
            _grid.Children.Add(_bushesTopImage);

            // The dead duck is added last so it draws above the live duck and its word.
            _canvas.Children.Add(_duckImage);
            _canvas.Children.Add(_textBlock);
            _canvas.Children.Add(_duckDeadImage);

            // Sizes and timer intervals are set before the tick handlers are attached.
            ResizeGame();
            SetSpeed();

            _runTimer.Tick += RunTimer_Tick;
            _stopTimer.Tick += StopTimer_Tick;
            _hitTimer.Tick += HitTimer_Tick;
        }

        /// <summary>
        /// Maps Level linearly onto each interval, from its max at Level 0 down to its min at Level
        /// 360. For the run timer dif is 57, so Level 180 gives 3 + 57 - 28.5 = 31.5, truncated to
        /// 31 ms; the stop timer at the same level gives 400 + 2800 = 3200 ms.
        /// </summary>
        public override void SetSpeed()
        {
            var dif = _runTimerMax - _runTimerMin;
            var p = dif / 360d * Level;
            var step = dif - p;

            var runTimerInterval = (int)(_runTimerMin + step);
            _runTimer.Interval = TimeSpan.FromMilliseconds(runTimerInterval);

            var dif2 = _stopTimerMax - _stopTimerMin;
            var p2 = dif2 / 360d * Level;
            var step2 = dif2 - p2;

            var stopTimerInterval = (int)(_stopTimerMin + step2);
            _stopTimer.Interval = TimeSpan.FromMilliseconds(stopTimerInterval);
        }

        /// <summary>
        /// Uses the canvas size once it has been laid out (wider than 10), otherwise the grid's.
        /// Taking 150 off the width keeps the duck's left edge 150 short of the right side; an
        /// 800-wide canvas gives left positions up to 650.
        /// </summary>
        public override void ResizeGame()
        {
            if (_canvas.ActualWidth > 10)
            {
                _gameWidth = _canvas.ActualWidth - 150;
                _gameHight = _canvas.ActualHeight;
            }
            else
            {
                _gameWidth = _grid.ActualWidth - 150;
                _gameHight = _grid.ActualHeight;
            }

            _textBlock.MinWidth = _duckImage.ActualWidth;
        }

        private void StopTimer_Tick(object sender, EventArgs e)
        {
            MoveStart();
        }

        private void RunTimer_Tick(object sender, EventArgs e)
        {
            Move();
        }

        /// <summary>
        /// Any status other than Pause resets the score and launches a duck. From a pause, the
        /// duck's state decides how to resume: hidden means none is out, so a new one is launched;
        /// one already past _maxTop (the same test Move uses) is waiting on the stop timer, which
        /// restarts; otherwise the duck keeps climbing.
        /// </summary>
        public override void Start()
        {
            if (GameStatus != GameStatuses.Pause)
            {
                InitializeScore();
                MoveStart();
            }
            else
            {
                ResetStartTime();
                _duckImage.StartAnimation();
                if (_duckImage.Visibility != Visibility.Visible)
                {
                    MoveStart();
                }
                else if (Canvas.GetTop(_duckImage) - 2 < _maxTop)
                {
                    _stopTimer.Start();
                }
                else
                {
                    _runTimer.Start();
                }
            }

            GameStatus = GameStatuses.Start;
        }

        /// <summary>
        /// The hit timer is not stopped, so a falling dead duck keeps animating; a pending Hit
        /// skips its relaunch because it checks for the Start status.
        /// </summary>
        public override void Pause()
        {
            GameStatus = GameStatuses.Pause;
            _runTimer.Stop();
            _stopTimer.Stop();

            _duckImage.StopAnimation();
        }

        public override void Stop()
        {
            GameStatus = GameStatuses.Stop;
            _runTimer.Stop();
            _stopTimer.Stop();

            if (_duckImage != null)
            {
                _duckImage.StopAnimation();
                Hide();
            }
        }

        /// <summary>
        /// Undoes the canvas and grid layout built by Initialize, leaving the grid background in
        /// place; Initialize has to run again to rebuild the scene.
        /// </summary>
        public override void Clear()
        {
            Stop();

            _canvas.Children.Clear();

            if (_bushesImage != null)
            {
                _grid.Children.Remove(_bushesImage);
            }

            if (_bushesTopImage != null)
            {
                _grid.Children.Remove(_bushesTopImage);
            }
        }

        /// <summary>
        /// Words holds only the current duck's word, so at most one value can match. Hit is not
        /// awaited, so the score is added at once while the dead-duck animation and the relaunch go
        /// on.
        /// </summary>
        public override bool WordTest(string word)
        {
            if (Words == null)
            {
                return false;
            }

            foreach (var value in Words)
            {
                if (word == value)
                {
                    Hit(0);
                    AddScore(word);
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// There is a single duck, so index is not used.
        /// </summary>
        public override async Task Hit(int index)
        {
            _runTimer.Stop();
            _stopTimer.Stop();

            Hide();

            // The dead duck takes the live duck's position and size before its own animation
            // starts.
            Canvas.SetLeft(_duckDeadImage, Canvas.GetLeft(_duckImage));
            Canvas.SetTop(_duckDeadImage, Canvas.GetTop(_duckImage));

            _duckDeadImage.Width = _duckImage.ActualWidth;
            _duckDeadImage.Height = _duckImage.ActualHeight;
            _duckDeadImage.Visibility = Visibility.Visible;
            _duckDeadImage.StartAnimation();

            _hitTimer.Interval = TimeSpan.FromMilliseconds(100);
            _hitTimer.Start();

            _bombPlayer.Play();
            // After one second a new duck is launched, but only if no pause or stop happened
            // meanwhile; Show in MoveStart then hides the dead duck even if its shrinking has not
            // finished.
            await Task.Delay(1000);

            if (GameStatus == GameStatuses.Start)
            {
                MoveStart();
            }
        }

        /// <summary>
        /// Each tick takes 10 px off the width and shifts the image 5 px right, so it stays centred
        /// horizontally while dropping 20 px. Starting from 165 it needs 16 ticks to reach 5, when
        /// the timer stops.
        /// </summary>
        private void HitTimer_Tick(object sender, EventArgs e)
        {
            if (_duckDeadImage.Width <= 10)
            {
                _duckDeadImage.StopAnimation();
                _hitTimer.Stop();
                return;
            }

            _duckDeadImage.Width -= 10;
            _duckDeadImage.Height -= 10;

            Canvas.SetLeft(_duckDeadImage, Canvas.GetLeft(_duckDeadImage) + 5);
            Canvas.SetTop(_duckDeadImage, Canvas.GetTop(_duckDeadImage) + 20);
        }

        private void MoveStart()
        {
            Hide();

            // The duck starts at a random left position with its bottom edge on the canvas bottom.
            var pointX = GetRandom(0, (int)_gameWidth);
            double pointY = (_canvas.ActualHeight - _duckImage.ActualHeight);

            // Words is set to just this duck's word, which both WordTest and the missed-word
            // UnScore in Move read.
            _textBlock.Text = GameWords[GetRandom(0, GameWords.Length - 1)];
            Words = new string[] { _textBlock.Text };
            _textBlock.MinWidth = _duckImage.ActualWidth;

            // Longer words get a target range reaching nearer the top, which gives more climbing
            // time to type them. With a game height of 600, words of up to 4 letters pick from 100
            // to 400, 5 to 7 letters from 50 to 300, and 8 or more from 5 to 300.
            var height = 200; var min = 5;

            if (_textBlock.Text.Length <= 4)
            {
                height = (int)_gameHight - 200;
                min = 100;
            }
            else if (_textBlock.Text.Length > 4 && _textBlock.Text.Length <= 7)
            {
                height = (int)_gameHight - 300;
                min = 50;
            }
            else if (_textBlock.Text.Length > 7)
            {
                height = (int)_gameHight - 300;
                min = 5;
            }

            // When the window is too short for the chosen band, the fallback range is used
            // instead.
            if (height > min)
            {
                _maxTop = GetRandom(min, height);
            }
            else
            {
                _maxTop = GetRandom(5, (int)_gameHight - 200);
            }

            SetPosition(pointX, pointY);
            Show();

            // The run timer now moves this duck; the stop timer is halted because this call can
            // come from its own tick.
            _runTimer.Start();
            _stopTimer.Stop();
        }

        /// <summary>
        /// Checks for the end of the game on every tick before moving. The duck climbs 2 px per
        /// tick; once the next position would pass _maxTop it stays where it is, the miss is
        /// charged to its word and the stop timer waits before MoveStart launches the next duck.
        /// </summary>
        private void Move()
        {
            if (Score >= WinningScore || Score <= LosingScore)
            {
                Finish();
                return;
            }

            var xPos = Canvas.GetLeft(_duckImage);
            var yPos = Canvas.GetTop(_duckImage) - 2;

            if (yPos < _maxTop)
            {
                _runTimer.Stop();
                _duckPlayer.Play();
                _stopTimer.Start();
                UnScore(Words[0]);
                return;
            }

            SetPosition(xPos, yPos);
        }

        /// <summary>
        /// Only the live duck and its word are hidden; the dead duck is left to the hit timer.
        /// </summary>
        private void Hide()
        {
            _duckImage.Visibility = Visibility.Hidden;
            _textBlock.Visibility = Visibility.Hidden;
            ClearText(string.Empty);
        }

        private void Show()
        {
            _duckDeadImage.Visibility = Visibility.Hidden;

            _duckImage.Visibility = Visibility.Visible;
            _textBlock.Visibility = Visibility.Visible;
            _duckImage.StartAnimation();
        }

        /// <summary>
        /// The word label shares the duck's left edge and sits 5 px above its top.
        /// </summary>
        private void SetPosition(double xPos, double yPos)
        {
            Canvas.SetTop(_duckImage, yPos);
            Canvas.SetLeft(_duckImage, xPos);

            Canvas.SetTop(_textBlock, yPos - 5);
            Canvas.SetLeft(_textBlock, xPos);
        }
    }
}

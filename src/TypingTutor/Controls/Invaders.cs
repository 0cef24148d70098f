/*
 * Runs a typing game with nine invaders in two rows, each carrying a random word, that march right
 * across a space background and drop down whenever one reaches the right edge. _liveObjects lists
 * the indices still on screen, and Move, WordTest and the missed-word penalty in ReStart all read
 * it. Typing an invader's word calls Hit, which fires a bullet from the bottom; the hit timer
 * flies it upward and, on contact, removes the invader and starts the bomb timer's growing blast.
 * When every invader is gone or one nears the bottom, ReStart charges each remaining word and
 * brings in a fresh wave, keeping the score.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Media;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Shapes;
namespace TypingTutor.Controls
{
    /// <summary>
    /// Invader images and their word labels share an index; both arrays are sized for nine,
    /// matching _invadersCount.
    /// </summary>
    public class Invaders : GameBase
    {
        private Ellipse _bullet;
        private Image _bombImage;
        private SoundPlayer _bombPlayer;

        private int _invadersCount = 9;
        private Image[] _invaderImages = new Image[9];
        /// <summary>
        /// Index of the invader the bullet is flying at, or -1 when no shot is in flight; the hit
        /// timer stops itself when it sees -1.
        /// </summary>
        private int _hitIndex = -1;

        private TextBlock[] _textBlocks = new TextBlock[9];

        private int _runTimerMax = 40;
        private int _runTimerMin = 3;
        private int _stopTimerMax = 6000;
        private int _stopTimerMin = 400;

        /// <summary>
        /// Indices of invaders still in play, in row order; MoveStart refills it with 0 to 8.
        /// </summary>
        private List<int> _liveObjects = new List<int>();

        public Invaders(Grid grid, Canvas canvas, string[] words)
        {
            _grid = grid;
            _canvas = canvas;
            _gameWords = words;
            Initialize();
        }

        public override string CaretData => "M7,6H5V4H7V6M17,6H19V4H17V6M23,12V18H21V14H19V18H17V16H7V18H5V14H3V18H1V12H3V10H5V8H7V6H9V8H15V6H17V8H19V10H21V12H23M15,10V12H17V10H15M7,12H9V10H7V12M11,18H7V20H11V18M17,18H13V20H17V18Z";

        public override void Initialize()
        {
            _bombPlayer = new SoundPlayer();
            _bombPlayer.SoundLocation = System.IO.Path.Combine(SoundsDirectory, "Bomb.wav");
            _bombPlayer.Load();

            var bombImagegSource = new BitmapImage(new Uri(System.IO.Path.Combine(ImagesDirectory, "Blast.png")));
            _bombImage = new Image { Source = bombImagegSource, Visibility = Visibility.Hidden };

            var canvasImageBrush = new ImageBrush(new BitmapImage(new Uri(System.IO.Path.Combine(ImagesDirectory, "Space.png"))))
            {
                ViewportUnits = BrushMappingMode.RelativeToBoundingBox,
                Viewport = new Rect(0, 0, 0.75, 0.75),
                TileMode = TileMode.FlipXY,
            };
            _canvas.Background = canvasImageBrush;


            // All invaders share one bitmap source, and each label is added right after its image
            // so it draws over that invader.
            var invaderImageSource = new BitmapImage(new Uri(System.IO.Path.Combine(ImagesDirectory, "Invader.png")));
            for (int i = 0; i < _invadersCount; i++)
            {
                _invaderImages[i] = new Image { Source = invaderImageSource, Visibility = Visibility.Hidden };
                _textBlocks[i] = new TextBlock
                {
                    FontSize = 14,
                    Foreground = Brushes.Lime,
                    TextAlignment = TextAlignment.Center,
                    Visibility = Visibility.Hidden
                };

                _canvas.Children.Add(_invaderImages[i]);
                _canvas.Children.Add(_textBlocks[i]);
            }

            _bullet = new Ellipse
            {
                Width = 5,
                Height = 5,
                Fill = Brushes.Lime,
                Visibility = Visibility.Hidden
            };

            // Blast and bullet are added after the invaders so they draw on top.
            _canvas.Children.Add(_bombImage);
            _canvas.Children.Add(_bullet);

            ResizeGame();
            SetSpeed();

            _runTimer.Tick += RunTimer_Tick;
            _stopTimer.Tick += StopTimer_Tick;
            _hitTimer.Tick += HitTimer_Tick;
            _bombTimer.Tick += BombTimer_Tick;
        }

        /// <summary>
        /// Each tick lifts the bullet 20 px and realigns it under the target, which may have moved
        /// since the shot. Contact is when the bullet's top passes 25 px below the invader's top;
        /// the invader is then removed, the blast is placed at its centre and _hitIndex goes back
        /// to -1.
        /// </summary>
        private void HitTimer_Tick(object sender, EventArgs e)
        {
            if (_hitIndex < 0)
            {
                _hitTimer.Stop();
                return;
            }

            Canvas.SetTop(_bullet, Canvas.GetTop(_bullet) - 20);
            Canvas.SetLeft(_bullet, Canvas.GetLeft(_invaderImages[_hitIndex]) + 34);

            if (Canvas.GetTop(_bullet) < Canvas.GetTop(_invaderImages[_hitIndex]) + 25)
            {
                _hitTimer.Stop();
                _invaderImages[_hitIndex].Visibility = Visibility.Hidden;
                _textBlocks[_hitIndex].Visibility = Visibility.Hidden;
                _liveObjects.Remove(_hitIndex);

                Canvas.SetLeft(_bombImage, Canvas.GetLeft(_invaderImages[_hitIndex]) + _invaderImages[_hitIndex].ActualWidth / 2);
                Canvas.SetTop(_bombImage, Canvas.GetTop(_invaderImages[_hitIndex]) + _invaderImages[_hitIndex].ActualHeight / 2);
                _hitIndex = -1;

                _bombImage.Width = 5; _bombImage.Height = 5;
                _bombImage.Visibility = Visibility.Visible;
                _bombPlayer.Play();

                // The bullet is parked near the bottom centre instead of being hidden.
                Canvas.SetTop(_bullet, _canvas.ActualHeight - 75);
                Canvas.SetLeft(_bullet, _canvas.ActualWidth / 2 - 10);

                _bombTimer.Interval = TimeSpan.FromMilliseconds(6);
                _bombTimer.Start();
            }
        }

        /// <summary>
        /// The blast grows 10 px a tick while moving 5 px up and left, so its centre stays put;
        /// from 5 px it takes 17 ticks to reach 175 and disappear.
        /// </summary>
        private void BombTimer_Tick(object sender, EventArgs e)
        {
            _bombImage.Width += 10;
            _bombImage.Height += 10;

            Canvas.SetLeft(_bombImage, Canvas.GetLeft(_bombImage) - 5);
            Canvas.SetTop(_bombImage, Canvas.GetTop(_bombImage) - 5);

            if (_bombImage.Width >= 175)
            {
                _bombTimer.Stop();
                _bombImage.Visibility = Visibility.Hidden;
            }
        }

        private void StopTimer_Tick(object sender, EventArgs e)
        {
        }

        private void RunTimer_Tick(object sender, EventArgs e)
        {
            Move();
        }

        /// <summary>
        /// Same linear mapping as the duck game, except the run timer spans 40 ms at Level 0 to 3
        /// ms at Level 360; at Level 180 that is 3 + 37 - 18.5 = 21.5, truncated to 21 ms per 2 px
        /// step.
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
        /// A fresh start resets the score and lays out a new wave, and a start coming from ReStart
        /// keeps the score. Resuming after a pause leaves the invaders where they are and only
        /// resets the start time.
        /// </summary>
        public override void Start()
        {
            _runTimer.Start();
            _stopTimer.Stop();

            if (GameStatus != GameStatuses.Pause)
            {
                if (GameStatus != GameStatuses.ReStart)
                {
                    InitializeScore();
                }
                MoveStart();
            }
            else
            {
                ResetStartTime();
            }

            GameStatus = GameStatuses.Start;
        }

        /// <summary>
        /// Hit and bomb timers are not stopped, so a bullet or blast already under way keeps
        /// animating.
        /// </summary>
        public override void Pause()
        {
            GameStatus = GameStatuses.Pause;
            _runTimer.Stop();
            _stopTimer.Stop();
        }

        public override void Stop()
        {
            GameStatus = GameStatuses.Stop;
            Hide();
            _runTimer.Stop();
            _stopTimer.Stop();
        }

        /// <summary>
        /// Removes every canvas element and the background, so Initialize has to run again before
        /// the game can be used.
        /// </summary>
        public override void Clear()
        {
            Stop();

            _canvas.Children.Clear();
            _canvas.Background = null;
        }

        /// <summary>
        /// Every invader still alive counts as missed, so each live word goes to UnScore before the
        /// wave is rebuilt. Setting ReStart before Start makes Start skip InitializeScore.
        /// </summary>
        private void ReStart()
        {
            for (var i = 0; i < _liveObjects.Count; i++)
            {
                int index = _liveObjects[i];
                UnScore(_textBlocks[index].Text);
            }

            Stop();
            GameStatus = GameStatuses.ReStart;
            Start();
        }

        /// <summary>
        /// Lays out two staggered rows. Indices 0 to 4 sit at lefts 0, 79, 158, 237 and 316 with
        /// images at top 20; indices 5 to 8 sit at 34.5, 113.5, 192.5 and 271.5 with images at top
        /// 85; each label is 20 px above its image. Every invader gets a new random word and goes
        /// back into _liveObjects.
        /// </summary>
        private void MoveStart()
        {
            double topPos = 0;
            double topPos2 = 34.5;

            _liveObjects.Clear();

            for (var i = 0; i < _invadersCount; i++)
            {
                if (i < 5)
                {
                    Canvas.SetLeft(_invaderImages[i], topPos);
                    Canvas.SetLeft(_textBlocks[i], topPos);
                    Canvas.SetTop(_invaderImages[i], 20);
                    Canvas.SetTop(_textBlocks[i], 0);
                    topPos += 79;
                }
                else
                {
                    Canvas.SetLeft(_invaderImages[i], topPos2);
                    Canvas.SetLeft(_textBlocks[i], topPos2);
                    Canvas.SetTop(_invaderImages[i], 85);
                    Canvas.SetTop(_textBlocks[i], 65);
                    topPos2 += 79;
                }

                _liveObjects.Add(i);
                _textBlocks[i].Text = GameWords[GetRandom(0, GameWords.Length - 1)];
                _invaderImages[i].Visibility = Visibility.Visible;
                _textBlocks[i].Visibility = Visibility.Visible;

                _runTimer.Start();
                _stopTimer.Stop();
            }
        }

        /// <summary>
        /// Ends the game first if the score is out of range, then rebuilds the wave when nothing is
        /// left. Each live invader moves 2 px right per tick, with its label 2 px right of the
        /// image. Reaching the right edge sends it back to the left and down twice its own height,
        /// with the label 20 px above; an invader within 50 px of the bottom triggers ReStart.
        /// </summary>
        public void Move()
        {
            if (Score >= WinningScore || Score <= LosingScore)
            {
                Finish();
                return;
            }

            if (_liveObjects.Count < 1)
            {
                ReStart();
                return;
            }

            for (var i = 0; i < _liveObjects.Count; i++)
            {
                int index = _liveObjects[i];

                Canvas.SetLeft(_invaderImages[index], Canvas.GetLeft(_invaderImages[index]) + 2);
                Canvas.SetLeft(_textBlocks[index], Canvas.GetLeft(_invaderImages[index]) + 2);

                if ((Canvas.GetLeft(_invaderImages[index]) + _invaderImages[index].ActualWidth) >= _canvas.ActualWidth)
                {
                    Canvas.SetLeft(_invaderImages[index], 0);
                    Canvas.SetLeft(_textBlocks[index], 0);

                    Canvas.SetTop(_invaderImages[index], (Canvas.GetTop(_invaderImages[index]) + _invaderImages[index].ActualHeight * 2));
                    Canvas.SetTop(_textBlocks[index], Canvas.GetTop(_invaderImages[index]) - 20);
                }

                if (Canvas.GetTop(_invaderImages[index]) >= _canvas.ActualHeight - 50)
                {
                    ReStart();
                }
            }
        }

        /// <summary>
        /// Hides all nine invaders whatever _liveObjects holds; the list itself is left unchanged.
        /// </summary>
        private void Hide()
        {
            for (var i = 0; i < _invadersCount; i++)
            {
                _invaderImages[i].Visibility = Visibility.Hidden;
                _textBlocks[i].Visibility = Visibility.Hidden;
            }
        }

        private void Show()
        {
            for (var i = 0; i < _invadersCount; i++)
            {
                _invaderImages[i].Visibility = Visibility.Visible;
                _textBlocks[i].Visibility = Visibility.Visible;
            }
        }

        public override async Task Hit(int index)
        {
            // A target already under fire is taken down at once, as it has been scored.
            if (_hitIndex >= 0 && _hitIndex != index)
            {
                _invaderImages[_hitIndex].Visibility = Visibility.Hidden;
                _textBlocks[_hitIndex].Visibility = Visibility.Hidden;
                _liveObjects.Remove(_hitIndex);
            }

            _hitIndex = index;

            // The bullet starts at the canvas bottom under the target's horizontal centre; the hit
            // timer then keeps it at the invader's left plus 34.
            Canvas.SetLeft(_bullet, Canvas.GetLeft(_invaderImages[_hitIndex]) + _invaderImages[_hitIndex].ActualWidth / 2);
            Canvas.SetTop(_bullet, _canvas.ActualHeight);
            _bullet.Visibility = Visibility.Visible;

            _hitTimer.Interval = TimeSpan.FromMilliseconds(0.1);
            _hitTimer.Start();

            await Task.Delay(500);
        }

        /// <summary>
        /// Layout uses fixed coordinates plus the live canvas size read on every tick, so there is
        /// nothing cached to refresh.
        /// </summary>
        public override void ResizeGame() { }

        public override bool WordTest(string word)
        {
            // Hit only starts the bullet. The invader leaves _liveObjects later in the hit timer;
            // Hit may drop an earlier target, so the loop returns right after it. With duplicate
            // words, the first live match not already under fire is shot.
            foreach (int index in _liveObjects)
            {
                if (index != _hitIndex && _textBlocks[index].Text == word)
                {
                    Hit(index);
                    AddScore(_textBlocks[index].Text);
                    return true;
                }
            }

            return false;
        }
    }
}
